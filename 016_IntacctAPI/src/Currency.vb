''' <summary>
''' A transaction currency as ReadCurrenciesByQueryResponse reads it.
''' </summary>
Public Class Currency
    ''' <summary>
    ''' These are plain settable properties with no checks, so the texts stay Nothing,
    ''' IsBaseCurrency False and Alignment 0 until set.
    ''' </summary>
    Public Property Code As String
    Public Property FullName As String
    Public Property Symbol As String
    Public Property ISO As String
    Public Property Format As String
    Public Property Name As String
    Public Property Subname As String
    Public Property DecimalSeparator As String
    Public Property ThousandSeparator As String
    Public Property IsBaseCurrency As Boolean
    Public Property Alignment As Integer
End Class
