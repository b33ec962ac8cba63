''' <summary>
''' Response object for the ReadByQuery function on the ItemWarehouseInfo object
''' </summary>
Public Class ReadItemWarehouseInfoByQueryResponse
	Inherits ReadObjectsByQueryResponseBase

	''' <summary>
	''' ParseResult replaces the whole list rather than appending, so it holds only the rows of the
	''' last parsed reply.
	''' </summary>
	Private _itemWarehouseInfoList As New List(Of ItemWarehouseInfo)
	Public ReadOnly Property ItemWarehouseInfoList As List(Of ItemWarehouseInfo)
		Get
			Return _itemWarehouseInfoList
		End Get
	End Property

	''' <summary>
	''' Returns the operation ID
	''' </summary>
	Public Overrides ReadOnly Property Operation As String
		Get
			Return "Read Item Warehouse Info"
		End Get
	End Property

	''' <summary>
	''' Reads the paging counts in the base, then maps every itemwarehouseinfo element below the
	''' result element to one ItemWarehouseInfo.
	''' </summary>
	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
		MyBase.ParseResult(xml, controlID)
		Dim data = GetResultElement(xml, controlID)

		' Each field takes the element text, converted to the property's type, or a default when
		' the element is missing or empty: 0 for quantities and stock levels, and Decimal.MinValue
		' for StandardCost, so an unset cost stays distinct from a cost of zero.
		_itemWarehouseInfoList = (From iwi In data.Descendants("itemwarehouseinfo")
															Select New ItemWarehouseInfo() With {
																.ItemID = iwi.Elements("ITEMID").Value,
																.WarehouseID = iwi.Elements("WAREHOUSEID").Value,
																.OnHand = If(Not String.IsNullOrEmpty(iwi.Elements("WONHAND").Value), Decimal.Parse(iwi.Elements("WONHAND").Value, Globalization.CultureInfo.InvariantCulture), 0),
																.OnOrder = If(Not String.IsNullOrEmpty(iwi.Elements("WONORDER").Value), Decimal.Parse(iwi.Elements("WONORDER").Value, Globalization.CultureInfo.InvariantCulture), 0),
																.OnHold = If(Not String.IsNullOrEmpty(iwi.Elements("WONHOLD").Value), Decimal.Parse(iwi.Elements("WONHOLD").Value, Globalization.CultureInfo.InvariantCulture), 0),
																.StandardCost = If(Not String.IsNullOrEmpty(iwi.Elements("STANDARD_COST").Value), Decimal.Parse(iwi.Elements("STANDARD_COST").Value, Globalization.CultureInfo.InvariantCulture), Decimal.MinValue),
																.ReorderPoint = If(Not String.IsNullOrEmpty(iwi.Elements("REORDER_POINT").Value), Decimal.Parse(iwi.Elements("REORDER_POINT").Value, Globalization.CultureInfo.InvariantCulture), 0),
																.MinOrderQty = If(Not String.IsNullOrEmpty(iwi.Elements("MIN_ORDER_QTY").Value), Decimal.Parse(iwi.Elements("MIN_ORDER_QTY").Value, Globalization.CultureInfo.InvariantCulture), 0),
																.MaxOrderQty = If(Not String.IsNullOrEmpty(iwi.Elements("MAX_ORDER_QTY").Value), Decimal.Parse(iwi.Elements("MAX_ORDER_QTY").Value, Globalization.CultureInfo.InvariantCulture), 0),
																.MinStockQty = If(Not String.IsNullOrEmpty(iwi.Elements("MIN_STOCK").Value), Decimal.Parse(iwi.Elements("MIN_STOCK").Value, Globalization.CultureInfo.InvariantCulture), 0),
																.MaxStockQty = If(Not String.IsNullOrEmpty(iwi.Elements("MAX_STOCK").Value), Decimal.Parse(iwi.Elements("MAX_STOCK").Value, Globalization.CultureInfo.InvariantCulture), 0)
															}).ToList()
	End Sub
End Class
