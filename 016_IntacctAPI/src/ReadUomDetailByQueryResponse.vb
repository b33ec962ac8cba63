Imports System.Xml.Linq
Public Class ReadUomDetailByQueryResponse : Inherits ReadObjectsByQueryResponseBase

	Private _uom As New List(Of UnitOfMeasure)
	Public ReadOnly Property UnitsOfMeasure() As List(Of UnitOfMeasure)
		Get
			Return _uom
		End Get
	End Property

	Public Overrides ReadOnly Property Operation() As String
		Get
			Return "Read Unit Of Measure Details"
		End Get
	End Property

	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
		Dim dUomFac As Decimal
		' The base class handles the reply first; the units are then read from the same result
		' element.
		MyBase.ParseResult(xml, controlID)

		Dim result As XElement = GetResultElement(xml, controlID)

		Dim uomName As String = "uomdetail"
		If result.Descendants("uomdetail").Count() = 0 Then ' older versions
			uomName = "UOMDETAIL"
		End If
		' Lowercase uomdetail elements match, or uppercase UOMDETAIL ones when no lowercase ones
		' exist. A CONVFACTOR that fails to parse, including a
		' missing one, gives Decimal.MaxValue: text 12 yields 12, while an empty value yields
		' Decimal.MaxValue.
		Dim uom As IEnumerable(Of UnitOfMeasure) = (From u In result.Descendants(uomName)
					Select New UnitOfMeasure() With
					{
						.Name = u.Elements("UNIT").Value,
						.Group = u.Elements("GROUPNAME").Value,
						.Factor = If(Decimal.TryParse(u.Elements("CONVFACTOR").Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, dUomFac), dUomFac, Decimal.MaxValue)
					})
		' Running the deferred query appends each unit, and repeated calls keep the earlier
		' entries.
		For Each tran As UnitOfMeasure In uom
			_uom.Add(tran)
		Next
	End Sub
End Class
