''' <summary>
''' Lists icitem records through GetList. Constructors without a field list use the shared 13-field
''' default, and those given fields send exactly those.
''' </summary>
Public Class GetItemList
	Inherits GetList
    Private Shared _fields() As String = {"recordno", "itemid", "itemname", "extdescription", "uom", "standardunit",
										"status", "itemtype", "costmethod", "standardcost",
										"averagecost", "whslineitems", "complineitems"}
	Private Shared _objectName = "icitem"

	Public Sub New()
		' With EVERYTHING, GetList leaves out maxitems and no cap is sent.
		MyBase.New(_objectName, EVERYTHING, _fields)
	End Sub

	Public Sub New(howMany As Integer)
		MyBase.New(_objectName, howMany, _fields)
	End Sub

	Public Sub New(start As Integer, howMany As Integer)
		MyBase.New(_objectName, start, howMany, _fields)
	End Sub

	''' <summary>
	''' Calling this with no fields passes an empty array, and GetList then writes no fields
	''' element.
	''' </summary>
	Public Sub New(ParamArray fields As String())
		MyBase.New(_objectName, EVERYTHING, fields)
	End Sub

	Public Sub New(howMany As Integer, ParamArray fields As String())
		MyBase.New(_objectName, howMany, fields)
	End Sub

	''' <summary>
	''' Unlike the other overloads, fields is not a ParamArray here, so it must be passed as an
	''' array.
	''' </summary>
	Public Sub New(start As Integer, howMany As Integer, fields As String())
		MyBase.New(_objectName, start, howMany, fields)
	End Sub

End Class
