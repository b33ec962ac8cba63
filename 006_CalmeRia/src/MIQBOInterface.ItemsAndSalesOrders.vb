Imports CalmeRia.MIAccountingConfigOptions
Imports CalmeRia.MIAccountingConstants
Imports CalmeRia.MIAccountingInterface
Imports CalmeRia.MIAccountingOrderImport
Imports CalmeRia.MIAPISLConstants
Imports CalmeRia.MIDataSerialization
Imports IxviLor.ClientGlobals
Imports IxviLor.NetControlLibrary
Imports IxviLor.SharedGlobals
Imports MIUIBase.MIUILibs
Imports System.ComponentModel

Partial Public Class MIQBOInterface
	Inherits MIAccountingInterface

	Public Overrides Sub CleanSOSLTInfo(soId As String)
		' Does nothing unless the "sltSOSw" option is exactly "1".
		If MIConfigManager.GetOptionXML("sltSOSw") <> "1" Then Return
		If IsLoggedOn OrElse LogOn(False, False) Then
			' The id has the form "DocNumber|Id|Type", as returned by AddSalesOrder; part 0 is
			' the document number used for the lookup and in messages.
			Dim soIdParts = soId.Split("|"c)
			Dim soNum As String = soIdParts(0)
			If soNum.Trim.Length = 0 Then Return
			Dim salesTransactionType = CalvoVan.Enums.SalesTransactionTypeEnum.Estimate
			Dim parsedType As CalvoVan.Enums.SalesTransactionTypeEnum
			' Without a third part, or when it does not parse as an enum name, the transaction
			' is treated as an Estimate.
			If (soIdParts.Length > 2) AndAlso [Enum].TryParse(soIdParts(2), parsedType) Then
				salesTransactionType = parsedType
			End If
               Dim errReadSOStatusPhrase As String, errFindSOPhrase As String, errUpdateSOPhrase As String
               Dim errUnableUpdateSOPhrase As String
               ' Only SalesReceipt gets receipt wording; every other type uses the estimate
               ' resource keys.
               If salesTransactionType = CalvoVan.Enums.SalesTransactionTypeEnum.SalesReceipt Then
                   errReadSOStatusPhrase = "readingSalesReceiptStatus"
                   errFindSOPhrase = "errorFindingSalesReceipt"
                   errUpdateSOPhrase = "updatingSalesReceipt"
                   errUnableUpdateSOPhrase = "unableToUpdateSalesReceipt"
               Else
                   errReadSOStatusPhrase = "readingSalesEstimateStatus"
                   errFindSOPhrase = "errorFindingSalesEstimate"
                   errUpdateSOPhrase = "updatingSalesEstimate"
                   errUnableUpdateSOPhrase = "unableToUpdateSalesEstimate"
               End If
               Dim errReadSOStatusStr = MIUtils.MessageReplace(rmLocal, errReadSOStatusPhrase, {soIdParts(0)})
               Dim errFindSOStr = MIUtils.MessageReplace(rmLocal, errFindSOPhrase, {soNum})
               Try
                   Dim salesTransaction = getSalesTransaction(salesTransactionType, errReadSOStatusStr, errFindSOStr, soNum, True)
                   ' The update is sent only when RemoveAll removed at least one description-only
                   ' line with the tracking prefix, so estimates with no tracking lines are never
                   ' rewritten.
                   If (salesTransaction IsNot Nothing AndAlso salesTransaction.Line.RemoveAll(
                       Function(line As CalvoVan.QBOLine) As Boolean
                           Return line.DetailType = CalvoVan.Enums.LineDetailTypeEnum.DescriptionOnly AndAlso _
                           line.Description.StartsWith(rmLocal.GetString("SerialLotTrackInfoPrefix"))
                       End Function
                       ) > 0) Then
                       'remove all lines of description only type... those are the ones added by process above and containing the Serial-Lot tracking info
                       'update
                       updateSalesTransaction(salesTransaction, salesTransactionType, MIUtils.MessageReplace(rmLocal, errUpdateSOPhrase, {soIdParts(0)}),
                                              MIUtils.MessageReplace(rmLocal, errUnableUpdateSOPhrase, {soNum}))
                   End If
               Catch ex As Exception
                   ' Any failure in the lookup or update becomes one error row, and the Finally
                   ' block still shows the collected errors.
                   MIAccountingInterface.InsertErrRow(errTable, 0, "", ex.Message, 0)
               Finally
                   MIShowErrors.CheckForErrors(errTable, "", True)
               End Try
		End If
	End Sub

