#Region "Option Statements"

Option Explicit On

#End Region

#Region "Imports statements"

Imports Interop.QBFC12
Imports IxviLor.ClientGlobals

#End Region
Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

#Region "Class variables"

#End Region

#Region "Sales integration"

#Region "Inquire on sales"

#Region "Read sales invoices"

    ''' <summary>
    ''' Reads sales invoice info from Intacct/Quickbooks.
    ''' </summary>
    ''' <param name="salesLoc">Maps to the QB Intacct location being read for sales.</param>
    ''' <param name="qScale">Scale factor - multiply the QB Intacct qty by this factor to get MI qty.</param>
    Public Overrides Sub ReadSalesInvoiceInfo(ByRef soTable As DataTable, _
                                              ByVal salesLoc As String, _
                                              ByVal qScale As Decimal, _
                                              ByVal dateOffset As Integer, _
                                              ByVal offsetUnits As String, _
                                              ByVal fromDate As DateTime, _
                                              ByVal toDate As DateTime, _
                                              ByVal locId As String, _
                                              ByVal fromOrdRef As String, _
                                              ByVal toOrdRef As String, _
                                              ByVal itemFilter As String, _
                                              ByVal readTypes As List(Of MIAccountingInterface.readSalesInvoiceTypes), _
                                              Optional ByVal locsRows() As DataRow = Nothing)

        'Limit the number of rows returned so memory doesn't get overrun.
        Dim MIAccountingMaxRows As Integer = 100

        ' True only when this call had to log on itself, so that the same call logs off at the
        ' end; a session that was already open is left open.
        Dim connectionOpenedAndClosed = False

        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Exit Sub
            Else
                connectionOpenedAndClosed = True
            End If
        End If

        ' Must run before the line loop, because the per-line site filter reads the flag this
        ' sets.
        UsingMultilocationInventory(False)

        ' Item lookups go through this component. Each FindByRecSearch below refills the MIITEM
        ' table, and only its first row is used.
        Using miSource As New IxviLor.Client.MISourceComponent.MISourceComponent
            Dim myStructure As New IxviLor.Client.MISourceComponent.MyStructureClass()
            myStructure.TableName = "MIITEM"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            myStructure.ImplicitList = ""
            miSource.ListCollection.Add(myStructure)
            miSource.CreateDataSet(False, False)

            ' Shows progress for each invoice. If the user closes this window, the read stops
            ' after the current page (see the Visible check at the end of the loop).
            Using dataF As New MIConnectStatus(InterfaceDisplayName())

                dataF.Show()

                ' Paging state carried between passes of the loop: whether more data is waiting,
                ' the iterator ID from the first reply, and the last reference number seen.
                Dim hasMoreData As Boolean = False
                Dim invRetList As IInvoiceRetList
                Dim iteratorId As String = Nothing
                Dim lastOrderReadFrom As String = ""

                If readTypes.Contains(MIAccountingInterface.readSalesInvoiceTypes.salesInvoices) Then

                    ' The body always runs once. Later passes depend on hasMoreData, which is set
                    ' from each reply.
                    Do   'Force at least one entry into the DO loop
                        ClearRequests()

                        Dim invoiceQuery As IInvoiceQuery = msgSetRq.AppendInvoiceQueryRq
                        ' A date filter is sent only when both bounds are narrowed. With a single
                        ' bound the request has no date filter, but toDate still limits ship dates
                        ' further down.
                        If fromDate > Date.MinValue AndAlso toDate < Date.MaxValue Then
                            invoiceQuery.ORInvoiceQuery.InvoiceFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(fromDate)
                            invoiceQuery.ORInvoiceQuery.InvoiceFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(toDate)
                        End If
                        'Even though the ALL filer documentation in the Simply online help says "Select ALL to return all invoices rather than just
                        'the unpaid ones. At least for QBFC v. 1.2.0 this isn't the case. Whether or not this setting exists, invoices returned by InvoiceQueryRq don't include fully-paid invoices. It's only when one puts in an InvoiceRef that fully paid invoices are returned.

                        'Set filter based on refnum.
                        If fromOrdRef IsNot Nothing AndAlso fromOrdRef.Trim.Length > 0 Then
                            ' Blank or whitespace-only bounds are ignored, so either end of the
                            ' reference range can be set on its own.
                            invoiceQuery.ORInvoiceQuery.InvoiceFilter.ORRefNumberFilter.RefNumberRangeFilter.FromRefNumber.SetValue(fromOrdRef)
                        End If
                        If toOrdRef IsNot Nothing AndAlso toOrdRef.Trim.Length > 0 Then
                            invoiceQuery.ORInvoiceQuery.InvoiceFilter.ORRefNumberFilter.RefNumberRangeFilter.ToRefNumber.SetValue(toOrdRef)
                        End If

                        Dim invoiceQueryRes As IResponse
                        Dim restartRef As String = Nothing
                        If supportsSDK50 Then
                            ' The first pass starts an iterator. Later passes continue it with the
                            ' ID saved from the first reply, so every page belongs to the same
                            ' result set.
                            If hasMoreData AndAlso iteratorId IsNot Nothing Then
                                invoiceQuery.iterator.SetValue(ENiterator.itContinue)
                                invoiceQuery.iteratorID.SetValue(iteratorId)
                            Else
                                invoiceQuery.iterator.SetValue(ENiterator.itStart)
                            End If
                        Else
                            If hasMoreData Then
                                ' In non-iterator mode the next page starts at the reference
                                ' number of the last invoice read in the previous page.
                                invoiceQuery.ORInvoiceQuery.InvoiceFilter.ORRefNumberFilter.RefNumberRangeFilter.FromRefNumber.SetValue(lastOrderReadFrom)
                                restartRef = lastOrderReadFrom
                            End If
                        End If

                        ' Both paging modes ask for at most MIAccountingMaxRows (100) invoices per
                        ' request.
                        invoiceQuery.ORInvoiceQuery.InvoiceFilter.MaxReturned.SetValue(MIAccountingMaxRows)
                        invoiceQuery.IncludeLineItems.SetValue(True)

                        ' For SDK earlier than Version 3.0 ignore errors.
                        invoiceQueryRes = RequestResponse(True)
                        ' Any error ends the whole read right here, so estimates and sales
                        ' receipts are not read either.
                        If MIShowErrors.CheckForErrors(errTable, "", True, False, "") Then
                            If connectionOpenedAndClosed Then LogOff(False)
                            Exit Sub
                        End If

                        invRetList = invoiceQueryRes.Detail

                        If supportsSDK50 Then
                            If Not hasMoreData Then
                                ' The iterator ID is taken only from the first reply and reused by
                                ' every continuation.
                                iteratorId = invoiceQueryRes.iteratorID
                            End If
                            ' The iterator mode trusts the remaining count the SDK reports.
                            hasMoreData = (invoiceQueryRes.iteratorRemainingCount > 0)
                        Else
                            ' Without an iterator, a full page means there may be more. For
                            ' example, 100 returned triggers another request, while 99 ends the
                            ' loop.
                            If invRetList IsNot Nothing AndAlso invRetList.Count = MIAccountingMaxRows Then
                                hasMoreData = True
                            Else
                                hasMoreData = False
                            End If
                        End If

                        If invRetList IsNot Nothing Then

                            ' Demand is built one invoice at a time, so the same item on two
                            ' invoices gives two rows.
                            For i As Integer = 0 To invRetList.Count - 1
                                'create temporary hash tables
                                Dim itemList As New Hashtable
                                ' itemList totals the scaled quantity per MI item id within this
                                ' invoice. foreignItem keeps the MIITEM.sales value of the first
                                ' match. Both are reset for each invoice.
                                Dim foreignItem As New Hashtable
                                Dim invRet As IInvoiceRet = invRetList.GetAt(i)
                                If i = 0 AndAlso restartRef IsNot Nothing AndAlso invRet.RefNumber IsNot Nothing AndAlso invRet.RefNumber.GetValue = restartRef Then Continue For
                                'We will use the refnum as the soid.
                                Dim id(0) As String : id(0) = ""
                                If invRet.RefNumber IsNot Nothing Then
                                    id(0) = invRet.RefNumber.GetValue
                                    ' Because invoices are read in order, this ends up holding the
                                    ' last reference of the page, which the non-iterator mode
                                    ' restarts from.
                                    lastOrderReadFrom = id(0)
                                End If

                                dataF.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingInvoicesStatus", id), 0)

                                ' Invoices with no ship date, or shipped after toDate, add no
                                ' rows, but they still count toward the page size used for paging.
                                If (invRet.ShipDate IsNot Nothing AndAlso invRet.ShipDate.GetValue <= toDate) _
                                AndAlso invRet.ORInvoiceLineRetList IsNot Nothing Then
                                    ' Each line is either a group that holds its own line list or
                                    ' a plain line. Both kinds go through the same site filter,
                                    ' quantity check and item lookup.
                                    For j As Integer = 0 To invRet.ORInvoiceLineRetList.Count - 1
                                        Dim orInvoiceLineRet As IORInvoiceLineRet = invRet.ORInvoiceLineRetList.GetAt(j)
                                        'Check line item group and run loop for group else run for normal line
                                        If orInvoiceLineRet.InvoiceLineGroupRet IsNot Nothing Then
                                            If orInvoiceLineRet.InvoiceLineGroupRet.InvoiceLineRetList IsNot Nothing Then
                                                For r As Integer = 0 To orInvoiceLineRet.InvoiceLineGroupRet.InvoiceLineRetList.Count - 1
                                                    Dim itemLineRet As IInvoiceLineRet = orInvoiceLineRet.InvoiceLineGroupRet.InvoiceLineRetList.GetAt(r)
                                                    If itemLineRet.ItemRef IsNot Nothing Then
                                                        ' The site filter applies only with multilocation
                                                        ' inventory and a non-blank salesLoc. Otherwise
                                                        ' lines from every site are counted.
                                                        If isUsingMultilocationInventory AndAlso salesLoc IsNot Nothing AndAlso salesLoc.Trim.Length > 0 Then
                                                            ' Under the filter, a line with no inventory site
                                                            ' cannot match and is skipped.
                                                            If itemLineRet.InventorySiteRef Is Nothing OrElse itemLineRet.InventorySiteRef.FullName Is Nothing Then Continue For

                                                            ' salesLoc may list several sites separated by '|'.
                                                            ' For example, "Main|East" accepts lines from either
                                                            ' site, compared by full name.
                                                            Dim locsArray() As String = salesLoc.Split(CChar("|"))

                                                            ' A single entry compares the whole salesLoc string
                                                            ' with the site full name.
                                                            If locsArray.Length = 1 Then
                                                                If salesLoc <> itemLineRet.InventorySiteRef.FullName.GetValue Then Continue For
                                                            Else
                                                                Dim matchFound As Boolean = False
                                                                For Each locStr As String In locsArray
                                                                    If locStr = itemLineRet.InventorySiteRef.FullName.GetValue Then
                                                                        matchFound = True
                                                                        Exit For
                                                                    End If
                                                                Next
                                                                If matchFound = False Then Continue For
                                                            End If
                                                        End If

                                                        Dim qShipped As Double = 0
                                                        If itemLineRet.Quantity IsNot Nothing Then qShipped = itemLineRet.Quantity.GetValue
                                                        ' A missing, zero or negative quantity skips the
                                                        ' line, so negative lines never reduce the total.
                                                        If qShipped <= 0 Then Continue For
                                                        ' The QuickBooks item full name is matched against
                                                        ' MIITEM.sales, not against the MI item id.
                                                        Dim itemListId As String = itemLineRet.ItemRef.FullName.GetValue
                                                        'MI item id, an item may be in several different sales locations.
                                                        Dim currfilter As String = String.Format("MIITEM.sales = '{0}'", Replace(itemListId, "'", "''"))
                                                        ' itemFilter is wrapped in parentheses so an OR
                                                        ' inside it cannot escape the AND with the sales
                                                        ' match.
                                                        If itemFilter IsNot Nothing Then
                                                            'Added () around itemFilter 121106.
                                                            currfilter &= String.Format(" AND ({0})", itemFilter)
                                                        End If
                                                        miSource.FindByRecSearch("MIITEM", currfilter, 0, Nothing, Nothing, False, 5D, True, False)

                                                        ' Lines whose item has no MI match add no demand. If
                                                        ' several MI items share the sales value, only the
                                                        ' first row returned is used.
                                                        If miSource.DS.Tables("MIITEM").Rows.Count > 0 Then
                                                            Dim itemId As String = CStr(miSource.DS.Tables("MIITEM").Rows(0)("itemId"))

                                                            ' Converts to MI units. For example, 12 shipped with
                                                            ' qScale 0.5 gives 6.
                                                            Dim qty As Double = qShipped * Convert.ToDouble(qScale)
                                                            ' Repeated lines for the same item are merged. For
                                                            ' example, 6 and 4 on two lines give one row with
                                                            ' 10.
                                                            If itemList.ContainsKey(itemId) Then
                                                                itemList(itemId) += qty
                                                            Else
                                                                itemList.Add(itemId, qty)
                                                                foreignItem.Add(itemId, miSource.DS.Tables("MIITEM").Rows(0)("sales"))
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        ElseIf orInvoiceLineRet.InvoiceLineRet IsNot Nothing Then
                                            ' Plain, ungrouped line: the same site filter,
                                            ' quantity check and item lookup are applied as for
                                            ' the grouped lines above.
                                            If isUsingMultilocationInventory AndAlso salesLoc IsNot Nothing AndAlso salesLoc.Trim.Length > 0 Then
                                                If orInvoiceLineRet.InvoiceLineRet.InventorySiteRef Is Nothing OrElse orInvoiceLineRet.InvoiceLineRet.InventorySiteRef.FullName Is Nothing Then Continue For

                                                Dim locsArray() As String = salesLoc.Split(CChar("|"))

                                                If locsArray.Length = 1 Then
                                                    If salesLoc <> orInvoiceLineRet.InvoiceLineRet.InventorySiteRef.FullName.GetValue Then Continue For
                                                Else
                                                    Dim matchFound As Boolean = False
                                                    For Each locStr As String In locsArray
                                                        If locStr = orInvoiceLineRet.InvoiceLineRet.InventorySiteRef.FullName.GetValue Then
                                                            matchFound = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    If matchFound = False Then Continue For
                                                End If
                                            End If

                                            Dim qShipped As Double = 0
                                            If orInvoiceLineRet.InvoiceLineRet.Quantity IsNot Nothing Then qShipped = orInvoiceLineRet.InvoiceLineRet.Quantity.GetValue
                                            If qShipped <= 0 Then Continue For
                                            Dim itemListId As String = orInvoiceLineRet.InvoiceLineRet.ItemRef.FullName.GetValue
                                            'MI item id, an item may be in several different sales locations.
                                            Dim currfilter As String = String.Format("MIITEM.sales = '{0}'", Replace(itemListId, "'", "''"))
                                            If itemFilter IsNot Nothing Then
                                                'Added () around itemFilter 121106.
                                                currfilter &= String.Format(" AND ({0})", itemFilter)
                                            End If
                                            miSource.FindByRecSearch("MIITEM", currfilter, 0, Nothing, Nothing, False, 5D, True, False)

                                            ' As above, an unmatched item drops the line and the
                                            ' first matching row wins.
                                            If miSource.DS.Tables("MIITEM").Rows.Count > 0 Then
                                                Dim itemId As String = CStr(miSource.DS.Tables("MIITEM").Rows(0)("itemId"))

                                                Dim qty As Double = qShipped * Convert.ToDouble(qScale)
                                                If itemList.ContainsKey(itemId) Then
                                                    itemList(itemId) += qty
                                                Else
                                                    itemList.Add(itemId, qty)
                                                    foreignItem.Add(itemId, miSource.DS.Tables("MIITEM").Rows(0)("sales"))
                                                End If
                                            End If
                                        End If
                                    Next

                                    ' Writes one demand row per MI item for this invoice, built
                                    ' from the merged totals.
                                    For Each itemId As String In itemList.Keys

                                        Dim newRow As DataRow = soTable.NewRow()
                                        ' soId combines the reference number and the TxnID with
                                        ' '|', so two invoices that share a reference number still
                                        ' get distinct ids.
                                        newRow("soId") = String.Format("{0}|{1}", id(0), invRet.TxnID.GetValue)
                                        ' soLine is always 0 because the lines of each item are
                                        ' merged into a single row.
                                        newRow("soLine") = 0
                                        newRow("itemId") = itemId   'Not the MIITEM.sales value.
                                        ' salesId holds the MIITEM.sales value from the lookup,
                                        ' i.e. the QuickBooks item name.
                                        newRow("salesId") = foreignItem(itemId)
                                        newRow("qOrd") = itemList(itemId)
                                        If invRet.ShipDate IsNot Nothing Then
                                            ' ordDate is the ship date moved by dateOffset in
                                            ' offsetUnits through MIUtils.OffsetDate.
                                            newRow("ordDate") = MIUtils.OffsetDate(invRet.ShipDate.GetValue, dateOffset, offsetUnits)
                                        Else
                                            newRow("ordDate") = DBNull.Value
                                        End If
                                        ' locId is written only when supplied. Otherwise the
                                        ' column keeps the table's default.
                                        If locId IsNot Nothing Then newRow("locId") = locId
                                        newRow("extraData") = ""

                                        soTable.Rows.Add(newRow)
                                    Next

                                End If

                            Next

                        End If

                        ' Closing the status window calls UserAbort and leaves the invoice loop.
                        ' Estimates and sales receipts below still run if requested.
                        If Not dataF.Visible Then
                            UserAbort()
                            Exit Do
                        End If
                    Loop While hasMoreData

                End If
                If readTypes.Contains(MIAccountingInterface.readSalesInvoiceTypes.estimates) Then
                    ' Estimates and sales receipts receive locsRows instead of salesLoc. They
                    ' append to the same soTable and use the same scale, offset and filters.
                    ReadSalesEstimateInfo(soTable, locsRows, qScale, dateOffset, offsetUnits, fromDate, toDate, locId, fromOrdRef, toOrdRef, itemFilter)
                End If

                If readTypes.Contains(MIAccountingInterface.readSalesInvoiceTypes.salesReceipts) Then
                    ReadSalesReceiptInfo(soTable, locsRows, qScale, dateOffset, offsetUnits, fromDate, toDate, locId, fromOrdRef, toOrdRef, itemFilter)
                End If

                ' Logs off only if this call logged on, after all three reads have finished.
                If connectionOpenedAndClosed Then
                    LogOff(False)
                End If
            End Using

        End Using

        ' A final check reports errors gathered in errTable, including any added by the estimate
        ' and receipt reads.
        MIShowErrors.CheckForErrors(errTable, "", True, False, "")
    End Sub

#End Region

#End Region

#Region "Create sales price list collection"

    ''' <summary>
    ''' Determines when an invoice is due.  Accounts for payment terms.
    ''' </summary>
    ''' <param name="vendorName">The name of the vendor.</param>
    ''' <param name="txnDate">Transaction date.</param>
    ''' <param name="termsDesc">Payment terms description.</param>
    ''' <returns>The payment due date for an invoice.</returns>
    Public Overrides Function GetInvoiceDueDate(ByVal vendorName As String, ByVal txnDate As Date, ByRef termsDesc As String) As Date
        ' termsDesc is passed by reference and is overwritten only when a terms record with a name
        ' is found. Otherwise it keeps the caller's value.
        Return ComputeInvoiceDueDate(vendorName, txnDate, termsDesc)
    End Function

