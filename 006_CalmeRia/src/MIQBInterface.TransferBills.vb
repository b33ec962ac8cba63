#Region "Imports directives"

Imports System.Linq
Imports System.Text
Imports System.Resources
Imports IxviLor.ClientGlobals
Imports IxviLor.NetControlLibrary
Imports Infragistics.Win.UltraWinGrid
Imports DesktopIppOAuth2
Imports Toolkit


Imports Interop.QBFC12
Imports SBAIAPIV2

#End Region

Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

#Region "Implementation"

    ''' <summary>
    ''' Posts one accounting transaction set per account in transAccts. When reverse is False it
    ''' adds a vendor bill and then a bill payment check that settles the bill entirely through a
    ''' discount. When reverse is True it adds a vendor credit and then a journal entry for the same
    ''' total. Each posted TxnID is stored in qbTxnIds under the account id, with a "Bill:" or
    ''' "VendorCredit:" prefix. Every step reuses the shared msgSetRq and follows the order
    ''' ClearRequests, append, RequestResponse.
    ''' </summary>
    Private Sub BillForItemReciept(ByVal transAccts As ArrayList, ByVal reverse As Boolean, ByVal transDate As Date, _
                                 ByVal apAccountName As String, ByVal refId As String, _
                                   ByVal itemDescrs As Hashtable, ByVal needsLogoff As Boolean, _
                                   ByVal qbTxnIds As Hashtable, ByVal frm As MIConnectStatus, ByVal proctable As DataTable, _
                                 Optional ByVal negQtyInQB As DataRow() = Nothing)

        ' When the caller supplies negQtyInQB rows, those same rows are used for every account in
        ' transAccts and proctable is not queried.
        Dim useProvidedTable As Boolean = (Not negQtyInQB Is Nothing) AndAlso negQtyInQB.Length > 0
        Dim accountId As String
        For Each accountId In transAccts

            Dim rows As DataRow()
            If useProvidedTable Then
                rows = negQtyInQB
            Else
                ' Single quotes are doubled so the filter stays valid: an id of O'Neil becomes
                ' 'O''Neil'. A Nothing id becomes an empty string. Rows with zero quantity are
                ' excluded here.
                rows = proctable.Select("acctId = '" & If(accountId, "").Replace("'", "''") & "' AND qty <> 0")
            End If
            ' An account with no rows is skipped, and the accounts after it are still posted.
            If rows.Length = 0 Then
                Continue For
            End If

            ' The first row's acctName is the account that later receives the discount, or the
            ' debit side of the offset journal entry.
            Dim actName As String = CStr(rows(0)("acctName"))

            msgSetRq.ClearRequests()
            'request CP not stop on error
            msgSetRq.Attributes.OnError = ENRqOnError.roeContinue

            ' Only one of these two lists is assigned, depending on reverse. The line loop reads
            ' the matching one through the same reverse test.
            Dim billItems As Interop.QBFC12.IORItemLineAddList
            Dim creditItems As Interop.QBFC12.IORItemLineAddList
            If reverse Then
                Dim creditRq As Interop.QBFC12.IVendorCreditAdd = msgSetRq.AppendVendorCreditAddRq
                creditItems = creditRq.ORItemLineAddList
                creditRq.TxnDate.SetValue(transDate)
                creditRq.VendorRef.FullName.SetValue(SBMVendorName)
                creditRq.APAccountRef.FullName.SetValue(apAccountName)
                creditRq.RefNumber.SetValue("SBMTRANSFER")
                creditRq.Memo.SetValue(refId)
            Else
                Dim billRq As Interop.QBFC12.IBillAdd = msgSetRq.AppendBillAddRq
                billItems = billRq.ORItemLineAddList
                billRq.TxnDate.SetValue(transDate)
                billRq.VendorRef.FullName.SetValue(SBMVendorName)
                billRq.APAccountRef.FullName.SetValue(apAccountName)
                billRq.DueDate.SetValue(transDate)
                billRq.RefNumber.SetValue("SBMTRANSFER")
                billRq.Memo.SetValue(refId)
            End If

            Dim total As Decimal = 0
            For Each qtyRow As DataRow In rows
                ' This check matters mainly for supplied rows, which are not filtered on qty, and
                ' for rows zeroed earlier.
                If qtyRow("qty") <> 0D Then
                    ' A bill line with negative cost is logged to errTable and skipped. Its qty is
                    ' set to 0 in the caller's DataRow, so it is left out of the total and of any
                    ' later use of that row.
                    If Not reverse AndAlso qtyRow("cost") < 0D Then
                        'QB will not allow cost to be less than zero. Passing zero on the Bill will cause a 
                        'cost of zero to be used (when quantity is also less than zero)
                        Dim args(0) As String
                        args(0) = CStr(qtyRow("sales"))
                        Dim msg As String = MIUtils.MessageReplace(Me.rmLocal, "qbNegativeItemCost", args)
                        MIAccountingInterface.InsertErrRow(Me.errTable, 0, "", msg, 0, "", "", False)
                        qtyRow("qty") = 0D
                        Continue For
                    End If
                    If reverse Then
                        Dim creditLine As Interop.QBFC12.IItemLineAdd = creditItems.Append().ItemLineAdd
                        creditLine.ItemRef.FullName.SetValue(CStr(qtyRow("sales")))
                        ' Site choice: a non-blank salesLoc is used when multilocation inventory
                        ' is on. Otherwise DefaultSite is used if advanced inventory was enabled.
                        ' Otherwise no site is sent.
                        If isUsingMultilocationInventory AndAlso Not IsDBNull(qtyRow("salesLoc")) AndAlso qtyRow("salesLoc").Trim.Length > 0 Then
                            creditLine.InventorySiteRef.FullName.SetValue(CStr(qtyRow("salesLoc")))
                        ElseIf AdvancedInventoryWasEnabledInQB() Then
                            ' Must use site with multi-location inventory
                            creditLine.InventorySiteRef.FullName.SetValue(DefaultSite)
                        End If

                        '12.0+
                        creditLine.Quantity.SetValue(Math.Abs(qtyRow("qty")))
                        ' Cost is rounded to cents and then made positive, because direction comes
                        ' from choosing a credit or a bill rather than from the sign. For example,
                        ' costs of -12.347 and 7.1 give line amounts of 12.35 and 7.10, so total
                        ' is 19.45.
                        Dim lineAmount As Decimal = Math.Abs(Math.Round(qtyRow("cost"), 2))
                        total += lineAmount
                        creditLine.Amount.SetValue(Convert.ToDouble(lineAmount))
                        If Not IsDBNull(qtyRow("jobId")) AndAlso qtyRow("jobId").Length > 0 Then
                            ' Classes are attached only when the QBClassesFromJobs option is
                            ' anything other than "0", and only for rows that have a job id.
                            If MIConfigManager.GetOptionXML("QBClassesFromJobs") <> "0" Then ' Classes passed by JobName
                                creditLine.ClassRef.FullName.SetValue(ClassNameFromJob(qtyRow("jobId"), qtyRow("jobName")))
                            End If
                        End If
                        ' An item with no entry in itemDescrs yields Nothing here, so the line is
                        ' sent without a description.
                        Dim desc As String = CStr(itemDescrs(qtyRow("sales")))
                        If desc IsNot Nothing Then
                            creditLine.Desc.SetValue(desc)
                        End If

                    Else
                        Dim billLine As Interop.QBFC12.IItemLineAdd = billItems.Append().ItemLineAdd
                        billLine.ItemRef.FullName.SetValue(CStr(qtyRow("sales")))
                        If isUsingMultilocationInventory AndAlso Not IsDBNull(qtyRow("salesLoc")) AndAlso qtyRow("salesLoc").Trim.Length > 0 Then
                            billLine.InventorySiteRef.FullName.SetValue(CStr(qtyRow("salesLoc")))
                        ElseIf AdvancedInventoryWasEnabledInQB() Then
                            ' Must use site with multi-location inventory
                            billLine.InventorySiteRef.FullName.SetValue(DefaultSite)
                        End If

                        '12.0+
                        billLine.Quantity.SetValue(Math.Abs(qtyRow("qty")))
                        ' The same job-to-class rule as the credit line applies here.
                        If Not IsDBNull(qtyRow("jobId")) AndAlso qtyRow("jobId").Length > 0 Then
                            If MIConfigManager.GetOptionXML("QBClassesFromJobs") <> "0" Then ' Classes passed by JobName
                                billLine.ClassRef.FullName.SetValue(ClassNameFromJob(qtyRow("jobId"), qtyRow("jobName")))
                            End If
                        End If

                        ' Bill lines reaching this point have non-negative cost, so Abs only
                        ' normalises rounding. total holds the sum of the rounded line amounts.
                        Dim lineAmount As Decimal = Math.Abs(Math.Round(qtyRow("cost"), 2))
                        total += lineAmount
                        billLine.Amount.SetValue(Convert.ToDouble(lineAmount))
                        Dim desc As String = CStr(itemDescrs(qtyRow("sales")))
                        If desc IsNot Nothing Then
                            billLine.Desc.SetValue(desc)
                        End If

                    End If

                End If
            Next

            ' If the response is Nothing, the account's transaction is not recorded in qbTxnIds,
            ' and the session is ended only when this call owns it (needsLogoff).
            Dim resp As Interop.QBFC12.IResponse = RequestResponse(True)
            If resp Is Nothing Then
                If needsLogoff Then
                    LogOff(False)
                End If
                Return
            End If

            If reverse Then
                ' resp.Detail is cast to the return type matching the request that was sent, so
                ' the cast depends on the same reverse branch.
                Dim VenCredit As Interop.QBFC12.IVendorCreditRet = CType(resp.Detail, Interop.QBFC12.IVendorCreditRet)
                Dim acctName As String = VenCredit.APAccountRef.FullName.GetValue
                ' Hashtable.Add throws if transAccts repeats an account id that has already been
                ' posted.
                qbTxnIds.Add(accountId, "VendorCredit:" + VenCredit.TxnID.GetValue)

                'create offset journal entry
                msgSetRq.ClearRequests()
                'request CP not stop on error
                msgSetRq.Attributes.OnError = ENRqOnError.roeContinue

                Dim jeAdd As Interop.QBFC12.IJournalEntryAdd
                Dim jLines As Interop.QBFC12.IORJournalLineList
                Dim debLine As Interop.QBFC12.IORJournalLine
                Dim creLine As Interop.QBFC12.IORJournalLine

                ' The journal entry debits the row account and credits the AP account reported on
                ' the vendor credit, both for the rounded absolute total. Both lines name the
                ' vendor entity.
                jeAdd = msgSetRq.AppendJournalEntryAddRq()
                jLines = jeAdd.ORJournalLineList

                jeAdd.RefNumber.SetValue("SBMOFFSET")
                jeAdd.TxnDate.SetValue(transDate)

                debLine = jLines.Append
                debLine.JournalDebitLine.Amount.SetValue(Convert.ToDouble(Math.Abs(Math.Round(total, 2))))
                debLine.JournalDebitLine.EntityRef.FullName.SetValue(SBMVendorName)
                debLine.JournalDebitLine.AccountRef.FullName.SetValue(actName)
                debLine.JournalDebitLine.Memo.SetValue("SBM Sales Transfer Offset")

                creLine = jLines.Append
                creLine.JournalCreditLine.Amount.SetValue(Convert.ToDouble(Math.Abs(Math.Round(total, 2))))
                creLine.JournalCreditLine.EntityRef.FullName.SetValue(SBMVendorName)
                creLine.JournalCreditLine.AccountRef.FullName.SetValue(acctName)
                creLine.JournalCreditLine.Memo.SetValue("SBM Sales Transfer Offset")

                resp = RequestResponse(True)
                If resp Is Nothing Then
                    If needsLogoff Then
                        LogOff(False)
                    End If
                    Return
                End If

            Else
                ' The bill's TxnID is kept so the payment check below can be applied against
                ' exactly this bill.
                Dim bill As Interop.QBFC12.IBillRet = CType(resp.Detail, Interop.QBFC12.IBillRet)
                Dim acctName As String = bill.APAccountRef.FullName.GetValue
                Dim txnId As String = bill.TxnID.GetValue
                qbTxnIds.Add(accountId, "Bill:" + txnId)


                'create bill payment check for total of items,
                'applied to the Bill created above

                msgSetRq.ClearRequests()
                'request CP not stop on error
                msgSetRq.Attributes.OnError = ENRqOnError.roeContinue


                ' Only if total is greater than zero
                If Math.Abs(Math.Round(total, 2)) > 0 Then
                    ' The check pays 0.0 and applies the full total as a discount to actName. The
                    ' bill is therefore closed without an amount drawn from the "Checking"
                    ' account. With a total of 19.45, the discount is 19.45 and the payment is 0.
                    Dim checkAdd As Interop.QBFC12.IBillPaymentCheckAdd

                    checkAdd = msgSetRq.AppendBillPaymentCheckAddRq

                    checkAdd.PayeeEntityRef.FullName.SetValue(SBMVendorName)

                    checkAdd.BankAccountRef.FullName.SetValue("Checking")

                    checkAdd.ORCheckPrint.IsToBePrinted.SetValue(True)

                    checkAdd.TxnDate.SetValue(transDate)
                    checkAdd.APAccountRef.FullName.SetValue(acctName)
                    Dim applyLine As Interop.QBFC12.IAppliedToTxnAdd
                    applyLine = checkAdd.AppliedToTxnAddList.Append
                    applyLine.TxnID.SetValue(txnId)

                    applyLine.PaymentAmount.SetValue(0.0)

                    applyLine.DiscountAccountRef.FullName.SetValue(actName)
                    applyLine.DiscountAmount.SetValue(Convert.ToDouble(Math.Abs(Math.Round(total, 2))))

                    resp = RequestResponse(True)
                    If resp Is Nothing Then
                        If needsLogoff Then
                            LogOff(False)
                        End If
                        Return
                    End If
                End If
            End If


            ' Check for abort request
            If Not frm.Visible Then
                ' Hiding the status form counts as a user abort. This is checked only after an
                ' account has been fully posted, so no account is left half done by the abort.
                UserAbort()
                Return
            End If
        Next
    End Sub

