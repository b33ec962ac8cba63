''' <summary>
''' A customer with its primary contact, as CustomerListResponse reads it.
''' </summary>
Public Class Customer
    Public Property Id As String
    Public Property Name As String
    Public Property Company As String
    Public Property Contact As String
    Public Property Phone As String
    Public Property Fax As String
    Public Property Email As String
    Public Property Address1 As String
    Public Property Address2 As String
    Public Property City As String
    Public Property State As String
    Public Property Zip As String
    Public Property Country As String
End Class
