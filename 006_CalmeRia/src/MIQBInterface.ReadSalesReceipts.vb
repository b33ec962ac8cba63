Imports Interop.QBFC12
Imports IxviLor.Client
Imports IxviLor.ClientGlobals
Imports IxviLor.Common
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

#Region " Variable declarations "

    'The message set request object to contain the request for QuickBooks

#End Region

#Region " Import Invoice Query and Response Functions "

    ' Build the sales receipt query
    Private Sub ReadSalesReceiptInfo(ByRef soTable As DataTable, ByRef locsRows As DataRow(), _
        ByVal qScale As Decimal, ByVal dateOffset As Integer, ByVal offsetUnits As String, _
        ByVal fromDate As Date, ByVal toDate As Date, _
        Optional ByVal locId As String = Nothing, _
        Optional ByVal fromOrdRef As String = Nothing, _
        Optional ByVal toOrdRef As String = Nothing, _
        Optional ByVal itemFilter As String = Nothing)

        ' This is the page size for each query. Without iterators, a page that holds exactly this
        ' many receipts is taken to mean that more may follow.
        Dim maxReturns As Integer = 100
        ' Records whether this method opened the session itself, so that the logoff at the end
        ' closes only a session it opened.
        Dim logonStatusLocal As Boolean = False

        'Make sure we are logged on
        If Not Me.IsLoggedOn Then
            ' If logon fails, the method returns before anything is added to soTable.
            If Not Me.LogOn(False, False) Then
                Exit Sub
            Else
                logonStatusLocal = True
            End If
        End If

        ' The return value is discarded. The line loops below consult the
        ' isUsingMultilocationInventory field instead.
        Call UsingMultilocationInventory(False)

        ' Counts item lines that matched an MIITEM row and had a positive quantity but had no
        ' inventory site while multilocation is on. The total is reported once, after all pages
        ' are read.
        Dim NoInvTrackCount As Integer = 0
        ' A read-only source over MIITEM alone with a page size of 1. Each FindByRecSearch refills
        ' DS.Tables("MIITEM"), so Rows(0) is always the first match of the latest search.
        Using MyMISrc As New IxviLor.Client.MISourceComponent.MISourceComponent()
            Dim Prop As IxviLor.Client.MISourceComponent.MyStructureClass

            'Add the MIITEM table
            Prop = New IxviLor.Client.MISourceComponent.MyStructureClass()
            Prop.TableName = "MIITEM"
            Prop.IsReadOnly = True
            Prop.PageSize = 1
            Prop.ImplicitList = ""
            MyMISrc.ListCollection.Add(Prop)
            ' The dataset is built only after MIITEM is in ListCollection, because every lookup
            ' below reads DS.Tables("MIITEM").
            MyMISrc.CreateDataSet(False, False)

            ' The status dialog also serves as the cancel signal. Its Visible flag is checked
            ' after each page is processed.
            Using MISelect As New MIConnectStatus(Me.InterfaceDisplayName())

                MISelect.Show()

                'Fill the SOs
                Dim ROs As ISalesReceiptRetList
                ' moreLoops, iteratorId and lastRef carry the paging state from one pass of the Do
                ' loop to the next.
                Dim moreLoops As Boolean = False
                Dim iteratorId As String = Nothing
                Dim lastRef As String = ""
                Dim readTxnIds As New Hashtable

                Do
                    ' The request set is cleared before each page, so msgSetRq holds only this one
                    ' sales receipt query.
                    Call Me.ClearRequests()

                    Dim ROQuery As Interop.QBFC12.ISalesReceiptQuery
                    ROQuery = Me.msgSetRq.AppendSalesReceiptQueryRq()

                    Dim modifiedSinceDate As Date = fromDate
                    ' The date filter is sent only when both bounds are set. With fromDate at
                    ' MinValue or toDate at MaxValue, neither bound is sent and the per-receipt
                    ' date check below is also skipped.
                    If modifiedSinceDate > DateTime.MinValue AndAlso toDate < DateTime.MaxValue Then
                        ROQuery.ORTxnQuery.TxnFilter.ORDateRangeFilter _
                            .TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(modifiedSinceDate)
                        ROQuery.ORTxnQuery.TxnFilter.ORDateRangeFilter _
                            .TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(toDate)
                    End If

                    ' Either reference bound may be given alone, which leaves the range open on
                    ' the other side.
                    If fromOrdRef IsNot Nothing Then
                        ROQuery.ORTxnQuery.TxnFilter.ORRefNumberFilter.RefNumberRangeFilter.FromRefNumber.SetValue(fromOrdRef)
                    End If
                    If toOrdRef IsNot Nothing Then
                        ROQuery.ORTxnQuery.TxnFilter.ORRefNumberFilter.RefNumberRangeFilter.ToRefNumber.SetValue(toOrdRef)
                    End If

                    ' On the first pass the iterator is started. Later passes continue with the
                    ' iteratorID taken from the first response. Without iterator support, later
                    ' passes instead move FromRefNumber to the last reference number read, which
                    ' replaces fromOrdRef.
                    If supportsSDK50 Then
                        If moreLoops AndAlso iteratorId IsNot Nothing Then
                            ROQuery.iterator.SetValue(Interop.QBFC12.ENiterator.itContinue)
                            ROQuery.iteratorID.SetValue(iteratorId)
                        Else
                            ROQuery.iterator.SetValue(Interop.QBFC12.ENiterator.itStart)
                        End If
                    ElseIf moreLoops Then
                        ' This makes the next page begin at lastRef, the reference number of the
                        ' last receipt in the previous page.
                        ROQuery.ORTxnQuery.TxnFilter.ORRefNumberFilter.RefNumberRangeFilter. _
                            FromRefNumber.SetValue(lastRef)
                    End If

                    ' Caps each page at maxReturns receipts in both paging modes.
                    ROQuery.ORTxnQuery.TxnFilter.MaxReturned.SetValue(maxReturns)
                    ' Line items are requested because quantities, items and sites are all read
                    ' from the lines.
                    ROQuery.IncludeLineItems.SetValue(True)

                    Dim response As Interop.QBFC12.IResponse = Me.RequestResponse(True)
                    ' On any error the method returns at once. The Using blocks still dispose of
                    ' the dialog and the item source.
                    If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.errTable, "", True, False, "") Then
                        If logonStatusLocal Then
                            Call Me.LogOff(False)
                        End If
                        Exit Sub
                    End If

                    ROs = response.Detail

                    'QuickBooks 5.0 feature - iterators
                    If supportsSDK50 Then
                        ' The iterator ID is taken only from the first response. Every
                        ' continuation reuses it.
                        If Not moreLoops Then
                            iteratorId = response.iteratorID
                        End If
                        ' Looping continues while the iterator reports receipts still remaining.
                        moreLoops = response.iteratorRemainingCount > 0
                    Else
                        ' Example: 100 receipts returned with maxReturns 100 sets moreLoops, so
                        ' another page is requested. 37 returned ends the loop.
                        If ROs IsNot Nothing AndAlso ROs.Count = maxReturns Then
                            moreLoops = True
                        Else
                            moreLoops = False
                        End If
                    End If

                    If ROs IsNot Nothing Then
                        Dim index As Integer
                        For index = 0 To ROs.Count - 1
                            ' These are per receipt and share the same keys. Lines for the same
                            ' item, and the same location when one is known, add into one
                            ' quantity, so each key becomes a single soTable row.
                            Dim salesQty As New Hashtable
                            Dim salesItemId As New Hashtable


                            Dim RO As ISalesReceiptRet
                            RO = ROs.GetAt(index)
                            Dim soId As String = ""


                            ' lastRef follows the receipt's own reference number and feeds the
                            ' reference-number paging above.
                            If RO.RefNumber IsNot Nothing Then
                                soId = RO.RefNumber.GetValue()
                                lastRef = soId
                            End If
                            ' A receipt already read on an earlier page is not added again.
                            If readTxnIds.ContainsKey(RO.TxnID.GetValue()) Then
                                Continue For
                            End If
                            readTxnIds.Add(RO.TxnID.GetValue(), Nothing)
                            ' Re-checks each receipt against the date range. It is skipped if
                            ' TxnDate lies outside it, or if a DueDate later than TxnDate lies
                            ' outside it. Example: range day 1 to day 31, TxnDate day 20, DueDate
                            ' day 35 gives a skip because the due date is past toDate.
                            If modifiedSinceDate > DateTime.MinValue AndAlso toDate < DateTime.MaxValue AndAlso _
                                        (RO.TxnDate.GetValue() < modifiedSinceDate OrElse _
                                            (RO.DueDate IsNot Nothing AndAlso RO.DueDate.GetValue > RO.TxnDate.GetValue() AndAlso _
                                                RO.DueDate.GetValue() < modifiedSinceDate) OrElse RO.TxnDate.GetValue() > toDate OrElse _
                                        (RO.DueDate IsNot Nothing AndAlso RO.DueDate.GetValue > RO.TxnDate.GetValue() AndAlso _
                                            RO.DueDate.GetValue > toDate)) Then
                                Continue For
                            End If

                            ' Shows the current receipt's reference number in the status dialog.
                            MISelect.UpdateStatus(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "readingSalesReceiptStatus", New String() {soId}), 0)

                            'Make sure there are line items
                            If RO.ORSalesReceiptLineRetList Is Nothing Then
                                ' A receipt with no lines adds no rows.
                                Continue For
                            End If

                            Dim lineIndex As Integer
                            For lineIndex = 0 To RO.ORSalesReceiptLineRetList.Count - 1
                                Dim isZeroQty As Boolean = False

                                Dim orlnLine As IORSalesReceiptLineRet
                                orlnLine = RO.ORSalesReceiptLineRetList.GetAt(lineIndex)

                                ' A group line holds its own list of sub-lines. Each sub-line that
                                ' has an item is handled like a plain line below.
                                If orlnLine.SalesReceiptLineGroupRet IsNot Nothing Then
                                    If orlnLine.SalesReceiptLineGroupRet.SalesReceiptLineRetList IsNot Nothing Then
                                        Dim lnIndex As Integer
                                        'Loop through each line and find the amount for the total line
                                        For lnIndex = 0 To orlnLine.SalesReceiptLineGroupRet.SalesReceiptLineRetList.Count - 1
                                            Dim orLineSubLine As ISalesReceiptLineRet
                                            orLineSubLine = orlnLine.SalesReceiptLineGroupRet.SalesReceiptLineRetList.GetAt(lnIndex)

                                            If orLineSubLine.ItemRef IsNot Nothing Then
                                                ' Find the item by the QB full name
                                                Dim orLineLoc As String = Nothing
                                                isZeroQty = False

                                                ' With multilocation on, a sub-line with no site
                                                ' name is flagged through isZeroQty. It is then
                                                ' counted instead of added, once its item is found.
                                                If Me.isUsingMultilocationInventory Then
                                                    If orLineSubLine.InventorySiteRef Is Nothing OrElse _
                                                            orLineSubLine.InventorySiteRef.FullName Is Nothing Then
                                                        isZeroQty = True
                                                    Else
                                                        ' With no location rows to match against, sub-lines
                                                        ' that carry a site are skipped.
                                                        If locsRows Is Nothing OrElse locsRows.Length = 0 Then
                                                            Continue For
                                                        Else
                                                            Dim locMatch As Boolean = False
                                                            Dim row As DataRow
                                                            ' The site's full name is compared with icLoc. The
                                                            ' first match sets locId, which replaces the value
                                                            ' passed in, and keeps the icLoc text for the key.
                                                            For Each row In locsRows
                                                                If row("icLoc") = orLineSubLine.InventorySiteRef.FullName.GetValue() Then
                                                                    locMatch = True
                                                                    locId = row("locId")
                                                                    orLineLoc = row("icLoc")
                                                                    Exit For
                                                                End If
                                                            Next
                                                            ' A site with no matching location row is skipped
                                                            ' entirely and is not counted.
                                                            If locMatch = False Then
                                                                Continue For
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                Dim Qty As Double = 0.0
                                                If orLineSubLine.Quantity IsNot Nothing Then
                                                    Qty = orLineSubLine.Quantity.GetValue()
                                                End If
                                                ' Only positive quantities are used. A missing, zero
                                                ' or negative quantity adds nothing and is not
                                                ' counted.
                                                If Qty > 0.0 Then
                                                    Dim fullName As String = orLineSubLine.ItemRef.FullName.GetValue()
                                                    ' Single quotes are doubled so the name stays inside
                                                    ' the literal: O'Brien becomes 'O''Brien'.
                                                    ' itemFilter is appended inside parentheses and
                                                    ' joined with AND.
                                                    Dim searchStr As String = String.Format("MIITEM.sales = '{0}'", fullName.Replace("'", "''"))
                                                    If itemFilter IsNot Nothing Then
                                                        searchStr += String.Format(" AND ({0})", itemFilter)
                                                    End If
                                                    MyMISrc.FindByRecSearch("MIITEM", searchStr, 0, Nothing, Nothing, False, 5D, True, False)
                                                    ' A line whose item has no MIITEM row with a
                                                    ' matching sales value adds nothing and is not
                                                    ' counted.
                                                    If MyMISrc.DS.Tables("MIITEM").Rows.Count > 0 Then
                                                        If isZeroQty Then
                                                            NoInvTrackCount += 1
                                                        Else

                                                            Dim miItemId As String = MyMISrc.DS.Tables("MIITEM").Rows(0)("itemId")
                                                            ' The quantity is scaled into MIITEM units. Example:
                                                            ' Qty 3 with qScale 0.5 gives sqty 1.5.
                                                            Dim sqty As Double = Qty * Convert.ToDouble(qScale)

                                                            ' The key is the item id alone when no location is
                                                            ' known. Otherwise it is item|locId|site name, for
                                                            ' example "A100|2|Main", which the row loop below
                                                            ' splits apart again.
                                                            Dim key As String = miItemId
                                                            If locId IsNot Nothing Then
                                                                key = String.Format("{0}|{1}|{2}", miItemId, locId, orLineLoc)
                                                            End If

                                                            If salesQty.ContainsKey(key) Then
                                                                salesQty(key) += sqty
                                                            Else
                                                                salesQty.Add(key, sqty)
                                                                ' The MIITEM sales value is stored once per key and
                                                                ' later becomes the salesId column.
                                                                salesItemId.Add(key, MyMISrc.DS.Tables("MIITEM").Rows(0)("sales"))
                                                            End If

                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                ElseIf orlnLine IsNot Nothing AndAlso orlnLine.SalesReceiptLineRet.ItemRef IsNot Nothing Then
                                    ' Holds the matched row's icLoc text, which becomes the third
                                    ' part of the key, as orLineLoc does in the group path.
                                    Dim orlnLocId As String = Nothing
                                    If Me.isUsingMultilocationInventory Then
                                        ' Same site rule as the group path: a missing site sets
                                        ' isZeroQty, and an unmatched site skips the line.
                                        If orlnLine.SalesReceiptLineRet.InventorySiteRef Is Nothing OrElse _
                                                orlnLine.SalesReceiptLineRet.InventorySiteRef.FullName Is Nothing Then
                                            isZeroQty = True

                                        Else
                                            If locsRows Is Nothing OrElse locsRows.Length = 0 Then
                                                Continue For
                                            Else
                                                Dim locMatch As Boolean = False
                                                Dim row As DataRow
                                                For Each row In locsRows
                                                    If row("icLoc") = orlnLine.SalesReceiptLineRet.InventorySiteRef.FullName.GetValue() Then
                                                        locMatch = True
                                                        locId = row("locId")
                                                        orlnLocId = row("icLoc")
                                                        Exit For
                                                    End If
                                                Next
                                                If locMatch = False Then
                                                    Continue For
                                                End If
                                            End If
                                        End If
                                    End If

                                    'Get the quantity
                                    Dim Qty As Double = 0.0
                                    If orlnLine.SalesReceiptLineRet.Quantity IsNot Nothing Then
                                        Qty = orlnLine.SalesReceiptLineRet.Quantity.GetValue()
                                    End If

                                    ' Same rules as the group path: positive quantity only, item
                                    ' looked up by its sales name, then scaled and added into
                                    ' salesQty.
                                    If Qty > 0.0 Then
                                        ' Find the item by the QB full name
                                        Dim fullName As String = orlnLine.SalesReceiptLineRet.ItemRef.FullName.GetValue()
                                        Dim searchStr As String = String.Format("MIITEM.sales = '{0}'", fullName.Replace("'", "''"))
                                        If itemFilter IsNot Nothing Then
                                            searchStr += String.Format(" AND ({0})", itemFilter)
                                        End If
                                        MyMISrc.FindByRecSearch("MIITEM", searchStr, 0, Nothing, Nothing, False, 5D, True, False)
                                        If MyMISrc.DS.Tables("MIITEM").Rows.Count > 0 Then
                                            ' The line is counted as having no site only after its
                                            ' item is found.
                                            If isZeroQty Then
                                                NoInvTrackCount += 1
                                            Else
                                                Const mySrcItemDescId As String = "itemId"
                                                Dim miItemId As String = MyMISrc.DS.Tables("MIITEM").Rows(0)(mySrcItemDescId)
                                                Dim sqty As Double = Qty * Convert.ToDouble(qScale)
                                                Dim key As String = miItemId
                                                If locId IsNot Nothing Then
                                                    key = String.Format("{0}|{1}|{2}", miItemId, locId, orlnLocId)
                                                End If
                                                ' Repeats of the same key on this receipt add to the
                                                ' quantity already stored.
                                                If salesQty.ContainsKey(key) Then
                                                    salesQty(key) += sqty
                                                Else
                                                    salesQty.Add(key, sqty)
                                                    salesItemId.Add(key, MyMISrc.DS.Tables("MIITEM").Rows(0)("sales"))
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            ' Add this order to the table

                            Dim extraData As String = String.Format("{0}|{1}|{2}", soId, RO.TxnID.GetValue(), SalesTransaction.SalesTransactionType.SalesReceipt)
                            ' Writes one soTable row per key. Keys that contain "|" are split back
                            ' into item id, location id and site name. Plain keys clear locId.
                            For Each k As String In salesQty.Keys
                                Dim itemId As String
                                Dim salesItmId As String
                                If k.Contains("|") Then
                                    Dim parts As String() = k.Split("|"c)
                                    itemId = parts(0)
                                    locId = parts(1)
                                    salesItmId = parts(2)
                                Else
                                    itemId = k
                                    locId = Nothing
                                    salesItmId = Nothing
                                End If

                                Dim Row As DataRow = soTable.NewRow()
                                ' soId receives a composite of reference number, TxnID and
                                ' transaction type, not the reference number alone.
                                Row("soId") = extraData
                                ' soLine is always 0, because lines were already merged by key.
                                Row("soLine") = 0
                                ' The customer column is written only if soTable has one. A
                                ' receipt without a customer gets an empty string.
                                If soTable.Columns.Contains("customer") Then
                                    Row("customer") = If(RO.CustomerRef IsNot Nothing, RO.CustomerRef.FullName.GetValue(), "")
                                End If
                                Row("itemId") = itemId
                                Row("salesId") = salesItemId(k)
                                Row("qOrd") = salesQty(k)
                                ' ordDate uses the DueDate when it is later than TxnDate,
                                ' otherwise TxnDate, and then shifts it by dateOffset in
                                ' offsetUnits.
                                If RO.DueDate IsNot Nothing AndAlso RO.DueDate.GetValue > RO.TxnDate.GetValue() Then
                                    Row("ordDate") = IxviLor.ClientGlobals.MIUtils.OffsetDate(RO.DueDate.GetValue, dateOffset, offsetUnits)
                                Else
                                    Row("ordDate") = IxviLor.ClientGlobals.MIUtils.OffsetDate(RO.TxnDate.GetValue, dateOffset, offsetUnits)
                                End If
                                ' SODate is the offset TxnDate written as yyyyMMdd, followed by
                                ' the reference number, TxnID and type.
                                If RO.TxnDate IsNot Nothing Then
                                    Row("extraData") = String.Format("SODate={0}|SONo={1}|TxnId={2}|{3}", _
                                        IxviLor.ClientGlobals.MIUtils.OffsetDate(RO.TxnDate.GetValue, dateOffset, offsetUnits) _
                                        .ToString("yyyyMMdd"), soId, RO.TxnID.GetValue(), SalesTransaction.SalesTransactionType.SalesReceipt)
                                End If

                                ' locId and salesLocId are set only for keys that carried a
                                ' location. Otherwise they keep the column defaults.
                                If locId IsNot Nothing Then
                                    Row("locId") = locId
                                    Row("salesLocId") = salesItmId
                                End If
                                Row("estimate") = False
                                soTable.Rows.Add(Row)

                            Next
                        Next
                    End If

                    ' Closing the status dialog stops paging after the current page. Rows already
                    ' added to soTable stay.
                    If Not MISelect.Visible Then
                        Call UserAbort()
                        Exit Do
                    End If
                Loop Until Not moreLoops
                ' One message reports the total count of item lines that had no site, across all
                ' pages.
                If NoInvTrackCount > 0 Then
                    MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "salesReceiptLinesWithoutSite", New String() {CStr(NoInvTrackCount)}), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' Logs off only if this method logged on.
                If logonStatusLocal Then
                    Call Me.LogOff(False)
                End If

            End Using
        End Using

        ' Runs the error check again after the dialog and the item source are disposed, so that
        ' errors from the last page are reported.
        Call IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.errTable, "", True, False, "")
    End Sub

