Imports Toolkit

''' <summary>
''' Reads a read-by-name reply into a list of items, each with its cost, cost method, tracking flags
''' and per-warehouse stock settings.
''' </summary>
Public Class ReadItemsByNameResponse
	Inherits ReadObjectsResponseBase

	''' <summary>
	''' ParseResult appends one entry per ITEM element, in reply order.
	''' </summary>
	Private _ItemsList As New List(Of ExtendedItemInfo)

	Public ReadOnly Property ItemsList As List(Of ExtendedItemInfo)
		Get
			Return _ItemsList
		End Get
	End Property

	Public Overrides ReadOnly Property Operation As String
		Get
			Return "Read Items By Name"
		End Get
	End Property

	''' <summary>
	''' Calls the base first so Count is read from the data element, then builds one
	''' ExtendedItemInfo per ITEM element found anywhere below the result element.
	''' </summary>
	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
		MyBase.ParseResult(xml, controlID)
		Dim results = GetResultElement(xml, controlID).Descendants("ITEM")
		For Each xitem In results
			' Without a COST_METHOD element the item keeps the Standard method and a cost of 0.
			Dim costMethod = Item.CostMethods.Standard, cost As Decimal = 0, child = xitem.Elements("COST_METHOD").ElementAtOrDefault(0)
			If child IsNot Nothing Then
				costMethod = child.Value.GetEnumValue(Of Item.CostMethods)()
				' Starting value holding 0, so a cost method other than the two handled below
				' parses as a cost of 0.
				Dim costElement = <cost>0</cost>
				Select Case costMethod
					Case Item.CostMethods.Standard
						costElement = xitem.Elements("STANDARD_COST").ElementAtOrDefault(0)
					Case Item.CostMethods.Average
						costElement = xitem.Elements("AVERAGE_COST").ElementAtOrDefault(0)
				End Select
				' Unparsable cost text leaves cost at 0, since TryParse writes 0 when it fails.
				If costElement IsNot Nothing Then Decimal.TryParse(costElement.Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, cost)
			End If

			Dim itemWarehouseInfo As New List(Of Item.Location)
			For Each iwi In xitem.Elements("WAREHOUSEINFO").Elements("itemwarehouseinfo")
				' Keeps the entries whose start date is not after now, sorts them by the start
				' date in descending order, and takes the standard cost of the first; for
				' example, entries starting on two past dates and one future date give the cost of
				' the later past date.
				Dim latestCost = iwi.Elements("STDCOSTENTRIES").
					Where(Function(sce) CDate(sce.Elements("EFFECTIVE_START_DATE").Value) <= Date.Now).
					OrderByDescending(Function(sce) CDate(sce.Elements("EFFECTIVE_START_DATE").Value)).Select(Function(sce) sce.Elements("STANDARD_COST").Value).FirstOrDefault()

				' NO_EFFECTIVE_COST (-1) marks that no effective cost entry was found; it is used only when the
				' warehouse row has no STANDARD_COST text of its own.
				Dim defaultCost As Decimal = If(latestCost Is Nothing, Item.Location.NO_EFFECTIVE_COST, Decimal.Parse(latestCost, Globalization.CultureInfo.InvariantCulture))
				' Each empty numeric field becomes 0, while non-empty text goes through
				' Decimal.Parse and throws if it is not a number.
				itemWarehouseInfo.Add(New Item.Location() With {
					.ID = iwi.Elements("WAREHOUSEID").Value,
					 .StandardCost = If(String.IsNullOrEmpty(iwi.Elements("STANDARD_COST").Value), defaultCost, Decimal.Parse(iwi.Elements("STANDARD_COST").Value, Globalization.CultureInfo.InvariantCulture)),
					 .ReorderPoint = If(String.IsNullOrEmpty(iwi.Elements("REORDER_POINT").Value), 0, Decimal.Parse(iwi.Elements("REORDER_POINT").Value, Globalization.CultureInfo.InvariantCulture)),
					 .MinOrderQty = If(String.IsNullOrEmpty(iwi.Elements("MIN_ORDER_QTY").Value), 0, Decimal.Parse(iwi.Elements("MIN_ORDER_QTY").Value, Globalization.CultureInfo.InvariantCulture)),
					 .MaxOrderQty = If(String.IsNullOrEmpty(iwi.Elements("MAX_ORDER_QTY").Value), 0, Decimal.Parse(iwi.Elements("MAX_ORDER_QTY").Value, Globalization.CultureInfo.InvariantCulture)),
					 .MinStockQty = If(String.IsNullOrEmpty(iwi.Elements("MIN_STOCK").Value), 0, Decimal.Parse(iwi.Elements("MIN_STOCK").Value, Globalization.CultureInfo.InvariantCulture)),
					 .MaxStockQty = If(String.IsNullOrEmpty(iwi.Elements("MAX_STOCK").Value), 0, Decimal.Parse(iwi.Elements("MAX_STOCK").Value, Globalization.CultureInfo.InvariantCulture))
					 })
			Next

			' An empty ITEMTYPE gives UNDEFINED and an empty STATUS gives Active. Each tracking
			' flag is true only when its element reads "true" in any letter case, so a missing
			' element or other text gives false. The unit is read through the nested UOM,
			' INVUOMDETAIL and UNIT elements.
			ItemsList.Add(New ExtendedItemInfo(xitem.Elements("RECORDNO").Value, xitem.Elements("ITEMID").Value, xitem.Elements("NAME").Value, If(String.IsNullOrEmpty(xitem.Elements("ITEMTYPE").Value), Item.ItemType.UNDEFINED, xitem.Elements("ITEMTYPE").Value.GetEnumValue(Of Item.ItemType)), cost, costMethod, xitem.Elements("UOM").Elements("INVUOMDETAIL").Elements("UNIT").Value, xitem.Elements("EXTENDED_DESCRIPTION").Value) With {
				.Status = If(String.IsNullOrEmpty(xitem.Elements("STATUS").Value), Item.StatusType.Active, xitem.Elements("STATUS").Value.GetEnumValue(Of Item.StatusType)),
				.SerialTracked = Not String.IsNullOrEmpty(xitem.Elements("ENABLE_SERIALNO").Value) AndAlso xitem.Elements("ENABLE_SERIALNO").Value.ToLower = "true",
				.LotTracked = Not String.IsNullOrEmpty(xitem.Elements("ENABLE_LOT_CATEGORY").Value) AndAlso xitem.Elements("ENABLE_LOT_CATEGORY").Value.ToLower = "true",
				.EnableExpiration = Not String.IsNullOrEmpty(xitem.Elements("ENABLE_EXPIRATION").Value) AndAlso xitem.Elements("ENABLE_EXPIRATION").Value.ToLower = "true",
				.BinTracked = Not String.IsNullOrEmpty(xitem.Elements("ENABLE_BINS").Value) AndAlso xitem.Elements("ENABLE_BINS").Value.ToLower = "true",
				.Locations = itemWarehouseInfo
			})
		Next
	End Sub
End Class
