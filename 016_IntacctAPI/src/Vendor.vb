''' <summary>
''' A vendor as VendorListResponse reads it and CreateVendor writes it.
''' </summary>
Public Class Vendor
    ''' <summary>
    ''' Every property here is a plain auto-property with no checks, so each string stays Nothing
    ''' until something sets it.
    ''' </summary>
    Public Property Id As String
    Public Property Name As String
    Public Property Term As String
    Public Property Currency As String
    Public Property Contact As String
    Public Property Phone As String
    Public Property Fax As String
    Public Property Email1 As String
    Public Property Email2 As String
    Public Property Website As String
    Public Property Address1 As String
    Public Property Address2 As String
    Public Property City As String
    Public Property State As String
    Public Property Zip As String
    Public Property Country As String
    ''' <summary>
    ''' Status is a Boolean, so it starts as False until it is set.
    ''' </summary>
    Public Property Status As Boolean
End Class
