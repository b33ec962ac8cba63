Imports IxviLor.ClientGlobals

Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

#Region "CreatePOBill()- Given a POH row and the table of procured items, insert an ap transaction"
    ''' <summary>
    ''' Sends the positive lines of procTable as one bill, then the negative lines as one vendor
    ''' credit, as two separate requests. Rows need acctName, amount, srcAmount, taxAmount,
    ''' srcTaxAmount, qtyPOUnits, poLine, uOfM, itemId, descr, comment, jobId, jobName and rate. A
    ''' cancel, an unresolved account or an exception ends the method with an error row in errTable.
    ''' </summary>
    Public Overrides Sub CreatePOBill(ByRef drPOH As DataRow, ByRef procTable As DataTable, ByVal vendorName As String, ByVal memo As String, ByVal txnDate As Date, ByVal dueDate As Date, _
                                      ByVal billRefId As String, ByRef acctInvoiceOptsCtl As MIAccountingInvoiceOpts, ByVal taxAmount As Decimal)

        'check for existing closing date first
        Dim accntPrefs As Interop.QBFC12.IAccountingPreferences
        ' Preferences are fetched before any bill request is built, because GetQBPrefs clears the
        ' shared msgSetRq.
        Dim qbPrefs As Interop.QBFC12.IPreferencesRet = GetQBPrefs()
        If qbPrefs Is Nothing Then
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix"))
            Exit Sub
        End If
        accntPrefs = qbPrefs.AccountingPreferences
        Dim dtClose As Date
        Dim strArray(1) As String
        Dim result As DialogResult
        ' With no closing date set, ClosingDate is Nothing and the prompt is skipped. The test is
        ' <=, so a transaction dated on the closing date itself also prompts.
        If Not accntPrefs.ClosingDate Is Nothing Then
            dtClose = accntPrefs.ClosingDate.GetValue
            If txnDate <= dtClose Then
                strArray(0) = txnDate.ToShortDateString
                strArray(1) = dtClose.ToShortDateString
                ' The two strings fill the placeholders of the postingBeforeClosingDate message.
                ' Answering Yes lets the posting go ahead into the closed period.
                result = MessageBox.Show(MIUtils.MessageReplace(rmLocal, "postingBeforeClosingDate", strArray), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = Windows.Forms.DialogResult.No Then
                    ' Nothing has been sent yet, so cancelling leaves the books unchanged and only
                    ' records the error row.
                    MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("postCanceledByUser"))
                    Exit Sub
                End If
            End If
        End If

        ' first check that the GL accounts can be resolved
        Dim matchAcctsData As MICheckMatchingGLAccounts = CheckMatchingGLAccounts(procTable, Me)
        ' Any unresolved account stops the whole posting before a request is built, so neither the
        ' bill nor the credit is sent.
        If matchAcctsData.missingAccountsCount > 0 Then
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("invoiceAcctsMissing"))
            Exit Sub
        End If

        ' From here on any exception, including one from a QBFC call, becomes a qbErrPrefix error
        ' row. A bill already sent is not undone if the credit step then fails.
        Try
            ' This decides whether lines use the source-currency columns and whether an exchange
            ' rate is set.
            Dim useMulticurrency As Boolean = UsingMulticurrency()

            ' create needed classes
            CreateNeededClasses(procTable)
            ' prepare for a bill add
            Dim dr As DataRow
            ' itemCount counts lines bound for the vendor credit, and commentsCount counts lines
            ' added to the bill. Each one decides whether its request is sent.
            Dim itemCount As Integer = 0
            Dim commentsCount As Integer = 0

            ' make a list of all titles and quantities for each type cost
            ' if the class isn't present, it will be created in the add routine
            Dim jobNumList As New ArrayList
            For Each dr In procTable.Rows
                If Not jobNumList.Contains(dr.Item("acctName")) Then
                    jobNumList.Add(dr.Item("acctName"))
                End If
            Next

            ' first please make sure that the tax is prorated correcty, ie. 
            ' that the sum of prorated taxed equals the actual tax
            If Not IxviLor.ClientGlobals.MIConfigManager.Options("poTaxSw") AndAlso taxAmount > 0 Then
                ' Tax is spread only when poTaxSw is off and taxAmount is positive, and it
                ' overwrites any per-line tax already in the rows. Example: taxAmount 10 and
                ' srcAmount totalling 200 give a ratio of 0.05, so a line with srcAmount 80 gets
                ' srcTaxAmount 4.
                Dim totAmount As Decimal = 0
                For Each dr In procTable.Rows
                    totAmount += dr.Item("srcAmount")
                Next
                ' The ratio comes from the srcAmount total but is applied to both amount and
                ' srcAmount. The local taxAmount column therefore follows the same proportion.
                Dim ratio As Decimal = taxAmount / totAmount
                For Each dr In procTable.Rows
                    dr.Item("taxAmount") = dr.Item("amount") * ratio
                    dr.Item("srcTaxAmount") = dr.Item("srcAmount") * ratio
                Next
            End If

            ' dont combine items
            Me.msgSetRq.ClearRequests()
            ' With roeContinue, a failing request in the set does not stop the later ones.
            Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
            Dim billAdd As Interop.QBFC12.IBillAdd
            ' A single bill holds every positive line of the PO.
            billAdd = Me.msgSetRq.AppendBillAddRq
            Dim expenseList As Interop.QBFC12.IExpenseLineAddList
            expenseList = billAdd.ExpenseLineAddList
            billAdd.TxnDate.SetValue(txnDate)
            ' The vendor name goes through Truncate with 41 and the reference with 20 before being
            ' set.
            billAdd.VendorRef.FullName.SetValue(MIAccountingInterface.Truncate(vendorName, 41))
            billAdd.DueDate.SetValue(dueDate)
            billAdd.RefNumber.SetValue(MIAccountingInterface.Truncate(billRefId, 20))
            ' The AP account comes from the options control, which must be an MIQBInvoiceOpts. Any
            ' other type throws inside the Try and is recorded as an error row.
            billAdd.APAccountRef.FullName.SetValue(CStr((CType(acctInvoiceOptsCtl, MIQBInvoiceOpts).apAccount.ValueData)))
            billAdd.Memo.SetValue(memo)
            If useMulticurrency AndAlso (procTable.Rows.Count > 0) Then
                ' Only the first row's rate is used, converted to Single, so every line is posted
                ' at that one exchange rate.
                billAdd.ExchangeRate.SetValue(CType(procTable.Rows(0).Item("rate"), Single))
            End If

            Dim amountSet As String
            Dim taxSet As String
            ' amountSet and taxSet hold column names, so the same loops read source-currency
            ' values under multicurrency and local values otherwise.
            If useMulticurrency Then
                amountSet = "srcAmount"
                taxSet = "srcTaxAmount"
            Else
                amountSet = "amount"
                taxSet = "taxAmount"
            End If

            ' for each of the items, add a line item
            For Each dr In procTable.Rows

                ' Lines that round to zero at two decimals, such as 0.004, are left off both the
                ' bill and the credit.
                If Math.Round(dr.Item(amountSet), 2) = 0 Then Continue For

                ' A line counts as positive if either its quantity or its rounded amount is
                ' positive. This test is checked first, so it decides the bill side.
                If dr.Item("qtyPOUnits") > 0 OrElse Math.Round(dr.Item(amountSet), 2) > 0 Then

                    ' positive count item which will be a positive bill
                    commentsCount += 1
                    ' The memo is built as "PO No. <pohId> Line <poLine> for <qty> <uOfM> <itemId>
                    ' (<descr>)". Any line comment is appended only if it is non-null and not
                    ' blank.
                    Dim costComment As String = "PO No. " & drPOH.Item("pohId") & " Line " & dr.Item("poLine") & " for " & dr.Item("qtyPOUnits") & " " & dr.Item("uOfM") & " " & _
                        dr.Item("itemId") & " (" & dr.Item("descr") & ")"
                    If Not IsDBNull(dr.Item("comment")) AndAlso dr.Item("comment").Trim.Length > 0 Then
                        costComment &= " " & dr.Item("comment")
                    End If
                    Dim expenseLine As Interop.QBFC12.IExpenseLineAdd
                    expenseLine = expenseList.Append
                    expenseLine.AccountRef.FullName.SetValue(dr.Item("acctName"))
                    ' The posted amount is the line amount plus its tax, rounded, then made
                    ' positive. Example: 12.345 + 0.617 = 12.962, which is sent as 12.96.
                    expenseLine.Amount.SetValue(Math.Abs(Math.Round(dr.Item(amountSet) + dr.Item(taxSet), 2)))
                    expenseLine.Memo.SetValue(costComment)

                    ' Continue For here only skips the class; the expense line is already
                    ' appended. No class is set when jobId is null or blank, or when
                    ' QBClassesFromJobs is "0".
                    If IsDBNull(dr.Item("jobId")) OrElse dr.Item("jobId").Trim.Length <= 0 OrElse _
                        IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBClassesFromJobs") = "0" Then Continue For

                    ' The class name comes from ClassNameFromJob, using the job id and job name.
                    expenseLine.ClassRef.FullName.SetValue(ClassNameFromJob(dr.Item("jobId"), dr.Item("jobName")))

                ElseIf dr.Item("qtyPOUnits") < 0 OrElse Math.Round(dr.Item(amountSet), 2) < 0 Then

                    ' nedative item will eventually have a credit

                    itemCount += 1
                End If

            Next

            ' did anything get populated on the bill?
            Dim rs As Interop.QBFC12.IResponse
            ' The bill is sent only if at least one line was added. A Nothing response ends the
            ' method, so no credit is attempted.
            If commentsCount > 0 Then
                rs = RequestResponse(True)
                If rs Is Nothing Then
                    Exit Sub
                End If
            End If

            ' With no negative lines the credit request is never built.
            If itemCount = 0 Then Exit Sub

            ' negative items get a vendor credit

            ' dont combine items
            Me.msgSetRq.ClearRequests()
            ' The request set is cleared again so the bill request is not sent a second time with
            ' the credit.
            Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
            ' add a credit for negative items
            Dim vendorCreditAdd As Interop.QBFC12.IVendorCreditAdd
            ' The credit uses the same vendor, date, reference, AP account and memo as the bill.
            vendorCreditAdd = Me.msgSetRq.AppendVendorCreditAddRq
            Dim vcExprnLnAdd As Interop.QBFC12.IExpenseLineAddList
            vcExprnLnAdd = vendorCreditAdd.ExpenseLineAddList
            vendorCreditAdd.TxnDate.SetValue(txnDate)
            vendorCreditAdd.VendorRef.FullName.SetValue(MIAccountingInterface.Truncate(vendorName, 41))
            vendorCreditAdd.RefNumber.SetValue(MIAccountingInterface.Truncate(billRefId, 20))
            vendorCreditAdd.APAccountRef.FullName.SetValue(CStr(CType(acctInvoiceOptsCtl, MIQBInvoiceOpts).apAccount.ValueData))
            vendorCreditAdd.Memo.SetValue(memo)
            If UsingMulticurrency() Then
                If procTable.Rows.Count > 0 Then
                    ' As with the bill, the first row's rate applies to the whole credit.
                    vendorCreditAdd.ExchangeRate.SetValue(CType(procTable.Rows(0).Item("rate"), Single))
                End If
            End If


            ' for each of the items, add a credit
            For Each dr In procTable.Rows
                ' The same zero filter as the bill loop keeps both passes working on the same set
                ' of lines.
                If Math.Round(dr.Item(amountSet), 2) = 0 Then Continue For

                ' Only lines with a negative quantity or negative rounded amount are put on the
                ' credit.
                If Not (dr.Item("qtyPOUnits") < 0 OrElse Math.Round(dr.Item(amountSet), 2) < 0) Then Continue For

                ' negative item
                Dim costComment As String = "PO No. " & drPOH.Item("pohId") & " Line " & dr.Item("poLine") & " for " & Math.Abs(dr.Item("qtyPOUnits")) & " " & dr.Item("uOfM") & " " & _
                    dr.Item("itemId") & " (" & dr.Item("descr") & ")"
                Dim expenseLine As Interop.QBFC12.IExpenseLineAdd
                expenseLine = vcExprnLnAdd.Append
                expenseLine.AccountRef.FullName.SetValue(dr.Item("acctName"))
                ' The amount is made positive because the vendor credit itself carries the sign.
                ' Example: an amount of -40 with tax of -2 posts as 42.
                expenseLine.Amount.SetValue(Math.Abs(Math.Round(dr.Item(amountSet) + dr.Item(taxSet), 2)))
                expenseLine.Memo.SetValue(costComment)

                ' The class rule matches the bill loop: jobId must be non-blank and
                ' QBClassesFromJobs must not be "0".
                If Not IsDBNull(dr.Item("jobId")) AndAlso dr.Item("jobId").Trim.Length > 0 AndAlso _
                    IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBClassesFromJobs") <> "0" Then
                    expenseLine.ClassRef.FullName.SetValue(ClassNameFromJob(dr.Item("jobId"), dr.Item("jobName")))
                End If

            Next

            ' did anything get populated on the bill?
            rs = RequestResponse(True)
            ' A Nothing response ends the method here.
            If rs Is Nothing Then Exit Sub

            ' check the reply
            If rs.StatusCode <> 0 Then
            End If

        Catch ex As Exception
            ' The exception message is appended to the localized qbErrPrefix text.
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") + ex.Message)
            Exit Sub
        End Try


    End Sub
