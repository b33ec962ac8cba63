Public Class GetEntityList
	Inherits GetList
	''' <summary>
	''' Every constructor fixes the object name to locationentity, the element EntityListResponse
	''' later reads; without a count, Integer.MaxValue is passed as howMany.
	''' </summary>
	Sub New(Optional ByVal howMany As Integer = Integer.MaxValue)
		MyBase.New("locationentity", howMany)
	End Sub
	Sub New(ByVal ParamArray fields() As String)
		MyBase.New("locationentity", Integer.MaxValue, fields)
	End Sub
	Sub New(ByVal howMany As Integer, ByVal ParamArray fields() As String)
		MyBase.New("locationentity", howMany, fields)
	End Sub
End Class
