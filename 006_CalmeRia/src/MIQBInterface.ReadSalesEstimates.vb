Option Strict Off
Imports System.Windows.Forms
Imports IxviLor.Radius.BusObj
Imports CalmeRia.MIAccountingInterface.milocExtDataDefs
Imports IxviLor.Radius
Imports CalmeRia.MIQBInterface.sageIIVendExtData
Imports CalmeRia.MIQBInterface.tblVendExtData
Imports ResponseType = CalmeRia.MIQBInterface.MIQB_QBFC_ServiceResponse.ResponseType
Imports SerReqType = CalmeRia.MIQBInterface.MIQB_QBFC_ServiceRequest.SerReqType
Imports System.Data.SqlTypes
Imports CalmeRia.MIQuickBooksSBAPIBridge
Imports SBAIAPI
Imports IxviLor.Radius.DBObj.Expressions
Imports Microsoft.VisualBasic
Imports System.Threading.Thread
Imports Interop.QBFC12
Imports IxviLor.Radius.DBObj
Imports IxviLor.ClientGlobals
Imports System.Math
Imports Infragistics.Win.UltraWinEditors
Imports CalmeRia.MIAccountingInterface
Imports MIQB_QBFC
Imports SBAIAPI.TypeManagement
Imports SBAIAPI.OpenAPIList
Imports SBAIAPIV2.ClientConfiguration
Imports SBAIAPIV2
Imports SBAIAPIV2.AccountingInterfaceV2
Imports SBAIAPIV2.TypeManagement
Imports SBAIAPIV2.OpenAPIListV2
Imports SBAIAPIV2.Attachment
Imports SBAIAPIV2.Invoice
Imports SBAIAPIV2.Estimate
Imports SBAIAPIV2.Expense
Imports SBAIAPIV2.CosInvoice
Imports SBAIAPIV2.BankTransaction


