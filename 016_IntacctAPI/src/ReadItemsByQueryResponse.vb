Imports Toolkit

''' <summary>
''' The response to the get item list function
''' </summary>
Public Class ReadItemsByQueryResponse
	Inherits ReadObjectsByQueryResponseBase

	''' <summary>
	''' ParseResult appends one entry per item element, in reply order.
	''' </summary>
	Private _items As New List(Of ExtendedItemInfo)

	Public ReadOnly Property Items As List(Of ExtendedItemInfo)
		Get
			Return _items
		End Get
	End Property

	''' <summary>
	''' Returns the operation ID
	''' </summary>
	Public Overrides ReadOnly Property Operation As String
		Get
			Return "Read Items"
		End Get
	End Property

	Protected Friend Overrides Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)
		MyBase.ParseResult(xml, controlID)
		Dim data = GetResultElement(xml, controlID)
		' Lowercase item elements are looked for first, and uppercase ITEM is used only when none
		' exist, so a reply holding both yields only the lowercase ones.
		Dim results = data.Descendants("item")
		If results.Count = 0 Then ' for NS items
			results = data.Descendants("ITEM")
		End If

		For Each xitem In results
			' With no COST_METHOD element the item gets Standard and 0; an unhandled method or
			' unparsable cost text also leaves the cost at 0.
			Dim costMethod = Item.CostMethods.Standard, cost As Decimal = 0, child = xitem.Elements("COST_METHOD").ElementAtOrDefault(0)
			If child IsNot Nothing Then
				costMethod = child.Value.GetEnumValue(Of Item.CostMethods)()
				Dim costElement = <cost>0</cost>
				Select Case costMethod
					Case Item.CostMethods.Standard
						costElement = xitem.Elements("STANDARD_COST").ElementAtOrDefault(0)
					Case Item.CostMethods.Average
						costElement = xitem.Elements("AVERAGE_COST").ElementAtOrDefault(0)
				End Select
				If costElement IsNot Nothing Then Decimal.TryParse(costElement.Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, cost)
			End If

			' UNDEFINED is kept only when there is no ITEMTYPE element at all; an empty one is
			' still passed to GetEnumValue.
			Dim itemTypeValue As Item.ItemType = Item.ItemType.UNDEFINED
			If xitem.Elements("ITEMTYPE").ElementAtOrDefault(0) IsNot Nothing Then
				itemTypeValue = xitem.Elements("ITEMTYPE").Value.GetEnumValue(Of Item.ItemType)
			End If
			' The unit is read from a single element whose name is literally
			' UOM.INVUOMDETAIL.UNIT, not from nested elements.
			Dim itemInfo As New ExtendedItemInfo(xitem.Elements("RECORDNO").Value, xitem.Elements("ITEMID").Value, xitem.Elements("NAME").Value, itemTypeValue, cost, costMethod, xitem.Elements("UOM.INVUOMDETAIL.UNIT").Value, xitem.Elements("EXTENDED_DESCRIPTION").Value)

			' Each flag is set only when its element has text, so a missing or empty element
			' leaves the value ExtendedItemInfo starts with; any text other than "true", in any
			' case, sets false.
			Dim serialTracked = xitem.Elements("ENABLE_SERIALNO").Value
			If Not String.IsNullOrEmpty(serialTracked) Then
				itemInfo.SerialTracked = serialTracked.ToLower = "true"
			End If

			Dim lotTracked = xitem.Elements("ENABLE_LOT_CATEGORY").Value
			If Not String.IsNullOrEmpty(lotTracked) Then
				itemInfo.LotTracked = lotTracked.ToLower = "true"
			End If

			Dim enableExpiration = xitem.Elements("ENABLE_EXPIRATION").Value
			If Not String.IsNullOrEmpty(enableExpiration) Then
				' Case-insensitive comparison with "True", giving the same result as the ToLower
				' checks on the other flags.
				itemInfo.EnableExpiration = String.Equals(enableExpiration, Boolean.TrueString, StringComparison.OrdinalIgnoreCase)
			End If

			Dim binTracked = xitem.Elements("ENABLE_BINS").Value
			If Not String.IsNullOrEmpty(binTracked) Then
				itemInfo.BinTracked = binTracked.ToLower = "true"
			End If

			_items.Add(itemInfo)
		Next
	End Sub
End Class
