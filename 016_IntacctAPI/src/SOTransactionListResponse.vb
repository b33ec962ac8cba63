Imports System.Xml.Linq
Public Class SOTransactionListResponse
	Inherits ListResponse

	''' <summary>
	''' Only appended to, so a second ParseResult call adds duplicates of the same transactions.
	''' </summary>
	Private _transactions As New List(Of SOTransaction)
	Public ReadOnly Property Transactions() As List(Of SOTransaction)
		Get
			Return _transactions
		End Get
	End Property

	Public Overrides ReadOnly Property Operation() As String
		Get
			Return "Get Sales Order List"
		End Get
	End Property

	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
		' iInt is shared by every date part, but each TryParse writes it just before its value is
		' read, so each part gets its own result.
		Dim iInt As Integer
		Dim dDec As Decimal
		' Dates are assembled from separate year, month and day children. Each part that fails to
		' parse falls back on its own: to Date.MinValue's part for Created (1), or to
		' Date.MaxValue's part for Due (9999, 12, month's last day). For example, a datedue with month 6 and day
		' 15 but no year yields year 9999, month 6, day 15. Items come from sotransitem
		' descendants with lowercase names. Location is warehouseid, an unparseable quantity
		' becomes zero, and QuantityConverted is left unset here.
		Dim SOTran As IEnumerable(Of SOTransaction) = (From t In GetResultElement(xml, controlID).Descendants("sotransaction")
					 Select New SOTransaction() With
					   {
						   .Record = t.Elements("key").Value,
						   .ID = t.Elements("documentnumber").Value,
						   .FullId = t.Elements("transactionid").Value,
						   .Reference = t.Elements("referenceno").Value,
						   .Type = t.Elements("transactiontype").Value,
						   .State = t.Elements("transactionstate").Value,
						   .CustomerId = t.Elements("customerid").Value,
						   .Created = New Date(If(Integer.TryParse(t.Elements("datecreated").Elements("year").Value, iInt), iInt, Date.MinValue.Year),
											   If(Integer.TryParse(t.Elements("datecreated").Elements("month").Value, iInt), iInt, Date.MinValue.Month),
											   If(Integer.TryParse(t.Elements("datecreated").Elements("day").Value, iInt), iInt, Date.MinValue.Day)),
						   .Due = New Date(If(Integer.TryParse(t.Elements("datedue").Elements("year").Value, iInt), iInt, Date.MaxValue.Year),
										   If(Integer.TryParse(t.Elements("datedue").Elements("month").Value, iInt), iInt, Date.MaxValue.Month),
										   If(Integer.TryParse(t.Elements("datedue").Elements("day").Value, iInt), iInt, Date.DaysInMonth(If(Integer.TryParse(t.Elements("datedue").Elements("year").Value, iInt), iInt, Date.MaxValue.Year), If(Integer.TryParse(t.Elements("datedue").Elements("month").Value, iInt), iInt, Date.MaxValue.Month)))),
						   .Items = (From i In t.Descendants("sotransitem")
									Select New SOTransaction.Item() With
									{
										   .Record = i.Elements("recordno").Value,
										   .ID = i.Elements("itemid").Value,
										   .Description = i.Elements("itemdesc").Value,
										   .Location = i.Elements("warehouseid").Value,
										   .Quantity = If(Decimal.TryParse(i.Elements("quantity").Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, dDec), Decimal.Parse(i.Elements("quantity").Value, Globalization.CultureInfo.InvariantCulture), Decimal.Zero),
										   .Unit = i.Elements("unit").Value,
										   .Line = i.Elements("line_no").Value
									}).ToList
					   })
		' The For Each runs the deferred query, so all XML reads and date construction happen at
		' this point.
		For Each transaction As SOTransaction In SOTran
			_transactions.Add(transaction)
		Next
	End Sub

End Class
