Imports System.Xml.Linq

''' <summary>
''' Asks for the API session (session ID, endpoint and location) that GetAPISessionResponse reads;
''' a location ID, when given, scopes the session to that entity.
''' </summary>
Public Class GetAPISession
    Inherits IntacctFunctionBase

    Private _locationID As String

    Public Sub New(Optional ByVal locationID As String = "")
        _locationID = locationID
    End Sub

    Public Overrides Function GetFunction() As XElement
        Dim node As XElement = <getAPISession/>

        If Not String.IsNullOrEmpty(_locationID) Then
            node.Add(<locationid><%= _locationID %></locationid>)
        End If

        Return node
    End Function

    ''' <summary>
    ''' The location asked for is the one given here, not the one of the session being replaced.
    ''' </summary>
    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
