Option Explicit On
Imports System.Linq
Imports System.ServiceModel
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.Misc
Imports System.Data.SqlClient
Imports System.Exception
Imports IxviLor.Client.CommonUtilities
Imports IxviLor.Client.CommonProcAccess
Imports Infragistics.Win.UltraWinEditors
Imports System.Reflection
Imports IxviLor.Client
Imports IxviLor.ClientGlobals
Imports IntacctAPI
Imports Toolkit

Partial Public Class MIIntacctInterface
	Inherits MIAccountingInterface

	''' <summary>
	''' Fills soTable with one row per line that has a positive quantity, taken from pending
	''' transactions that fall due between fromDate and toDate inclusive. A line is kept only when
	''' it maps to a location row and its sales id maps to an item row.
	''' </summary>
	Public Overrides Sub ReadSalesOrderInfo(ByRef soTable As DataTable, _
											   ByRef locsRows() As DataRow, _
											   ByRef itemTable As DataTable, _
										ByVal qScale As Decimal, _
										ByVal dateOffset As Integer, _
										ByVal offsetUnits As String, _
										ByVal fromDate As Date, _
										ByVal toDate As Date,
										ByVal locId As String, _
										ByVal includeClosed As Boolean,
										ByVal fromOrdRef As String,
										ByVal toOrdRef As String,
										ByVal itemFilter As String,
										ByVal considerInvoices As Boolean,
										ByVal readTypes As List(Of ReadSalesOrderType))
		Try
			Using sc As New MISourceComponent.MISourceComponent
				'set up structure to read location information
				If locsRows Is Nothing OrElse locsRows.Length = 0 Then
					Dim struct As New MISourceComponent.MyStructureClass
					struct.TableName = "MIDLOC"
					struct.IsReadOnly = True
					struct.PageSize = 0
					struct.ImplicitList = String.Empty
					sc.ListCollection.Add(struct)
					sc.CreateDataSet()
				End If

				ChangeConnectionStatus(rmLocal.GetString("gettingSalesOrders"), 0)
				Dim custFields() As String = {"customerid", "name"}
				Dim custList = GetCustomers(custFields)
				' Customers are indexed by Id once, so each row's customer name comes from a
				' dictionary lookup and not from a search of the list.
				Dim customers = custList.ToDictionary(Function(c) c.Id)
				' The classes read follow the flags: invoices only when considerInvoices is set,
				' and orders and quotes only when readTypes contains them. For example,
				' considerInvoices False with readTypes holding only quotes reads quotes alone.
				Dim classes As New List(Of SOTransaction.Classes)
				With classes
					If considerInvoices Then
						.Add(SOTransaction.Classes.Invoice)
					End If
					If readTypes.Contains(ReadSalesOrderType.orders) Then
						.Add(SOTransaction.Classes.SalesOrder)
					End If
					If readTypes.Contains(ReadSalesOrderType.quotes) Then
						.Add(SOTransaction.Classes.Quote)
					End If
				End With

				' Only transactions whose State is exactly "Pending" and whose Due date lies
				' within fromDate..toDate inclusive are kept. Both LINQ filters are deferred and
				' run as the For Each enumerates them.
				Dim transactions = GetSOTransactions(classes.ToArray).Where(Function(o) o.State = "Pending").Where(Function(o) o.Due >= fromDate AndAlso o.Due <= toDate)

				For Each tran In transactions
					'selectedItems are the items with quantity greater than 0
					Dim selectedItems = (From i In tran.Items Where i.Quantity > 0)
					Dim found As Boolean = False
					' When locsRows has rows, a transaction contributes lines only if one of its
					' positive lines has a Location equal to a non-null icLoc in locsRows.
					' Otherwise found is set and lines are matched against the location table.
					If locsRows IsNot Nothing AndAlso locsRows.Length > 0 Then
						'filter line items by location or an item on a line can be processed for any location
						For Each locsRow As DataRow In locsRows
							found = selectedItems.Any(Function(i) Not IsDBNull(locsRow("icLoc")) AndAlso i.Location = locsRow("icLoc").ToString)
							If found Then Exit For
						Next
					Else
						found = True
					End If
					If found Then
						For Each lineItem In selectedItems
							Dim locsRow As DataRow
							If locsRows IsNot Nothing AndAlso locsRows.Length > 0 Then
								' Each line maps to the first location row whose icLoc equals its
								' Location. Lines with no match are skipped below, so a
								' transaction found through one line can still drop its other
								' lines.
								locsRow = (From r As DataRow In locsRows Where Not IsDBNull(r("icLoc")) AndAlso r("icLoc").ToString = lineItem.Location).FirstOrDefault
							Else
								locsRow = sc.DS.Tables("MIDLOC").Select("icLoc = '" & (lineItem.Location & "").Replace("'", "''") & "'").FirstOrDefault
							End If
							If locsRow Is Nothing Then
								Continue For
							End If
							' Item rows are matched on their sales column, and only the first
							' match supplies itemId. A line whose sales id has no match adds no
							' row and raises no error.
							Dim itemRows() As DataRow = itemTable.Select("sales = '" & lineItem.ID.Replace("'", "''") & "'")
							If itemRows.Length > 0 Then
								Dim itRow As DataRow = itemRows(0)
								Dim row As DataRow = soTable.NewRow
								row("soId") = tran.ID
								row("soLine") = CType(lineItem.Line, Integer) + 1
								row("itemId") = itRow("itemId")
								row("salesId") = lineItem.ID
								row("salesLocId") = lineItem.Location
								row("ordDate") = tran.Due
								row("extraData") = String.Empty
								row("customer") = customers(tran.CustomerId).Name
								row("locId") = locsRow("locId")
								row("qOrd") = lineItem.Quantity
								soTable.Rows.Add(row)
							End If
						Next
					End If
				Next
			End Using
		Catch irex As IntacctResponseException
			' Errors returned by the service are logged through logErrors. Any other exception
			' becomes a single error row carrying its message.
			logErrors(irex.Errors)
		Catch ex As Exception
			InsertErrRow(errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message)
		Finally
			' The status display is always closed here. When CheckForErrors reports errors, they
			' are cleared and soTable is emptied, so rows read before a failure are not returned
			' with the errors.
			CloseConnectionStatus()
			If MIShowErrors.CheckForErrors(errTable, "errorGettingSalesOrders") Then
				ClearErrors()
				soTable.Clear()
			End If
		End Try
	End Sub

	''' <summary>
	''' Adds to the local MICCD table each currency from GetCurrencies whose code Rows.Find does not
	''' locate by primary key. Currencies already present are never changed.
	''' </summary>
	Public Overrides Sub SynchCurrency()
		Dim curTable As DataTable
		Dim sc As New MISourceComponent.MISourceComponent
		Dim struct As MISourceComponent.MyStructureClass
		Try
			struct = New MISourceComponent.MyStructureClass
			struct.TableName = "MICCD"
			struct.IsReadOnly = False
			struct.PageSize = 0
			struct.ImplicitList = ""
			sc.ListCollection.Add(struct)
			sc.CreateDataSet()
			curTable = sc.DS.Tables("MICCD")
			Dim currencies = GetCurrencies()
			' Currencies are merged only when errTable has no rows. Otherwise the errors are shown
			' under errorGettingCurrencies and then cleared.
			If errTable.Rows.Count = 0 Then
				If currencies IsNot Nothing Then
					For Each cur As Currency In currencies
						Dim curRow As DataRow = curTable.Rows.Find(cur.Code)
						If curRow Is Nothing Then
							curRow = curTable.NewRow
							curRow("curId") = cur.Code
							curRow("decSep") = cur.DecimalSeparator
							curRow("thousSep") = cur.ThousandSeparator
							curRow("curName") = cur.FullName
							curRow("symbol") = cur.Symbol
							curRow("symPos") = cur.Alignment
							curTable.Rows.Add(curRow)
						End If
					Next
					' This warning appears whenever the service returned a list, even if no
					' currency was added.
					MessageBox.Show(rmLocal.GetString("updatingCurrencyWarning"), rmLocal.GetString("captionUpdatingCurrency"))
				End If
				' Update runs only when rows were added. Its errors are merged into errTable for
				' the caller to handle.
				If curTable.GetChanges IsNot Nothing Then
					sc.Update()
					If sc.ErrorTable.Rows.Count > 0 Then
						errTable.Merge(sc.ErrorTable)
					End If
				End If
			Else
				MIShowErrors.CheckForErrors(errTable, rmLocal.GetString("errorGettingCurrencies"))
				ClearErrors()
			End If
		Finally
			' sc is not in a Using block, so it is disposed here. Exceptions are not caught in
			' this method and reach the caller after disposal.
			If sc IsNot Nothing Then sc.Dispose()
		End Try
	End Sub


	''' <summary>
	''' Adds one line to icTrans with unit cost cost / quantity. For lot or serial items it also
	''' adds one detail per dtslprc row with a positive recQty, in seqNo order. For example, cost
	''' -50 with quantity 4 gives a unit cost of 12.5.
	''' </summary>
	Private Sub AddSalesItemToIntacctTransaction(ByVal icTrans As CreateICTransaction, _
												 ByVal salesItem As Item, _
												 ByVal quantity As Decimal, _
												 ByVal cost As Decimal, _
												 ByVal jobId As Object, _
												 ByVal salesLoc As Object, _
												 Optional ByRef dtslprc As DataTable = Nothing)

		' Returning on a zero or negative quantity also keeps the unit cost division from dividing
		' by zero.
		If quantity <= 0 Then
			Return
		End If
		Try
			If cost < 0 Then cost = Math.Abs(cost)
			If salesItem IsNot Nothing Then
				Dim ucost As Decimal = cost / quantity
				Dim invenItem As New ICTransactionItem(salesItem.ID, salesLoc, Convert.ToDouble(quantity), ucost, salesItem.Unit)
				'To support job, add JobID to invenItem
				If Not IsDBNull(jobId) AndAlso jobId IsNot Nothing Then
					invenItem.JobID = jobId
				End If
				icTrans.AddItem(invenItem)
				If dtslprc IsNot Nothing Then
					'lot/serial tracking: loop over the detail rows
					Dim rows() As DataRow
					rows = dtslprc.Select("recQty > 0.0", "seqNo ASC")

					For Each r As DataRow In rows
						' ReadExtendedItemInfo runs once per detail row for the same item. If the
						' item is bin-tracked or HasErrors is set, every row is skipped and the
						' line is left without details.
						Dim thisItem = ReadExtendedItemInfo(salesItem.ID)
						If HasErrors OrElse thisItem Is Nothing OrElse thisItem.BinTracked Then
							Continue For
						End If
						Dim expireDate As DateTime?
						' An expiry date is passed only when the item enables expiration and the
						' row has an expireDt value; otherwise Nothing is passed.
						If thisItem.EnableExpiration AndAlso Not r.IsDBNullOrEmpty("expireDt") Then
							expireDate = DirectCast(r("expireDt"), DateTime)
						Else
							expireDate = Nothing
						End If

						' Lot items get a quantity per lot, using the absolute recQty. Serial
						' items get one detail per serial with no quantity. Items that are neither
						' get no details.
						If thisItem.LotTracked Then
							Dim qty As Double = CDbl(r("recQty"))
							If qty < 0.0 Then qty = Math.Abs(qty)
							invenItem.AddItemDetails(qty, CStr(r("lotId")), expireDate)
						ElseIf thisItem.SerialTracked Then
							invenItem.AddItemDetails(CStr(r("lotId")), expireDate)
						End If

					Next r
				End If
			Else
				InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "errorItemInfoNotFound", salesItem.ID))
			End If
		Catch ex As Exception
			InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "errorTransferToSales", salesItem.ID), 0, ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Checks each procTable row with a nonzero qty before transfer. A rejected row has its qty set
	''' to 0 so later steps skip it, and every problem is added to errTable, which is returned. An
	''' empty procTable returns at once with TransferListEmpty.
	''' </summary>
	Public Overrides Function CheckSalesRefs(ByRef procTable As DataTable) As DataTable
		If procTable.Rows.Count = 0 Then
			InsertErrRow(errTable, 0, "", rmLocal.GetString("TransferListEmpty"))
			Return errTable
		End If
		Try
			Dim salesItemIDs As New List(Of String)
			For Each r As DataRow In procTable.Rows
				' The distinct sales ids of rows with a nonzero qty and a sales location are
				' gathered, so GetSalesItems is called once for all of them.
				If r("qty") <> 0 AndAlso Not r.IsDBNullOrEmpty("salesLoc") AndAlso Not salesItemIDs.Contains(r("sales")) Then
					salesItemIDs.Add(r("sales"))
				End If
			Next
			Dim salesItems As List(Of ExtendedItemInfo)
			If salesItemIDs.Any() Then
				RaiseEvent ConnectionStatusChange(rmLocal.GetString("readingItemWarehouseDetails"), 0)
				salesItems = GetSalesItems(salesItemIDs.ToArray)
			Else
				salesItems = New List(Of ExtendedItemInfo)
			End If
			For Each row As DataRow In procTable.Rows
				If row("qty") <> 0 Then
					Dim sales As String = CType(row("sales"), String)
					Dim itemId As String = CType(row("itemId"), String)
					If IsDBNull(row("salesLoc")) = False Then
						Dim salesLoc As String = CType(row("salesLoc"), String)
						' SingleOrDefault throws if two items share an ID. That exception is
						' turned into an error row by the Catch below.
						Dim salesItem As Item = salesItems.SingleOrDefault(Function(i) i.ID = sales)
						If salesItem Is Nothing Then
							Dim strErr As String = MIUtils.MessageReplace(rmLocal, "ItemNotFound", sales, itemId)
							InsertErrRow(errTable, 2, "", strErr)
							row("qty") = 0
							Continue For
						End If
						' Only Stock and Kit items pass. Any other type gets a level 3 error and
						' qty 0.
						If salesItem.Type <> Item.ItemType.Stock AndAlso salesItem.Type <> Item.ItemType.Kit Then
							InsertErrRow(errTable, 3, "", MIUtils.MessageReplace(rmLocal, "invalidItemType", salesItem.ID))
							row("qty") = 0
							Continue For
						End If

						If GetSalesItemTracking(salesItem.ID) = Tracking.Bin Then
							InsertErrRow(errTable, 3, "", "Sales items that are bin-tracked are not supported.")
							row("qty") = 0
							Continue For
						End If
						' When the option to update item warehouses on transfer is off, a standard
						' cost item needs a usable warehouse cost for salesLoc. Decimal.MinValue
						' (no matching location) and -1 each choose their own error key, and both
						' reject the row.
						If MIConfigManager.GetOptionXML("UpdateItemWarehouseOnSalesTransfer") = False.ToString AndAlso
						   salesItem.CostMethod = Item.CostMethods.StandardCost Then
							Dim errKey As String = Nothing
							Dim wareCost As Decimal = SalesItemWarehouseEffectiveStandardCost(salesItem, salesLoc)
							If wareCost = Decimal.MinValue Then
								errKey = "updateItemWarehouseNotEnabled"
							ElseIf wareCost = -1D Then
								errKey = "noEffectiveStandardCostInItemWarehouseRecord"
							End If
							If errKey IsNot Nothing Then
								Dim errMsg As String = MIUtils.MessageReplace(rmLocal, errKey, sales, salesLoc)
								InsertErrRow(errTable, 2, "", errMsg)
								row("qty") = 0
								Continue For
							End If
						End If

					Else
						' A row with a nonzero qty but no sales location gets a level 1 error but
						' keeps its qty.
						InsertErrRow(errTable, 1, "", rmLocal.GetString("errorNoWarehouseSelected"))
					End If
				End If
			Next row
		Catch ex As Exception
			InsertErrRow(errTable, 0, "", rmLocal.GetString("IntacctErrPrefix") & ex.Message)
		Finally
			' This event is raised on every path through the Try, whether or not the status change
			' was raised earlier.
			RaiseEvent ConnectionClosed()
		End Try
		Return errTable
	End Function

	''' <summary>
	''' Returns the StandardCost of the first location whose ID equals salesLoc, or Decimal.MinValue
	''' when none match. For example, locations A and B with salesLoc "C" give MinValue, which
	''' callers treat as no warehouse row.
	''' </summary>
	Private Shared Function SalesItemWarehouseEffectiveStandardCost(ByVal salesItem As Item, ByVal salesLoc As String) As Decimal
		Dim matchedLocs = salesItem.Locations.Where(Function(loc) loc.ID = salesLoc).Select(Function(loc) loc)
		Dim result As Decimal = Decimal.MinValue
		If matchedLocs.Count > 0 Then
			'We only process the first one
			Dim loc As Item.Location = matchedLocs(0)
			' First entry is effective standard cost
			result = loc.StandardCost
		End If
		Return result
	End Function

	''' <summary>
	''' Transfer an item to sales.
	''' </summary>
	''' <param name="salesItem"></param>
	''' <param name="quantity"></param>
	''' <param name="cost"></param>
	''' <param name="transDate"></param>
	''' <param name="refId"></param>
	''' <param name="transAcctId"></param>
	''' <param name="transAcctName"></param>
	''' <param name="accountingTxnId"></param>
	''' <param name="reverse"></param>
	''' <param name="jobId"></param>
	''' <param name="jobName"></param>
	''' <param name="dtslprc">Data table containing lot/bin/sn information.</param>
	''' <returns></returns>
	''' <remarks>dtslprc is used to support lot tracking</remarks>
	Public Overrides Function TransferItemToSales(ByVal salesItem As String, _
												  ByVal quantity As Decimal, _
												  ByVal cost As Decimal, _
												  ByVal transDate As Date, _
												  ByVal refId As String,
												  ByVal reverse As Boolean, _
												  ByVal transAcctId As String, _
												  ByVal transAcctName As String, _
												  ByRef accountingTxnId As String, _
												  ByVal jobId As Object, _
												  ByVal jobName As Object, _
												  ByVal salesLoc As Object, _
												  Optional ByRef dtslprc As DataTable = Nothing) _
												  As DataTable

		' Nothing is sent when CheckICTransactionDefs fails or quantity is 0. errTable is returned
		' in both cases but gains an error only in the first.
		If CheckICTransactionDefs() Then
			If quantity <> 0 Then
				Try
					If salesLoc Is Nothing OrElse String.IsNullOrEmpty(CType(salesLoc, String)) Then
						InsertErrRow(errTable, 0, "", rmLocal.GetString("errorNoWarehouseSelected"))
						' Fail immediate, since all items in the transaction must be shipped to a location.
						Return errTable
					End If

					If salesItem Is Nothing OrElse String.IsNullOrEmpty(salesItem) Then
						InsertErrRow(errTable, 0, "", "Sales item must be specified")
						Return errTable
					End If

					Dim updateItemWarehouseOnSalesTransfer As Boolean = MIConfigManager.GetOptionXML("UpdateItemWarehouseOnSalesTransfer") = True.ToString

					' The type follows reverse and the sign of quantity. Forward transfers give
					' Assembly for a negative quantity and Disassembly for a positive one.
					' Reversed transfers flip this mapping, unless InSLTRangeTransfer forces
					' Assembly. For example, reverse False with quantity 5 gives Disassembly.
					Dim trType As ICTransactionType
					If Not reverse Then
						If quantity < 0 Then
							trType = ICTransactionType.Assembly
						Else
							trType = ICTransactionType.Disassembly
						End If
					Else
						If InSLTRangeTransfer Then
							trType = ICTransactionType.Assembly
						Else
							If quantity < 0 Then
								trType = ICTransactionType.Disassembly
							Else
								trType = ICTransactionType.Assembly
							End If
						End If
					End If

					' Signs are dropped only after the type is chosen, so direction is carried by
					' the type alone. For example, cost 30 with quantity -3 gives salesUc 10.
					quantity = Math.Abs(quantity)
					cost = Math.Abs(cost)
					Dim salesUc As Decimal = cost / quantity
					Dim transaction As New CreateICTransaction(trType, transDate)
					transaction.ReferenceNumber = refId
					transaction.Currency = CType(MIConfigManager.Options("homeCur"), String)
					'If there is a job id and job name pair, then create the job if not exists.
					If Not IsDBNull(jobId) AndAlso jobId IsNot Nothing AndAlso jobId <> "" Then CreateJobIfNeeded(jobId, jobName)

					If Not HasErrors Then
						' The item is read fresh for this single id. An inactive item stops the
						' transfer with an error before anything is posted.
						Dim intacctItem As Item = GetSalesItems(New String() {salesItem}).SingleOrDefault(Function(i) i.ID = salesItem)
						If intacctItem.Status = Item.StatusType.inactive Then
							InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "itemInactive", salesItem))
							Return errTable
						End If

						' For a standard cost item with no location row for salesLoc, the option
						' decides what happens. When it is on, the warehouse cost is written first
						' using salesUc. When it is off, the thrown exception becomes an
						' errorTransferToSales row.
						If intacctItem.CostMethod = Item.CostMethods.StandardCost AndAlso SalesItemWarehouseEffectiveStandardCost(intacctItem, CType(salesLoc, String)) = Decimal.MinValue Then
							If updateItemWarehouseOnSalesTransfer Then
								UpdateWarehouseCost(intacctItem, salesLoc, salesUc)
							Else
								Throw New Exception(MIUtils.MessageReplace(rmLocal, "updateItemWarehouseNotEnabled", salesItem, CType(salesLoc, String)))
							End If
						End If

						AddSalesItemToIntacctTransaction(transaction, intacctItem, quantity, cost, jobId, salesLoc, dtslprc)

						' The transaction is posted only if adding the line and its details
						' recorded no errors.
						If Not HasErrors Then
							Me.GetIntacctResponse(Of CreateObjectResponse)(transaction)
						End If
					End If
				Catch irex As IntacctResponseException
					logErrors(MIUtils.MessageReplace(rmLocal, "errorTransferToSales", salesItem), irex.Errors)
				Catch ex As Exception
					InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "errorTransferToSales", salesItem), 0, ex.Message)
				End Try
			End If
		Else
			InsertErrRow(errTable, 0, "", rmLocal.GetString("errorMissingIxviLorDefs"))
		End If
		Return errTable
	End Function

	''' <summary>
	''' Only standard cost items are accepted. Any other item throws, and the caller's Catch records
	''' that as an error row.
	''' </summary>
	Private Sub UpdateWarehouseCost(ByVal intacctItem As Item, ByVal salesLoc As Object, ByVal cost As Decimal)
		If intacctItem.CostMethod = Item.CostMethods.StandardCost Then
			Me.GetIntacctResponse(Of CreateObjectResponse)(GetUpdateWarehouseCostFunction(intacctItem, salesLoc, cost))
		Else
			Throw New Exception("Do not update warehouse cost on items that do not use standard cost method")
		End If
	End Sub

	''' <summary>
	''' Builds an UpdateItem for the item's RecordNo listing all its locations. salesLoc gets the
	''' effective cost, any Decimal.MinValue cost becomes 0, and salesLoc is appended if absent. For
	''' example, cost 8 with item Cost 0 sets salesLoc to 8, while an item Cost of 6 sets it to 6.
	''' </summary>
	Private Function GetUpdateWarehouseCostFunction(ByVal intacctItem As Item, ByVal salesLoc As Object, ByVal cost As Decimal) As UpdateItem
		Dim effectiveCost As Decimal = cost
		Dim update As New UpdateItem(intacctItem.RecordNo)
		' We have an effective cost when calculated, since this cost will be immediate when update the cost
		If intacctItem.Cost <> 0 Then
			effectiveCost = intacctItem.Cost
		End If
		Dim locUpdated As Boolean = False
		For Each loc As Item.Location In intacctItem.Locations
			If loc.ID = salesLoc Then
				locUpdated = True
				' The item's own Location objects are changed in place before they are added to
				' the update.
				loc.StandardCost = effectiveCost
			End If
			If loc.StandardCost = Decimal.MinValue Then
				loc.StandardCost = 0
			End If
			update.Locations.Add(loc)
		Next
		If Not locUpdated Then
			update.Locations.Add(New Item.Location() With {.ID = salesLoc, .StandardCost = effectiveCost})
		End If
		Return update
	End Function

End Class
