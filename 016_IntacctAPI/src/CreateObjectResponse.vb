Imports System.Xml.Linq
Imports Toolkit

''' <summary>
''' Represents the response for the create and update Intacct functions.
''' </summary>
Public Class CreateObjectResponse
	Inherits IntacctResponseBase

	''' <summary>
	''' Creates a new instance of the create object response.
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' Parses the result of the API function. For this class, only status information is available.
	''' </summary>
	''' <param name="xml">The XML response from Intacct.</param>
	Protected Friend Overrides Sub ParseResult(xml As Xml.Linq.XDocument, controlID As String)
	End Sub

	''' <summary>
	''' Gets a string describing the type of response.
	''' </summary>
	Public Overrides ReadOnly Property Operation As String
		Get
			' This one label covers both create and update responses, since ParseResult reads
			' nothing beyond the status.
			Return "Create Intacct Object"
		End Get
	End Property

	''' <summary>
	''' True if the Intacct function was successful.
	''' </summary>
	''' <remarks>Success is only useful for an operation not added to a transaction.</remarks>
	Public ReadOnly Property Success As Boolean
		Get
			' The comparison ignores case, so "SUCCESS" and "success" both yield True. Any other
			' status, including "failure", yields False.
			Return Me.Status.ToLower = "success"
		End Get
	End Property
End Class
