''' <summary>
''' Carries the service's error text as Message, and the rejected credentials, which InitSession
''' attaches before discarding them.
''' </summary>
Public Class LoginFailedException
    Inherits Exception
    Private _message As String = ""
    Public Property ClientAuthentication() As ClientAuthentication

    Public Overrides ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property

    Public Sub New(ByVal errorMessage As String)
        _message = errorMessage
    End Sub
End Class
