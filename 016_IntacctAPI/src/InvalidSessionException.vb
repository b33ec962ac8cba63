''' <summary>
''' Signals a rejected session; GetResponse and GetResult rethrow it without wrapping.
''' </summary>
Public Class InvalidSessionException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub
End Class
