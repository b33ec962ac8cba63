''' <summary>
''' Both overloads fix the object TRXCURRENCIES for ReadObjectByQuery; the second also forwards a
''' query string before the fields.
''' </summary>
Public Class ReadCurrenciesByQuery
    Inherits ReadObjectByQuery

    Public Sub New(ByVal ParamArray fields As String())
        MyBase.New("TRXCURRENCIES", fields)
    End Sub

    Public Sub New(ByVal query As String, ByVal ParamArray fields As String())
        MyBase.New("TRXCURRENCIES", query, fields)
    End Sub

End Class
