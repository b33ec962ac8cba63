Public Class TestResponse
	Inherits IntacctResponseBase

	''' <summary>
	''' Nothing is read from the reply; this response only supplies its operation name.
	''' </summary>
	Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)

	End Sub

	Public Overrides ReadOnly Property Operation As String
		Get
			Return "Test"
		End Get
	End Property
End Class
