Imports System.ServiceProcess
Imports IxviLor.ClientGlobals
Imports System.Text
Imports System.Linq
Imports IxviLor.MIPolicy
Imports Interop.QBFC12
Imports System.Data.SqlClient
Imports Simply.ConnectionManagerService
Imports System.Runtime.CompilerServices
Imports System.Net.Mime

Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

#Region "Sales Transfer"
    ''' <summary>
    ''' Create transaction inside QB for an item transfer.  Returns a table containing
    '''  any errors that occurred during the transfer
    ''' </summary>
    ''' <param name="salesItem">Item ID being transferred</param>
    ''' <param name="quantity">Quantity to transfer</param>
    ''' <param name="cost">Total Cost</param>
    ''' <param name="transDate">Date of transfer</param>
    ''' <param name="refId">Another transfer ID</param>
    ''' <param name="reverse">False for a normal Item Completion, True if the on hand quantity is being reversed</param>
    ''' <param name="transAcctId">The ID of the account used for the transfer</param>
    ''' <param name="transAcctName">The name of the account used for the transfer</param>
    ''' <param name="qbTxnId">Returns the ID of the transaction created in QB</param>
    ''' <param name="jobId">ID of the job being transferred</param>
    ''' <param name="jobName">Name of the job being transferred</param>
    ''' <param name="salesLoc">Location Name</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function TransferItemToSales(ByVal salesItem As String, ByVal quantity As Decimal, ByVal cost As Decimal, _
                                       ByVal transDate As Date, ByVal refId As String, ByVal reverse As Boolean, _
                                       ByVal transAcctId As String, ByVal transAcctName As String, ByRef qbTxnId As String, _
                                       ByVal jobId As Object, ByVal jobName As Object, ByVal salesLoc As Object, Optional ByRef dtslprc As DataTable = Nothing) As DataTable
        ' A negative cost is rejected only for a forward transfer of a positive quantity; e.g.
        ' quantity 2, cost -5, reverse False fails here, while the same cost with reverse True
        ' continues.
        If cost < 0 AndAlso Not reverse AndAlso quantity > 0 Then
            InsertErrRow(errTable, 0, "", _
                               MIUtils.MessageReplace(rmLocal, "qbNegativeItemCost", New String() {salesItem}), _
                               0, "", "", False)
            Return errTable
        End If

        ' Records whether this call opened the session, so that only a session opened here is
        ' closed before returning.
        Dim mustLogOff As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Return errTable
            End If
            mustLogOff = True
        Else
            ' An existing session may hold requests left by earlier calls, and they are cleared so
            ' they are not sent along with this transfer.
            ClearRequests()
        End If
        ' Postings dated on or before the closing date are stopped; when the closing date is 31st
        ' and transDate is that same day, the transfer is still caught because the comparison is
        ' <=.
        Dim qbPrefs As IPreferencesRet = GetQBPrefs()
        If qbPrefs Is Nothing Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix"), 0, "", "", False)
            If mustLogOff Then LogOff(False)
            Return errTable
        End If
        Dim prefs As IAccountingPreferences = qbPrefs.AccountingPreferences
        If prefs.ClosingDate IsNot Nothing Then
            Dim closingDate As Date = prefs.ClosingDate.GetValue
            If transDate <= closingDate Then
                Dim errMsg2 As String = MIUtils.MessageReplace(rmLocal, "postingBeforeClosingDate", New String() {transDate.ToShortDateString(), closingDate.ToShortDateString()})
                ' In silent mode no prompt can be shown, so the closing-date problem becomes an
                ' error row and the transfer stops.
                If silent Then
                    InsertErrRow(errTable, 0, "", errMsg2, 0, "", "", False)
                    If mustLogOff Then
                        LogOff(False)
                    End If
                    Return errTable
                Else
                    ' Answering Yes lets the posting go ahead despite the closing date; only No
                    ' cancels it and records the cancellation as an error row.
                    If Windows.Forms.MessageBox.Show(errMsg2, "", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        If mustLogOff Then
                            LogOff(False)
                        End If
                        InsertErrRow(errTable, 0, "", rmLocal.GetString("postCanceledByUser"), 0, "", "", False)
                        If mustLogOff Then
                            LogOff(False)
                        End If
                        Return errTable
                    End If
                End If
            End If
        End If

        ' The account-name check is done only when the user can see its result.
        If Not silent Then
            'if this is being called by transfer items, or process one unit, and the user already imported the account and has a name mismatch, show it here too
            MIAccountingInterface.CheckMatchingGLAccounts(transAcctId, transAcctName, Me)
        End If

        ' Exceptions from any step below, including the posting itself, become a single error row
        ' prefixed by qbErrPrefix, and the Finally block closes a session this call opened.
        Try
            ' The payables account is configured by name only, so it is looked up with no ID,
            ' while the transfer account below is checked by both ID and name.
            Dim apAcct As String = MIConfigManager.GetOptionXML("QBAPAccount")
            If Not CheckAccountExists(Nothing, apAcct) Then
                Dim errMsg As String = MIUtils.MessageReplace(rmLocal, "transAccountMissing", New String() {apAcct})
                InsertErrRow(errTable, 0, "", errMsg, 0, "", "", False)
                If mustLogOff Then
                    LogOff(False)
                End If
                Return errTable
            End If
            If Not CheckAccountExists(transAcctId, transAcctName) Then
                Dim errMsg3 As String = MIUtils.MessageReplace(rmLocal, "transAccountMissing", New String() {transAcctName})
                InsertErrRow(errTable, 0, "", errMsg3, 0, "", "", False)
                If mustLogOff Then
                    LogOff(False)
                End If
                Return errTable
            End If
            'create the vendor used for these transactions
            CreateSBMVendor()
            ' CreateSBMVendor and CreateAccount report failure by adding rows to errTable rather
            ' than by a return value, so the row count is checked after each one.
            If errTable.Rows.Count > 0 Then
                If mustLogOff Then
                    LogOff(False)
                End If
                Return errTable
            End If

            'create the bank account used for the bill payments
            CreateAccount("1020", "Checking", gGLAcctTypes.gBank)
            ' The bank account named Checking made here is the one the bill payment check draws on
            ' in TransferToSales.
            If errTable.Rows.Count > 0 Then
                If mustLogOff Then
                    LogOff(False)
                End If
                Return errTable
            End If

            'if we are passing a job id, create its matching class or sub
            If Not IsNothing(jobId) AndAlso Not IsDBNull(jobId) AndAlso jobId.Trim.Length > 0 Then
                ' The class is made before posting because the transaction lines name it through
                ' ClassNameFromJob when QBClassesFromJobs is not "0".
                CreateClassFromJob(jobId, jobName)
            End If

            'transfer to sales
            TransferToSales(salesItem, quantity, cost, transDate, refId, reverse, transAcctName, qbTxnId, jobId, jobName, salesLoc)
        Catch e As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & e.Message, 0, "", "", False)
        Finally
            If mustLogOff Then
                LogOff(False)
            End If
        End Try
        ' An empty table means the transfer posted; TransferToSales signals its own failures only
        ' by adding rows here.
        Return errTable
    End Function

    ''' <summary>
    ''' Chooses one of three postings: an inventory adjustment, a vendor credit followed by an
    ''' offsetting journal entry, or a bill followed by a bill payment that settles it through the
    ''' discount account. QBTxnId is set only in the credit and bill paths, as "VendorCredit:" or
    ''' "Bill:" plus the transaction ID.
    ''' </summary>
    Private Sub TransferToSales(ByVal salesItem As String, ByVal quantity As Decimal, ByVal cost As Decimal, ByVal transDate As Date, ByVal refId As String, _
                                    ByVal reverse As Boolean, ByVal transAcctName As String, ByRef QBTxnId As String, ByVal jobId As Object, _
                                    ByVal jobName As Object, ByVal salesLoc As Object)
        ' Held as Object because the lookup can return different item kinds, so its members are
        ' reached late-bound according to the Type found.
        Dim item As Object
        'For Inventory items we'll use the QuantityOnHand field to verify that there is enough 
        'on-hand inventory to post this transfer.  For expense account items there is no equivalent field
        'so we won't check that here.
        item = GetSalesItem(salesItem)
        ' An unknown item stops the transfer with an error row before any request is built.
        If item Is Nothing Then
            InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "qbItemNotFound2", New String() {salesItem}), 0, "", "", False)
            Return
        End If
        Dim salesItemDesc As String = ""
        ' Stays 0 for non-inventory and other item kinds, which lets them pass the on-hand test
        ' that selects the adjustment path.
        Dim itemQtyOnHand As Double = 0
        ' The returned type name picks where the sales description and on-hand quantity live;
        ' kinds not listed keep an empty description.
        Select Case item.Type.GetAsString
            Case "ItemInventoryRet", "ItemInventoryAssemblyRet"
                If item.SalesDesc IsNot Nothing Then salesItemDesc = item.SalesDesc.GetValue
                If item.QuantityOnHand IsNot Nothing Then
                    itemQtyOnHand = item.QuantityOnHand.GetValue 'QtyOnHand includes committed inventory!
                End If
            Case "ItemNonInventoryRet"
                ' A non-inventory item stores its description either as SalesDesc under
                ' SalesAndPurchase or as Desc under SalesOrPurchase, depending on which form it
                ' was set up with.
                Dim nonInvItem As IItemNonInventoryRet = item
                If nonInvItem.ORSalesPurchase.ortype = ENORSalesPurchase.orspSalesAndPurchase Then
                    If nonInvItem.ORSalesPurchase.SalesAndPurchase.SalesDesc IsNot Nothing Then
                        salesItemDesc = nonInvItem.ORSalesPurchase.SalesAndPurchase.SalesDesc.GetValue
                    End If
                ElseIf nonInvItem.ORSalesPurchase.ortype = ENORSalesPurchase.orspSalesOrPurchase Then
                    If nonInvItem.ORSalesPurchase.SalesOrPurchase.Desc IsNot Nothing Then
                        salesItemDesc = nonInvItem.ORSalesPurchase.SalesOrPurchase.Desc.GetValue
                    End If
                End If

        End Select
        'logoff inside qb will not reset some flags
        'turn off multilocation capability so that this will revert properly during the log-off process
        UsingMultilocationInventory(False)
        msgSetRq.ClearRequests()
        ' With roeContinue, an error in one request does not stop the other requests in the same
        ' set from being processed.
        msgSetRq.Attributes.OnError = ENRqOnError.roeContinue
        'a negative quantity is posted as a positive quantity in the opposite direction
        If quantity < 0 Then
            ' E.g. quantity -3 with reverse False becomes quantity 3 with reverse True, so the
            ' quantity is non-negative from here on.
            reverse = Not reverse
            quantity = Math.Abs(quantity)
        End If
        ' E.g. with QBSalesTransfer "1" and 5 on hand, an adjustment is posted; with the same
        ' option but -2 on hand, or with any other option value, a credit or bill is posted
        ' instead.
        If MIConfigManager.GetOptionXML("QBSalesTransfer") = "1" AndAlso itemQtyOnHand >= 0 Then
            'Using an Inventory Adjustment to change the quantity and value of the item
            Dim invAdjRet As IInventoryAdjustmentAdd = msgSetRq.AppendInventoryAdjustmentAddRq
            invAdjRet.TxnDate.SetValue(transDate)
            ' Every transaction posted by this transfer carries the reference SBMTRANSFER, while
            ' the caller's refId goes into the memo.
            invAdjRet.RefNumber.SetValue("SBMTRANSFER")
            invAdjRet.Memo.SetValue(refId)
            invAdjRet.AccountRef.FullName.SetValue(transAcctName)
            ' Site choice: the caller's location when multilocation is in use and the location is
            ' non-blank, otherwise DefaultSite when advanced inventory was enabled, otherwise no
            ' site at all.
            If isUsingMultilocationInventory AndAlso Not IsDBNull(salesLoc) AndAlso salesLoc.Trim.Length > 0 Then
                invAdjRet.InventorySiteRef.FullName.SetValue(CStr(salesLoc))
            ElseIf AdvancedInventoryWasEnabledInQB() Then
                invAdjRet.InventorySiteRef.FullName.SetValue(DefaultSite)
            End If
            If Not IsNothing(jobId) AndAlso Not IsDBNull(jobId) AndAlso jobId.Length > 0 Then
                If MIConfigManager.GetOptionXML("QBClassesFromJobs") <> "0" Then
                    invAdjRet.ClassRef.FullName.SetValue(ClassNameFromJob(jobId, jobName)) 'Class level
                End If
            End If

            Dim invAdjLine As IInventoryAdjustmentLineAdd = invAdjRet.InventoryAdjustmentLineAddList.Append
            invAdjLine.ItemRef.FullName.SetValue(salesItem)
            ' The quantity change is signed by direction; e.g. quantity 3 gives +3 for a normal
            ' transfer and -3 for a reversal.
            Dim invQTY As Decimal = quantity
            If reverse = True Then
                invQTY = -invQTY
            End If
            invAdjLine.ORTypeAdjustment.ValueAdjustment.ORQuantityAdjustment.QuantityDifference.SetValue(CDbl(invQTY))
            ' Unlike the credit and bill paths, the value change keeps the sign of cost and is
            ' only rounded to two places; e.g. 12.499 posts as 12.50.
            Dim invCost As Decimal = Math.Round(cost, 2)
            invAdjLine.ORTypeAdjustment.ValueAdjustment.ORValueAdjustment.ValueDifference.SetValue(CDbl(invCost))
            ' The response is not examined here, and QBTxnId keeps whatever value it came in with.
            Dim msgSetRs As IResponse = RequestResponse(True)

        Else 'Otherwise post a vendor credit or a bill for the item and offset it
            'Use Vendor Credit because it does not change onHand quantity, just adds to Avg Cost.
            Dim vendCredit As IVendorCreditAdd
            Dim itemline As IItemLineAdd
            Dim APAcct As String
            Dim invCost As Decimal

            ' The payables account is read again here so that the credit or bill is posted against
            ' the same account whose existence was checked earlier.
            APAcct = MIConfigManager.GetOptionXML("QBAPAccount")
            'if we are using sdk 12.0 or beyond, and enhanced inventory receving is on, we create a vendor credit in some situations that it can not handle (when we reduce the purchase qty)
            '  instead we need to do this as an adjustment instead of a credit since it can not do negative unit pricing
            If supportsSDK120 Then
                If GetQBPrefs.ItemsAndInventoryPreferences.EnhancedInventoryReceivingEnabled.GetValue Then
                    ' The error row is the only result; neither a credit nor a bill is posted when
                    ' enhanced receiving is on.
                    InsertErrRow(errTable, 0, "", rmLocal.GetString("qbEIRMustDoAdjustment"), 0, "", "", False)
                    Return
                End If
                'clear the request since we went past the requested account above, to see if it already existed
                msgSetRq.ClearRequests()
                msgSetRq.Attributes.OnError = ENRqOnError.roeContinue
            End If
            ' A reversal is posted as a vendor credit offset by a journal entry; a normal transfer
            ' is posted as a bill that is then closed by a bill payment.
            If reverse Then
                vendCredit = msgSetRq.AppendVendorCreditAddRq
                Dim itemLineAdd As IORItemLineAddList = vendCredit.ORItemLineAddList
                vendCredit.TxnDate.SetValue(transDate)
                vendCredit.VendorRef.FullName.SetValue(SBMVendorName)
                vendCredit.APAccountRef.FullName.SetValue(APAcct)
                vendCredit.RefNumber.SetValue("SBMTRANSFER")
                vendCredit.Memo.SetValue(refId)
                itemline = itemLineAdd.Append.ItemLineAdd 'both IItemLineAdd and IItemLineChangeLine are ItemLineAdd objects
                itemline.ItemRef.FullName.SetValue(salesItem)
                If isUsingMultilocationInventory AndAlso Not IsDBNull(salesLoc) AndAlso salesLoc.Trim.Length > 0 Then
                    itemline.InventorySiteRef.FullName.SetValue(CStr(salesLoc))
                ElseIf AdvancedInventoryWasEnabledInQB() Then
                    itemline.InventorySiteRef.FullName.SetValue(DefaultSite)
                End If
                ' The quantity is already non-negative here, because a negative input was flipped
                ' into a reversal earlier.
                itemline.Quantity.SetValue(CDbl(quantity))
                itemline.Desc.SetValue(salesItemDesc)
                ' Amounts on credit and bill lines are always non-negative; e.g. cost -15.678
                ' rounds to -15.68 and is posted as 15.68.
                invCost = Math.Abs(Math.Round(cost, 2))
                itemline.Amount.SetValue(CDbl(invCost))
                If Not IsNothing(jobId) AndAlso Not IsDBNull(jobId) AndAlso jobId.Length > 0 Then
                    If MIConfigManager.GetOptionXML("QBClassesFromJobs") <> "0" Then
                        itemline.ClassRef.FullName.SetValue(ClassNameFromJob(jobId, jobName)) 'Class level
                    End If
                End If
                Dim msgSetRs As IResponse = RequestResponse(True)
                ' The offsetting journal entry is built only when a response came back for the
                ' credit.
                If Not msgSetRs Is Nothing Then
                    Dim vc As IVendorCreditRet = msgSetRs.Detail
                    ' The payables account is taken from the saved credit, so the journal credit
                    ' line hits the same account the vendor credit used.
                    Dim billAcct As String = vc.APAccountRef.FullName.GetValue
                    QBTxnId = "VendorCredit:" + vc.TxnID.GetValue
                    'Journal Entry to offset the hit in one place, with a hit in the other.
                    msgSetRq.ClearRequests()
                    msgSetRq.Attributes.OnError = ENRqOnError.roeContinue
                    ' The two journal lines carry the same amount, a debit to the transfer account
                    ' and a credit to payables, so the entry balances, e.g. 15.68 on each side.
                    Dim journalAdd As IJournalEntryAdd = msgSetRq.AppendJournalEntryAddRq
                    Dim journalLineList As IORJournalLineList = journalAdd.ORJournalLineList
                    Dim journalLine As IORJournalLine
                    journalAdd.RefNumber.SetValue("SBMOFFSET")
                    journalAdd.TxnDate.SetValue(transDate)
                    journalLine = journalLineList.Append
                    journalLine.JournalDebitLine.Amount.SetValue(CDbl(invCost)) 'use invoice total
                    journalLine.JournalDebitLine.EntityRef.FullName.SetValue(SBMVendorName)
                    journalLine.JournalDebitLine.AccountRef.FullName.SetValue(transAcctName) 'expense 
                    journalLine.JournalDebitLine.Memo.SetValue("SBM Sales Transfer Offset")
                    Dim journLine2 As IORJournalLine = journalLineList.Append
                    journLine2.JournalCreditLine.Amount.SetValue(CDbl(invCost))
                    journLine2.JournalCreditLine.EntityRef.FullName.SetValue(SBMVendorName)
                    journLine2.JournalCreditLine.AccountRef.FullName.SetValue(billAcct) 'liability from vendCred
                    journLine2.JournalCreditLine.Memo.SetValue("SBM Sales Transfer Offset")
                    ' The journal entry's response is not read, so QBTxnId identifies only the
                    ' vendor credit.
                    msgSetRs = RequestResponse(True)
                End If
            Else
                'If Not reversing, create a bill for the item and pay it off through the discount account
                Dim billAdd As IBillAdd = msgSetRq.AppendBillAddRq
                Dim itemLineAdd As IORItemLineAddList = billAdd.ORItemLineAddList
                ' The due date equals the transaction date, so the bill is due immediately and can
                ' be paid off in the next step.
                billAdd.TxnDate.SetValue(transDate)
                billAdd.VendorRef.FullName.SetValue(SBMVendorName)
                billAdd.APAccountRef.FullName.SetValue(APAcct)
                billAdd.DueDate.SetValue(transDate)
                billAdd.RefNumber.SetValue("SBMTRANSFER")
                billAdd.Memo.SetValue(refId)
                itemline = itemLineAdd.Append.ItemLineAdd
                itemline.ItemRef.FullName.SetValue(salesItem)
                If isUsingMultilocationInventory AndAlso Not IsDBNull(salesLoc) AndAlso salesLoc.Trim.Length > 0 Then
                    itemline.InventorySiteRef.FullName.SetValue(CStr(salesLoc))
                ElseIf AdvancedInventoryWasEnabledInQB() Then
                    itemline.InventorySiteRef.FullName.SetValue(DefaultSite)
                End If
                itemline.Quantity.SetValue(CDbl(quantity))
                itemline.Desc.SetValue(salesItemDesc)
                ' Computed as in the credit path, and reused below as the discount amount so that
                ' the payment matches the bill line exactly.
                invCost = Math.Abs(Math.Round(cost, 2))
                itemline.Amount.SetValue(CDbl(invCost))
                If Not IsNothing(jobId) AndAlso Not IsDBNull(jobId) AndAlso jobId.Length > 0 Then
                    If MIConfigManager.GetOptionXML("QBClassesFromJobs") <> "0" Then
                        itemline.ClassRef.FullName.SetValue(ClassNameFromJob(jobId, jobName)) 'Class level
                    End If
                End If
                Dim msgSetRs As IResponse = RequestResponse(True)
                ' The bill payment is attempted only when a response came back for the bill.
                If Not msgSetRs Is Nothing Then
                    Dim bill As IBillRet = msgSetRs.Detail
                    Dim ap As String = bill.APAccountRef.FullName.GetValue
                    ' The bill's transaction ID is needed twice: as the returned QBTxnId and as
                    ' the transaction the payment is applied to.
                    Dim txid As String = bill.TxnID.GetValue
                    QBTxnId = "Bill:" + txid
                    'Paycheck to offset amount hit in one place for the amount removed in another.
                    msgSetRq.ClearRequests()
                    msgSetRq.Attributes.OnError = ENRqOnError.roeContinue
                    ' E.g. a cost of 0.004 rounds to 0.00, so the bill is posted but no payment is
                    ' created.
                    If invCost > 0 Then 'CF15356 Don't create paycheck where amount is zero for visibility reasons
                        ' The check pays nothing in cash; the whole bill is closed by the
                        ' discount, which moves the amount from payables to the transfer account.
                        Dim booPayCheck As IBillPaymentCheckAdd = msgSetRq.AppendBillPaymentCheckAddRq
                        booPayCheck.TxnDate.SetValue(transDate)
                        booPayCheck.PayeeEntityRef.FullName.SetValue(SBMVendorName)
                        ' This must match the bank account created by CreateAccount in
                        ' TransferItemToSales.
                        booPayCheck.BankAccountRef.FullName.SetValue("Checking")
                        booPayCheck.ORCheckPrint.IsToBePrinted.SetValue(True)
                        ' Uses the payables account read back from the saved bill, so the payment
                        ' and the bill it settles share one account.
                        booPayCheck.APAccountRef.FullName.SetValue(ap)
                        Dim appToTx As IAppliedToTxnAdd = booPayCheck.AppliedToTxnAddList.Append
                        appToTx.TxnID.SetValue(txid)
                        ' Payment amount zero plus a discount equal to the bill line amount leaves
                        ' the bill fully settled without any cash leaving the bank account.
                        appToTx.PaymentAmount.SetValue(0.0R)
                        appToTx.DiscountAccountRef.FullName.SetValue(transAcctName)
                        appToTx.DiscountAmount.SetValue(CDbl(invCost)) 'CF 28818 changed to the rounded invoice total (to prevent inventory value drift on the credit side by a penny)
                        ' This response is not read either; the returned QBTxnId still names the
                        ' bill.
                        msgSetRs = RequestResponse(True)

                    End If
                End If
            End If
        End If
    End Sub
#End Region


End Class
