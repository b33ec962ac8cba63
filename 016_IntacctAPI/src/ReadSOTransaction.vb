Public Class ReadSOTransaction
	Inherits ReadObject
	''' <summary>
	''' Both constructors target SODOCUMENT, the element ReadSOTransactionResponse reads; the second
	''' also forwards record keys with the requested fields.
	''' </summary>
	Public Sub New(ByVal ParamArray fields() As String)
		MyBase.New("SODOCUMENT", fields)
	End Sub
	Public Sub New(ByVal keys() As String, ByVal ParamArray fields() As String)
		MyBase.New("SODOCUMENT", keys, fields)
	End Sub
End Class
