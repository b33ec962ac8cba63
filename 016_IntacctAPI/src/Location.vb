''' <summary>
''' Separate from Item.Location, which holds per-item stock settings rather than names.
''' </summary>
Public Class Location
    Public Property Id As String
    Public Property Name As String
    Public Property Active As Boolean
End Class
