Imports IxviLor.Client.MISourceComponent
Imports System.Text
Imports Infragistics.Win

Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

#Region "Read Data Functions"
    ''' <summary>
    ''' Returns one row per stock location for salesItem, or one summary row when sites are not
    ''' in use, filled into the table shape that the base ReadSalesInv returns. If the session
    ''' is not open it logs on for this call only and logs off at the end; if logon fails, the
    ''' empty base table is returned.
    ''' </summary>
    Public Overrides Function ReadSalesInv(ByVal itemId As String, ByVal salesItem As String) As DataTable
        Dim returnTable As DataTable = MyBase.ReadSalesInv(itemId, salesItem)
        Dim closeInterface As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Return returnTable
            End If
            closeInterface = True
        End If
        ' The item comes back as Object and its members are reached late-bound, so SalesDesc
        ' is read without knowing the concrete item type.
        Dim inv As Object = GetSalesItem(salesItem)
        If Not inv Is Nothing Then
            UsingMultilocationInventory(False)
            ' Multi-site path: a row is added for each location in GetSalesLocs for which
            ' GetSalesItemSite returns a site record; locations without one produce no row.
            If isUsingMultilocationInventory Then
                For Each loc As ValueListItem In GetSalesLocs()
                    Dim q As Decimal = 0
                    Dim qOs As Decimal = 0
                    Dim selLoc As String = loc.DataValue
                    Dim itemSite As Interop.QBFC12.IItemSitesRet = GetSalesItemSite(salesItem, selLoc)
                    If Not itemSite Is Nothing Then
                        ' Quantities stay 0 unless the site record refers to an inventory or
                        ' inventory-assembly item, so a site for any other item kind still
                        ' gets a row with qStk and qOnSalesOrder of 0.
                        If Not itemSite.ORItemAssemblyORInventory Is Nothing Then
                            If Not itemSite.ORItemAssemblyORInventory.ItemInventoryRef Is Nothing OrElse Not itemSite.ORItemAssemblyORInventory.ItemInventoryAssemblyRef Is Nothing Then
                                If Not itemSite.QuantityOnHand Is Nothing Then
                                    q = itemSite.QuantityOnHand.GetValue
                                End If
                                If Not itemSite.QuantityOnSalesOrders Is Nothing Then
                                    qOs = itemSite.QuantityOnSalesOrders.GetValue
                                End If
                            End If
                        End If
                        Dim row As DataRow = returnTable.NewRow()
                        row("salesItem") = salesItem
                        If inv.SalesDesc IsNot Nothing AndAlso Not inv.SalesDesc.IsEmpty Then row("salesItemDesc") = inv.SalesDesc.GetValue
                        ' The site name serves as both id and display name, because sales
                        ' order lines are later matched to locations by this same full name.
                        row("salesLocId") = selLoc
                        row("salesLocName") = selLoc
                        row("qStk") = q
                        row("qOnSalesOrder") = qOs
                        returnTable.Rows.Add(row)
                    End If
                Next

            Else
                ' Single-location path: always exactly one row, with an empty location id and
                ' the interface's display name from resources as the location name.
                Dim row As DataRow = returnTable.NewRow()

                row("salesItem") = salesItem
                row("salesLocId") = ""
                row("salesLocName") = rmLocal.GetString("interfaceDisplayName")

                ' Stock figures are copied only for inventory and inventory-assembly items
                ' that report a quantity on hand; for any other item type the row is still
                ' added with qStk and qOnSalesOrder left unset.
                If TypeOf inv Is Interop.QBFC12.IItemInventoryRet AndAlso CType(inv, Interop.QBFC12.IItemInventoryRet).QuantityOnHand Is Nothing = False Then
                    If inv.SalesDesc IsNot Nothing AndAlso Not inv.SalesDesc.IsEmpty Then row("salesItemDesc") = CType(inv, Interop.QBFC12.IItemInventoryRet).SalesDesc.GetValue
                    row("qStk") = CType(inv, Interop.QBFC12.IItemInventoryRet).QuantityOnHand.GetValue
                    If Not CType(inv, Interop.QBFC12.IItemInventoryRet).QuantityOnSalesOrder Is Nothing Then
                        row("qOnSalesOrder") = CType(inv, Interop.QBFC12.IItemInventoryRet).QuantityOnSalesOrder.GetValue
                    End If
                ElseIf TypeOf inv Is Interop.QBFC12.IItemInventoryAssemblyRet AndAlso CType(inv, Interop.QBFC12.IItemInventoryAssemblyRet).QuantityOnHand Is Nothing = False Then
                    If inv.SalesDesc IsNot Nothing AndAlso Not inv.SalesDesc.IsEmpty Then row("salesItemDesc") = CType(inv, Interop.QBFC12.IItemInventoryAssemblyRet).SalesDesc.GetValue
                    row("qStk") = CType(inv, Interop.QBFC12.IItemInventoryAssemblyRet).QuantityOnHand.GetValue
                    If Not CType(inv, Interop.QBFC12.IItemInventoryAssemblyRet).QuantityOnSalesOrder Is Nothing Then
                        row("qOnSalesOrder") = CType(inv, Interop.QBFC12.IItemInventoryAssemblyRet).QuantityOnSalesOrder.GetValue
                    End If
                End If

                returnTable.Rows.Add(row)
            End If
        Else
            ' Item not found: when salesItem holds a "|" the part after the first bar is
            ' shown, e.g. "A|Widget" gives "Widget"; otherwise the whole string is shown. It
            ' appears together with itemId in a level-3 error row.
            Dim params(1) As String
            Dim tmp() As String = salesItem.Split("|"c)
            If tmp.Length > 1 Then
                params(0) = tmp(1)
            Else
                params(0) = tmp(0)
            End If
            params(1) = itemId
            Dim s As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "qbItemNotFound", params)
            InsertErrRow(errTable, 3, "", s, 0, "", "", False)
        End If
        ' Logs off only when this call opened the session, so a caller's existing session
        ' stays open.
        If closeInterface Then LogOff(False)
        ' Shows any rows collected in errTable, including the item-not-found row above.
        IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "")
        Return returnTable
    End Function

    ''' <summary>
    ''' Appends one soTable row per sales order and distinct item (and site, when sites are in
    ''' use), holding the open or total quantity scaled by qScale. Quotes and receipts are then
    ''' read into the same table when readTypes asks for them. Orders are fetched in pages of
    ''' maxToReturn (100) until the accounting package reports no more.
    ''' </summary>
    Public Overrides Sub ReadSalesOrderInfo(ByRef soTable As DataTable, ByRef locsRows() As DataRow, _
                                           ByRef itemTable As DataTable, ByVal qScale As Decimal, ByVal dateOffset As Integer, ByVal offsetUnits As String, ByVal fromDate As Date, _
                                           ByVal toDate As Date, ByVal locId As String, ByVal includeClosed As Boolean, ByVal fromOrdRef As String, _
                                           ByVal toOrdRef As String, ByVal itemFilter As String, ByVal considerInvoices As Boolean, _
                                           ByVal readTypes As List(Of ReadSalesOrderType))
        ' See if we are logged on already
        Dim maxToReturn As Integer = 100
        ' Set only when this call opened the session, so LogOff at the end leaves a caller's
        ' session alone.
        Dim closeInterface As Boolean = False

        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Return
            End If
            closeInterface = True
        End If

        ' Refreshes isUsingMultilocationInventory before any line is examined, since site
        ' matching and the noSite count depend on it.
        UsingMultilocationInventory(False)

        ' see if we are using warehouse locations
        Dim noSite As Integer = 0
        Dim callerLocId As String = locId
        ' The whole order read, including the item lookup source and the status window,
        ' happens only when orders are requested; quotes and receipts below do not depend on
        ' it.
        If readTypes.Contains(ReadSalesOrderType.orders) Then
            ' Read-only lookup on the MIITEM table with page size 1, used to map each order
            ' line's item full name to a manufacturing item id.
            Using mis As New MISourceComponent
                Dim myStruct As New MyStructureClass
                myStruct.TableName = "MIITEM"
                myStruct.IsReadOnly = True
                myStruct.PageSize = 1
                myStruct.ImplicitList = ""
                mis.ListCollection.Add(myStruct)
                mis.CreateDataSet(False, False)

                ' read inventory stock orders
                Using connStatus As New MIConnectStatus(InterfaceDisplayName())
                    connStatus.Show()
                    Dim isRecursing As Boolean
                    Dim iteratorID As String = Nothing
                    Dim startRef As String = ""
                    Dim prevRef As String = Nothing

                    Do
                        ' Clears the previous page's request so msgSetRq carries only the
                        ' query built below.
                        ClearRequests()
                        Dim soRq As Interop.QBFC12.ISalesOrderQuery
                        Dim readRetList As Interop.QBFC12.ISalesOrderRetList

                        soRq = msgSetRq.AppendSalesOrderQueryRq
                        ' The date range goes into the request only when both bounds are set;
                        ' with either bound open, no date filter is sent.
                        If fromDate > Date.MinValue AndAlso _
                            toDate < Date.MaxValue Then
                            soRq.ORTxnNoAccountQuery.TxnFilterNoAccount.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(fromDate)
                            soRq.ORTxnNoAccountQuery.TxnFilterNoAccount.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(toDate)
                        End If
                        ' A reference number range is sent for each bound that is not Nothing.
                        If Not fromOrdRef Is Nothing Then soRq.ORTxnNoAccountQuery.TxnFilterNoAccount.ORRefNumberFilter.RefNumberRangeFilter.FromRefNumber.SetValue(fromOrdRef)
                        If Not toOrdRef Is Nothing Then soRq.ORTxnNoAccountQuery.TxnFilterNoAccount.ORRefNumberFilter.RefNumberRangeFilter.ToRefNumber.SetValue(toOrdRef)
                        ' Iterator paging: the first request starts an iterator, and later
                        ' ones continue it using the ID saved from the first response.
                        If supportsSDK50 Then
                            If isRecursing AndAlso Not iteratorID Is Nothing Then
                                soRq.iterator.SetValue(Interop.QBFC12.ENiterator.itContinue)
                                soRq.iteratorID.SetValue(iteratorID)
                            Else
                                soRq.iterator.SetValue(Interop.QBFC12.ENiterator.itStart)
                            End If
                        Else
                            ' Reference paging: later requests replace the lower reference
                            ' bound with the last order number read, overriding any
                            ' fromOrdRef.
                            If isRecursing Then
                                soRq.ORTxnNoAccountQuery.TxnFilterNoAccount.ORRefNumberFilter.RefNumberRangeFilter.FromRefNumber.SetValue(startRef)
                                prevRef = startRef
                            End If
                        End If
                        soRq.ORTxnNoAccountQuery.TxnFilterNoAccount.MaxReturned.SetValue(maxToReturn)
                        ' Line items are required because quantities, invoiced amounts and
                        ' sites are read from the lines.
                        soRq.IncludeLineItems.SetValue(True)

                        Dim resp As Interop.QBFC12.IResponse
                        resp = RequestResponse(True)
                        ' On any reported error the order read stops at once, and the status
                        ' window is disposed by its Using block. The errors just shown are
                        ' cleared so the quote and receipt reads below are not stopped by them.
                        If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "") Then
                            ClearErrors()
                            Exit Do
                        End If

                        readRetList = resp.Detail

                        If supportsSDK50 Then
                            If Not isRecursing Then
                                ' The iterator ID is taken only from the first response and
                                ' reused for every continuation.
                                iteratorID = resp.iteratorID
                            End If
                            If resp.iteratorRemainingCount > 0 Then
                                ' Set the request-response loop to iterate again
                                isRecursing = True
                            Else
                                ' Does not loop again!
                                isRecursing = False
                            End If
                        Else
                            ' Reference paging has no remaining count, so a full page of
                            ' exactly 100 orders is taken to mean more may follow; 99 or fewer
                            ' ends the loop.
                            If readRetList IsNot Nothing AndAlso readRetList.Count = maxToReturn Then
                                ' Set the request-response loop to iterate again
                                isRecursing = True
                            Else
                                ' Does not loop again!
                                isRecursing = False
                            End If
                        End If

                        If Not readRetList Is Nothing Then
                            For i As Integer = 0 To readRetList.Count - 1
                                ' Both tables are per order: ht sums scaled balances by key,
                                ' and itemLocHt keeps the item's sales name for the same key.
                                Dim ht As New Hashtable
                                Dim itemLocHt As New Hashtable
                                Dim salesOrderRet As Interop.QBFC12.ISalesOrderRet = readRetList.GetAt(i)
                                If Not supportsSDK50 AndAlso Not salesOrderRet.RefNumber Is Nothing Then
                                    If Not prevRef Is Nothing AndAlso salesOrderRet.RefNumber.GetValue = prevRef Then Continue For
                                    startRef = salesOrderRet.RefNumber.GetValue
                                End If
                                ' With both dates set, an order is kept when TxnDate is within
                                ' the range and its ShipDate is missing, not after TxnDate, or
                                ' within the range. E.g. range 1–31 March, TxnDate 5 March,
                                ' ShipDate 10 April: the upper ShipDate test fails and the
                                ' order is skipped.
                                If fromDate <= Date.MinValue OrElse toDate >= Date.MaxValue Then
                                ElseIf salesOrderRet.TxnDate.GetValue >= fromDate _
                                        AndAlso (salesOrderRet.ShipDate Is Nothing OrElse salesOrderRet.ShipDate.GetValue <= salesOrderRet.TxnDate.GetValue OrElse salesOrderRet.ShipDate.GetValue >= fromDate) _
                                        AndAlso salesOrderRet.TxnDate.GetValue <= toDate _
                                        AndAlso (salesOrderRet.ShipDate Is Nothing OrElse salesOrderRet.ShipDate.GetValue <= salesOrderRet.TxnDate.GetValue OrElse salesOrderRet.ShipDate.GetValue <= toDate) Then
                                Else
                                    ' Skipped orders still update startRef above, so
                                    ' reference paging resumes after the last order read on
                                    ' the page.
                                    Continue For
                                End If
                                Dim sONo As String = ""
                                If Not salesOrderRet.RefNumber Is Nothing Then
                                    sONo = salesOrderRet.RefNumber.GetValue
                                    ' Remembered as the resume point for reference paging.
                                    startRef = sONo
                                End If
                                Dim params(0) As String
                                params(0) = sONo
                                Dim s As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "readingSOsstatus", params)
                                connStatus.UpdateStatus(s, 0)

                                ' Only orders without a ship date or with a ship date on or
                                ' before toDate contribute lines.
                                If salesOrderRet.ShipDate Is Nothing OrElse salesOrderRet.ShipDate.GetValue <= toDate Then
                                    If salesOrderRet.ORSalesOrderLineRetList Is Nothing Then
                                    Else
                                        ' An order counts as closed when fully invoiced or
                                        ' manually closed; this only matters when
                                        ' includeClosed is False.
                                        Dim isOrderClosed As Boolean = salesOrderRet.IsFullyInvoiced.GetValue OrElse salesOrderRet.IsManuallyClosed.GetValue
                                        For j As Integer = 0 To salesOrderRet.ORSalesOrderLineRetList.Count - 1
                                            Dim hasNoSite As Boolean = False
                                            Dim orSalesOrderLineRet As Interop.QBFC12.IORSalesOrderLineRet = salesOrderRet.ORSalesOrderLineRetList.GetAt(j)

                                            ' A group line's quantities come from its component
                                            ' lines, each handled like a plain line; plain lines
                                            ' take the ElseIf branch below.
                                            If Not orSalesOrderLineRet.SalesOrderLineGroupRet Is Nothing Then
                                                If Not orSalesOrderLineRet.SalesOrderLineGroupRet.SalesOrderLineRetList Is Nothing Then
                                                    For k As Integer = 0 To orSalesOrderLineRet.SalesOrderLineGroupRet.SalesOrderLineRetList.Count - 1
                                                        Dim salesOrderLineRet As Interop.QBFC12.ISalesOrderLineRet = orSalesOrderLineRet.SalesOrderLineGroupRet.SalesOrderLineRetList.GetAt(k)
                                                        hasNoSite = False

                                                        If Not salesOrderLineRet.ItemRef Is Nothing Then
                                                            Dim selSiteName As String = Nothing
                                                            If isUsingMultilocationInventory Then
                                                                ' A line with no site is not added to the results;
                                                                ' it is only counted in noSite when its item exists
                                                                ' in MIITEM.
                                                                If salesOrderLineRet.InventorySiteRef Is Nothing OrElse salesOrderLineRet.InventorySiteRef.FullName Is Nothing Then
                                                                    hasNoSite = True
                                                                Else
                                                                    ' This Continue For advances to the next component
                                                                    ' line, as do the later one after the site search;
                                                                    ' lines whose site is not in locsRows are dropped.
                                                                    If locsRows Is Nothing OrElse locsRows.Length = 0 Then Continue For
                                                                    Dim foundIt As Boolean = False
                                                                    For Each selRow As DataRow In locsRows
                                                                        ' The site full name is compared with icLoc; on a
                                                                        ' match locId and the site name are taken from that
                                                                        ' location row.
                                                                        If selRow("icLoc") = salesOrderLineRet.InventorySiteRef.FullName.GetValue Then
                                                                            foundIt = True
                                                                            ' locId is the method's own parameter, so this value
                                                                            ' stays in effect for later lines and later orders.
                                                                            locId = selRow("locId")
                                                                            selSiteName = selRow("icLoc")
                                                                            Exit For
                                                                        End If
                                                                    Next
                                                                    If Not foundIt Then Continue For
                                                                End If
                                                            End If
                                                            Dim soLineClosed As Boolean = salesOrderLineRet.IsManuallyClosed.GetValue
                                                            Dim qOrd As Double = 0
                                                            If Not salesOrderLineRet.Quantity Is Nothing Then qOrd = salesOrderLineRet.Quantity.GetValue
                                                            Dim qInvoiced As Double = 0
                                                            If Not salesOrderLineRet.Invoiced Is Nothing Then qInvoiced = salesOrderLineRet.Invoiced.GetValue
                                                            ' A line qualifies when it has a positive quantity
                                                            ' and either includeClosed is set or the order and
                                                            ' line are both open and not fully invoiced. E.g.
                                                            ' ordered 10, invoiced 10, line open: skipped unless
                                                            ' includeClosed.
                                                            If qOrd > 0 AndAlso (includeClosed OrElse (Not isOrderClosed AndAlso Not soLineClosed AndAlso (qOrd > qInvoiced))) Then
                                                                Dim itemName As String = salesOrderLineRet.ItemRef.FullName.GetValue
                                                                ' Single quotes in the item name are doubled so the
                                                                ' name can sit inside the quoted filter; itemFilter
                                                                ' is appended unchanged inside parentheses.
                                                                Dim where As String = String.Format("MIITEM.sales = '{0}'", itemName.Replace("'", "''"))

                                                                If Not itemFilter Is Nothing Then where &= String.Format(" AND ({0})", itemFilter)
                                                                mis.FindByRecSearch("MIITEM", where, 0, Nothing, Nothing, False, 5, True, False)

                                                                ' Only items present in MIITEM, and passing
                                                                ' itemFilter, are counted; the first matching row
                                                                ' supplies itemId and the sales name.
                                                                If mis.DS.Tables("MIITEM").Rows.Count > 0 Then
                                                                    If hasNoSite Then
                                                                        noSite += 1
                                                                    Else
                                                                        Dim myRow As DataRow = mis.DS.Tables("MIITEM").Rows(0)
                                                                        Dim itemId As String = myRow("itemId")

                                                                        ' Even with includeClosed set, a line invoiced in
                                                                        ' full adds nothing.
                                                                        If qOrd <= qInvoiced Then
                                                                        Else
                                                                            Dim balance As Double
                                                                            ' With considerInvoices the uninvoiced rest is used,
                                                                            ' otherwise the full ordered quantity. E.g. ordered
                                                                            ' 10, invoiced 4, qScale 2: 12 with it, 20 without.
                                                                            If considerInvoices Then
                                                                                balance = (qOrd - qInvoiced) * qScale
                                                                            Else
                                                                                balance = qOrd * qScale
                                                                            End If

                                                                            ' Key is itemId alone when locId is Nothing, else
                                                                            ' "itemId|locId|siteName", so balances for the same
                                                                            ' item and site on one order add up into one row.
                                                                            Dim k1 As String = itemId
                                                                            If Not locId Is Nothing Then k1 &= String.Format("|{0}|{1}", locId, selSiteName)

                                                                            If ht.ContainsKey(k1) Then
                                                                                ht(k1) += balance
                                                                            Else
                                                                                ht.Add(k1, balance)
                                                                                itemLocHt.Add(k1, mis.DS.Tables("MIITEM").Rows(0)("sales"))
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            ElseIf Not orSalesOrderLineRet Is Nothing AndAlso Not orSalesOrderLineRet.SalesOrderLineRet.ItemRef Is Nothing Then
                                                ' Plain line: same site matching, qualification and
                                                ' accumulation as the group component path above;
                                                ' Continue For here moves to the next top-level
                                                ' line.
                                                Dim selSiteName As String = Nothing
                                                If isUsingMultilocationInventory Then
                                                    If orSalesOrderLineRet.SalesOrderLineRet.InventorySiteRef Is Nothing OrElse orSalesOrderLineRet.SalesOrderLineRet.InventorySiteRef.FullName Is Nothing Then
                                                        hasNoSite = True
                                                    Else
                                                        If locsRows Is Nothing OrElse locsRows.Length = 0 Then Continue For
                                                        Dim foundIt As Boolean = False
                                                        For Each selRow As DataRow In locsRows
                                                            If selRow("icLoc") = orSalesOrderLineRet.SalesOrderLineRet.InventorySiteRef.FullName.GetValue Then
                                                                foundIt = True
                                                                locId = selRow("locId")
                                                                selSiteName = selRow("icLoc")
                                                                Exit For
                                                            End If
                                                        Next
                                                        If Not foundIt Then Continue For
                                                    End If
                                                End If
                                                Dim soLineClosed As Boolean = orSalesOrderLineRet.SalesOrderLineRet.IsManuallyClosed.GetValue
                                                Dim qOrd As Double = 0
                                                If Not orSalesOrderLineRet.SalesOrderLineRet.Quantity Is Nothing Then qOrd = orSalesOrderLineRet.SalesOrderLineRet.Quantity.GetValue
                                                Dim qInvoiced As Double = 0
                                                If Not orSalesOrderLineRet.SalesOrderLineRet.Invoiced Is Nothing Then qInvoiced = orSalesOrderLineRet.SalesOrderLineRet.Invoiced.GetValue
                                                If qOrd > 0 AndAlso (includeClosed OrElse (Not isOrderClosed AndAlso Not soLineClosed AndAlso (qOrd > qInvoiced))) Then
                                                    Dim itemName As String = orSalesOrderLineRet.SalesOrderLineRet.ItemRef.FullName.GetValue
                                                    Dim where As String = String.Format("MIITEM.sales = '{0}'", itemName.Replace("'", "''"))

                                                    If Not itemFilter Is Nothing Then where &= String.Format(" AND ({0})", itemFilter)
                                                    mis.FindByRecSearch("MIITEM", where, 0, Nothing, Nothing, False, 5, True, False)

                                                    If mis.DS.Tables("MIITEM").Rows.Count > 0 Then
                                                        If hasNoSite Then
                                                            noSite += 1
                                                        Else
                                                            Dim myRow As DataRow = mis.DS.Tables("MIITEM").Rows(0)
                                                            Dim itemId As String = myRow("itemId")

                                                            If qOrd <= qInvoiced Then
                                                            Else
                                                                Dim balance As Double
                                                                If considerInvoices Then
                                                                    balance = (qOrd - qInvoiced) * qScale
                                                                Else
                                                                    balance = qOrd * qScale
                                                                End If

                                                                Dim k1 As String = itemId
                                                                ' Same key format as in the group path, so plain and
                                                                ' component lines for the same item and site merge.
                                                                If Not locId Is Nothing Then k1 &= String.Format("|{0}|{1}", locId, selSiteName)

                                                                If ht.ContainsKey(k1) Then
                                                                    ht(k1) += balance
                                                                Else
                                                                    ht.Add(k1, balance)
                                                                    itemLocHt.Add(k1, mis.DS.Tables("MIITEM").Rows(0)("sales"))
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        ' Order id combines the reference number, TxnID and
                                        ' the sales order type, e.g.
                                        ' "1001|<TxnID>|SalesOrder", so rows from quotes and
                                        ' receipts stay distinct.
                                        Dim soTxnId As String = String.Format("{0}|{1}|{2}", sONo, salesOrderRet.TxnID.GetValue, SalesTransaction.SalesTransactionType.SalesOrder)

                                        ' Now we need to iterate all the items collected for this particular Sales Order.
                                        For Each itemSL As String In ht.Keys
                                            Dim oneItemId As String
                                            Dim oneSiteId As String

                                            ' A key with bars is split back into item id,
                                            ' location id and site name; a bare item id restores
                                            ' locId to Nothing so the row gets no location.
                                            If itemSL.Contains("|") Then
                                                Dim itemSLArr() As String = itemSL.Split("|"c)
                                                oneItemId = itemSLArr(0)
                                                locId = itemSLArr(1)
                                                oneSiteId = itemSLArr(2)
                                            Else
                                                oneItemId = itemSL
                                                locId = Nothing
                                                oneSiteId = Nothing
                                            End If

                                            ' its OK, we now have something to return - populate the table with qty del and the quantity
                                            Dim row As DataRow = soTable.NewRow
                                            row("soId") = soTxnId
                                            ' Lines are merged per item and site, so no order
                                            ' line number is kept and soLine is always 0.
                                            row("soLine") = 0
                                            row("customer") = salesOrderRet.CustomerRef.FullName.GetValue
                                            row("itemId") = oneItemId
                                            row("salesId") = itemLocHt(itemSL)
                                            row("qOrd") = ht(itemSL)
                                            ' The due date is the ship date when it is later
                                            ' than the transaction date, otherwise the
                                            ' transaction date, passed through OffsetDate with
                                            ' dateOffset and offsetUnits.
                                            If Not salesOrderRet.ShipDate Is Nothing AndAlso salesOrderRet.ShipDate.GetValue > salesOrderRet.TxnDate.GetValue Then
                                                row("ordDate") = IxviLor.ClientGlobals.MIUtils.OffsetDate(salesOrderRet.ShipDate.GetValue, dateOffset, offsetUnits)
                                            Else
                                                row("ordDate") = IxviLor.ClientGlobals.MIUtils.OffsetDate(salesOrderRet.TxnDate.GetValue, dateOffset, offsetUnits)
                                            End If

                                            If Not salesOrderRet.TxnDate Is Nothing Then
                                                ' extraData always carries the offset transaction
                                                ' date as yyyyMMdd plus the order number and TxnID,
                                                ' independent of the due date chosen above.
                                                row("extraData") = String.Format("SODate={0}|SONo={1}|TxnId={2}", IxviLor.ClientGlobals.MIUtils.OffsetDate(salesOrderRet.TxnDate.GetValue, dateOffset, offsetUnits).ToString("yyyyMMdd"), sONo, salesOrderRet.TxnID.GetValue)
                                            End If
                                            ' Location columns are filled only for keys that
                                            ' carried a location.
                                            If Not locId Is Nothing AndAlso Not IsDBNull(locId) Then
                                                row("locId") = locId
                                                row("salesLocId") = oneSiteId
                                            End If
                                            soTable.Rows.Add(row)
                                        Next
                                    End If
                                End If

                            Next
                        End If
                        ' A hidden status window means the user closed it; the read is
                        ' reported as aborted and paging stops, keeping the rows already
                        ' added.
                        If Not connStatus.Visible Then
                            UserAbort()
                            Exit Do
                        End If

                    Loop Until Not isRecursing

                End Using
            End Using
        End If

        ' Lines skipped for having no site are reported once, as a count, after all order
        ' pages are read.
        If noSite > 0 Then
            Dim params(0) As String
            params(0) = noSite
            MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "soLinesWithoutSite", params), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        If readTypes.Contains(ReadSalesOrderType.quotes) Then
            ' Quotes are added to the same soTable; the caller's locId is passed.
            ReadSalesEstimateInfo(soTable, locsRows, qScale, dateOffset, offsetUnits, fromDate, toDate, callerLocId, fromOrdRef, toOrdRef, itemFilter)
        End If

        If readTypes.Contains(ReadSalesOrderType.receipts) Then
            ' Receipts are added to the same soTable with the same filters.
            ReadSalesReceiptInfo(soTable, locsRows, qScale, dateOffset, offsetUnits, fromDate, toDate, callerLocId, fromOrdRef, toOrdRef, itemFilter)
        End If
        ' Logs off only if this call logged on, then shows any collected errors.
        If closeInterface Then LogOff(False)
        IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "")
    End Sub

#End Region
End Class
