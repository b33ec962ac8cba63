Imports System.Xml.Linq

Public Class GetDepartmentList
	Inherits IntacctFunctionBase

	''' <summary>
	''' The 1000 default is always replaced by the only constructor's argument.
	''' </summary>
	Dim _numberOfDepartments As Integer = 1000

	Public Sub New(ByVal howMany As Integer)
		_numberOfDepartments = howMany
	End Sub

	Public Overrides Function GetFunction() As XElement
		' Sends only the object name and the item cap as maxitems, with no field list, paging or
		' filter.
		Dim getDepartmentFunction As XElement = _
			<get_list object="department" maxitems=<%= _numberOfDepartments.ToString %>>
			</get_list>
		Return getDepartmentFunction
	End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