#End Region

#Region "Private methods"

#Region "Get invoice due date"

    ''' <summary>
    ''' Private method that computes an invoice due date.
    ''' Returns the passed txnDate if not in Intacct/Quickbooks.
    ''' </summary>
    ''' <param name="vendorName">Vendor for the transaction.</param>
    ''' <param name="txnDate">Transaction date.</param>
    ''' <param name="termsDesc">Payment terms description.</param>
    ''' <returns>The due date for a payable invoice.</returns>
    Private Function ComputeInvoiceDueDate(ByRef vendorName As String, ByRef txnDate As Date, ByRef termsDesc As String) As Date

        ' Every early exit inside the Try leaves this at txnDate. So a missing vendor, a vendor
        ' with no terms, or a failed terms lookup all give the transaction date.
        Dim ret As Date = txnDate
        ' As in the sales read, this records whether this call opened the session, so the call
        ' closes only what it opened.
        Dim connectionOpenedAndClosed = False

        'Open connection to Intacct/Quickbooks if not open already.
        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Return ret
            Else
                connectionOpenedAndClosed = True
            End If
        End If

        ' Any exception from the SDK calls is logged to errTable rather than rethrown, and ret
        ' keeps whatever value it had reached.
        Try
            'Get the vendor payment terms.
            Dim vet As String
            msgSetRq.ClearRequests()
            ' With roeContinue a failed request is reported through the response's StatusCode,
            ' which is checked below, instead of stopping the request set.
            msgSetRq.Attributes.OnError = ENRqOnError.roeContinue
            Dim vendorQuery As IVendorQuery = msgSetRq.AppendVendorQueryRq
            ' The vendor is looked up by full name, with the name cut to 41 characters first.
            vendorQuery.ORVendorListQuery.FullNameList.Add(Truncate(vendorName, 41))
            ' Only request the terms - certain fields cause problems like terms templates with IDs that are too long - avoid requesting these fields.
            vendorQuery.IncludeRetElementList.Add("TermsRef")
            ' A vendor query that finds nothing returns a null Detail, which the check below
            ' handles.
            Dim vsRes As IResponse = RequestResponse(False)
            Dim vendorRetList As IVendorRetList = vsRes.Detail
            ' GoTo jumps to the label at the end of the Try, so the remaining queries are skipped
            ' and the function still reaches LogOff and returns ret.
            If vsRes.StatusCode = 1 OrElse vendorRetList Is Nothing Then
                'Intacct/Quickbooks error (1) or vendor record not found.
                GoTo ReturnDueDate
            End If

            'The vendor record was found - check the payment terms.
            Dim vendorRet As IVendorRet = vendorRetList.GetAt(0)
            ' Only the first vendor returned is examined. It must carry a terms reference with a
            ' ListID to go any further.
            If vendorRet.TermsRef Is Nothing OrElse vendorRet.TermsRef.ListID Is Nothing Then
                'No terms field or no terms - use invoice date.
                GoTo ReturnDueDate
            End If
            ' The same terms ListID is looked up first as date-driven terms and, failing that, as
            ' standard terms.
            vet = vendorRet.TermsRef.ListID.GetValue

            '****************************************************************************************************
            '*****                               Check for date driven terms                                *****
            '****************************************************************************************************
            msgSetRq.ClearRequests()
            msgSetRq.Attributes.OnError = ENRqOnError.roeContinue
            ' Asks for only the name, the due day of the month and the next-month cutoff in days.
            Dim dtQuery As IDateDrivenTermsQuery = msgSetRq.AppendDateDrivenTermsQueryRq
            dtQuery.ORListQuery.ListIDList.Add(vet)
            dtQuery.IncludeRetElementList.Add("Name")
            dtQuery.IncludeRetElementList.Add("DayOfMonthDue")
            dtQuery.IncludeRetElementList.Add("DueNextMonthDays")
            Dim dts As IResponse = RequestResponse(False)
            Dim dtRet As IDateDrivenTermsRetList = dts.Detail
            ' No date-driven record for this ListID, or an error status, falls back to the
            ' standard terms query.
            If dts.StatusCode = 1 OrElse dtRet Is Nothing Then
                '****************************************************************************************************
                '*****                               Check for standard terms                                   *****
                '****************************************************************************************************
                'not date driven or error in date driven record - check standard
                msgSetRq.ClearRequests()
                msgSetRq.Attributes.OnError = ENRqOnError.roeContinue
                Dim stQuery As IStandardTermsQuery = msgSetRq.AppendStandardTermsQueryRq
                stQuery.ORListQuery.ListIDList.Add(vet)
                stQuery.IncludeRetElementList.Add("Name")
                stQuery.IncludeRetElementList.Add("StdDueDays")
                Dim st As IResponse = RequestResponse(False)
                Dim stRet As IStandardTermsRetList = st.Detail
                ' If the standard lookup also fails, ret is still txnDate and termsDesc is
                ' unchanged.
                If st.StatusCode = 1 OrElse stRet Is Nothing Then
                    'Error on both date driven and standard term requests or there are no standard terms.
                    'Either record was not read, use invoice date (default value assigned before calling process), return it.
                    GoTo ReturnDueDate
                End If
                Dim mStandardTermsRet As IStandardTermsRet = stRet.GetAt(0)
                Dim stDays As Integer = mStandardTermsRet.StdDueDays.GetValue
                ' Standard terms add a fixed number of days. For example, a transaction on the
                ' 10th of a 31-day month with StdDueDays 30 is due on the 9th of the next month.
                ret = ret.AddDays(stDays)
                If mStandardTermsRet.Name IsNot Nothing Then termsDesc = mStandardTermsRet.Name.GetValue

            Else

                'Compute date driven due date.
                Dim dueDate As Date
                Dim mDateDrivenTermsRet As IDateDrivenTermsRet = dtRet.GetAt(0)
                ' dd is the day of the month the payment is due. dm is the number of days that
                ' decides whether that day falls in this month or the next.
                Dim dd As Integer = mDateDrivenTermsRet.DayOfMonthDue.GetValue
                Dim dm As Integer = mDateDrivenTermsRet.DueNextMonthDays.GetValue
                'Check to see if the due day comes before the end of the specified month.
                If txnDate.Day + dm < dd Then
                    'Use the current month.
                    Dim yr As Integer = txnDate.Year
                    Dim mo As Integer = txnDate.Month
                    ' Math.Min keeps the day inside the month. For example, dd 31 in a 30-day
                    ' month gives the 30th, and in a 28-day February gives the 28th.
                    dueDate = New Date(yr, mo, System.Math.Min(dd, Date.DaysInMonth(yr, mo)))
                Else
                    'Use the following month.
                    Dim yr As Integer = txnDate.AddMonths(1).Year
                    Dim mo As Integer = txnDate.AddMonths(1).Month
                    dueDate = New Date(yr, mo, System.Math.Min(dd, Date.DaysInMonth(yr, mo)))
                End If

                ' Date-driven terms replace ret outright, rather than adding days to txnDate.
                ret = dueDate
                If mDateDrivenTermsRet.Name IsNot Nothing Then termsDesc = mDateDrivenTermsRet.Name.GetValue
            End If

            '****************************************************************************************************
            '*****                          Return with the due date value                                  *****
            '****************************************************************************************************
ReturnDueDate:

        Catch ex As Exception

            ' The localized prefix is joined with the exception text and stored as an error row,
            ' with no other field filled in.
            Dim msg As String = rmLocal.GetString("qbErrPrefix") & ex.Message
            InsertErrRow(errTable, 0, "", msg, 0, "", "", False)

        End Try

        ' Runs after the Try on both the normal and the error path, so a session this call opened
        ' is always closed before returning.
        If connectionOpenedAndClosed Then LogOff(False)

        ' Returns txnDate, txnDate plus the standard days, or the date-driven due date, depending
        ' on how far the lookups got.
        Return ret

    End Function

#End Region

#End Region

#End Region

End Class
