''' <summary>
''' A department as DepartmentListResponse reads it; Status holds the reply's text.
''' </summary>
Public Class Department
    Public Property ID As String
    Public Property Title As String
    Public Property Status As String
End Class
