Public Class Journal

    Public Property Symbol As String = ""
    Public Property Title As String = ""
    Public Property Active As Boolean = True

    ''' <summary>
    ''' Sets Title and Symbol only; Active keeps its True default.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal symbol As String)
        Me.Title = title
        Me.Symbol = symbol
    End Sub
End Class
