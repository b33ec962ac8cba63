Imports Infragistics.Win.UltraWinGrid
Imports System.Math
Imports System.ServiceModel
Imports System.Net.NetworkCredential
Imports System.Runtime.Caching
Imports Intuit.Ipp.Core
Imports Simply.ConnectionManager.ServiceClient
Imports Simply.ConnectionManager.Service
Imports CalmeRia.CalvoVan
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports Toolkit

Partial Public Class MIQBOInterface
    Inherits MIAccountingInterface

#Region "Accounting Transfer"

    ''' <summary>
    ''' Posts one account group and returns False only when a lookup fails or errTable has rows.
    ''' If the service returned no document, it still returns True but records no id and makes
    ''' no journal entry. On success qboTxnIds gets one entry, keyed by transAcctId, with a
    ''' value prefixed "Bill:" or "VendorCredit:".
    ''' </summary>
    Private Function transferToSales(lineItemDetails As List(Of QBOLine), totalAmount As Decimal, transDate As Date, refId As String, reverse As Boolean, transAcctId As String, transAcctName As String, ByRef qboTxnIds As Hashtable, salesLoc As Object) As Boolean

        Dim APAccRef As QBOReferenceType = getAPAccountRef()
        ' This tests the whole errTable, so rows added earlier by the caller, such as
        ' negative-cost or missing-item messages, also end the transfer here.
        If errTable.Rows.Count > 0 Then Return False

        ' The vendor is created first so that the lookup by SBMVendorName can find it.
        CreateSBMVendor()
        Dim vendorRef As QBOReferenceType = getVendorRef(SBMVendorName)
        If vendorRef Is Nothing OrElse errTable.Rows.Count > 0 Then Return False

        Dim salesLocRef As QBOReferenceType = Nothing
        ' A DBNull or empty location leaves salesLocRef Nothing, so no DepartmentRef is set on
        ' the document.
        If Not IsDBNull(salesLoc) AndAlso Not String.IsNullOrEmpty(CStr(salesLoc)) Then
            salesLocRef = getLocationRef(salesLoc)
            If errTable.Rows.Count > 0 Then Return False
            ' The lookup raised no error but found no match, so a user-facing message is added
            ' instead.
            If salesLocRef Is Nothing Then
                Dim strMsg As String = MIUtils.MessageReplace(rmLocal, "salesLocationDoesntExist", salesLoc)
                InsertErrRow(errTable, 0, "", strMsg)
                Return False
            End If
        End If

        ' Makes sure a Checking account exists. If an existing account with that name is not a
        ' bank account, the transfer is rejected below, because the bill payment draws on it.
        CreateAccount("1020", "Checking", gGLAcctTypes.bank)
        Dim bankAccount As QBOAccount = getAccount("Checking")
        If errTable.Rows.Count > 0 Then Return False
        If bankAccount.AccountType <> Enums.AccountTypeEnum.Bank Then
            Dim strMsg As String = MIUtils.MessageReplace(rmLocal, "invalidAccountType", _
                bankAccount.Name, bankAccount.AccountType.ToString.ParseByCase, Enums.AccountTypeEnum.Bank.ToString)
            InsertErrRow(errTable, 0, "", strMsg)
            Return False
        End If

        If reverse Then

            Dim vendorCredit As New QBOVendorCredit() With { _
                .TxnDate = transDate, _
                .DocNumber = "SBMTRANSFER", _
                .PrivateNote = refId, _
                .VendorRef = vendorRef, _
                .APAccountRef = APAccRef}
            If salesLocRef IsNot Nothing Then vendorCredit.DepartmentRef = salesLocRef

            ' Line stays unset when every row in the group was skipped, for example because
            ' all of its items were missing.
            If lineItemDetails.Any Then vendorCredit.Line = lineItemDetails

            ' Cleared so that a result left over from an earlier group cannot be taken for
            ' this request.
            _newlyCreatedVendorCredit = Nothing
            If RefreshService(_service, _callback) Then
                _vendorCreditCreationInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("creatingVendorCredit"))
                _service.CreateVendorCredit(vendorCredit)
                waitForServiceResults(Function() Not _vendorCreditCreationInProgress)
            End If

            If _newlyCreatedVendorCredit IsNot Nothing Then
                qboTxnIds.Add(transAcctId, "VendorCredit:" & _newlyCreatedVendorCredit.Id)
                ' The journal amount is positive with two decimals, for example -123.456
                ' becomes 123.46.
                totalAmount = Abs(Round(totalAmount, 2))
                ' For reversals the AP account and the transfer account take the two account
                ' positions, where a bill uses the transfer account and the bank.
                createOffsetJournalEntry(transDate, totalAmount, vendorRef, APAccRef, getAccountRef(transAcctName))
            End If

        Else

            ' The home currency code from options is applied to both the bill and its payment.
            Dim homeCur As New QBOReferenceType() With {.Value = CStr(MIConfigManager.Options("homeCur"))}

            Dim bill As New QBOBill() With { _
                .TxnDate = transDate, _
                .DocNumber = "SBMTRANSFER", _
                .PrivateNote = refId, _
                .VendorRef = vendorRef, _
                .APAccountRef = APAccRef, _
                .DueDate = transDate, _
                .CurrencyRef = homeCur}
            If salesLocRef IsNot Nothing Then bill.DepartmentRef = salesLocRef

            If lineItemDetails.Any Then bill.Line = lineItemDetails

            _newlyCreatedBill = Nothing
            If RefreshService(_service, _callback) Then
                _billCreationInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("creatingBill"))
                _service.CreateBill(bill)
                waitForServiceResults(Function() Not _billCreationInProgress)
            End If

            If _newlyCreatedBill IsNot Nothing Then
                ' Create a payment for the AP bill, and then create a journal entry to offset the intake in transAcct
                qboTxnIds.Add(transAcctId, "Bill:" & _newlyCreatedBill.Id)
                totalAmount = Abs(Round(totalAmount, 2))
                ' A zero total skips both the payment and the journal entry, but the bill id
                ' is already recorded.
                If totalAmount > 0 Then
                    Dim bankRef As New QBOReferenceType() With {.name = bankAccount.Name, .Value = bankAccount.Id}
                    Dim paymentHeader As New QBOBillPayment() With { _
                        .VendorRef = vendorRef, _
                        .APAccountRef = APAccRef, _
                        .TxnDate = transDate, _
                        .PayType = Enums.BillPaymentTypeEnum.Check, _
                        .BillPaymentCheck = New QBOBillPaymentCheck() With { _
                            .PrintStatus = Enums.PrintStatusEnum.NeedToPrint, _
                            .BankAccountRef = bankRef _
                        }, _
                        .TotalAmt = totalAmount, _
                        .CurrencyRef = homeCur _
                    }

                    ' One payment line linked to the new bill applies the whole total to that
                    ' bill.
                    Dim paymentDetail As New QBOLine() With {.Amount = totalAmount}
                    Dim linkedTxn As New QBOLinkedTxn() With {.TxnId = _newlyCreatedBill.Id, .TxnType = Enums.TxnTypeEnum.Bill}
                    paymentDetail.LinkedTxn = New List(Of QBOLinkedTxn)({linkedTxn})
                    paymentHeader.Line = New List(Of QBOLine)({paymentDetail})

                    _newlyCreatedBillPayment = Nothing
                    If RefreshService(_service, _callback) Then
                        _billPaymentCreationInProgress = True
                        ChangeConnectionStatus(rmLocal.GetString("creatingBillPayment"))
                        _service.CreateBillPayment(paymentHeader)
                        waitForServiceResults(Function() Not _billPaymentCreationInProgress)
                    End If

                    ' Once the payment is created, offsets the transfer account against the bank
                    ' account that the payment was drawn from.
                    If _newlyCreatedBillPayment IsNot Nothing Then createOffsetJournalEntry(transDate, totalAmount, vendorRef, getAccountRef(transAcctName), bankRef)
                End If
            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns errTable, and an empty table means success. qboTxnIds is replaced with a new
    ''' table that holds one entry per account group posted. procTable rows may have qty set to
    ''' zero when they are rejected.
    ''' </summary>
    Public Overrides Function TransferRangeToSales(ByRef procTable As DataTable, transDate As Date, refId As String _
    , reverse As Boolean, ByRef qboTxnIds As Hashtable) As DataTable

        ' Checks the service connection before anything else is read or posted.
        If Not IsQBOConnected(True) Then Return errTable

        ' Verify that the table contains entries to be transferred.
        Dim hasTransacions As Boolean = False
        For Each miDr As DataRow In procTable.Rows
            If miDr("qty") <> 0D Then
                hasTransacions = True
                Exit For
            End If
        Next
        ' A table whose quantities are all zero is not an error, so it returns the unchanged
        ' errTable.
        If Not hasTransacions Then Return errTable
        If Not IsLoggedOn Then
            If Not LogOn() Then Return errTable
        End If

        ' Stops when transDate falls on or before the book close date check's limit, with the
        ' reason left in errTable.
        If checkBookCloseDateBeforePosting(transDate) Then Return errTable

        ' Make sure that Inventory and WIP accounts line up with their respective "+/-" account.
        CheckMatchingGLAccounts(procTable, Me)

        Try

            ' Account problems found here stop the run before any classes or documents are
            ' created.
            CheckTransAccounts(procTable)
            If errTable.Rows.Count > 0 Then Return errTable

            ' Collect classes and build maps to QBO classRefs
            CreateNeededClasses(procTable)

            Dim acctList As New ArrayList
            Dim salesItems As New List(Of String)
            ' Passed into every progress message as the document kind, for reversals as well.
            Dim cntAcct As String = "bill"

            ' Go through the datarows, building a bill lineitem for each account listed
            For Each dr As DataRow In procTable.Rows
                ' acctList keeps accounts in the order they are first seen, so groups are
                ' posted in that order.
                If Not acctList.Contains(dr("acctId")) Then
                    ' Since we're dealing with a flat datatable, these will come one at a time, and we can add
                    ' the account to the list in the order that we find it
                    acctList.Add(dr("acctId"))
                End If
                ' Duplicates and zero-quantity rows are included, so all items are fetched in
                ' one call.
                salesItems.Add(dr("sales"))
            Next

            ' Build a list of the QBO items that we'll be using
            Dim qboItems As List(Of QBOItem) = getAllItemRecords(salesItems, False, True)
            ' Nothing means the item query failed, while an empty list means no items matched;
            ' each case gets its own message.
            If qboItems Is Nothing Then
                ' Not able to retrieve items from QBO
                InsertErrRow(errTable, 0, "", rmLocal.GetString("errorGettingItems"))
                Return errTable
            ElseIf Not qboItems.Any Then
                InsertErrRow(errTable, 0, "", rmLocal.GetString("qboItemsNotFound"))
                Return errTable
            End If

            ' Replaces whatever table the caller passed in.
            qboTxnIds = New Hashtable

            ' Process each Account group
            For Each acctId As String In acctList

                ' Re-selects this account's rows, leaving out zero-quantity ones.
                Dim accDrs() As DataRow = procTable.Select(String.Format("acctId = '{0}' AND qty <> 0", acctId))
                If accDrs.Length = 0 Then Continue For

                ' Build a vendorcredit line item for each linear grid result
                Dim totalAmount As Decimal = 0D
                Dim lineItemDetails As New List(Of QBOLine)
                Dim cnt As Integer = 0
                For Each dr As DataRow In accDrs

                    Dim strMsg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, _
                        "creatingBillForTransfer", cntAcct, CStr(dr("sales")))
                    ' The percentage is taken before cnt is incremented, so four rows report
                    ' 0, 25, 50 and 75.
                    Dim pct As Double = (CDbl(cnt) / CDbl(accDrs.Count)) * 100.0
                    ChangeConnectionStatus(strMsg, pct)
                    cnt += 1

                    ' Negative cost is rejected only when not reversing. Setting qty to zero
                    ' marks the row in the caller's table as not transferred.
                    If Not reverse AndAlso dr("cost") < 0D Then
                        ' If we're transferring inventory in the sales module, we don't want to allow that
                        ' to be zeroed out in accounting. If it does, then warning messages need to be sent.
                        strMsg = MIUtils.MessageReplace(rmLocal, "qboNegativeItemCost", dr("sales"))
                        InsertErrRow(errTable, 0, "", strMsg)
                        dr("qty") = 0D
                        Continue For
                    End If

                    ' Look for this sales item
                    Dim qboItem As QBOItem = qboItems.SingleOrDefault(Function(i) i.Name = CStr(dr("sales")))
                    If qboItem Is Nothing Then
                        ' Item wasn't found. Send an error.
                        InsertErrRow(errTable, 0, "", IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, _
                                                                                                 "qboItemNotFound", CStr(dr("sales"))))
                        Continue For
                    End If

                    ' Create new line item and add to holding list
                    Dim unitCost As Decimal = Abs(Round(dr("cost"), 2))
                    totalAmount += unitCost

                    Dim itemBasedExpenseLine As QBOLine = buildItemBasedExpenseLineDetail _
                        (CDec(dr("qty")), qboItem, unitCost, dr("salesLoc"), dr("jobId"), dr("jobName"))
                    lineItemDetails.Add(itemBasedExpenseLine)
                Next
                ' The location is taken from the first row of this group.
                If Not transferToSales(lineItemDetails, totalAmount, transDate, refId, reverse, acctId, _
                                       CStr(accDrs(0)("acctName")), qboTxnIds, accDrs(0)("salesLoc")) Then
                    Return errTable
                End If

            Next
        Catch ex As Exception
            ' Groups posted before the exception stay posted, and their ids remain in
            ' qboTxnIds.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") & ex.Message)
        Finally
            ' Runs on every exit from the Try, including the early returns.
            CloseConnectionStatus()
        End Try

        Return errTable

    End Function

#End Region

#Region "Cost Visibility"


    ''' <summary>
    ''' soId is split on "|": the first part is the transaction id, and an optional third part
    ''' names the sales transaction type. Returns notEnabled, noDataToUpdate or failed early,
    ''' otherwise completed, even after errors, which are shown to the user.
    ''' </summary>
    Public Overrides Function UpdateSOSLTInfo(soId As String, cleanFirst As Boolean) As updateSOSLTresult


        ' No point in running this if option is not switched on.
        ' Lot Serial Tracking information is added to SO's for
        ' ease of reference.
        If MIConfigManager.GetOptionXML("sltSOSw") <> "1" Then
            Return updateSOSLTresult.notEnabled
        End If

        'Add [area] Lot/Serial Tracking Info for Sales Orders
        '           Retrieve the SLT info to be added to the SO/SR
        Dim sltList As New Dictionary(Of String, sltHistInfo)(System.StringComparer.CurrentCultureIgnoreCase)

        ' The Using block disposes the source component once the history rows have been folded
        ' into sltList.
        Using miSrcComp As New IxviLor.Client.MISourceComponent.MISourceComponent()

            Dim msc As New IxviLor.Client.MISourceComponent.MyStructureClass

            msc.TableName = "MISLHIST"
            msc.IsReadOnly = True
            msc.PageSize = -1   ' No paging
            ' Brings in the item's track type and sales item alongside each history row.
            msc.ImplicitList = "itemId@MIITEM>track;itemId@MIITEM>sales"
            ' Only include the ships, and the returns
            msc.TableFilter = String.Format("MISLHIST.xvarSOId = '{0}' AND (MISLHIST.type = 8 OR MISLHIST.type = 40) AND MISLHIST.xvarSOId IS NOT NULL", soId.Replace("'", "''"))

            miSrcComp.ListCollection.Add(msc)
            miSrcComp.CreateDataSet(False)

            ' With no history rows it returns before logging on, after an optional cleanup.
            If miSrcComp.DS.Tables(msc.TableName).Rows.Count = 0 Then
                ' Here, nothing to add. Check to see if any prior info needs to be deleted
                If cleanFirst Then
                    CleanSOSLTInfo(soId)
                End If
                Return updateSOSLTresult.noDataToUpdate
            End If

            If Not IsLoggedOn Then
                If Not LogOn() Then
                    Return updateSOSLTresult.failed
                End If
            End If

            ' Clears previously added tracking lines so that re-running does not duplicate
            ' them.
            If cleanFirst Then
                CleanSOSLTInfo(soId)
            End If

            ' Consolidate multiple items on multiple lots into one info line for
            ' each track group. The key list is composed of the itemId, lotId, trackType,
            ' and salesItem. And the sum of the transactional item/lot qty.
            For Each dr As DataRow In miSrcComp.DS.Tables("MISLHIST").Select(String.Format("xvarSOId = '{0}'", soId.Replace("'", "''")))
                ' Builds the grouping key, for example item "A", lot "L1", track 1 and sales
                ' id "widget" give "A|L1|1|WIDGET". The sales id from the history row takes
                ' precedence over the item's sales item.
                Dim itemLotKey As String = String.Format("{0}|{1}|{2}|", UtilityFunctions.NZ(dr("itemId")), UtilityFunctions.NZ(dr("lotId")), dr.Item("itemId@MIITEM>track").ToString)
                If Not IsDBNull(dr.Item("xvarSalesId")) Then
                    itemLotKey &= dr.Item("xvarSalesId").ToString.ToUpper
                ElseIf Not IsDBNull(dr.Item("itemId@MIITEM>sales")) Then
                    itemLotKey &= dr.Item("itemId@MIITEM>sales").ToString.ToUpper
                End If

                Dim itemLotQty As Decimal = dr.Item("qty")

                ' Quantities from rows of this type are subtracted from the group total.
                If dr.Item("type") = gSLTransTypes.invAdjust Then
                    itemLotQty *= -1
                End If

                If sltList.ContainsKey(itemLotKey) Then
                    sltList(itemLotKey).qty += itemLotQty
                Else
                    Dim sSalesItem As String = ""
                    If Not IsDBNull(dr.Item("xvarSalesId")) Then
                        sSalesItem &= dr.Item("xvarSalesId").ToString.ToUpper
                    ElseIf Not IsDBNull(dr.Item("itemId@MIITEM>sales")) Then
                        sSalesItem = dr.Item("itemId@MIITEM>sales").ToString.ToUpper
                    End If
                    ' The first row for a key creates the entry, with the sales item resolved
                    ' the same way as in the key.
                    sltList.Add(itemLotKey, New sltHistInfo(CStr(dr.Item("itemId")), CStr(dr.Item("lotId")), sSalesItem, CInt(dr.Item("itemId@MIITEM>track")), "", itemLotQty))
                End If
            Next
        End Using

        ' Consolidate the SLT info lines on item's salesItemID.
        Dim sltInfoLines As New SortedDictionary(Of String, sltHistInfo)
        For Each strKey As String In sltList.Keys

            ' Pick up the sales item info we collected above at 'sltList'.
            Dim histInfo As sltHistInfo = sltList.Item(strKey)

            ' First check for the lot id, or serial no. value to be added into our info line
            Dim slikInfo As String
            ' Any track value other than lot is formatted as a serial number.
            If histInfo.track = IxviLor.Globals.gItemTrack.lot Then
                Dim lotFmt = MIUtils.FormatString(CStr(IxviLor.ClientGlobals.MIConfigManager.Options("lotFmt")), histInfo.lotId)
                slikInfo = MIUtils.MessageReplace(rmLocal, "LotTrackInfoLine", histInfo.salesItem, lotFmt)
            Else
                Dim serialFmt As String = MIUtils.FormatString((CStr(IxviLor.ClientGlobals.MIConfigManager.Options("srlFmt"))), histInfo.lotId)
                slikInfo = MIUtils.MessageReplace(rmLocal, "SerialTrackInfoLine", histInfo.salesItem, serialFmt)
            End If
            ' Second, no check for the qty value to be added into our info line
            Dim qtyInfo As String = MIUtils.MessageReplace(rmLocal, "SLTInfoLineQty", MIUtils.FormatValue("qdec", histInfo.qty))

            ' The description is the prefix, then the lot or serial text, then the formatted
            ' quantity.
            histInfo.descr = String.Format("{0}{1}{2}", _
                                           rmLocal.GetString("SerialLotTrackInfoPrefix"), _
                                           slikInfo, qtyInfo)

            ' Keyed by the lot or serial text, so lines are appended sorted by that text.
            sltInfoLines.Add(slikInfo, histInfo)

        Next

        ' For example "123|x|SalesReceipt" gives estId "123" and, if the third part parses,
        ' that transaction type. An id with no "|" is used whole.
        Dim soIdVals() As String = soId.Split("|")
        Dim estId As String = soIdVals(0)
        Dim estNo As String = soIdVals(0) ' Initialize to est id. Will be swapped for est no

        ' Collect the transaction type. Multiple transaction types
        ' from the same QBO record type can be linked, so we need to know exactly which
        ' sales transaction type this was linked to.
        Dim transactionType As Enums.SalesTransactionTypeEnum = QBOMIONMap.getDefaultTransTypeFromQBORecType(Enums.RecTypeEnum.Estimate)
        ' Without a valid third part the default type for estimates is kept.
        If soIdVals.Length > 2 Then
            Dim tTypeStr As String = soIdVals(2)
            Dim tType As Enums.SalesTransactionTypeEnum
            If [Enum].TryParse(tTypeStr, tType) Then
                transactionType = tType
            End If
        End If

        Dim sGetStatusCaption As String
        Dim sGetStatusError As String
        Dim sTransactionId As String
        Dim sFindOnlySO As String
        Dim sUpdatingTransaction As String
        Dim sUnableToUpdate As String

        ' Only the resource keys differ between sales receipts and estimates; the update path
        ' is the same.
        If transactionType = Enums.SalesTransactionTypeEnum.SalesReceipt Then

            'Confirm update "SLT info for {0} items to Sales Receipt {1}"
            sFindOnlySO = "confirmAddSLTInfoToSalesReceipt"

            'Reading Sales Receipt Status
            sGetStatusCaption = "readingSalesReceiptStatus"

            'Error Reading Sales Receipt, {0}
            sGetStatusError = "errorFindingSalesReceipt"

            'Updating Sales Receipt
            sUpdatingTransaction = "updatingSalesReceipt"

            'Unable To Update Sales Receipt, {0}
            sUnableToUpdate = "unableToUpdateSalesReceipt"

        Else

            'Confirm update "SLT info for {0} items to Estimate {1}"
            sFindOnlySO = "confirmAddSLTInfoToSalesEstimate"

            'Reading Sales Estimate Status
            sGetStatusCaption = "readingSalesEstimateStatus"

            'Error Reading Sales Estimate, {0}
            sGetStatusError = "errorFindingSalesEstimate"

            'Updating Sales Estimate
            sUpdatingTransaction = "updatingSalesEstimate"

            'Unable To Update Sales Estimate, {0}
            sUnableToUpdate = "unableToUpdateSalesEstimate"

        End If

        ' Make sure that the user really wants to add this info to the SO.
        ' If more than 10 lines are involved, then give the user the option to bail.
        If sltInfoLines.Keys.Count > 10 Then
            ' Answering No returns completed with nothing changed.
            If MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, sFindOnlySO, sltInfoLines.Keys.Count.ToString, estNo), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return updateSOSLTresult.completed
            End If

        End If

        Try

            ' Find the qbo sales estimate
            sTransactionId = MIUtils.MessageReplace(rmLocal, sGetStatusCaption, estNo)
            ' sFindOnlySO is reused here to hold the formatted not-found message.
            sFindOnlySO = MIUtils.MessageReplace(rmLocal, sGetStatusError, estId)

            Dim se As Enums.SalesTransactionTypeEnum = transactionType

            Dim salesEstimate As QBOSalesTransaction = getSalesTransaction(se, sTransactionId, sFindOnlySO, estId, True)

            If salesEstimate IsNot Nothing Then
                Dim itemLines As List(Of QBOLine) = salesEstimate.Line

                ' Only item lines with a named item can be matched to sales items.
                Dim q3 As IEnumerable(Of QBOLine) = From line In itemLines _
                    Where line.DetailType = Enums.LineDetailTypeEnum.SalesItemLineDetail AndAlso Not String.IsNullOrEmpty(line.SalesItemLineDetail.ItemRef.name)

                Dim existingItems As List(Of String) = (From line In q3 Select line.SalesItemLineDetail.ItemRef.name).ToList()

                Dim needUpdate As Boolean = False
                For Each itemName As String In sltInfoLines.Keys
                    ' A tracking line is added only when its sales item already appears on the
                    ' transaction, compared without regard to case. It is appended after the
                    ' existing lines.
                    If existingItems.Contains(sltInfoLines.Item(itemName).salesItem, StringComparer.InvariantCultureIgnoreCase) Then
                        Dim newSalesItemLine As New QBOLine With { _
                            .DetailType = Enums.LineDetailTypeEnum.DescriptionOnly, _
                            .Description = sltInfoLines.Item(itemName).descr _
                        }
                        salesEstimate.Line.Add(newSalesItemLine)
                        needUpdate = True
                    End If
                Next
                ' The transaction is written back only when at least one line was added.
                If needUpdate Then
                    sUpdatingTransaction = MIUtils.MessageReplace(rmLocal, sUpdatingTransaction, estNo)
                    sUnableToUpdate = MIUtils.MessageReplace(rmLocal, sUnableToUpdate, estId)
                    updateSalesTransaction(salesEstimate, transactionType, sUpdatingTransaction, sUnableToUpdate)
                End If
            End If
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", ex.Message)
        Finally
            ' Shows any rows collected in errTable, whether the update succeeded or threw.
            MIShowErrors.CheckForErrors(errTable)
        End Try

        'Add [end] Lot/Serial Tracking Info for Sales Orders

        Return updateSOSLTresult.completed

    End Function

#End Region

End Class
