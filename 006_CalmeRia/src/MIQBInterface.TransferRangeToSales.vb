Imports System.Collections.Generic
Imports Interop.QBFC12
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports IxviLor.CCO.BusObj.MIObj
Imports IxviLor.ClientGlobals
Imports MIUIBase
Imports INTACCTLib

Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Transfers a range of sales items to this accounting system
    ''' </summary>
    ''' <param name="procTable">
    ''' DataTable with the following fields:
    '''   sales, qty, acctId, acctName, cost, salesLoc, jobId, jobName
    ''' </param>
    ''' <param name="transDate">Transaction date</param>
    ''' <param name="refId">Reference ID to store in the bill's reference field, so it can attached later</param>
    ''' <param name="reverse">Are we reversing this transfer</param>
    ''' <param name="qbTxnIds">List of transaction IDs created in QB for this transfer, for this table</param>
    ''' <returns>errTable</returns>
    Overrides Function TransferRangeToSales(ByRef procTable As DataTable, _
                                            ByVal transDate As Date, _
                                            ByVal refId As String, _
                                            ByVal reverse As Boolean, _
                       ByRef qbTxnIds As Hashtable) As DataTable

        '** Check table for data
        Dim trdr As IEnumerator = procTable.Rows.GetEnumerator
        ' Set only when some row has a non-zero qty. A table where every row is zero returns
        ' errTable at once, without logging on or prompting.
        Dim bHasData As Boolean = False

        Do While trdr.MoveNext
            If CType(trdr.Current, DataRow)("qty") <> 0D Then
                bHasData = True
                Exit Do
            End If
        Loop

        If bHasData = False Then
            TransferRangeToSales = errTable
            Exit Function
        End If

        '*** If the interface isn't logged on to QB, log on
        Dim bLeaveOpen As Boolean = False

        ' bLeaveOpen records that this call opened the session, so every exit path logs off again.
        ' A session that was already open is kept, and only its pending requests are cleared.
        If IsLoggedOn = False Then
            '***** attempt to connect
            If LogOn(False, False) = False Then
                TransferRangeToSales = errTable
                Exit Function
            Else
                bLeaveOpen = True
            End If
        Else
            ClearRequests()
        End If

        '*** Check closing date
        Dim stat As MIConnectStatus
        Dim clDate As DateTime

        ' A transaction dated on or before the closing date asks the user first. For example, a
        ' closing date of 3/31 with a transDate of 3/31 still prompts, because the test is <=.
        Dim qbPrefs As IPreferencesRet = GetQBPrefs()
        If qbPrefs Is Nothing Then
            If bLeaveOpen Then LogOff(False)
            InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix"), 0, "", "", False)
            TransferRangeToSales = errTable
            Exit Function
        End If
        Dim accPref As IAccountingPreferences = qbPrefs.AccountingPreferences
        If Not accPref.ClosingDate Is Nothing Then
            clDate = accPref.ClosingDate.GetValue

            If transDate <= clDate Then
                Dim sParam(1) As String
                sParam(0) = transDate.ToShortDateString
                sParam(1) = clDate.ToShortDateString

                ' Answering No logs off if this call logged on, adds a cancel row, and returns
                ' without posting anything.
                If MessageBox.Show(MIUtils.MessageReplace(rmLocal, "postingBeforeClosingDate", sParam), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                    If bLeaveOpen Then LogOff(False)
                    InsertErrRow(errTable, 0, "", rmLocal.GetString("postCanceledByUser"), 0, "", "", False)
                    TransferRangeToSales = errTable
                    Exit Function
                End If
            End If
        End If

        '** Check for advanced inventory
        UsingMultilocationInventory(False)

        '*** Check for matching GL Account names in QB
        CheckMatchingGLAccounts(procTable, Me)

        ' Created before the Try so the Finally block can always close it. It is only shown once
        ' the account checks have passed.
        stat = New MIConnectStatus(InterfaceDisplayName)

        Try
            '** Create vendor join
            Dim vendJoin As String = MIConfigManager.GetOptionXML("QBAPAccount")

            ' Any setting other than "1" is bill mode. It needs the A/P account named by
            ' QBAPAccount, the vendor, and a "1020" Checking bank account.
            If MIConfigManager.GetOptionXML("QBSalesTransfer") <> "1" Then
                '*** Accept default of A/P
                If Not CheckAccountExists(Nothing, vendJoin) Then
                    Dim sParam(0) As String
                    sParam(0) = vendJoin
                    Dim sMsg As String = MIUtils.MessageReplace(rmLocal, "transAccountMissing", sParam)
                    InsertErrRow(errTable, 0, "", sMsg, 0, "", "", False)
                End If

                CreateSBMVendor()

                ' Any row in errTable ends the transfer, including rows added by earlier checks.
                If errTable.Rows.Count > 0 Then
                    If bLeaveOpen Then LogOff(False)
                    TransferRangeToSales = errTable
                    Exit Function
                End If

                CreateAccount("1020", "Checking", IxviLor.Globals.gGLAcctTypes.gGLBank)
                If errTable.Rows.Count > 0 Then
                    If bLeaveOpen Then LogOff(False)
                    TransferRangeToSales = errTable
                    Exit Function
                End If
            End If

            '*** Check transaction accounts
            CheckTransAccounts(procTable)

            ' Missing transaction accounts stop the transfer before classes are created or the
            ' status window appears.
            If errTable.Rows.Count > 0 Then
                If bLeaveOpen Then LogOff(False)
                TransferRangeToSales = errTable
                Exit Function
            End If

            '*** Create needed classes
            CreateNeededClasses(procTable, Nothing)

            stat.Show()

            '*** Create a bill for the data
            Dim n As Integer = 0

            '*** Create an arraylist to keep track of the acctIDs for each row
            '*** If it is found more than once, then just add to the existing bill
            Dim alAcctIDs As New ArrayList
            ' Maps each sales item name to its description from QuickBooks. It is filled for both
            ' modes and passed on to the bill step.
            Dim htSalesDesc As New Hashtable        ' acctName sales altID, sales desc
            Dim status As Double

            Dim sType As String
            If MIConfigManager.GetOptionXML("QBSalesTransfer") = "1" Then
                sType = "adjustment"
            Else
                sType = "bill"
            End If

            ' Every row's acctId is collected, even rows with a zero qty, because the collection
            ' happens before the qty test. Progress is n out of all rows and is reported before n
            ' grows. With 8 rows, the third row shows 2/8*100 = 25%.
            For Each trow As DataRow In procTable.Rows
                '*** Check the account
                If Not alAcctIDs.Contains(trow("acctId")) Then
                    alAcctIDs.Add(trow("acctId"))
                End If

                '*** Check qty
                If trow("qty") <> 0D Then
                    Dim sParam(1) As String
                    sParam(0) = sType
                    sParam(1) = CStr(trow("sales"))

                    Dim sTitle As String = MIUtils.MessageReplace(rmLocal, "creatingBillForTransfer", sParam)

                    status = (n / procTable.Rows.Count) * 100
                    stat.UpdateStatus(sTitle, CInt(status))

                    ' An item not found here is skipped without an error row, so it gets no
                    ' description entry.
                    Dim itm As Object = GetSalesItem(CStr(trow("sales")))

                    If Not itm Is Nothing Then
                        If Not htSalesDesc.ContainsKey(trow("sales")) Then
                            '*** Get the SalesDesc
                            Dim sDesc As String = ""
                            Dim theType As Object = itm.Type.GetAsString
                            ' Where the description comes from depends on the item type. Inventory
                            ' and assembly items use SalesDesc. Non-inventory items use the
                            ' sales-and-purchase SalesDesc or the sales-or-purchase Desc. Any
                            ' other type stores an empty string.
                            If theType = "ItemInventoryRet" OrElse theType = "ItemInventoryAssemblyRet" Then
                                If Not itm.SalesDesc Is Nothing Then sDesc = itm.SalesDesc.GetValue
                            ElseIf theType = "ItemNonInventoryRet" Then
                                Dim inv As IItemNonInventoryRet = CType(itm, IItemNonInventoryRet)
                                If inv.ORSalesPurchase.ortype = ENORSalesPurchase.orspSalesAndPurchase Then
                                    If Not inv.ORSalesPurchase.SalesAndPurchase.SalesDesc Is Nothing Then sDesc = inv.ORSalesPurchase.SalesAndPurchase.SalesDesc.GetValue
                                ElseIf inv.ORSalesPurchase.ortype = ENORSalesPurchase.orspSalesOrPurchase Then
                                    If Not inv.ORSalesPurchase.SalesOrPurchase.Desc Is Nothing Then sDesc = inv.ORSalesPurchase.SalesOrPurchase.Desc.GetValue
                                End If
                            End If

                            ' Only the first row for a sales item stores its description; later
                            ' rows with the same item are ignored.
                            htSalesDesc.Add(trow("sales"), sDesc)
                        End If
                    End If
                End If

                n += 1
            Next

            If MIConfigManager.GetOptionXML("QBSalesTransfer") = "1" Then
                Dim strAcctName As String = ""
                Dim objSalesLoc As Object = DBNull.Value
                Dim objJobId As Object = DBNull.Value

                ' Sorting by acctName, salesLoc and jobId puts rows that share all three next to
                ' each other. The loop below can then put them in one adjustment.
                Dim rows() As DataRow = procTable.Select(String.Empty, "acctName ASC, salesLoc ASC, jobId ASC")

                '*** Because QB could allow items to go negative, check inventory before transferring
                Dim items0OH As New ArrayList
                Dim rejectedRows As New List(Of DataRow)
                ' First pass: checks each item before anything is posted. A missing item or a
                ' negative stock with enhanced receiving ends the function here, and the Finally
                ' block still logs off and closes the status window.
                For Each row As DataRow In rows
                    If row("qty") <> 0D Then
                        Dim itm As Object = GetSalesItem(CStr(row("sales")))
                        If itm Is Nothing Then
                            Dim sParam() As String = {CStr(row("sales"))}
                            Dim sItemErrMessage As String = MIUtils.MessageReplace(rmLocal, "qbItemNotFound2", sParam)
                            InsertErrRow(errTable, 0, "", sItemErrMessage, 0, "", "", False)
                            TransferRangeToSales = errTable
                            Exit Function
                        Else
                            Dim currentInventoryQuantity As Double = 0
                            If itm.QuantityOnHand IsNot Nothing Then
                                currentInventoryQuantity = itm.QuantityOnHand.GetValue()
                            End If

                            Dim ipref As IItemsAndInventoryPreferences = GetQBPrefs.ItemsAndInventoryPreferences

                            ' With enhanced receiving off, a negative quantity on hand does not
                            ' stop the transfer. The row is left out of the adjustments and its
                            ' account is queued for the bill step below.
                            If currentInventoryQuantity < 0 Then
                                If ipref.EnhancedInventoryReceivingEnabled.GetValue() Then
                                    InsertErrRow(errTable, 0, "", rmLocal.GetString("qbNegativeItemQuantity"), 0, "", "", False)
                                    TransferRangeToSales = errTable
                                    Exit Function
                                End If
                                If items0OH.Contains(row("acctId")) = False Then items0OH.Add(row("acctId"))
                                rejectedRows.Add(row)
                            End If
                        End If
                        ' Resets the shared request set after each item lookup, so the adjustment
                        ' requests built next start from an empty set that continues on error.
                        msgSetRq.ClearRequests()
                        msgSetRq.Attributes.OnError = ENRqOnError.roeContinue
                    End If
                Next

                Dim adr As IInventoryAdjustmentAdd

                For Each row As DataRow In rows
                    If row("qty") <> 0D Then
                        '*** Check for negative costs and for adjustments that didn't take
                        If Not reverse AndAlso row("cost") < 0D Then
                            Dim sParam() As String = {CStr(row("sales"))}
                            Dim sMsg As String = MIUtils.MessageReplace(rmLocal, "qbNegativeItemCost", sParam)
                            InsertErrRow(errTable, 0, "", sMsg, 0, "", "", False)
                            row("qty") = 0D
                        ElseIf Not rejectedRows.Contains(row) Then
                            '*** Get real account join
                            If row("acctName") <> strAcctName OrElse _
                                Not MICompareEqual(row("salesLoc"), objSalesLoc) OrElse _
                                Not MICompareEqual(row("jobId"), objJobId) Then

                                ' An empty strAcctName means no adjustment has been built yet.
                                ' Otherwise the previous batch is sent and the set is cleared
                                ' before the next one.
                                If strAcctName.Length > 0 Then
                                    '*** Request a response to the current request stack
                                    RequestResponse(True)

                                    '*** Clear the messages
                                    msgSetRq.ClearRequests()
                                    msgSetRq.Attributes.OnError = ENRqOnError.roeContinue
                                End If

                                adr = msgSetRq.AppendInventoryAdjustmentAddRq()

                                adr.TxnDate.SetValue(transDate)
                                ' Every adjustment gets the fixed ref number "SBMTRANSFER". The
                                ' caller's refId goes in the memo.
                                adr.RefNumber.SetValue("SBMTRANSFER")
                                adr.Memo.SetValue(refId)

                                adr.AccountRef.FullName.SetValue(CStr(row("acctName")))

                                '---- Locaiton
                                If isUsingMultilocationInventory AndAlso IsDBNull(row("salesLoc")) = False AndAlso row("salesLoc").Trim.Length > 0 Then
                                    adr.InventorySiteRef.FullName.SetValue(CStr(row("salesLoc")))
                                ElseIf AdvancedInventoryWasEnabledInQB() Then
                                    adr.InventorySiteRef.FullName.SetValue(DefaultSite)
                                End If

                                ' A class is set only for a non-blank jobId, and only when
                                ' QBClassesFromJobs is not "0".
                                If IsDBNull(row("jobId")) = False AndAlso row("jobId").Length > 0 Then
                                    If MIConfigManager.GetOptionXML("QBClassesFromJobs") <> "0" Then
                                        adr.ClassRef.FullName.SetValue(ClassNameFromJob(row("jobId"), row("jobName")))
                                    End If
                                End If

                                ' Remembers the key of the current adjustment, so the next row can
                                ' tell whether it belongs to the same one.
                                strAcctName = CStr(row("acctName"))
                                objSalesLoc = row("salesLoc")
                                objJobId = row("jobId")
                            End If

                            ' Each row adds one line with both a quantity difference and a value
                            ' difference.
                            Dim ial As IInventoryAdjustmentLineAdd = adr.InventoryAdjustmentLineAddList.Append

                            ial.ItemRef.FullName.SetValue(CStr(row("sales")))            ' item
                            Dim Qty As Decimal = row("qty")
                            ial.ORTypeAdjustment.ValueAdjustment.ORQuantityAdjustment.QuantityDifference.SetValue(CDbl(Qty)) ' quantity adjustment 

                            ' The cost is rounded to two decimals before it is sent, so 12.3456 is
                            ' sent as 12.35.
                            Dim cost As Decimal = Math.Round(row("cost"), 2)
                            ial.ORTypeAdjustment.ValueAdjustment.ORValueAdjustment.ValueDifference.SetValue(CDbl(cost)) ' item needed to include value or quantity adjustment

                            ' Closing the status window counts as an abort. The loop stops, but an
                            ' adjustment already built is still sent by the response request after
                            ' the loop.
                            If stat.Visible = False Then
                                UserAbort()
                                Exit For
                            End If
                        End If
                    End If
                Next

                '*** Get response
                If strAcctName.Length > 0 Then RequestResponse(True)

                '*** Is there at least one item set to 0?
                If items0OH.Count > 0 Then
                    ' Only rows rejected for negative stock, and their accounts, are passed on to
                    ' be billed. This replaces the caller's qbTxnIds with a new table.
                    qbTxnIds = New System.Collections.Hashtable
                    BillForItemReciept(items0OH, reverse, transDate, vendJoin, refId, htSalesDesc, bLeaveOpen, qbTxnIds, stat, procTable, rejectedRows.ToArray)
                End If
            Else
                ' Bill mode passes every distinct acctId and no rejected-row filter.
                qbTxnIds = New System.Collections.Hashtable
                BillForItemReciept(alAcctIDs, reverse, transDate, vendJoin, refId, htSalesDesc, bLeaveOpen, qbTxnIds, stat, procTable, Nothing)
            End If
        Catch ex As Exception
            ' Any exception becomes an error row with the QuickBooks prefix instead of leaving the
            ' function.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            ' Runs on every exit inside the Try, including the early Exit Function paths. It logs
            ' off only a session this call opened.
            If bLeaveOpen Then LogOff(False)
            stat.Close()
        End Try
        ' The caller receives the shared errTable, with any rows this transfer added.
        TransferRangeToSales = errTable
    End Function
End Class
