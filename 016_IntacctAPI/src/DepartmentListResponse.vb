Imports System.Xml.Linq

''' <summary>
''' Handles parsing output from a Department List request.
''' </summary>
Public Class DepartmentListResponse
    Inherits ListResponse

#Region " Constructors "
    ''' <summary>
    ''' Reads a department list reply into a list of Department objects, kept in the order the
    ''' elements appear in the reply. ParseResult finds the result element for the control ID
    ''' with GetResultElement, takes every department element at any depth below it, and copies
    ''' its departmentid, title and status text. Missing children come through as Nothing.
    ''' Departments and Count share that one list, which ParseResult only appends to.
    ''' </summary>
    Sub New()

    End Sub
#End Region

#Region " Public Attributes "
    ''' <summary>
    ''' Never cleared, so repeated ParseResult calls on one instance accumulate duplicate
    ''' departments.
    ''' </summary>
    Private _departments As New List(Of Department)

    Public ReadOnly Property Departments As List(Of Department)
        Get
            Return _departments
        End Get
    End Property

#End Region

#Region " Public Properties/Methods "

    ''' <summary>
    ''' Friendly name of the response operation
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Operation As String
        Get
            Return "Get Department List"
        End Get
    End Property

    ''' <summary>
    ''' Process XML response from Intacct API and populate the list of Departments.
    ''' </summary>
    ''' <param name="xml"></param>
    ''' <remarks></remarks>
    Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
        '
        ' Iterate through the list of Department elements
        '
        Dim data = GetResultElement(xml, controlID).Descendants(XName.Get("department", ""))
        '
        ' Read each department object from the elements
        '
        For Each Location In From l In data Select New Department() With {
                .ID = l.Elements(XName.Get("departmentid", "")).Value,
                .Title = l.Elements(XName.Get("title", "")).Value,
                .Status = l.Elements(XName.Get("status", "")).Value
                 }
            ' No sorting is applied here, unlike the customer and item lists, so callers see
            ' departments in reply order.
            _departments.Add(Location)
        Next

    End Sub

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return _departments.Count
        End Get
    End Property

#End Region
End Class
