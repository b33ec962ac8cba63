''' <summary>
''' Base class for all of the read by query responses
''' </summary>
Public MustInherit Class ReadObjectsByQueryResponseBase
	Inherits IntacctResponseBase

	''' <summary>
	''' All three stay 0 unless the reply's data element carries the matching attribute with an
	''' integer value.
	''' </summary>
	Private _numRemaining As Integer = 0
	Private _totalCount As Integer = 0
	Private _count As Integer = 0

	Protected Sub New()
	End Sub

	''' <summary>
	''' Returns the number of objects returned in this response
	''' </summary>
	Public ReadOnly Property Count As Integer
		Get
			Return _count
		End Get
	End Property

	''' <summary>
	''' Returns the total item count matching the query
	''' </summary>
	Public ReadOnly Property TotalCount As Integer
		Get
			Return _totalCount
		End Get
	End Property

	''' <summary>
	''' Returns the number of items remaining in the database, given the offset + number of objects returned in this response
	''' </summary>
	''' <value>The remaining.</value>
	Public ReadOnly Property NumberRemaining As Integer
		Get
			Return _numRemaining
		End Get
	End Property

	''' <summary>
	''' Parses the result.
	''' </summary>
	''' <param name="xml">The XML.</param>
	''' <param name="controlID">The control ID.</param>
	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
		' The by-query overrides call this first. The attribute read on the Elements sequence
		' takes the first data element; when there is none, or an attribute is missing or not an
		' integer, TryParse stores 0. For example, count="100" totalcount="250" numremaining="150"
		' gives Count 100, TotalCount 250 and NumberRemaining 150.
		Dim breakdown = GetResultElement(xml, controlID).Elements("data")
		If breakdown IsNot Nothing Then
			Integer.TryParse(breakdown.@count, _count)
			Integer.TryParse(breakdown.@totalcount, _totalCount)
			Integer.TryParse(breakdown.@numremaining, _numRemaining)
		End If
	End Sub
End Class
