''' <summary>
''' Lists projects through GetList. By default it returns only key and name with no cap, and no
''' constructor takes a start offset.
''' </summary>
Public Class GetProjectList
	Inherits GetList
    Private Shared _fields() As String = {"key", "name"}
	Private Shared _objectName = "project"

	Public Sub New()
		MyBase.New(_objectName, EVERYTHING, _fields)
	End Sub

	Public Sub New(howMany As Integer)
		MyBase.New(_objectName, howMany, _fields)
	End Sub


	''' <summary>
	''' Fields given here replace the default key/name pair.
	''' </summary>
	Public Sub New(howMany As Integer, ParamArray fields As String())
		MyBase.New(_objectName, howMany, fields)
	End Sub

End Class