#End Region

#Region "Overrides -- QB special cases"

    ''' <summary>
    ''' Posts a single journal entry, opening a session only if none is active and closing only the
    ''' session it opened. If the date falls on or before the company closing date, it asks the user
    ''' before posting.
    ''' </summary>
    Public Overrides Sub AddLedgerEntry(ByVal memo As String, ByVal creditAccountName As String, ByVal creditAmount As Decimal, ByVal debitAccountName As String, ByVal debitAmount As Decimal, ByVal tranDate As Date)
        ' Records whether this call opened the session, so the caller's own session is never
        ' closed here.
        Dim loggedOnLocal As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Return
            End If
            loggedOnLocal = True
        Else
            'Start a new message set request.
            ClearRequests()
        End If

        'Check against Closing Date
        Dim prefsRet As Interop.QBFC12.IPreferencesRet = GetQBPrefs()
        If prefsRet Is Nothing Then
            MIAccountingInterface.InsertErrRow(Me.errTable, 0, "", Me.rmLocal.GetString("qbErrPrefix"), 0, "", "", False)
            If loggedOnLocal Then LogOff(False)
            Return
        End If
        Dim qbPrefs As Interop.QBFC12.IAccountingPreferences = prefsRet.AccountingPreferences
        ' The closing-date check runs only when a closing date is set in the company preferences.
        ' A date equal to the closing date also triggers the prompt.
        If qbPrefs.ClosingDate IsNot Nothing Then
            Dim companyCloseDate As Date = qbPrefs.ClosingDate.GetValue
            If tranDate <= companyCloseDate Then
                If loggedOnLocal Then
                    LogOff(False)
                End If

                ' The two arguments fill the message with the transaction date and the closing
                ' date, in short date format.
                Dim args(1) As String
                args(0) = tranDate.ToShortDateString
                args(1) = companyCloseDate.ToShortDateString
                If MessageBox.Show(MIUtils.MessageReplace(Me.rmLocal, "postingBeforeClosingDate", args), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    ' Log user cancel 
                    MIAccountingInterface.InsertErrRow(Me.errTable, 0, "", Me.rmLocal.GetString("postCanceledByUser"), 0, "", "", False)
                    ' On No, the cancel is logged to errTable and nothing is posted.
                    If loggedOnLocal Then LogOff(False)
                    Return
                End If
                If loggedOnLocal AndAlso Not LogOn(False, False) Then
                    Return
                End If
            End If
        End If

        ' Exceptions raised while the request is built or sent are written to errTable with the
        ' qbErrPrefix text and are not rethrown.
        Try

            Dim jea As Interop.QBFC12.IJournalEntryAdd = msgSetRq.AppendJournalEntryAddRq

            jea.Memo.SetValue(memo)
            jea.TxnDate.SetValue(tranDate)

            Dim lineSet As Interop.QBFC12.IORJournalLine = jea.ORJournalLineList.Append

            lineSet.JournalCreditLine.AccountRef.FullName.SetValue(creditAccountName)
            ' Decimal amounts are converted to Double because the QBFC Amount setters take
            ' doubles.
            lineSet.JournalCreditLine.Amount.SetValue(Convert.ToDouble(creditAmount))

            lineSet = jea.ORJournalLineList.Append
            lineSet.JournalDebitLine.AccountRef.FullName.SetValue(debitAccountName)
            lineSet.JournalDebitLine.Amount.SetValue(Convert.ToDouble(debitAmount))

            ' A Nothing response returns straight away, closing only a session opened here.
            If RequestResponse(True) Is Nothing Then
                If loggedOnLocal Then
                    LogOff(False)
                End If
                Return
            End If
        Catch e As Exception
            MIAccountingInterface.InsertErrRow(Me.errTable, 0, "", Me.rmLocal.GetString("qbErrPrefix") & e.Message, 0, "", "", False)
        End Try

        If loggedOnLocal Then
            LogOff(False)
        End If

    End Sub


#End Region

End Class
