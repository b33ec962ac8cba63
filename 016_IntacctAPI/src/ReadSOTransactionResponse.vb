Imports System.Xml.Linq
Public Class ReadSOTransactionResponse : Inherits ReadObjectsResponseBase

	''' <summary>
	''' Created empty and only ever appended to, so parsing twice adds the same documents again.
	''' </summary>
	Private _transactions As New List(Of SOTransaction)
	Public ReadOnly Property Transactions() As List(Of SOTransaction)
		Get
			Return _transactions
		End Get
	End Property

	Public Overrides ReadOnly Property Operation() As String
		Get
			Return "Read Sales Orders"
		End Get
	End Property

	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
		MyBase.ParseResult(xml, controlID)
		Dim dDate As Date
		Dim dDec As Decimal
		Dim result As XElement = GetResultElement(xml, controlID)

		Dim soName As String = "sodocument"
		If result.Descendants("sodocument").Count() = 0 Then
			soName = "SODOCUMENT"
		End If
		' The query is deferred, so nothing is read until the loop below enumerates it once.
		' Lowercase sodocument elements match, or upper-case SODOCUMENT ones when no lowercase
		' ones exist. Dates parse with the current culture; an
		' unreadable WHENCREATED becomes Date.MinValue and an unreadable WHENDUE Date.MaxValue.
		' Line items come from lowercase sodocumententry descendants, and each document's list is
		' built when that document is produced. Location reads LOCATION_NO nested inside
		' WAREHOUSE. A QUANTITY or QTY_CONVERTED that will not parse, such as an empty element,
		' becomes zero.
		Dim SOTran As IEnumerable(Of SOTransaction) = (From so In result.Descendants(soName)
				  Select New SOTransaction() With
				  {
					  .Record = so.Elements("RECORDNO").Value,
					  .ID = so.Elements("DOCNO").Value,
					  .FullId = so.Elements("DOCID").Value,
					  .Reference = so.Elements("PONUMBER").Value, ' commonly used for customer PO
					  .Type = so.Elements("DOCPARID").Value,
					  .State = so.Elements("STATE").Value,
					  .CustomerId = so.Elements("CUSTVENDID").Value,
					  .Created = If(Date.TryParse(so.Elements("WHENCREATED").Value, dDate), DateTime.Parse(so.Elements("WHENCREATED").Value), Date.MinValue),
					  .Due = If(Date.TryParse(so.Elements("WHENDUE").Value, dDate), DateTime.Parse(so.Elements("WHENDUE").Value), Date.MaxValue),
					  .Items = (From i In so.Descendants("sodocumententry")
								Select New SOTransaction.Item() With
								{
									   .Record = i.Elements("RECORDNO").Value,
									   .ID = i.Elements("ITEMID").Value,
									   .Description = i.Elements("ITEMDESC").Value,
									   .Location = i.Elements("WAREHOUSE").Elements("LOCATION_NO").Value,
									   .Quantity = If(Decimal.TryParse(i.Elements("QUANTITY").Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, dDec), Decimal.Parse(i.Elements("QUANTITY").Value, Globalization.CultureInfo.InvariantCulture), Decimal.Zero),
									   .QuantityConverted = If(Decimal.TryParse(i.Elements("QTY_CONVERTED").Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, dDec), Decimal.Parse(i.Elements("QTY_CONVERTED").Value, Globalization.CultureInfo.InvariantCulture), Decimal.Zero),
									   .Unit = i.Elements("UNIT").Value,
									   .Line = i.Elements("LINE_NO").Value
								}).ToList
				  })
		' Enumerating here runs the query above, converting each document and appending it to
		' Transactions.
		For Each so As SOTransaction In SOTran
			_transactions.Add(so)
		Next
	End Sub
End Class
