Imports System.Xml.Linq
Imports Toolkit

Public Class CreateSOTransactionResponse
	Inherits IntacctResponseBase

	''' <summary>
	''' Starts as "", so ID is empty until ParseResult runs.
	''' </summary>
	Private _id As String = ""

	Public ReadOnly Property ID As String
		Get
			Return _id
		End Get
	End Property

	Public Overrides ReadOnly Property Operation As String
		Get
			Return "Create Sales Order"
		End Get
	End Property

	''' <summary>
	''' Parses the result of the API function.
	''' </summary>
	''' <param name="xml">The XML response from Intacct.</param>
	Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
		Dim xResult As XElement = GetResultElement(xml, controlID)

		' Reads the first direct key child of the result. If there is none, Value returns Nothing,
		' so ID becomes Nothing rather than "".
		_id = xResult.<key>.Value
	End Sub
End Class
