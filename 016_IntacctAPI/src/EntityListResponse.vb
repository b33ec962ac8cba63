Imports System.Xml.Linq
Public Class EntityListResponse
	Inherits ListResponse

	''' <summary>
	''' Stays Nothing until ParseResult runs; each call replaces the whole list rather than
	''' appending to it.
	''' </summary>
	Private _entities As List(Of Entity)
	Public ReadOnly Property Entities() As List(Of Entity)
		Get
			Return _entities
		End Get
	End Property

	Public Overrides ReadOnly Property Operation() As String
		Get
			Return "Get Entity List"
		End Get
	End Property

	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
		Dim result As XElement = GetResultElement(xml, controlID)
		' Each field takes the first matching child's value, or Nothing if it is absent; Status is
		' True only for the exact lowercase text active, so Active or a missing element gives
		' False.
		_entities = (From e In result.Descendants("locationentity")
					 Select New Entity() With
					 {
						.ID = e.Elements("locationid").Value,
						.Name = e.Elements("name").Value,
						.Type = e.Elements("locationtype").Value,
						.Status = e.Elements("status").Value = "active",
						.Currency = e.Elements("currency").Value
					}).ToList()
	End Sub

End Class
