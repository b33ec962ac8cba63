Imports System.Xml.Linq

Public Class GetJournalList
	Inherits IntacctFunctionBase

	Public Sub New()
	End Sub

	Public Overrides Function GetFunction() As XElement
		' Always asks for journals with a fixed cap of 1000. There is no field selection, paging
		' or filter, and the constructor takes no options.
		Dim getJournalFunction As XElement =
			<get_list object="journal" maxitems="1000">
			</get_list>
		Return getJournalFunction
	End Function

	Protected Overrides Function canWriteLocationID() As Boolean
		Return False
	End Function
End Class
