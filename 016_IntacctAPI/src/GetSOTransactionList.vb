Public Class GetSOTransactionList : Inherits GetList
	''' <summary>
	''' Every overload requests sotransaction objects, the element SOTransactionListResponse parses;
	''' leaving out the count passes Integer.MaxValue as howMany.
	''' </summary>
	Sub New()
		MyBase.New("sotransaction", Integer.MaxValue)
	End Sub
	Sub New(ByVal howMany As Integer)
		MyBase.New("sotransaction", howMany)
	End Sub
	''' <summary>
	''' The start overloads forward a start position as well as the count.
	''' </summary>
	Sub New(ByVal start As Integer, ByVal howMany As Integer)
		MyBase.New("sotransaction", start, howMany)
	End Sub
	Sub New(ByVal ParamArray fields() As String)
		MyBase.New("sotransaction", Integer.MaxValue, fields)
	End Sub
	Sub New(ByVal howMany As Integer, ByVal ParamArray fields() As String)
		MyBase.New("sotransaction", howMany, fields)
	End Sub
	Sub New(ByVal start As Integer, ByVal howMany As Integer, ByVal ParamArray fields() As String)
		MyBase.New("sotransaction", start, howMany, fields)
	End Sub
End Class