#Region " SaveAccountToClass "
	Protected Overrides Function CreateClass(className As String) As Boolean
		' When the "QBOClassesFromJobs" option is "0", it reports success without creating
		' anything, so callers go on as if the class existed.
		If MIConfigManager.GetOptionXML("QBOClassesFromJobs") = "0" Then Return True
		If String.IsNullOrWhiteSpace(className) Then Return False
		Return createQBOClass(className)
	End Function

	Private Function createClassFromJob(jobId As Object, jobName As Object) As Boolean
		' A DBNull or blank job id yields False and no class.
		If IsDBNull(jobId) OrElse String.IsNullOrWhiteSpace(CType(jobId, String)) Then Return False
		Dim jobClassName = ClassNameFromJob(jobId, jobName)
		Return CreateClass(jobClassName)
	End Function

	Public Overrides Function ClassNameFromJob(jobId As Object, jobName As Object) As String
           ' A missing job id gives an empty name; a job with no usable name falls back to the id
           ' text.
           If (jobId Is Nothing OrElse IsDBNull(jobId)) Then Return ""
           If IsDBNull(jobName) OrElse String.IsNullOrWhiteSpace(CType(jobName, String)) Then Return CStr(jobId)
           Dim maxNameLength = MIConfigManager.AppSettings.QBOMaximumOtherNameLength
           ' A name containing ":" is treated as a path: the cleaned name is split and each
           ' segment is passed through Truncate separately, so every level stays within the
           ' limit, and the job id is not added.
           If (CType(jobName, String).Contains(":")) Then
               Dim jobNamePath = ""
               Dim jobFullName = MIUtils.CleanPKString(CStr(jobName), True, True, False)
               Dim tokens = jobFullName.Split(":"c)
               For i = 0 To tokens.Length - 1
                   If (jobNamePath.Length > 0) Then jobNamePath &= ":"
                   jobNamePath &= Truncate(tokens(i), maxNameLength)
               Next
               Return jobNamePath
           Else
               ' Otherwise the id and name are joined with a space (id 12, name "Smith" gives "12
               ' Smith") before cleaning, and the whole string is truncated once.
               Return Truncate(MIUtils.CleanPKString(String.Format("{0} {1}", jobId, jobName), True, False, True), maxNameLength)
           End If
       End Function
