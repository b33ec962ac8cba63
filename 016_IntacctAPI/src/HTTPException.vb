''' <summary>
''' Wraps transport and API-session failures; Message returns only the text passed in, not the base
''' exception's message.
''' </summary>
Public Class HTTPException
    Inherits Exception
    Private _message As String = ""

    Public Overrides ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property

    Public Sub New(ByVal errorMessage As String)
        _message = errorMessage
    End Sub
End Class
