Imports System.Xml.Linq

Public Class CreateProject
    Inherits IntacctFunctionBase

    Private _project As Project

    ''' <summary>
    ''' Before any XML is built, an empty or Nothing Name on _project is replaced by its ID, so the
    ''' name element is never blank unless the ID is blank too.
    ''' </summary>
    Public Sub New(p As Project)
        _project = p
        'check name:
        If String.IsNullOrEmpty(_project.Name) Then
            _project.Name = _project.ID
        End If
    End Sub

    Public Overrides Function GetFunction() As XElement
        Dim _create As XElement = New XElement("create_project")   'Projects are Jobs in Intacct

        _create.Add(New XElement("projectid", _project.ID))
        _create.Add(New XElement("name", _project.Name))
        _create.Add(New XElement("projectcategory", _project.Category))
        ' The location ID is taken directly from the project and written even when it is empty.
        _create.Add(New XElement("locationid", _project.LocationID))

        Return _create
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return True
    End Function

End Class