Partial Public Class MIQBInterface
    Inherits MIAccountingInterface


    ''' <summary>
    ''' Appends one soTable row per item (and per location and site, when known) for each open
    ''' estimate, summing line quantities scaled by qScale. soTable must already have the columns
    ''' soId, soLine, itemId, salesId, qOrd, ordDate, extraData, locId, salesLocId and estimate;
    ''' customer is filled only if present. Dates are shifted by dateOffset in offsetUnits, and
    ''' itemFilter is appended as an extra condition on MIITEM. A locId passed in is used for keys
    ''' until a site match overwrites it.
    ''' </summary>
    Private Sub ReadSalesEstimateInfo(ByRef soTable As DataTable, ByRef locsRows() As DataRow, ByVal qScale As Decimal, ByVal dateOffset As Integer, ByVal offsetUnits As String, ByVal fromDate As Date, ByVal toDate As Date, Optional ByVal locId As String = Nothing, Optional ByVal fromOrdRef As String = Nothing, Optional ByVal toOrdRef As String = Nothing, Optional ByVal itemFilter As String = Nothing)
        ' Page size for each estimate query; in non-iterator mode a page holding exactly this many
        ' estimates is taken to mean more remain.
        Const MaxReturned As Integer = 100

        ' True only when this method did the log-on itself, so the log-off near the end runs only
        ' in that case. If log-on fails, everything is skipped through the skipit label.
        Dim preLoggedOn As Boolean = False
        If IsLoggedOn = False Then
            If LogOn(False, False) = False Then
                GoTo skipit
            Else
                preLoggedOn = True
            End If
        End If
        ' Runs before any line is read, because both line branches below test
        ' isUsingMultilocationInventory.
        UsingMultilocationInventory(False)
        Dim skippedCount As Integer = 0
        ' Item lookup component over MIITEM. Each stocked line runs a record search through it,
        ' and only the first row found is used.
        Using sc As New IxviLor.Client.MISourceComponent.MISourceComponent
            Dim ltItemSer As New IxviLor.Client.MISourceComponent.MyStructureClass
            ltItemSer.TableName = "MIITEM"
            ltItemSer.IsReadOnly = True
            ' A single row per search is enough, since only Rows(0) is ever read for the matched
            ' item.
            ltItemSer.PageSize = 1
            ltItemSer.ImplicitList = ""
            sc.ListCollection.Add(ltItemSer)
            sc.CreateDataSet(False, False)
            ' The status window shows which quote is being read. If the user closes it, that is
            ' taken as an abort after the current page.
            Using conStat As New MIConnectStatus(InterfaceDisplayName)
                conStat.Show()
                ' True while more pages are expected, so it drives the Loop While. It also tells
                ' each request whether to continue or to start over.
                Dim inQsv2 As Boolean = False
                Dim retList As IEstimateRetList
                ' Captured from the first response only and reused for every later iterator
                ' continuation.
                Dim iteratorID As String = Nothing
                ' Holds the reference number of the last estimate read. Non-iterator paging uses
                ' it to begin the next page's reference range.
                Dim lastRefNumber As String = ""
                Dim lastTxnId As String = Nothing
                Do
                    Dim pageStartTxnId As String = Nothing
                    ' Called before each page's query is appended to the shared msgSetRq.
                    ClearRequests()
                    Dim siteCode As String
                    Dim estimateQueryRq As IEstimateQuery = (msgSetRq.AppendEstimateQueryRq)
                    ' The date filter is sent only when both bounds differ from the Date.MinValue
                    ' and Date.MaxValue defaults; with one bound alone, no date filtering is done.
                    If fromDate > Date.MinValue AndAlso toDate < Date.MaxValue Then
                        estimateQueryRq.ORTxnQuery.TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(fromDate)
                        estimateQueryRq.ORTxnQuery.TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(toDate)
                    End If
                    If fromOrdRef IsNot Nothing Then
                        estimateQueryRq.ORTxnQuery.TxnFilter.ORRefNumberFilter.RefNumberRangeFilter.FromRefNumber.SetValue(fromOrdRef)
                    End If
                    If toOrdRef IsNot Nothing Then
                        estimateQueryRq.ORTxnQuery.TxnFilter.ORRefNumberFilter.RefNumberRangeFilter.ToRefNumber.SetValue(toOrdRef)
                    End If
                    ' With the iterator, the first page sends itStart and later pages send
                    ' itContinue with the saved iteratorID.
                    If supportsSDK50 Then
                        If inQsv2 AndAlso iteratorID IsNot Nothing Then
                            estimateQueryRq.iterator.SetValue(ENiterator.itContinue)
                            estimateQueryRq.iteratorID.SetValue(iteratorID)
                        Else
                            estimateQueryRq.iterator.SetValue(ENiterator.itStart)
                        End If
                    Else
                        ' Non-iterator continuation overrides any fromOrdRef with the last
                        ' reference number read, so the range resumes where the previous page
                        ' ended.
                        If inQsv2 Then
                            estimateQueryRq.ORTxnQuery.TxnFilter.ORRefNumberFilter.RefNumberRangeFilter.FromRefNumber.SetValue(lastRefNumber)
                            pageStartTxnId = lastTxnId
                        End If
                    End If
                    ' Every page asks for line items, because demand is built from the estimate
                    ' lines and not from the headers.
                    estimateQueryRq.ORTxnQuery.TxnFilter.MaxReturned.SetValue(MaxReturned)
                    estimateQueryRq.IncludeLineItems.SetValue(True)
                    Dim response As IResponse = RequestResponse(True)
                    ' Any error reported for this page ends the method at once. The skipped-lines
                    ' message below is then not shown, but a session opened here is still closed.
                    If MIShowErrors.CheckForErrors(errTable, "", True, False, "") Then
                        If preLoggedOn Then
                            LogOff(False)
                        End If
                        Return
                    End If
                    retList = response.Detail
                    If supportsSDK50 Then
                        If inQsv2 = False Then
                            iteratorID = response.iteratorID
                        End If
                        ' Paging stops when the package reports no remaining records. For example,
                        ' 250 estimates give pages of 100, 100 and 50, with remaining counts 150,
                        ' 50 and 0.
                        inQsv2 = response.iteratorRemainingCount > 0
                    Else
                        ' Without an iterator, a full page of 100 means ask again; any shorter
                        ' page, or no list, ends the loop.
                        If retList IsNot Nothing AndAlso retList.Count = MaxReturned Then
                            inQsv2 = True
                        Else
                            inQsv2 = False
                        End If
                    End If

                    If retList IsNot Nothing Then
                        For i As Integer = 0 To retList.Count - 1
                            ' Per-estimate accumulators keyed by item (plus location and site).
                            ' They are rebuilt for each estimate, so quantities never merge across
                            ' estimates.
                            Dim myTable As New Hashtable
                            Dim myDesc As New Hashtable
                            Dim estimateRet As IEstimateRet = retList.GetAt(i)
                            Dim refNumber As String = ""
                            If estimateRet.RefNumber IsNot Nothing Then
                                refNumber = estimateRet.RefNumber.GetValue()
                                ' Updated for every estimate read, including ones the date test
                                ' below drops, so paging still advances past them.
                                lastRefNumber = refNumber
                            End If
                            Dim txnId As String = estimateRet.TxnID.GetValue
                            If pageStartTxnId IsNot Nothing AndAlso txnId = pageStartTxnId Then
                                Continue For
                            End If
                            lastTxnId = txnId
                            ' A second, client-side date test. An estimate is dropped if its
                            ' transaction date is outside fromDate..toDate, or if it has a due
                            ' date on or after the transaction date that falls outside the range.
                            ' For example, with a range of Jan 1 to Jan 31, an estimate dated Jan
                            ' 10 and due Feb 5 is dropped.
                            If fromDate > Date.MinValue AndAlso toDate < Date.MaxValue AndAlso (estimateRet.TxnDate.GetValue < fromDate OrElse (estimateRet.DueDate IsNot Nothing AndAlso estimateRet.DueDate.GetValue >= estimateRet.TxnDate.GetValue AndAlso estimateRet.DueDate.GetValue < fromDate) OrElse estimateRet.TxnDate.GetValue > toDate OrElse (estimateRet.DueDate IsNot Nothing AndAlso estimateRet.DueDate.GetValue >= estimateRet.TxnDate.GetValue AndAlso estimateRet.DueDate.GetValue > toDate)) Then
                                Continue For
                            End If

                            Dim args(0) As String, msg As String
                            args(0) = refNumber
                            msg = MIUtils.MessageReplace(rmLocal, "readingQuoteStatus", args)
                            conStat.UpdateStatus(msg, 0)
                            ' Estimates with no lines add nothing, so no row is written for them.
                            If estimateRet.OREstimateLineRetList Is Nothing Then
                                Continue For
                            End If
                            ' Lines of inactive estimates are still walked, but the qtyOrd > 0
                            ' AndAlso Not isInactive test keeps them out of the totals.
                            Dim isInactive As Boolean = Not estimateRet.IsActive.GetValue
                            For jj As Integer = 0 To estimateRet.OREstimateLineRetList.Count - 1
                                Dim skippingLine As Boolean = False
                                Dim schLineRet As IOREstimateLineRet = estimateRet.OREstimateLineRetList.GetAt(jj)
                                ' Group lines are handled by walking their inner line list. Plain
                                ' lines are handled by the ElseIf branch below with the same
                                ' rules.
                                If schLineRet.EstimateLineGroupRet IsNot Nothing Then
                                    If schLineRet.EstimateLineGroupRet.EstimateLineRetList IsNot Nothing Then
                                        For kk As Integer = 0 To schLineRet.EstimateLineGroupRet.EstimateLineRetList.Count - 1
                                            Dim stockLine As IEstimateLineRet = schLineRet.EstimateLineGroupRet.EstimateLineRetList.GetAt(kk)
                                            skippingLine = False
                                            If stockLine.ItemRef IsNot Nothing Then
                                                siteCode = Nothing
                                                If isUsingMultilocationInventory Then
                                                    ' A line with no site is not dropped here. It is
                                                    ' only marked, and it is counted as skipped later,
                                                    ' provided its item is found in MIITEM.
                                                    If stockLine.InventorySiteRef Is Nothing OrElse stockLine.InventorySiteRef.FullName Is Nothing Then
                                                        skippingLine = True

                                                    Else
                                                        ' With no location rows, a sited line is ignored and
                                                        ' not counted as skipped. This Continue For moves on
                                                        ' to the next line of the group.
                                                        If locsRows Is Nothing OrElse locsRows.Length = 0 Then
                                                            Continue For
                                                        End If
                                                        Dim found As Boolean = False
                                                        For Each locRow As DataRow In locsRows
                                                            ' A site is matched when a location row's icLoc
                                                            ' equals the site's full name; that row then
                                                            ' supplies locId and siteCode for the key.
                                                            If locRow("icLoc") = stockLine.InventorySiteRef.FullName.GetValue Then
                                                                found = True
                                                                locId = CStr(locRow("locId"))
                                                                siteCode = CStr(locRow("icLoc"))
                                                                Exit For
                                                            End If
                                                        Next
                                                        ' A site with no matching location row is ignored
                                                        ' without counting, unlike a line that has no site
                                                        ' at all.
                                                        If found = False Then
                                                            Continue For
                                                        End If
                                                    End If
                                                End If
                                                Dim qtyOrd As Double = 0
                                                If stockLine.Quantity IsNot Nothing Then
                                                    qtyOrd = stockLine.Quantity.GetValue
                                                End If
                                                ' Only positive quantities count, so zero and
                                                ' negative lines add nothing.
                                                If qtyOrd > 0 AndAlso Not isInactive Then
                                                    Dim fullName = stockLine.ItemRef.FullName.GetValue
                                                    ' Single quotes in the item name are doubled so the
                                                    ' name stays a literal inside the search expression,
                                                    ' and a missing name becomes an empty string.
                                                    Dim srchStr As String = String.Format("MIITEM.sales = '{0}'", If(fullName, "").Replace("'", "''"))
                                                    If itemFilter IsNot Nothing Then
                                                        srchStr &= String.Format(" AND ({0})", itemFilter)
                                                    End If
                                                    ' The search fills sc.DS.Tables("MIITEM"). A name
                                                    ' with no match, or one excluded by itemFilter,
                                                    ' leaves the table empty, and the line is then
                                                    ' ignored.
                                                    sc.FindByRecSearch("MIITEM", srchStr, 0, Nothing, Nothing, False, 5, True, False)
                                                    If sc.DS.Tables("MIITEM").Rows.Count > 0 Then
                                                        If skippingLine Then
                                                            skippedCount += 1
                                                            Continue For
                                                        End If
                                                        Dim itemId As String = CStr(sc.DS.Tables("MIITEM").Rows(0)("itemId"))
                                                        ' Demand is the ordered quantity times qScale; for
                                                        ' example, 4 units at a qScale of 2.5 give 10.
                                                        Dim q As Double = CDbl((qtyOrd * qScale))
                                                        ' The key is the itemId alone, or
                                                        ' itemId|locId|siteCode once a location is known.
                                                        ' For example, lines of 3 and 2 for item A100 at
                                                        ' location MAIN, site WH1, both land on
                                                        ' "A100|MAIN|WH1" and sum to 5.
                                                        Dim key As String = itemId
                                                        If locId IsNot Nothing Then
                                                            key &= String.Format("|{0}|{1}", locId, siteCode)
                                                        End If
                                                        If myTable.ContainsKey(key) Then
                                                            myTable(key) += q
                                                        Else
                                                            myTable.Add(key, q)
                                                            ' The description is stored once per key, taken from
                                                            ' the first line that created it.
                                                            myDesc.Add(key, sc.DS.Tables("MIITEM").Rows(0)("sales"))
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                ElseIf schLineRet IsNot Nothing Then
                                    ' Plain estimate line: the same site, quantity, lookup and key
                                    ' rules as the group lines above, except that each Continue
                                    ' For here moves on to the next line of the estimate.
                                    If schLineRet.EstimateLineRet.ItemRef IsNot Nothing Then
                                        siteCode = Nothing
                                        If isUsingMultilocationInventory Then
                                            If schLineRet.EstimateLineRet.InventorySiteRef Is Nothing OrElse schLineRet.EstimateLineRet.InventorySiteRef.FullName Is Nothing Then
                                                skippingLine = True

                                            Else
                                                If locsRows Is Nothing OrElse locsRows.Length = 0 Then
                                                    Continue For
                                                End If
                                                Dim found As Boolean = False
                                                For Each locRow As DataRow In locsRows
                                                    If locRow("icLoc") = schLineRet.EstimateLineRet.InventorySiteRef.FullName.GetValue Then
                                                        found = True
                                                        locId = CStr(locRow("locId"))
                                                        siteCode = CStr(locRow("icLoc"))
                                                        Exit For
                                                    End If
                                                Next
                                                If found = False Then
                                                    Continue For
                                                End If
                                            End If
                                        End If
                                        Dim qtyOrd As Double = 0
                                        If schLineRet.EstimateLineRet.Quantity IsNot Nothing Then
                                            qtyOrd = schLineRet.EstimateLineRet.Quantity.GetValue
                                        End If
                                        If qtyOrd > 0 AndAlso Not isInactive Then
                                            Dim fullName = schLineRet.EstimateLineRet.ItemRef.FullName.GetValue
                                            Dim srchStr As String = String.Format("MIITEM.sales = '{0}'", If(fullName, "").Replace("'", "''"))
                                            If itemFilter IsNot Nothing Then
                                                srchStr &= String.Format(" AND ({0})", itemFilter)
                                            End If
                                            sc.FindByRecSearch("MIITEM", srchStr, 0, Nothing, Nothing, False, 5, True, False)
                                            If sc.DS.Tables("MIITEM").Rows.Count > 0 Then
                                                If skippingLine Then
                                                    skippedCount += 1
                                                    Continue For
                                                End If
                                                Dim itemId As String = CStr(sc.DS.Tables("MIITEM").Rows(0)("itemId"))
                                                Dim q As Double = CDbl(qtyOrd * qScale)
                                                Dim key As String = itemId
                                                If locId IsNot Nothing Then
                                                    key &= String.Format("|{0}|{1}", locId, siteCode)
                                                End If
                                                If myTable.ContainsKey(key) Then
                                                    myTable(key) += q
                                                Else
                                                    myTable.Add(key, q)
                                                    myDesc.Add(key, sc.DS.Tables("MIITEM").Rows(0)("sales"))
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                            Next
                            ' Writes one demand row per key for this estimate, after all its lines
                            ' have been summed.
                            For Each key As String In myTable.Keys
                                Dim keyWithoutLocIdentifier As String = key
                                ' Splitting the key recovers the location and site. A key built
                                ' from a passed-in locId with no site match, such as "A100|MAIN|",
                                ' gives an empty siteCode.
                                If key.Contains("|") Then
                                    Dim keyParts() As String = key.Split("|")
                                    keyWithoutLocIdentifier = keyParts(0)
                                    locId = keyParts(1)
                                    siteCode = keyParts(2)
                                Else
                                    locId = Nothing
                                    siteCode = Nothing
                                End If
                                Dim row As DataRow = soTable.NewRow
                                ' The order id joins the reference number and the transaction id,
                                ' so estimates that share a reference number still differ. Every
                                ' row gets soLine 0.
                                row("soId") = String.Format("{0}|{1}", refNumber, estimateRet.TxnID.GetValue)
                                row("soLine") = 0
                                If soTable.Columns.Contains("customer") Then
                                    row("customer") = If(estimateRet.CustomerRef?.FullName.GetValue, "")
                                End If
                                row("itemId") = keyWithoutLocIdentifier
                                row("salesId") = myDesc(key)
                                row("qOrd") = myTable(key)
                                ' The due date is used only when it is later than the transaction
                                ' date; otherwise the transaction date is used. Either one is
                                ' shifted by dateOffset in offsetUnits.
                                If estimateRet.DueDate IsNot Nothing AndAlso estimateRet.DueDate.GetValue > estimateRet.TxnDate.GetValue Then
                                    row("ordDate") = MIUtils.OffsetDate(estimateRet.DueDate.GetValue, dateOffset, offsetUnits)
                                Else
                                    row("ordDate") = MIUtils.OffsetDate(estimateRet.TxnDate.GetValue, dateOffset, offsetUnits)
                                End If

                                If estimateRet.TxnDate IsNot Nothing Then
                                    ' extraData records the shifted transaction date as yyyyMMdd,
                                    ' then the reference number and the transaction id, and ends
                                    ' with the Estimate marker, all separated by |.
                                    row("extraData") = String.Format("SODate={0}|SONo={1}|TxnId={2}|Estimate",
                                                                 MIUtils.OffsetDate(estimateRet.TxnDate.GetValue, dateOffset, offsetUnits).ToString("yyyyMMdd"), refNumber, estimateRet.TxnID.GetValue)
                                End If

                                ' Without a location the locId and salesLocId columns are left
                                ' unset, so rows without multilocation stay location-free.
                                If locId IsNot Nothing Then
                                    row("locId") = locId
                                    row("salesLocId") = siteCode
                                End If
                                ' Flags the row as coming from an estimate, so it can be told
                                ' apart from sales order rows in the same table.
                                row("estimate") = True
                                soTable.Rows.Add(row)
                            Next
                        Next
                    End If
                    ' A closed status window is treated as a user abort: UserAbort runs, and the
                    ' remaining pages are not fetched.
                    If conStat Is Nothing OrElse conStat.Visible = False Then
                        UserAbort()
                        Exit Do
                    End If
                Loop While inQsv2
                ' After all pages, the user is told how many known-item lines were left out
                ' because they had no site.
                If skippedCount > 0 Then
                    Dim countArgs(0) As String
                    countArgs(0) = skippedCount
                    MessageBox.Show(MIUtils.MessageReplace(rmLocal, "estimateLinesWithoutSite", countArgs), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
                ' The session is closed only if this method opened it. A session that was already
                ' open stays open for the caller.
                If preLoggedOn Then
                    LogOff(False)
                End If
            End Using
        End Using
        ' Reports any errors collected during the read. On an early error return the method had
        ' already left before this point.
        MIShowErrors.CheckForErrors(errTable, "", True, False, "")
' Target for a failed log-on: no query is sent, no rows are added, and no error check is made.
skipit:
        Return
    End Sub


End Class
