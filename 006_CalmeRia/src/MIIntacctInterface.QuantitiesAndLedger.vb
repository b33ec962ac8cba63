Imports System.Text
Imports IxviLor.CRM.Common
Imports IxviLor.CRM.Common.CustomerGlobal
Imports System.Linq
Imports IntacctAPI
Imports CalmeRia.Mappings
Imports CalmeRia.Objects
Imports IxviLor.CRM.Common.CustomerGlobal.CustomerCacheGroup
Imports IxviLor.PropEntryRateObjects
Imports Toolkit
Imports System.Security.Cryptography
Imports IxviLor.MIPolicy
Imports System.ServiceModel
Imports IxviLor.CRM.ServiceLibrary.Utilities
Imports DesktopIppOAuth2
Imports IxviLor.ClientGlobals

Partial Public Class MIIntacctInterface
    Inherits MIAccountingInterface

#Region "PART 3"

#Region "Events"

#End Region

#End Region

#Region "PART 3"

#Region "Methods"

#Region "Overrides"

    ''' <summary>
    ''' For each distinct sales item in procTable, reads every warehouse record for that item and
    ''' works out how much to move into salesLoc (positive) or out of it (negative, when reverse is
    ''' set). It then spreads that quantity over the item's rows by their qStk column and writes it
    ''' into each row's qty. The rows are changed in place, and errTable is returned. Level 1
    ''' targets zero on hand, level 2 targets the on-hold quantity, and levels 3 to 5 target the
    ''' levels from GetICReorderLevel.
    ''' </summary>
    Public Overrides Function UpdateQuantitiesForTransfer(ByRef procTable As DataTable, level As Integer, reverse As Boolean, salesLoc As Object) As DataTable

        ' An empty list yields one error row and no service call, and ConnectionClosed is not
        ' raised.
        If procTable.Rows.Count = 0 Then
            InsertErrRow(errTable, 1, "", rmLocal.GetString("TransferListEmpty"), 0, "", "", False)
            UpdateQuantitiesForTransfer = errTable
        Else
            Try
                Dim iCount As Integer = 0
                Dim perc As Double

                Dim uniqueSalesItems As New List(Of String)

                ' Every qty starts at 0, so rows that receive nothing below still hold a defined
                ' value.
                For Each dr As DataRow In procTable.Rows
                    ' The list keeps the order in which items are first seen, and the progress
                    ' loop below follows that order.
                    If Not uniqueSalesItems.Contains(CStr(dr("sales"))) Then uniqueSalesItems.Add(CStr(dr("sales")))

                    dr("qty") = 0
                Next

                Dim salesItemLocationsInfo As New List(Of ItemWarehouseInfo)

                If uniqueSalesItems.Any Then
                    RaiseEvent ConnectionStatusChange(rmLocal.GetString("readingItemWarehouseDetails"), perc)

                    ' One IN filter covers all items, for example items A and B give ITEMID IN
                    ' ('A','B').
                    Dim filterString As String = $"ITEMID IN ('{String.Join("','", uniqueSalesItems.Distinct.Select(Function(s) s.Replace("'", "\'")))}')"

                    ' Results arrive in pages: the first response comes from the query, and the
                    ' rest are fetched with ReadMore while NumberRemaining is above zero, each
                    ' page appended to salesItemLocationsInfo.
                    Dim itemWarehouseInfoByQueryResponse = GetIntacctResponse(Of ReadItemWarehouseInfoByQueryResponse)(New ReadItemWarehouseInfoByQuery(filterString, 1000), 0)
                    salesItemLocationsInfo = itemWarehouseInfoByQueryResponse.ItemWarehouseInfoList

                    While itemWarehouseInfoByQueryResponse.NumberRemaining > 0
                        ' For example, 1000 records read of 2500 gives 40. The Double result is
                        ' rounded when it is assigned to the Integer.
                        Dim percent As Integer = itemWarehouseInfoByQueryResponse.Count / itemWarehouseInfoByQueryResponse.TotalCount * 100
                        RaiseEvent ConnectionStatusChange(MIUtils.MessageReplace(rmLocal, "readingMoreItemWarehouseDetails", {itemWarehouseInfoByQueryResponse.NumberRemaining}), percent)
                        ' ReadMore continues the previous query by its object name rather than
                        ' repeating the filter.
                        Dim readMore As New ReadMore("ITEMWAREHOUSEINFO")
                        itemWarehouseInfoByQueryResponse = GetIntacctResponse(Of ReadItemWarehouseInfoByQueryResponse)(readMore, 0)
                        salesItemLocationsInfo.AddRange(itemWarehouseInfoByQueryResponse.ItemWarehouseInfoList)
                    End While
                End If

                For Each sal As String In uniqueSalesItems
                    iCount += 1
                    ' The third of four items reports 75.
                    perc = (iCount / uniqueSalesItems.Count) * 100

                    Dim qToXfr As Double = 0

                    RaiseEvent ConnectionStatusChange(MIUtils.MessageReplace(rmLocal, "checkingNeededQuantities", {sal}), perc)

                    ' Any warehouse record for the item counts here; this separates the "item not
                    ' found" error from the "location not active" error below.
                    Dim hasItem = salesItemLocationsInfo.FirstOrDefault(Function(item) item.ItemId = sal) IsNot Nothing

                    Dim hasItemsLoc = False
                    Dim iLocInfo As ItemWarehouseInfo

                    If hasItem Then
                        ' SingleOrDefault throws if the item has more than one record for
                        ' salesLoc; the general Catch then records an error row.
                        iLocInfo = salesItemLocationsInfo.SingleOrDefault(Function(item) item.ItemId = sal AndAlso item.WarehouseID = salesLoc)
                        hasItemsLoc = iLocInfo IsNot Nothing

                        If hasItemsLoc Then
                            Dim reorderLevel As Decimal
                            Select Case level
                                Case 1
                                    ' Level 1, not reversed: on-hand -5 gives 5, which refills to
                                    ' zero, and on-hand 8 gives 0. Reversed: on-hand 8 gives -8,
                                    ' which empties the location, and on-hand -5 gives 0.
                                    qToXfr = CDbl(iLocInfo.OnHand)

                                    If reverse Then
                                        If qToXfr < 0 Then qToXfr = 0
                                        qToXfr = -qToXfr
                                    Else
                                        If qToXfr < 0 Then
                                            qToXfr = -qToXfr
                                        Else
                                            qToXfr = 0
                                        End If
                                    End If
                                Case 2
                                    ' With nothing on hold the item is skipped entirely: no error
                                    ' rows are written, its rows keep qty 0 and the final
                                    ' adjustment is not reached.
                                    If iLocInfo.OnHold = 0 Then
                                        Continue For
                                    Else
                                        If reverse Then
                                            ' Reversed: on-hand 10 with 4 on hold gives -6. Not
                                            ' reversed: on-hand 3 with 7 on hold gives 4. Any
                                            ' other case leaves 0.
                                            If iLocInfo.OnHand > iLocInfo.OnHold Then
                                                qToXfr = CDbl(iLocInfo.OnHand - iLocInfo.OnHold)
                                                qToXfr = -qToXfr
                                            End If
                                        Else
                                            If iLocInfo.OnHand < iLocInfo.OnHold Then
                                                qToXfr = CDbl(iLocInfo.OnHold - iLocInfo.OnHand)
                                            End If
                                        End If
                                    End If
                                Case 3, 4, 5 'Order points

                                    ' Level 3 uses the minimum, 4 the reorder point and 5 the
                                    ' maximum. For example, level 5 with a maximum of 50 and 20 on
                                    ' hand gives 30; reversed with 60 on hand it gives -10.
                                    reorderLevel = GetICReorderLevel(level, iLocInfo)
                                    If reverse Then
                                        If iLocInfo.OnHand > reorderLevel Then
                                            qToXfr = CDbl(iLocInfo.OnHand - reorderLevel)
                                            qToXfr = -qToXfr
                                        End If
                                    Else
                                        If iLocInfo.OnHand < reorderLevel Then
                                            qToXfr = CDbl(reorderLevel - iLocInfo.OnHand)
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                    ' Single quotes are doubled so that item IDs containing an apostrophe still
                    ' form a valid Select expression.
                    Dim iRows() As DataRow = procTable.Select($"sales = '{sal.Replace("'", "''")}'")
                    ' Declared outside the inner loop so that, after the loop, it still points at
                    ' the last row visited, which receives the leftover quantity.
                    Dim row As DataRow
                    For Each row In iRows

                        ' Without item data each matching row gets its own error row naming both
                        ' the sales item and that row's itemId.
                        If Not hasItem Then
                            'add error
                            InsertErrRow(errTable, 3, "", MIUtils.MessageReplace(rmLocal, "IntacctItemNotFound", {sal, row("itemId")}), 0, "", "", False)
                            row("qty") = 0
                        ElseIf Not hasItemsLoc Then
                            'add error
                            InsertErrRow(errTable, 3, "", MIUtils.MessageReplace(rmLocal, "ItemLocationNotActive", {sal, row("itemId"), salesLoc}), 0, "", "", False)
                            row("qty") = 0
                        Else 'We have to manage the reverse transaction here also.
                            ' A negative amount goes whole onto the first row, with no stock
                            ' check, and the loop stops.
                            If qToXfr < 0 Then
                                row("qty") = qToXfr 'since sum(quantity) is negative here there is no need to test it for being >qStk.
                                'Only handle one sales item at a time for now.
                                'So once we set the sales order to the qty Transferred we need to set qToXfr to 0
                                qToXfr = 0
                                Exit For
                            Else
                                ' Rows are filled in order up to their qStk. With 10 to move and
                                ' qStk of 4, 3 and 8, the first two rows get 4 and 3 and the third
                                ' gets the remaining 3. Rows whose qStk is 0 or less are passed
                                ' over.
                                If row("qStk") >= qToXfr Then
                                    row("qty") = qToXfr
                                    'Only handle one sales item at a time for now.
                                    'So once we set the sales order to the qty Transferred we need to set qToXfr to 0
                                    qToXfr = 0
                                    Exit For
                                ElseIf row("qStk") > 0 Then
                                    row("qty") = row("qStk")
                                    qToXfr -= row("qStk")
                                End If
                            End If
                        End If
                    Next
                    ' The remainder is non-zero only when the loop ran out of rows before the
                    ' quantity was used up. For example, qStk of 4 and 3 against 10 leaves 3, so
                    ' the last row ends at 6, above its stock.
                    If row IsNot Nothing Then
                        'Only handle one sales item at a time for now.
                        'The last row updated gets the full amount
                        row("qty") += qToXfr
                    End If
                Next
            Catch exInt As IntacctResponseException
                ' Service errors are logged in detail; any other exception becomes one generic row
                ' carrying its message.
                logErrors(exInt.Errors)
            Catch ex As Exception
                InsertErrRow(errTable, 0, "", "An unexpected error occurred", 0, ex.Message, "", False)
            Finally
                RaiseEvent ConnectionClosed()
            End Try

            ' errTable holds every row this call added, along with whatever it already held.
            UpdateQuantitiesForTransfer = errTable
        End If
    End Function
#End Region
#End Region

#End Region

#Region "Functions"

    ''' <summary>
    ''' Maps a transfer level to a warehouse quantity. Any level other than 3, 4 or 5 yields 0.
    ''' </summary>
    Friend Function GetICReorderLevel(lev As Integer, salesItemLocationInfo As ItemWarehouseInfo) As Decimal
        'Pull in reorder levels from salesdb to IC inventory location data.
        Dim retval As Decimal = 0
        Select Case lev
            Case 5
                retval = salesItemLocationInfo.MaxStockQty
            Case 3
                retval = salesItemLocationInfo.MinStockQty
            Case 4
                retval = salesItemLocationInfo.ReorderPoint
        End Select
        Return retval
    End Function

#Region "Overrides"

    ''' <summary>
    ''' These capability answers are constants and make no service call, so they depend only on this
    ''' class and not on the connected company.
    ''' </summary>
    Public Overrides Function AutoSynchCurrency() As Boolean
        Return True
    End Function

    Public Overrides Function CanBrowseCompanyFile() As Boolean
        Return False
    End Function

    Public Overrides Function CanCreateSalesOrders() As Boolean
        Return True
    End Function

    Public Overrides Function CanGetInvoiceDueDate() As Boolean
        Return True
    End Function

    Public Overrides Function CanInvoicePO() As Boolean
        Return True
    End Function

    Public Overrides Function CanInvoiceTaxes() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadCustomers() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadInventoryMaxLevel() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadInventoryMinLevel() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadInventoryOnSalesOrderLevel() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadInventoryReorderLevel() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadSalesEstimates() As Boolean
        Return True
    End Function

    Public Overrides Function CanSelectCompanyFromList() As Boolean
        Return False
    End Function

    Public Overrides Function CanShowNativeSalesOrders() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The isWebApp argument is ignored, so the answer is the same for every caller.
    ''' </summary>
    Public Overrides Function CanSpecifySalesLocation(Optional isWebApp As Boolean = False) As Boolean
        Return True
    End Function

    Public Overrides Function CanSpecifySalesOrderItemLocations() As Boolean
        Return True
    End Function

    Public Overrides Function CanSynchCurrency() As Boolean
        Return True
    End Function

    Public Overrides Function CanTransferToSales() As Boolean
        Return True
    End Function

    Public Overrides Function IsAccountingSoftwareInstalled() As Boolean
        Return True 'No client component to check for
    End Function

    Public Overrides Function NeedsCredentials() As Boolean
        Return True
    End Function

    Public Overrides Function RequiresFullSLTAssignment() As Boolean
        Return True
    End Function

    Public Overrides Function RequiresSLTRangeFlag() As Boolean
        Return True
    End Function

    Public Overrides Function UsingMulticurrency() As Boolean
        Return True
    End Function
#End Region

#End Region

#Region "PART 3"
#Region "Overrides"

    ''' <summary>
    ''' Creates an item from a template's type and cost method, updates an existing item when
    ''' modifyExisting is set, or warns when it already exists. It returns itemName when the item
    ''' exists or was written, and Nothing when the template is missing or a kit, or on any
    ''' exception.
    ''' </summary>
    Public Overrides Function AddInventoryItem(itemName As String, descr As String, cost As Decimal, unitOfMeasure As String, templateItem As String, modifyExisting As Boolean, Optional extendedDescription As String = "") As String
        Dim rtnVal As String = Nothing

        Try
            ' A blank or whitespace-only description falls back to the item name. A Nothing
            ' description makes Trim throw, and the general Catch records that.
            descr = If(String.IsNullOrEmpty(descr.Trim), itemName, descr)

            ' Nothing here means the item does not exist, and that choice decides which branch
            ' below runs.
            Dim checkItem As Item = GetSalesItem(itemName)
            If modifyExisting AndAlso checkItem IsNot Nothing Then
                ' The update is addressed by RecordNo and overwrites Name with descr, and
                ' Description with extendedDescription, even when that is empty. Cost and unit are
                ' overwritten too.
                Dim updateIntacctItem As New UpdateItem(checkItem.RecordNo)
                updateIntacctItem.Name = descr
                updateIntacctItem.Cost = cost
                updateIntacctItem.Unit = unitOfMeasure
                updateIntacctItem.Description = extendedDescription
                GetIntacctResponse(Of CreateObjectResponse)(updateIntacctItem, 0)
                rtnVal = itemName
            ElseIf Not modifyExisting AndAlso checkItem IsNot Nothing Then
                ' Still returns itemName, so the caller can treat the existing item as usable even
                ' though a row is recorded.
                InsertErrRow(errTable, 3, "", MIUtils.MessageReplace(rmLocal, "IntacctItemAlreadyExists", {checkItem.ID}), 0, "", "", False)
                rtnVal = itemName
            ElseIf checkItem Is Nothing Then
                Dim templItem As Item = GetSalesItem(templateItem)
                If templItem IsNot Nothing Then
                    ' A kit template is refused and rtnVal stays Nothing.
                    If templItem.Type = Item.ItemType.Kit Then
                        InsertErrRow(errTable, 0, "", rmLocal.GetString("templateItemCannotBeKit"), 0, "", "", False)
                    Else
                        ' Only Type and CostMethod come from the template; name, description, cost
                        ' and unit come from the arguments.
                        Dim itemToAdd As New Item(itemName, descr, templItem.Type, cost, templItem.CostMethod, unitOfMeasure, extendedDescription, "")
                        Dim intFunction As New CreateItem(itemToAdd)
                        GetIntacctResponse(Of CreateObjectResponse)(intFunction, 0)
                        rtnVal = itemName
                    End If
                Else
                    InsertErrRow(errTable, 0, "", rmLocal.GetString("templateItemNotFound"), 0, "", "", False)
                End If
            Else
                'Item already exists
                InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "IntacctItemAlreadyExists", {checkItem.ID}), 0, "", "", False)
            End If

        Catch exInt As IntacctResponseException
            ' The heading text is passed along with the service errors so they appear under it.
            logErrors(rmLocal.GetString("errorAddingInventoryItem"), exInt.Errors)
        Catch ex As Exception
            ' Only the generic text is recorded here; the exception message is not kept.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("errorAddingInventoryItem"), 0, "", "", False)
        End Try

        Return rtnVal
    End Function