#End Region

	Public Overrides Function CheckSalesRefs(ByRef procTable As DataTable) As DataTable
		' An empty list, a missing connection or a failed log-on each return errTable at once
		' without touching any row.
		If procTable.Rows.Count = 0 Then
			InsertErrRow(errTable, 0, "", rmLocal.GetString("qboTransferListEmpty"), 0)
			Return errTable
		ElseIf IsQBOConnected(True, False) = False Then
			Return errTable
		Else
			Dim all = IsLoggedOn
			If all = False Then
				all = LogOn(False, False)
			End If
			If all = False Then
				Return errTable
			End If
		End If

		Try
			Dim count As Integer = 0

               'get the distinct items list from the internals
               Dim itemList = (From dr As DataRow In procTable.Rows Select salesName = dr("sales").ToString).ToList
               ' Every row's sales name is sent, repeats included, to fetch the matching
               ' accounting items in one call.
               Dim qboItems = getAllItemRecords(itemList, False, True)
               ' A Nothing result means the fetch itself failed, not that no item matched.
               If (qboItems Is Nothing) Then
                   InsertErrRow(errTable, 0, "", rmLocal.GetString("errorGettingItems"), 0)
                   Return errTable
               End If

               For Each row As DataRow In procTable.Rows
                   Dim pctComp As Double
                   Dim phrase = MIUtils.MessageReplace(rmLocal, "checkingSIExists",
                                                   {row("sales").ToString, row("itemId").ToString})
                   ' The percentage is worked out before count is incremented, so the first row
                   ' reports 0 and the last reports less than 100.
                   pctComp = (CDbl(count) / CDbl(procTable.Rows.Count)) * CDbl(100)
                   count += 1
                   ChangeConnectionStatus(phrase, CInt(pctComp))

                   ' SingleOrDefault throws if two fetched items share a name; the Catch below
                   ' then records it and the remaining rows are not checked.
                   Dim siExists = qboItems.SingleOrDefault( _
                                   Function(itm As CalvoVan.QBOItem) _
                                       itm.Name = row("sales").ToString)

                   ' A sales name with no accounting item is logged at level 3 and its row's qty
                   ' is set to 0, so that row transfers nothing.
                   If (siExists Is Nothing) Then
                       phrase = MIUtils.MessageReplace(rmLocal, "qboItemNotFoundForSBMItem",
                                                       {row("sales").ToString, row("itemId").ToString})
                       InsertErrRow(errTable, 3,
                                    "", phrase, 0)
                       row("qty") = 0
                   End If
               Next
           Catch ex As Exception
                   InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") & ex.Message, 0)
           End Try
           CloseConnectionStatus()

           Return errTable

       End Function

	Friend Overrides Function GetSalesItem(itemName As String) As Object
           'QBO has the concept of items and sub items.  These are all created as "items".  So for QBO getting
           'the sales item by name is enough to know that it is an item or a sub item
           Return getQBOSalesItem(itemName, False, True)
       End Function

       ''' <summary>
       ''' Only levels 1, 2 and 4 are handled; any other level, an empty table or a failed
       ''' connection or log-on returns before any row changes.
       ''' </summary>
       Public Overrides Function UpdateQuantitiesForTransfer(ByRef procTable As DataTable, level As Integer, reverse As Boolean, salesLoc As Object) As DataTable
           If procTable.Rows.Count = 0 Then
               InsertErrRow(errTable, 0, "", rmLocal.GetString("qboTransferListEmpty"), 0)
               Return errTable
           ElseIf level <> 1 And level <> 4 And level <> 2 Then
               InsertErrRow(errTable, 0, "", rmLocal.GetString("qboUnsupportedLevel"), 0)
               Return errTable
           ElseIf IsQBOConnected(True, False) = False Then
               Return errTable
           Else
               Dim all = IsLoggedOn
               If all = False Then
                   all = LogOn(False, False)
               End If
               If all = False Then
                   Return errTable
               End If
           End If

           ' Builds a list of distinct sales names and zeroes every row's qty first, so rows for
           ' skipped, missing or non-stock items end with qty 0.
           Dim itemList As New List(Of String)
           For Each row As DataRow In procTable.Rows
               If Not itemList.Contains(CStr(row("sales"))) Then
                   itemList.Add(CStr(row("sales")))
               End If
               'reset qty
               row("qty") = 0
           Next

           Try
               ' The second argument differs from CheckSalesRefs because current quantities are
               ' needed here.
               Dim qboItems = getAllItemRecords(itemList, True, False) 'for updating quantities of each item we need up to date values
			'strategy here is:
			' 1. Read all values that we need from all the items to be updated in Accounting  and save those with the accounting integration process
			' 2. Make sure the accounting item exists. If not, show error and go to the next item if there is one
			' 3. Go thru the data table all rows that refer to this item
			'        a. add this row's qty to the amount for this item (if reverse add negative number and reverse the qty if row is not inventory)
			'        b. set the amount to be updated for the item to that row's quantity
			' 3. Using the interface functions for the back end application update the corresponding quantities for the database

			'From here read each item in Accounting and save it
			If qboItems Is Nothing Then
				InsertErrRow(errTable, 0, "", rmLocal.GetString("errorGettingItems"), 0)
				Return errTable
               ElseIf Not qboItems.Any Then
                   InsertErrRow(errTable, 0, "", rmLocal.GetString("qboItemsNotFound"), 0)
                   Return errTable
               End If
               Dim count As Integer = 0
               For Each row As String In itemList
                   'make sure it exists in QBO
                   count += 1
                   ' Here count is incremented first, so the last item reports 100 percent.
                   Dim pctComp = (CDbl(count) / CDbl(itemList.Count)) * CDbl(100)
                   ChangeConnectionStatus(MIUtils.MessageReplace(rmLocal, "checkingNeededQuantities", {row}),
                                                           CInt(pctComp))
                   'get from the list all item records corresponding to this item
                   Dim qboItm = qboItems.SingleOrDefault( _
                                   Function(itm As CalvoVan.QBOItem) _
                                       itm.Name = row)
                   Dim qtyStk As Double = 0
                   If (qboItm IsNot Nothing) Then
                       ' Only inventory and assembly items get a quantity; others stay at 0 and
                       ' their rows are zeroed below.
                       If qboItm.Type = CalvoVan.Enums.ItemTypeEnum.Inventory OrElse qboItm.Type = CalvoVan.Enums.ItemTypeEnum.Assembly Then
                           'so get the quantities of interest
                           Dim dblROPBuild As Double
                           ' The threshold for level 4 is the build point for assemblies and the
                           ' reorder point for inventory items.
                           If qboItm.Type = CalvoVan.Enums.ItemTypeEnum.Assembly Then
                               'for assemblies we will put the build point
                               dblROPBuild = CDbl(qboItm.BuildPoint)
                           Else
                               dblROPBuild = CDbl(qboItm.ReorderPoint)
                           End If
                           Dim dblVal1 As Double = CDbl(qboItm.QtyOnHand)
                           Dim dblVal2 As Double = CDbl(qboItm.QtyOnSalesEstimate)
                           Select Case level
                               ' Level 1 works from on-hand stock alone: going forward it covers
                               ' a negative balance (on hand -3 gives 3, on hand 5 gives 0); in
                               ' reverse it takes back positive stock (on hand 7 gives -7, on
                               ' hand -3 gives 0).
                               Case 1
                                   qtyStk = dblVal1
                                   If reverse Then
                                       If qtyStk < 0 Then qtyStk = 0
                                       qtyStk = -qtyStk
                                   Else
                                       If qtyStk < 0 Then
                                           qtyStk = -qtyStk
                                       Else
                                           qtyStk = 0
                                       End If
                                   End If
                               Case 2
                                   ' An item with nothing on sales estimates is skipped entirely,
                                   ' so its rows keep qty 0 and the leftover step after the row
                                   ' loop is not reached.
                                   If dblVal2 = 0 Then Continue For
                                   ' Level 2 compares on hand with quantity on estimates:
                                   ' forward, on hand 2 and estimates 5 gives 3; in reverse, on
                                   ' hand 10 and estimates 4 gives -6; otherwise it stays 0.
                                   If reverse Then
                                       If dblVal1 > dblVal2 Then
                                           qtyStk = dblVal1 - dblVal2
                                           qtyStk = -qtyStk
                                       End If
                                   Else
                                       If dblVal1 < dblVal2 Then
                                           qtyStk = dblVal2 - dblVal1
                                       End If
                                   End If
                               ' Level 4 fills up to the threshold: forward, on hand 3 and
                               ' threshold 10 gives 7; in reverse, on hand 12 and threshold 10
                               ' gives -2.
                               Case 4
                                   'grab new quantity if less than ROP
                                   If reverse Then
                                       If dblVal1 > dblROPBuild Then
                                           qtyStk = dblVal1 - dblROPBuild
                                           qtyStk = -qtyStk
                                       End If
                                   Else
                                       If dblVal1 < dblROPBuild Then
                                           qtyStk = dblROPBuild - dblVal1
                                       End If
                                   End If
                           End Select
                       End If
                       'now update the values in the datatable
                   End If

				' Single quotes are doubled so a name such as O'Neil stays a valid
				' DataTable.Select string literal.
				Dim rows = procTable.Select("sales = '" & row.Replace("'", "''") & "'")
				' Declared outside the loop so it still holds the last row visited when the
				' loop ends, for the leftover step below.
				Dim processRow As DataRow = Nothing
				For Each processRow In rows
					' When the item is missing, every row for that name gets its own error and
					' qty 0; qtyStk is 0 here, so the leftover step adds nothing.
					If (qboItm Is Nothing) Then
						Dim phrase = MIUtils.MessageReplace(rmLocal, "qboItemNotFoundForSBMItem",
														{row, processRow("itemId").ToString})
						InsertErrRow(errTable, 3,
									 "", phrase, 0)
						processRow("qty") = 0
					ElseIf qboItm.Type <> CalvoVan.Enums.ItemTypeEnum.Inventory AndAlso qboItm.Type <> CalvoVan.Enums.ItemTypeEnum.Assembly Then
						processRow("qty") = 0
                       Else
                           ' A negative amount is put whole on the first matching row, and the
                           ' loop stops there.
                           If qtyStk < 0 Then
                               'special case when reversing levels 1 and 2
                               processRow("qty") = qtyStk
                               qtyStk = 0
                               Exit For
                           ElseIf processRow("qStk") >= qtyStk Then
                               processRow("qty") = qtyStk
                               qtyStk = 0
                               Exit For
                           ElseIf processRow("qStk") > 0 Then
                               processRow("qty") = processRow("qStk")
                               qtyStk = qtyStk - processRow("qStk")
                           End If
                       End If
                   Next

                   'add any remaining stock that needs to be included in the last row
                   If processRow IsNot Nothing Then
                       ' Whatever was not placed goes onto the last row visited, so in the
                       ' example above the second row ends at 6; after an early exit qtyStk is 0
                       ' and nothing changes.
                       processRow("qty") += qtyStk
                   End If
               Next
           Catch ex As Exception
               ' An exception stops the remaining items; rows already handled keep their new qty
               ' and the rest stay at 0.
               InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") & ex.Message, 0)
           End Try
           CloseConnectionStatus()

           Return errTable
       End Function

       Protected Overrides Function CreateVendor(vendorName As String) As Boolean
           ' An existing vendor counts as success without any request.
           If Not CheckVendorExists(vendorName) Then
               Dim qboVendor As New CalvoVan.QBOVendor With {.DisplayName = vendorName}
               ' With multicurrency on, the new vendor takes the configured home currency so it
               ' can be used in that currency.
               If UsingMulticurrency() Then
                   qboVendor.CurrencyRef = New CalvoVan.QBOReferenceType With {.Value = CStr(MIConfigManager.Options.Item("homeCur"))}
               End If

               Return createQBOVendor(qboVendor)
           End If

           Return True
       End Function

       Public Overrides Function AddInventoryItem(itemName As String, descr As String, cost As Decimal, unitOfMeasure As String, templateItem As String, modifyExisting As Boolean, Optional ByVal extendedDescription As String = "") As String
           Dim newItemFullName As String = Nothing

           Try
               ' Looks the item up by its full name; the result decides between update, warning
               ' and create.
               Dim item = CType(GetSalesItem(itemName), CalvoVan.QBOItem)
               If modifyExisting AndAlso item IsNot Nothing Then
                   'modify the existing item
                   If RefreshService(_service, _callback) Then
                       item.Description = descr
                       ' Cost is rounded to five decimals and made positive, so -12.345678
                       ' becomes 12.34568.
                       item.PurchaseCost = Math.Abs(Math.Round(cost, 5))
                       _itemUpdateInProgress = True
                       ChangeConnectionStatus(rmLocal.GetString("updatingItem"), 0)
                       _service.UpdateItem(item)
                       ' Blocks until the predicate finds the in-progress flag cleared, then
                       ' clears it again whatever happened.
                       waitForServiceResults(Function()
                                                 Return Not _itemUpdateInProgress
                                             End Function, True)
                       _itemUpdateInProgress = False
                   End If

                   'return the fullname
                   newItemFullName = item.FullyQualifiedName
               ElseIf Not modifyExisting AndAlso item IsNot Nothing Then
                   ' Without modifyExisting an existing item is kept as it is, logged at level 3,
                   ' and its name is still returned so the caller can go on using it.
                   InsertErrRow(errTable, 3,
                                    "", MIUtils.MessageReplace(rmLocal, "qboItemAlreadyExists", {item.Name}), 0)
                   newItemFullName = item.FullyQualifiedName
               ElseIf item Is Nothing Then
                   ' A new item needs a template; its income, expense and asset accounts, type
                   ' and, for sub items, parent are copied.
                   Dim qboTemplateItem = CType(GetSalesItem(templateItem), CalvoVan.QBOItem)
                   If qboTemplateItem IsNot Nothing Then
                       'new item create it
                       _newlyCreatedItem = Nothing
                       If RefreshService(_service, _callback) Then
                           _itemCreationInProgress = True
                           ChangeConnectionStatus(rmLocal.GetString("creatingItem"), 0)
                           Dim newItem As New CalvoVan.QBOItem With {.Name = itemName, .Description = descr,
                               .PurchaseCost = Math.Abs(Math.Round(cost, 5)),
                               .IncomeAccountRef = qboTemplateItem.IncomeAccountRef,
                               .ExpenseAccountRef = qboTemplateItem.ExpenseAccountRef,
                               .AssetAccountRef = qboTemplateItem.AssetAccountRef,
                               .Type = qboTemplateItem.Type
                           }

                           If qboTemplateItem.SubItem Then
                               newItem.ParentRef = qboTemplateItem.ParentRef
                           End If
                           ' Assemblies copy the template build point; inventory items copy the
                           ' reorder point and turn on quantity tracking starting now, as the
                           ' accounting side needs that to track stock.
                           Select Case qboTemplateItem.Type
                               Case CalvoVan.Enums.ItemTypeEnum.Assembly
                                   newItem.BuildPoint = qboTemplateItem.BuildPoint
                               Case CalvoVan.Enums.ItemTypeEnum.Inventory
                                   newItem.ReorderPoint = qboTemplateItem.ReorderPoint
                                   newItem.TrackQtyOnHand = True
                                   newItem.InvStartDate = Now
                           End Select

                           _service.CreateItem(newItem)
                           waitForServiceResults(Function()
                                                     Return Not _itemCreationInProgress
                                                 End Function, True)
                           _itemCreationInProgress = False
                       End If

                       ' The result is taken from _newlyCreatedItem after the wait; it stays
                       ' Nothing when the refresh failed or no item came back, and that is logged
                       ' as a failed creation.
                       If (_newlyCreatedItem IsNot Nothing) Then
                           newItemFullName = _newlyCreatedItem.FullyQualifiedName
                       Else
                           InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") & MIUtils.MessageReplace(rmLocal, "unableToCreateItem", {itemName}), 0)
                       End If
                   Else
                       InsertErrRow(errTable, 0, "", rmLocal.GetString("templateItemNotFound"), 0)
                   End If
               Else
                   InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "qboItemAlreadyExists", {item.Name}), 0)
               End If

           Catch ex As Exception
               InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") & ex.Message, 0)
           Finally
               ' The status display is closed on every path, including the early error branches.
               CloseConnectionStatus()
           End Try

           ' Nothing means no item could be found, updated or created, and the reason is in
           ' errTable.
           Return newItemFullName
       End Function

	Public Overrides Function CanCreateSalesOrders() As Boolean
		Return True
	End Function

	''' <summary>
	''' With no ":" the whole ref is returned; otherwise the last segment is returned, so
	''' "A:B:C" gives "C".
	''' </summary>
	Public Overrides Function DisplayableSalesItemRef(salesItemRef As String) As Object
		'parse it out. use the last part separated by : if any
		Dim refParts = salesItemRef.Split(":"c)
		If (refParts.Length = 1) Then
			Return refParts(0)
		Else
			Return refParts(refParts.Length - 1)
		End If
       End Function

       Public Overrides Sub DisplaySalesOrder(id As String, Optional ByVal lineNum As Integer = 0)
           ' A full "DocNumber|Id|Type" reference uses its Id and Type parts; a bare value is
           ' taken as the Id of an Estimate.
           Dim soIdParts = id.Split("|"c)
           Dim transactionType As String = CalvoVan.Enums.SalesTransactionTypeEnum.Estimate.ToString
           If (soIdParts.Length > 1) Then
               id = soIdParts(1)
               If (soIdParts.Length > 2) Then transactionType = soIdParts(2)
           Else
               id = soIdParts(0)
           End If

           ' The URL is the base URL, the lowercased type name, the configured extension and the
           ' id; "1001|45|Estimate" gives base + "estimate" + extension + "45".
           MIUtils.OpenUrl(String.Format("{0}{1}{2}{3}", MIConfigManager.AppSettings.QBOUIBaseUrl,
                   transactionType.ToLower, MIConfigManager.AppSettings.QBOSalesTransactionUrlExtension, id))
       End Sub

	Public Overrides Function DisplayableSalesOrderRef(soId As String, soLineNum As Integer, includeLineNum As Boolean) As String
           ' Only the document number part is shown; with no "|" the whole string comes back.
           Dim soIdParts = soId.Split("|"c)
           Return soIdParts(0)
       End Function

       Public Overrides Function AddSalesOrder(customer As String, orderNum As String, shipDate As Date, comment As String, salesItem As String,
												   qty As Decimal, itemPrice As Decimal, ByRef newSOConfig As MIAccountingNewSOConfig) As String
           ' If log-on fails, nothing is created and Nothing is returned.
           If IsLoggedOn OrElse LogOn(False, False) Then
               'make sure to create the customer if necessary
               'get the information we need first
               Try
                   ' getCustomer and GetSalesItem returning Nothing end the call without adding
                   ' another error row here.
                   Dim qboCustomer = getCustomer(customer)
                   If qboCustomer Is Nothing Then
                       'already taken care of. just return nothing
                       Return Nothing
                   End If
                   'get the item
                   Dim qboItem = CType(GetSalesItem(salesItem), CalvoVan.QBOItem)
                   If qboItem Is Nothing Then
                       'already taken care of. just return nothing
                       Return Nothing
                   End If
                   'new sales transaction
                   Dim qboSalesTransaction As New CalvoVan.QBOSalesTransaction With {
                       .CustomerRef = New CalvoVan.QBOReferenceType With {.name = qboCustomer.FullName, .Value = qboCustomer.Id},
                       .TxnDate = Date.Today,
                       .ShipDate = shipDate,
                       .Type = CalvoVan.Enums.SalesTransactionTypeEnum.Estimate
                   }
                   If orderNum IsNot Nothing Then
                       qboSalesTransaction.DocNumber = orderNum
                   End If
                   If comment IsNot Nothing Then
                       qboSalesTransaction.PrivateNote = comment
                   End If

                   ' The price is rounded before the amount is computed so the line amount agrees
                   ' with the unit price: 2.123456 becomes 2.12346, and a qty of 3 gives 6.37038.
                   itemPrice = Math.Round(itemPrice, 5)
                   'get the tax code
                   Dim qboLine As New CalvoVan.QBOLine With {
                       .Amount = itemPrice * qty,
                       .DetailType = CalvoVan.Enums.LineDetailTypeEnum.SalesItemLineDetail,
                       .SalesItemLineDetail = New CalvoVan.QBOSalesItemLineDetail With {
                           .ItemRef = New CalvoVan.QBOReferenceType With {.name = qboItem.Name, .Value = qboItem.Id},
                           .Qty = qty,
                           .UnitPrice = itemPrice, .ItemElementName = CalvoVan.Enums.ItemChoiceType.UnitPrice
                       }
                   }
                   ' Tax codes are set on lines only outside the US or when no country is set;
                   ' the order tried is item code, then customer default, then the stored default
                   ' value.
                   If Not CompanyCountryIsUSOrBlank() Then
                       If qboItem.SalesTaxCodeRef?.Value IsNot Nothing Then
                           qboLine.SalesItemLineDetail.TaxCodeRef = New CalvoVan.QBOReferenceType With {
                               .Value = qboItem.SalesTaxCodeRef.Value}
                       ElseIf qboCustomer.DefaultTaxCodeRef?.Value IsNot Nothing Then
                           qboLine.SalesItemLineDetail.TaxCodeRef = New CalvoVan.QBOReferenceType With {
                               .Value = qboCustomer.DefaultTaxCodeRef.Value}
                       ElseIf Not String.IsNullOrEmpty(_defaultTaxCodeValue) Then
                           qboLine.SalesItemLineDetail.TaxCodeRef = New CalvoVan.QBOReferenceType With {
                               .Value = _defaultTaxCodeValue}
                       Else
                           'make sure to initialize the taxcodes if they were not before
                           getTaxCodes()
                           ' With no code found but codes defined for the company, the estimate
                           ' is refused; with no codes at all the line is sent without one.
                           If _taxCodesList IsNot Nothing AndAlso _taxCodesList.Any Then
                               'there are tax codes and we could not determine one. This is an error
                               InsertErrRow(errTable, 0, "", rmLocal.GetString("qboMissingDefaultTaxCode"), 0)
                               Return Nothing
                           End If
                           'there are no tax codes so simply don't set it
                       End If
                   End If

                   qboSalesTransaction.Line = New List(Of CalvoVan.QBOLine) From {qboLine}
                   'save it
                   _newlyCreatedSalesTransaction = Nothing
                   ' A failed refresh skips the request, leaving _newlyCreatedSalesTransaction as
                   ' Nothing, which is reported below as a failed creation.
                   If RefreshService(_service, _callback) Then
                       _salesTransactionCreationInProgress = True
                       ChangeConnectionStatus(rmLocal.GetString("creatingSalesEstimate"), 0)
                       _service.CreateSalesTransaction(qboSalesTransaction, CalvoVan.Enums.SalesTransactionTypeEnum.Estimate)
                       waitForServiceResults(Function()
                                                 Return Not _salesTransactionCreationInProgress
                                             End Function, True)
                       _salesTransactionCreationInProgress = False
                   End If

                   If (_newlyCreatedSalesTransaction Is Nothing) Then
                       InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") & MIUtils.MessageReplace(rmLocal, "unableToCreateSalesEstimate", {salesItem}), 0)
                       Return Nothing
                   Else
                       ' Opens the new estimate by its bare Id, then returns "DocNumber|Id|Type",
                       ' the form that CleanSOSLTInfo, DisplaySalesOrder and
                       ' DisplayableSalesOrderRef split on "|".
                       DisplaySalesOrder(_newlyCreatedSalesTransaction.Id)
                       Return $"{_newlyCreatedSalesTransaction.DocNumber}|{_newlyCreatedSalesTransaction.Id}|{_newlyCreatedSalesTransaction.Type.ToString}"
                   End If
               Catch ex As Exception
                   ' Any exception is recorded and gives Nothing, the same result as the other
                   ' failure paths.
                   InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") & ex.Message, 0)
                   Return Nothing
               Finally
                   CloseConnectionStatus()
               End Try
           End If

           Return Nothing
       End Function
   End Class
