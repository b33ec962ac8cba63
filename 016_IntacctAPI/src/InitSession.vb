Imports System.Xml.Linq

''' <summary>
''' Asks for a new session with a single empty init_session element and no location ID.
''' </summary>
Public Class InitSession
	Inherits IntacctFunctionBase

	Public Sub New()
	End Sub

	Public Overrides Function GetFunction() As XElement
		Return <init_session/>
	End Function

	Protected Overrides Function canWriteLocationID() As Boolean
		Return False
	End Function
End Class