#End Region

    ''' <summary>
    ''' Returns active inventory site names as ValueListItems, with each name used as both value and
    ''' display text. It returns Nothing when multilocation is off and was not previously enabled,
    ''' when TempSettings holds QBnotInstalled, when logon fails, or when the query reports errors.
    ''' Names from a successful query are cached under QBSites.
    ''' </summary>
    Public Overrides Function GetSalesLocs() As System.Collections.ArrayList

        Dim sites As New ArrayList
        Dim locs As New ArrayList

        ' Uses And, not AndAlso, so InventoryPreviouslyEnabled is called even when the first check
        ' is True. The method returns Nothing only when both checks are False.
        If Not UsingMultilocationInventory(False) And Not InventoryPreviouslyEnabled() Then Return Nothing

        ' TempSettings is created on first use, so the cache lookups below can run.
        If ContextManager.TempSettings Is Nothing Then
            ContextManager.TempSettings = New Hashtable()
        End If

        ' A QBnotInstalled marker ends the call before any logon is tried.
        If ContextManager.TempSettings.ContainsKey("QBnotInstalled") Then
            Return Nothing
        ElseIf ContextManager.TempSettings.ContainsKey("QBSites") Then
            'Sites were previously loaded, use them
            Dim currentSites As ArrayList = ContextManager.TempSettings("QBSites")
            ' New ValueListItems are built from the cached names on each call, so callers never
            ' share item objects.
            For Each name As String In currentSites
                sites.Add(New ValueListItem(name, name))
            Next
            Return sites
        End If

        ' Tracks whether this call opened the session, so it logs off only in that case.
        Dim tempConnect As Boolean = False
        If Not Me.IsLoggedOn Then

            If Not Me.LogOn(False, False) Then
                Return Nothing
            Else
                tempConnect = True
            End If
        End If

        Call Me.ClearRequests()
        ' Inactive sites are excluded by the query itself.
        Me.msgSetRq.AppendInventorySiteQueryRq().ORInventorySiteQuery.InventorySiteFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
        Dim response As Interop.QBFC12.IResponse = Me.RequestResponse(True)
        If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(Me.errTable, "", True, False, "") Then
            If tempConnect Then
                Me.LogOff(False)
            End If
            Return Nothing
        End If

        ' An empty result still produces an empty list, and that empty list is cached below.
        Dim lsr As IInventorySiteRetList = response.Detail
        Dim i As Integer

        locs = New ArrayList

        If Not lsr Is Nothing Then
            For i = 0 To lsr.Count - 1
                Dim ic As IInventorySiteRet = lsr.GetAt(i)

                ' With SDK 12.0 support, sub-sites that have a parent site are dropped. Without
                ' it, every returned site is listed.
                If (Not Me.supportsSDK120 OrElse ic.ParentSiteRef Is Nothing) Then
                    sites.Add(New ValueListItem(ic.Name.GetValue, ic.Name.GetValue))
                    locs.Add(ic.Name.GetValue)
                End If
            Next
        End If

        If tempConnect Then
            Me.LogOff(False)
        End If

        ' Any earlier cache entry is removed first, because Hashtable.Add fails on an existing
        ' key.
        If ContextManager.TempSettings.Contains("QBSites") Then
            ContextManager.TempSettings.Remove("QBSites")
        End If
        ' The cache is written only after a query without errors. The early returns above leave it
        ' unset, so the next call queries again.
        ContextManager.TempSettings.Add("QBSites", locs)

        Return sites
    End Function


End Class
