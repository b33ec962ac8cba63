''' <summary>
''' Base class for all of the read by name responses
''' </summary>
Public MustInherit Class ReadObjectsResponseBase
	Inherits IntacctResponseBase

	''' <summary>
	''' Holds the data element's count attribute, or 0 when it is missing or not an integer.
	''' </summary>
	Private _count As Integer = 0

	''' <summary>
	''' Returns the number of objects returned in this response
	''' </summary>
	Public ReadOnly Property Count As Integer
		Get
			Return _count
		End Get
	End Property

	''' <summary>
	''' Parses the result.
	''' </summary>
	''' <param name="xml">The XML.</param>
	''' <param name="controlID">The control ID.</param>
	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
		' The read-by-name overrides call this before reading their own rows; unlike the by-query
		' base, only count is read here, with no total or remaining figures.
		Dim breakdown = GetResultElement(xml, controlID).Elements("data")
		If breakdown IsNot Nothing Then
			Integer.TryParse(breakdown.@count, _count)
		End If
	End Sub
End Class
