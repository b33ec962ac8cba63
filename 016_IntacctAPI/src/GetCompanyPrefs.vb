Option Explicit On
Imports System.Xml.Linq

Public Class GetCompanyPrefs
    Inherits IntacctFunctionBase

    ''' <summary>
    ''' Set once by the constructor and used only as the application attribute.
    ''' </summary>
    Dim _application As String
#Region "Constructors"
    Sub New(ByVal application As String)
        _application = application
    End Sub
#End Region

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function

    Public Overrides Function GetFunction() As XElement
        ' The request is a single empty element whose only content is that attribute.
        Return <get_companyprefs application=<%= _application %>/>
    End Function

End Class