#Region "Ledger Entry"
    ''' <summary>
    ''' Builds one GL transaction per ProcTbl0 header row, with lines from the ProcTbl1 rows whose
    ''' entry matches. It creates the jobs that are referenced but missing, then posts everything to
    ''' the period-end journal. Posting is either one request, or batches of N when a single
    ''' -SplitIntacctPosts:N switch is on the command line. consolidation picks the memo format.
    ''' Returns errTable.
    ''' </summary>
    Public Overrides Function AddLedgerEntriesFromDS(subledgerDS As System.Data.DataSet, consolidation As Integer) As DataTable
        Dim iCount As Integer = 0
        Dim perc As Double
        Dim statMsg As String
        Dim gnrlErrStr As String = rmLocal.GetString("errorAddingGLEntry")

        'INTACCT KLUDGE EXPRESS FOR INTACCT INVOICES ONLY VENDORS/APY
        Dim splVendors As New Dictionary(Of String, List(Of Vendor))

        ' Collects every non-blank job ID, including repeats, and later holds only those that must
        ' be created.
        Dim jobIds As New List(Of String)
        Dim vendorsNotFound As New List(Of String)

        Dim transactions As New List(Of CreateGLTransaction)

        Try
            If subledgerDS.Tables("ProcTbl0").Rows.Count > 0 Then
                ' Every transaction goes to this one journal. Building is skipped entirely when
                ' HasErrors is already true.
                Dim periodEndJournal = Service.GetPeriodEndJournal

                If Not HasErrors Then
                    For Each tbRow As DataRow In subledgerDS.Tables("ProcTbl0").Rows
                        Dim journalNumber As Integer = CInt(tbRow("jrnlNo"))
                        ' The percentage is taken before the counter moves, so four headers report
                        ' 0, 25, 50 and 75.
                        perc = (iCount / subledgerDS.Tables("ProcTbl0").Rows.Count) * 100
                        iCount += 1
                        statMsg = MIUtils.MessageReplace(rmLocal, "preparingTransactionsToSend", {subledgerDS.Tables("ProcTbl0").Rows.Count.ToString})

                        RaiseEvent ConnectionStatusChange(statMsg, perc)

                        Dim gRec As New CreateGLTransaction
                        gRec.CreationDate = CDate(tbRow("tranDt"))
                        gRec.JournalID = periodEndJournal
                        gRec.Description = MIUtils.MessageReplace(rmLocal, "glEntryDescription", {gRec.CreationDate.ToShortDateString, journalNumber.ToString})

                        Dim dmnsn As String = "" 'This is the job id to be written in the class field

                        ' A DBNull supplier becomes an empty string, which skips the vendor lookup
                        ' for every line of this header.
                        Dim vendorId As String = If(IsDBNull(tbRow("suplId")), "", tbRow("suplId"))
                        If Not IsDBNull(tbRow("jobId")) Then
                            dmnsn = CStr(tbRow("jobId"))
                            dmnsn = dmnsn.Trim
                            If dmnsn <> "" Then
                                jobIds.Add(dmnsn)
                            End If
                        End If
                        ' Header and detail rows are linked by entry, for example entry 12 gives
                        ' the filter entry = 12.
                        Dim gFilter As Object = "entry = " & CDbl(tbRow("entry")).ToString
                        Dim adjRows() As DataRow = subledgerDS.Tables("ProcTbl1").Select(gFilter)

                        If adjRows.Length > 0 Then

                            Dim detSt = ""

                            'We need to package the DESC with additional inforrmation from the tbRow
                            Select Case consolidation
                                Case 0 'No Consolidation
                                    ' The memo takes its entry number from the text before the
                                    ' first "/" in the first detail's desc, so "42/..." gives
                                    ' ENTRY: 42. Text that is not numeric there throws, and the
                                    ' general Catch handles it.
                                    Dim dtlAr As String() = CStr(adjRows(0).Item("desc")).Split("/")
                                    detSt = rmLocal.GetString("consolidation0") & ", USER: " & tbRow("userId") & ", DATE: " & CDate(tbRow("tranDt")).ToShortDateString & ", ENTRY: " & CInt(dtlAr(0)).ToString & ", JOURNAL: " & journalNumber.ToString
                                    detSt &= ", COMMENT: " & tbRow("comment")
                                ' Every line of a transaction shares this memo. A consolidation
                                ' value outside 0 to 3 leaves the memo empty.
                                Case 1 'Consolidate by job
                                    detSt = rmLocal.GetString("consolidation1") & ", DATE: " & CDate(tbRow("tranDt")).ToShortDateString & ", JOURNAL: " & journalNumber.ToString & ", COMMENT: " & tbRow("comment")
                                Case 2 'Consolidate by item
                                    detSt = rmLocal.GetString("consolidation2") & ", DATE: " & CDate(tbRow("tranDt")).ToShortDateString & ", JOURNAL: " & journalNumber.ToString & ", COMMENT: " & tbRow("comment")
                                Case 3 'Consolidate by job and item
                                    detSt = rmLocal.GetString("consolidation3") & ", DATE: " & CDate(tbRow("tranDt")).ToShortDateString & ", JOURNAL: " & journalNumber.ToString & ", COMMENT: " & tbRow("comment")
                            End Select
                            For Each adjRow As DataRow In adjRows
                                Dim gLine As New GLEntry

                                ' Account, amount and date come from each detail row, while the
                                ' memo and job ID are shared across the header.
                                gLine.AccountNumber = adjRow("acctId")
                                gLine.Amount = adjRow("Amnt")
                                gLine.CreationDate = adjRow("tranDt")
                                gLine.Memo = detSt
                                gLine.JobID = dmnsn

                                If Not String.IsNullOrEmpty(vendorId) Then

                                    Dim votes As List(Of Vendor)

                                    ' Vendors are matched by name with GetVendorsLike; the result
                                    ' is cached even when it is empty.
                                    If Not splVendors.ContainsKey(vendorId) Then
                                        'This line is going to hurt...
                                        'Find any vendors that have a name like the one in the Suppliers table.
                                        votes = GetVendorsLike(vendorId)
                                        splVendors.Add(vendorId, votes)
                                    Else
                                        votes = splVendors.Item(vendorId)
                                    End If

                                    ' Only an exact single match is used. With no match or several
                                    ' matches the line posts without a supplier, and the ID is
                                    ' listed once in the final warning.
                                    If votes.Count = 1 Then
                                        gLine.SupplierID = votes(0).Id
                                    Else
                                        If Not vendorsNotFound.Contains(vendorId) Then vendorsNotFound.Add(vendorId)
                                    End If
                                End If

                                gRec.GLEntries.Add(gLine)
                            Next

                        End If

                        ' A header with no matching detail rows produces no transaction.
                        If gRec.GLEntries.Count > 0 Then transactions.Add(gRec)

                        ' Stops after the header on which an error first appears. The check below
                        ' then keeps anything already built from being posted.
                        If HasErrors Then Exit For 'On first error abort. 
                    Next
                End If
            End If
            If Not HasErrors Then

                If transactions.Count > 0 Then

                    Dim listOfFunctions As New List(Of IIntacctFunction)

                    ' Replaces the list with the job IDs that findMissingObjects returns; each of
                    ' those gets a create function queued ahead of the GL transactions.
                    jobIds = findMissingObjects(jobIds, MIIntacctInterface.WrittenAsDimensions.JOBS)

                    If HasErrors Then
                        ' Finally still runs on this early exit, so ConnectionClosed and the
                        ' vendor warning still happen.
                        Service.Clear()
                        AddLedgerEntriesFromDS = errTable
                        Exit Function
                    Else
                        For Each jobId As String In jobIds
                            Dim createFunction As IIntacctFunction = getCreateFunction(jobId, MIIntacctInterface.WrittenAsDimensions.JOBS, subledgerDS.Tables("ProcTbl0"))
                            listOfFunctions.Add(createFunction)
                        Next
                    End If

                    ' Discards whatever the lookups left queued, so only the functions added below
                    ' are sent.
                    Service.Clear()

                    Dim SplitPosts As Boolean = False
                    Dim SetSplitMax As Integer = Integer.MaxValue
                    Dim switchCount As Integer = 0

                    ' The prefix match ignores case. "-SplitIntacctPosts:50" gives batches of 50,
                    ' while a missing or non-numeric number keeps Integer.MaxValue, which means
                    ' one batch.
                    For Each param As String In Environment.GetCommandLineArgs
                        If param.StartsWith("-SplitIntacctPosts:", True, System.Globalization.CultureInfo.CurrentCulture) Then
                            switchCount += 1
                            SplitPosts = True
                            Dim tempInt As Integer
                            If Integer.TryParse(param.Split(":")(1), tempInt) Then SetSplitMax = tempInt
                        End If
                    Next

                    'If there are multiple instances of the "-SplitIntacctPosts" switch, split posts by the default behavior and ignore the number passed in to the switch.
                    If switchCount > 1 Then
                        SplitPosts = False
                        SetSplitMax = Integer.MaxValue
                    End If

                    If Not SplitPosts Then

                        ' Job creations are queued before the GL transactions, so the job records
                        ' come ahead of the entries that name them in the same request.
                        Service.BeginTransaction()

                        For Each func As IIntacctFunction In listOfFunctions
                            Service.AddFunction(func)
                        Next

                        For Each trns As CreateGLTransaction In transactions
                            Service.AddFunction(trns)
                        Next

                        Service.EndTransaction()

                        RaiseEvent ConnectionStatusChange(rmLocal.GetString("glPosting"), 0)
                        ' A failed commit is logged, not thrown, and the method carries on to
                        ' return errTable.
                        Dim response = TryServiceCommit(0)
                        If Not response.Success Then
                            logErrors(gnrlErrStr, response.Errors)
                        End If
                    Else

                        ' The count runs across both loops, so a batch can mix job creations and
                        ' transactions. With N = 3, two jobs and five transactions are sent as
                        ' [j1, j2, t1], [t2, t3, t4] and [t5]. N of 0 or less commits each action
                        ' alone.
                        Dim actionCount As Integer = 0

                        Service.BeginTransaction()

                        For Each func As IIntacctFunction In listOfFunctions
                            actionCount += 1
                            Service.AddFunction(func)
                            If actionCount >= SetSplitMax Then
                                actionCount = 0
                                Service.EndTransaction()
                                Dim response = TryServiceCommit(0)
                                If Not response.Success Then
                                    logErrors(gnrlErrStr, response.Errors)
                                End If
                                ' Each batch is committed, cleared and reopened on its own. A
                                ' failed batch is logged, and later batches are still sent.
                                Service.Clear()
                                Service.BeginTransaction()
                            End If
                        Next

                        For Each trns As CreateGLTransaction In transactions
                            actionCount += 1
                            Service.AddFunction(trns)
                            If actionCount >= SetSplitMax Then
                                actionCount = 0
                                Service.EndTransaction()
                                Dim response = TryServiceCommit(0)
                                If Not response.Success Then
                                    logErrors(gnrlErrStr, response.Errors)
                                End If
                                Service.Clear()
                                Service.BeginTransaction()
                            End If
                        Next

                        ' Commits the partial last batch. When the count is zero the open
                        ' transaction is closed with nothing committed.
                        If actionCount > 0 Then
                            Service.EndTransaction()
                            Dim response = TryServiceCommit(0)
                            If Not response.Success Then
                                logErrors(gnrlErrStr, response.Errors)
                            End If
                        Else
                            Service.EndTransaction()
                        End If

                    End If

                End If

            End If

            ' Clears the request container after posting so no functions carry over to the next
            ' call.
            Service.Clear()

        Catch exInt As IntacctResponseException
            logErrors(exInt.Errors)
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", gnrlErrStr, 0, ex.Message, "", False)
        Finally
            ' Runs on success, failure and early exit alike, clearing the queue and reporting
            ' closure.
            RaiseEvent ConnectionClosed()
            'Clear the request transaciton container 
            Service.Clear()

            ' Supplier IDs that did not match exactly one vendor are reported once, joined with ",
            ' ".
            If vendorsNotFound.Count > 0 Then InsertErrRow(errTable, 3, "", MIUtils.MessageReplace(rmLocal, "warnInvalidVendors", {vendorsNotFound.ToArray.ConcatWith(", ")}), 0, "", "", False)
        End Try

        ' The early Exit Function above returns errTable as well.
        AddLedgerEntriesFromDS = errTable
    End Function

    Public Overrides Sub AddLedgerEntry(memo As String, creditAccountName As String, creditAmount As Decimal, debitAccountName As String, debitAmount As Decimal, tranDate As Date)
    End Sub


#End Region
#End Region
#End Region
End Class