#End Region

#Region "CreatePOAddCostBill - Post a current day AP transaction for a given add cost AP to the expense account set in the PO detail"
    ''' <summary>
    ''' Posts one additional cost. A positive source amount becomes a one-line bill, a negative one
    ''' becomes a one-line vendor credit, and zero sends nothing. The amounts arrive already
    ''' computed, so no tax is spread here.
    ''' </summary>
    Public Overrides Sub CreatePOAddCostBill(ByRef drPOH As DataRow, ByRef pocRow As DataRow, ByVal amount As Decimal, _
                                ByVal vendorName As String, ByVal memo As String, ByVal txnDate As Date, _
                                ByVal dueDate As Date, ByVal jobId As Object, ByVal jobName As Object, ByVal billRefId As String, _
                                 ByVal taxAmount As Decimal, ByVal srcAmount As Decimal, ByVal srcTaxAmount As Decimal, ByVal rate As Decimal)

        'check for existing closing date first
        Dim accntPrefs As Interop.QBFC12.IAccountingPreferences
        ' This is the same closing-date check as CreatePOBill and runs before any bill request is
        ' built.
        Dim qbPrefs As Interop.QBFC12.IPreferencesRet = GetQBPrefs()
        If qbPrefs Is Nothing Then
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix"))
            Exit Sub
        End If
        accntPrefs = qbPrefs.AccountingPreferences
        Dim dtClose As Date
        Dim strArray(1) As String
        Dim result As DialogResult
        If Not accntPrefs.ClosingDate Is Nothing Then
            dtClose = accntPrefs.ClosingDate.GetValue
            If txnDate <= dtClose Then
                strArray(0) = txnDate.ToShortDateString
                strArray(1) = dtClose.ToShortDateString
                result = MessageBox.Show(MIUtils.MessageReplace(rmLocal, "postingBeforeClosingDate", strArray), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = Windows.Forms.DialogResult.No Then
                    MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("postCanceledByUser"))
                    Exit Sub
                End If
            End If
        End If

        ' first check that the GL accounts can be resolved
        Dim strPOHId As String = drPOH.Item("pohId")
        ' Both the glAcct value and its name column are passed to the account check, which must
        ' find no missing account before anything is sent.
        Dim drPOAddCost As String = pocRow.Item("glAcct")
        Dim drAddCost As String = pocRow.Item("glAcct@MIGLACCT>name")
        Dim matchAcctsData As MICheckMatchingGLAccounts = CheckMatchingGLAccounts(drPOAddCost, drAddCost, Me)
        If matchAcctsData.missingAccountsCount > 0 Then
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("invoiceAcctsMissing"))
            Exit Sub
        End If

        Try
            Dim useMulticurrency As Boolean = UsingMulticurrency()

            ' create the job class for posting
            If Not jobId Is Nothing AndAlso Not IsDBNull(jobId) AndAlso CStr(jobId).Trim.Length > 0 Then
                CreateClassFromJob(jobId, jobName)
            End If

            ' prepare for a bill add
            Dim itemCount As Integer = 0
            Dim commentsCount As Integer = 0

            ' get the default AP account
            Dim apAccount As String = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBAPAccount")

            ' is foreign currency present?
            If useMulticurrency Then
                ' Under multicurrency a foreign-vendor AP account replaces the default. A Nothing
                ' result keeps the QBAPAccount value.
                Dim retVal As String = GetForeignVendorAPAccount(vendorName)
                If retVal IsNot Nothing Then
                    apAccount = retVal
                End If
            End If

            ' dont combine items
            Me.msgSetRq.ClearRequests()
            Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
            Dim billAdd As Interop.QBFC12.IBillAdd
            billAdd = Me.msgSetRq.AppendBillAddRq
            Dim expenseList As Interop.QBFC12.IExpenseLineAddList
            expenseList = billAdd.ExpenseLineAddList
            billAdd.TxnDate.SetValue(txnDate)
            billAdd.VendorRef.FullName.SetValue(MIAccountingInterface.Truncate(vendorName, 41))
            billAdd.DueDate.SetValue(dueDate)
            billAdd.RefNumber.SetValue(MIAccountingInterface.Truncate(billRefId, 20))
            billAdd.APAccountRef.FullName.SetValue(apAccount)
            billAdd.Memo.SetValue(memo)
            If useMulticurrency Then
                billAdd.ExchangeRate.SetValue(CType(rate, Single))
            End If

            ' add a line item
            If Not useMulticurrency Then
                ' Without multicurrency the local amounts are copied into the src variables, so
                ' the rest of the method reads only srcAmount and srcTaxAmount. Example: amount
                ' 100 and tax 5 post a line of 105.
                srcAmount = amount
                srcTaxAmount = taxAmount
            End If

            ' The memo is "PO Additional Cost " plus addCostId, and the line posts to the glAcct
            ' name column.
            If srcAmount > 0 Then
                commentsCount += 1
                Dim costComment As String = "PO Additional Cost " & pocRow.Item("addCostId")

                Dim expenseLine As Interop.QBFC12.IExpenseLineAdd
                expenseLine = expenseList.Append
                expenseLine.AccountRef.FullName.SetValue(pocRow.Item("glAcct@MIGLACCT>name"))
                expenseLine.Amount.SetValue(Math.Abs(Math.Round(srcAmount + srcTaxAmount, 2)))
                expenseLine.Memo.SetValue(costComment)

                ' The bill line gets a class only when jobId is non-blank and QBClassesFromJobs is
                ' not "0".
                If Not jobId Is Nothing AndAlso Not IsDBNull(jobId) AndAlso jobId.Trim.Length > 0 AndAlso _
                    IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBClassesFromJobs") <> "0" Then
                    expenseLine.ClassRef.FullName.SetValue(ClassNameFromJob(jobId, jobName))
                End If

            ElseIf srcAmount < 0 Then
                ' nedative item will eventually have a credit
                itemCount += 1
            End If

            ' did anything get populated on the bill?
            Dim rs As Interop.QBFC12.IResponse
            If commentsCount > 0 Then
                rs = RequestResponse(True)
                If rs Is Nothing Then
                    Exit Sub
                End If
            End If

            ' itemCount is 1 only when srcAmount was negative, so positive and zero costs stop
            ' here.
            If itemCount = 0 Then Exit Sub

            ' negative items get a vendor credit

            ' dont combine items
            Me.msgSetRq.ClearRequests()
            Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
            ' add a credit for negative items
            Dim vendorCreditAdd As Interop.QBFC12.IVendorCreditAdd
            vendorCreditAdd = Me.msgSetRq.AppendVendorCreditAddRq
            Dim vcExprnLnAdd As Interop.QBFC12.IExpenseLineAddList
            vcExprnLnAdd = vendorCreditAdd.ExpenseLineAddList
            vendorCreditAdd.TxnDate.SetValue(txnDate)
            vendorCreditAdd.VendorRef.FullName.SetValue(MIAccountingInterface.Truncate(vendorName, 41))
            ' The credit's reference is "SBMPO-" plus the PO id rather than billRefId, and no
            ' exchange rate is set on it.
            vendorCreditAdd.RefNumber.SetValue("SBMPO-" & strPOHId)
            vendorCreditAdd.APAccountRef.FullName.SetValue(apAccount)
            vendorCreditAdd.Memo.SetValue(memo)

            ' add a line item
            If srcAmount < 0 Then
                Dim costComment As String = "PO Additional Cost " & pocRow.Item("addCostId")

                Dim expenseLine As Interop.QBFC12.IExpenseLineAdd
                expenseLine = vcExprnLnAdd.Append
                expenseLine.AccountRef.FullName.SetValue(pocRow.Item("glAcct@MIGLACCT>name"))
                expenseLine.Amount.SetValue(Math.Abs(Math.Round(srcAmount + srcTaxAmount, 2)))
                expenseLine.Memo.SetValue(costComment)

                ' The credit line gets a class whenever jobId is non-blank; the QBClassesFromJobs
                ' option is not checked here.
                If Not jobId Is Nothing AndAlso Not IsDBNull(jobId) AndAlso CStr(jobId).Trim.Length > 0 Then
                    expenseLine.ClassRef.FullName.SetValue(ClassNameFromJob(jobId, jobName))
                End If
            End If

            ' did anything get populated on the bill?
            RequestResponse(True)

        Catch ex As Exception
            ' Any exception after the account check becomes a qbErrPrefix error row.
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") + ex.Message)
            Exit Sub
        End Try


    End Sub
#End Region

#Region "DisplayableSalesOrderRef() - return the sales Order Ref ID minus the line Num"
    ''' <summary>
    ''' Returns the text before the first "|"; soLineNum and includeLineNum do not affect the
    ''' result. Example: "SO100|3" gives "SO100", and a value without "|" is returned whole.
    ''' </summary>
    Public Overrides Function DisplayableSalesOrderRef(ByVal soId As String, ByVal soLineNum As Integer, ByVal includeLineNum As Boolean) As String
        Return soId.Split("|"c)(0)
    End Function
#End Region

#Region "ParseSalesItemRef() - given a sales item string of the form (((acctNum)) name, return the name delimted by underscores "
    ''' <summary>
    ''' Logs on if needed, then returns itemName unchanged when GetSalesItem finds it. Otherwise it
    ''' returns an empty string, showing an error box only when displayErrors is True.
    ''' </summary>
    Public Overrides Function ParseSalesItemRef(ByVal itemName As String, Optional ByVal displayErrors As Boolean = True) As String
        If Not IsLoggedOn Then
            LogOn(False, False)
        End If

        If GetSalesItem(itemName) Is Nothing Then
            If Not displayErrors Then Return ""
            MessageBox.Show(MIUtils.MessageReplace(rmLocal, "qbItemNotFound2", New String() {itemName}), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End If

        Return itemName

    End Function
#End Region

#Region "GetQBPrefs() - Get the quickbooks AP preferences"
    ''' <summary>
    ''' Sends a lone preferences query. It returns Nothing when there is no response or the status
    ''' code is 1; otherwise it returns the response detail cast to the preferences type.
    ''' </summary>
    Private Function GetQBPrefs() As Interop.QBFC12.IPreferencesRet
        Me.msgSetRq.ClearRequests()
        Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
        Me.msgSetRq.AppendPreferencesQueryRq()
        Dim rs As Interop.QBFC12.IResponse

        ' send the requestDisAbled and get a response
        rs = Me.RequestResponse(False)
        If rs Is Nothing Then
            Return Nothing
        End If

        ' was the process aborted due to dummy run?
        If rs.StatusCode = 1 Then
            Return Nothing
        End If

        ' this should normally be a message whether it succeeded
        Return CType(rs.Detail, Interop.QBFC12.IPreferencesRet)

    End Function
#End Region

#Region "HasDivideDate - returns true if the datafile has a divideDate"
    ''' <summary>
    ''' Reports whether the company file has an accountant copy with a dividing date. divideDate is
    ''' written only when the result is True, so callers should read it only then.
    ''' </summary>
    Private Function HasDivideDate(ByRef divideDate As Date) As Boolean
        If Not Me.supportsSDK80 Then
            Return False
        End If

        ' This clears the shared request set, so it must not run while a bill or credit is being
        ' built.
        Me.msgSetRq.ClearRequests()
        Me.msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
        Me.msgSetRq.AppendCompanyQueryRq()
        Dim rs As Interop.QBFC12.IResponse
        Dim companyRet As Interop.QBFC12.ICompanyRet

        ' send the requestDisAbled and get a response
        rs = Me.RequestResponse(False)
        If rs Is Nothing Then
            Return False
        End If

        ' was the process aborted due to dummy run?
        If rs.StatusCode = 1 Then
            Return False
        End If

        ' this should normally be a message whether it succeeded
        companyRet = CType(rs.Detail, Interop.QBFC12.ICompanyRet)

        ' get the divide date if possible
        If Not companyRet.AccountantCopy.AccountantCopyExists.GetValue Then
            Return False
        End If
        ' An accountant copy can exist with no dividing date set, and that also counts as False.
        If companyRet.AccountantCopy.DividingDate Is Nothing Then
            Return False
        End If
        divideDate = companyRet.AccountantCopy.DividingDate.GetValue
        Return True
    End Function
#End Region

End Class
