Public Class ReadUomDetailByQuery
	Inherits ReadObjectByQuery
	Public Sub New(ByVal ParamArray fields() As String)
		MyBase.New("UOMDETAIL", fields)
	End Sub
	''' <summary>
	''' Both overloads request UOMDETAIL objects; this one also forwards a query string, while the
	''' first passes only fields.
	''' </summary>
	Public Sub New(ByVal query As String, ByVal ParamArray fields() As String)
		MyBase.New("UOMDETAIL", query, fields)
	End Sub
End Class
