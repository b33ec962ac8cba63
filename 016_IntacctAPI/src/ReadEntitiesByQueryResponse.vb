''' <summary>
''' The response to the get entity list function
''' </summary>
Public Class ReadEntitiesByQueryResponse
	Inherits ReadObjectsByQueryResponseBase

	''' <summary>
	''' ParseResult replaces the whole list, so it holds only the entities of the last reply.
	''' </summary>
	Private _entities As New List(Of ExtendedEntityInfo)
	Public ReadOnly Property Entities As List(Of ExtendedEntityInfo)
		Get
			Return _entities
		End Get
	End Property

	''' <summary>
	''' Returns the operation ID
	''' </summary>
	Public Overrides ReadOnly Property Operation As String
		Get
			Return "Read Entities"
		End Get
	End Property

	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
		MyBase.ParseResult(xml, controlID)
		Dim data = GetResultElement(xml, controlID)

		' One entry per locationentity element below the result element; RECORDNO goes through
		' CInt, so non-numeric record number text throws during parsing.
		_entities = (From le In data.Descendants("locationentity")
																  Select New ExtendedEntityInfo() With {
																	  .ID = le.Elements("LOCATIONID").Value,
																	  .Name = le.Elements("NAME").Value,
																	  .RecordNumber = CInt(le.Elements("RECORDNO").Value)
																  }).ToList()
	End Sub
End Class
