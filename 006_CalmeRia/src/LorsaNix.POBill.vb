Option Strict Off
Option Explicit On

Imports CalmeRia.SimplyData

Partial Public Class LorsaNix
    Inherits MIAccountingInterface

#Region "public accounting data integration methods for creating transactions"


    ''' <summary>
    ''' Posts the bill in two phases. Every check (dates, GL accounts, invoice number, vendor
    ''' currency, duplicate invoice, account classes) runs first and only adds a row to errTable
    ''' before exiting, without touching the database. Then the tax and amount tables are built in
    ''' memory. Only after that is a database transaction opened, and every write failure after that
    ''' point rolls back before exiting. Nothing is returned; callers learn of problems through
    ''' errTable rows.
    ''' </summary>
    Public Overrides Sub CreatePOBill(ByRef drPOH As DataRow, ByRef procTable As DataTable, ByVal vendorName As String, ByVal memo As String,
                                      ByVal txnDate As Date, ByVal dueDate As Date, ByVal billRefId As String, ByRef acctInvoiceOptsCtl As MIAccountingInvoiceOpts, ByVal taxAmount As Decimal)

        ' One shared record buffer of 4001 bytes, since VB array bounds are inclusive. Each
        ' SetBufValue call writes a field into it and InsertRecord reads the whole buffer, so it
        ' is cleared before each new record to keep fields from the previous record out of it.
        Dim buf(4000) As Byte

        ' The vendor transaction header id, used as the foreign key of the detail record written
        ' after it.
        Dim venTrId As Integer
        Dim venTrDtId As Integer

        ' The journal entry id. It is stamped on every journal line, project split, tITRec,
        ' tTaxDtl and the company record update, which ties the whole posting together.
        Dim journalTxnId As Integer
        ' The tITRec id. Every tITRLine, tITLU, tITLULi, tITLULiT and tITLULiP row, and the
        ' tTaxDtl lRecId, points back to it.
        Dim movingAvgITId As Integer

        ' Only txnDate is checked, passed as both arguments. Any problem lands in errTable, which
        ' the next test reads.
        checkDates(txnDate, txnDate)

        ' Any row already in errTable blocks the whole posting, including rows added by earlier
        ' calls, and the method ends without doing anything.
        If errTable.Rows.Count() <= 0 Then
            ' If any line's GL account has no match, the method skips posting here without adding
            ' a row of its own.
            If Not CheckMatchingGLAccounts(procTable, Me).missingAccountsCount > 0 Then

                ' An invoice number made only of spaces counts as missing.
                If acctInvoiceOptsCtl.invoiceNo.Trim().Length = 0 Then
                    InsertErrRow(errTable, 0, "", rmLocal.GetString("missingInvoiceNo"))
                    Exit Sub
                End If

                ' A one-element key array, reused later for the AP account read and then reset to
                ' key 1 for the company record.
                Dim iInvUnLk(0) As Integer
                Dim recData(0) As RecordChangeInfo

                Dim aRec As Data.DataRow
                Dim arecCur As Data.DataRow
                Dim iCurIdArr(0) As Integer
                Dim iLastTaxCodeRev As Integer
                Dim selectCrit As New Hashtable
                Dim addParam As New Hashtable

                ' The vendor is looked up by name only. Its row (aRec) supplies the tax code,
                ' currency, id, discount terms and address for the rest of the posting.
                selectCrit.Add("sName", vendorName)

                aRec = Me.ReadRecord("tVendor", selectCrit, 1)


                ' The latest revision of the vendor's tax code. It is passed to
                ' SetTaxDistributions and stamped on tITLULi and tTaxDtl rows, so all of them
                ' carry the same revision.
                iLastTaxCodeRev = GetLastTaxCodeRev(aRec("lTaxCode"))

                addParam.Add("lTaxId", aRec.Item("lTaxCode"))
                ' Loads the vendor tax code's detail rows and then all tax authorities before the
                ' per-line tax distribution below.
                Me.ReadAllChildRecords("tTxCdDtl", addParam, True)
                'read tax auth
                Me.ReadAllRecords("tTaxAuth", True)

                'check currency code
                iCurIdArr(0) = aRec("lCurrncyId")
                ' The currency record is read by id through a one-element key array.
                arecCur = Me.ReadRecord("tCurrncy", iCurIdArr)
                ' Posting stops when the vendor currency record is missing or its code differs
                ' from the PO source currency. For example, a vendor in USD against a PO with
                ' srcCur CAD produces the message with the arguments CAD and USD. A missing record
                ' passes an empty second argument.
                If arecCur Is Nothing OrElse arecCur.Item("sCurCode") <> drPOH("srcCur") Then

                    Dim args(1) As String

                    args(0) = drPOH("srcCur")
                    If arecCur Is Nothing Then
                        args(1) = ""
                    Else
                        args(1) = arecCur.Item("sCurCode")
                    End If
                    Dim errMsg = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "mismatchedCurrencyCode", args)
                    InsertErrRow(errTable, 0, "", errMsg)
                    Exit Sub

                End If


                ' Checks the invoice number against this vendor record. The error row is added by
                ' the call itself.
                If CheckInvoiceNoUsed(aRec, acctInvoiceOptsCtl.invoiceNo) Then
                    'back out - error setup by function call
                    Exit Sub
                End If

                'validate the GL account types vs the transaction type
                Dim acctIds As New ArrayList
                ' Collects the distinct account ids so each account record is read once, no matter
                ' how many PO lines share it.
                For Each poLineRow As DataRow In procTable.Rows
                    If Not acctIds.Contains(poLineRow.Item("acctId")) Then
                        acctIds.Add(poLineRow.Item("acctId"))
                    End If
                Next

                For Each acctId As String In acctIds
                    'create a 1 element array to hold account ids for record check
                    Dim iAcctIdArr(0) As Integer
                    ' Only account ids from 20000000 up to but not including 30000000 are read and
                    ' class-checked. All other ids pass without a read.
                    iAcctIdArr(0) = GetSSAAccountId(acctId)
                    If iAcctIdArr(0) >= 20000000 AndAlso iAcctIdArr(0) < 30000000 Then
                        Dim acctRow As DataRow = Me.ReadRecord("tAccount", iAcctIdArr)
                        If acctRow("nAcctClass") = 4 Then
                            'this is a bank account, not appropriate for a purchase transaction
                            InsertErrRow(errTable, 0, "", rmLocal.GetString("invalidBillAcct"))
                            Exit Sub
                        End If
                    End If
                Next

                ' Called only after every validation above has passed, and before the database
                ' transaction is opened further down.
                CreateNeededClasses(procTable, Nothing)

                'put together vendor invoice and credit handling
                Dim AP_Accts As New Hashtable
                ' Stays Nothing unless there is tax and the poTaxSw option is on. The tTaxDtl
                ' block near the end runs only when it is set.
                Dim poTaxDistTable As DataTable = Nothing

                Dim defaultCostCodeTaxDist As DataRow = Nothing
                ' Stays Nothing when no default tax distribution account exists. The tax loop
                ' below treats that as having no fallback account for authorities without a
                ' purchase-tax account.
                Dim defaultCostCodeTaxDistId As Object = Nothing
                Dim isCostCodeTaxDistAllocated As Object = False
                defaultCostCodeTaxDist = GetSSATaxDistributionAccount()
                If Not defaultCostCodeTaxDist Is Nothing Then
                    defaultCostCodeTaxDistId = CInt(defaultCostCodeTaxDist.Item("lId"))
                    isCostCodeTaxDistAllocated = CBool(defaultCostCodeTaxDist.Item("bAllocate"))
                End If

                ' With zero tax, neither tax mode runs and procTable's taxAmount values are used
                ' as they already are.
                If Math.Abs(taxAmount) > decimal.Zero Then

                    ' There are two modes. With poTaxSw on, per-line tax detail is copied from the
                    ' PO's MIPOD rows. With it off, the single taxAmount is spread across lines in
                    ' proportion to their amounts.
                    If CBool(IxviLor.ClientGlobals.MIConfigManager.Options("poTaxSw")) Then
                        Dim poHtable As DataTable = drPOH.Table
                        Dim ds As DataSet = poHtable.DataSet
                        poTaxDistTable = CreatePOTaxDetailTable()
                        For Each poLineRow As DataRow In procTable.Rows
                            ' Rows.Find needs MIPOD's primary key to be the three columns pohId,
                            ' pohRev and podId, in that order. Lines with no matching row get no
                            ' tax detail rows.
                            Dim taxDetailRow As DataRow = ds.Tables("MIPOD").Rows.Find(New Object() {drPOH("pohId"), drPOH("pohRev"), poLineRow("podId")})
                            If Not taxDetailRow Is Nothing Then
                                ' Each MIPOD row has up to five tax slots. A null or blank taxCode
                                ' in a slot skips that slot.
                                For taxIdx As Short = 1 To 5
                                    If IsDBNull(taxDetailRow("taxCode" & taxIdx)) = False AndAlso _
                               CStr(taxDetailRow("taxCode" & taxIdx)).Trim.Length > 0 Then
                                        Dim newRow As DataRow = poTaxDistTable.NewRow
                                        newRow("poLine") = taxDetailRow("lineNbr")
                                        newRow("txIdx") = taxIdx
                                        newRow("podId") = taxDetailRow("podId")
                                        newRow("taxCode") = taxDetailRow("taxCode" & taxIdx)
                                        newRow("taxClass") = taxDetailRow("taxClass" & taxIdx)
                                        ' taxBase and taxAmt are scaled by the row's rate column,
                                        ' while taxRate is copied unscaled. For example, taxBase1
                                        ' 100 with rate 1.25 gives 125.
                                        newRow("taxBase") = taxDetailRow("taxBase" & taxIdx) * taxDetailRow("rate")
                                        newRow("taxRate") = taxDetailRow("taxRate" & taxIdx)
                                        newRow("taxAmt") = taxDetailRow("taxAMT" & taxIdx) * taxDetailRow("rate")
                                        newRow("taxIncl") = taxDetailRow("taxIncl" & taxIdx)
                                        poTaxDistTable.Rows.Add(newRow)
                                    End If
                                Next
                            End If
                        Next
                    Else
                        ' Proportional spread, with no rounding. For example, taxAmount 13 over
                        ' lines of 60 and 40 gives a factor of 0.13, so the lines get 7.8 and 5.2.
                        Dim totalLineAmt As Double = 0
                        For Each taxAmtRow As DataRow In procTable.Rows
                            totalLineAmt += taxAmtRow("amount")
                        Next
                        Dim taxAmtFactor As Double = taxAmount / totalLineAmt
                        For Each taxAmtRow As DataRow In procTable.Rows
                            taxAmtRow("taxAmount") = taxAmtRow("amount") * taxAmtFactor
                        Next
                    End If

                End If

                ' Maps a key of the form "account|dept|taxAuth|className" to an accumulated home
                ' amount. Each distinct key becomes exactly one journal line, so lines with the
                ' same account and class merge.
                Dim jobTable As Hashtable = New Hashtable
                ' Keyed by line number as a string. It holds the amount to split to a project for
                ' that line: allocated tax plus the line price when the expense account allocates.
                Dim jobTaxTable As Hashtable = New Hashtable
                ' Counts procTable rows from 1, in the same order as iSeqNum later, so AP_Accts
                ' and jobTaxTable keys line up with the tITRLine and tITLULi line numbers.
                Dim lineNum As Short = 1
                ' The first line's rate is used for the journal header, tITRec, the vendor records
                ' and every home-to-foreign division on the bill.
                Dim newVendorInvoiceFxRate As Double = procTable.Rows(0)("rate")

                ' Prepares Me.dtTaxDist. The SetTaxDistributions calls below fill it per line, and
                ' it is later filtered by poLine.
                CreateTaxDistributionTable()

                For Each poLineRow As DataRow In procTable.Rows
                    ' Starts as the full line amount. Included taxes are subtracted from it, while
                    ' excluded taxes accumulate in lineTaxAmt instead.
                    Dim linePrcAmt As Double = poLineRow("amount")
                    Dim lineTaxAmt As Double = 0

                    ' In proportional mode poTaxDistTable is Nothing here, so only the line's
                    ' taxAmount is available to the call.
                    SetTaxDistributions(iLastTaxCodeRev, poLineRow.Item("poLine"), poLineRow.Item("amount"), poLineRow.Item("taxAmount"), poTaxDistTable)

                    ' update the Job Table
                    Dim jobName As String
                    ' An expense key for account 5100 is "5100|0|0|" with no job, or "5100|0|0|"
                    ' followed by the class name with a job.
                    If IsDBNull(poLineRow("jobId")) OrElse poLineRow("jobId").Trim.Length = 0 Then
                        jobName = poLineRow("acctId") & "|0|0|"
                    Else
                        jobName = poLineRow("acctId") & "|0|0|" & ClassNameFromJob(poLineRow("jobId"), poLineRow("jobName"))
                    End If

                    ' update the Job Tax Table
                    If Me.dtTaxDist IsNot Nothing AndAlso Me.dtTaxDist.Rows.Count > 0 Then
                        ' poLine is inserted unquoted, so the filter compares it as a number.
                        Dim taxDistRows() As DataRow = Me.dtTaxDist.Select("poLine = " & poLineRow.Item("poLine"))
                        For Each taxDistrow As DataRow In taxDistRows
                            ' An included tax of 13 on an amount of 113 leaves linePrcAmt at 100.
                            ' An excluded tax of 13 on 100 leaves linePrcAmt at 100 and adds 13 to
                            ' lineTaxAmt.
                            If taxDistrow.Item("taxIncld") Then
                                linePrcAmt = linePrcAmt - taxDistrow.Item("taxAmt")
                            Else
                                lineTaxAmt += taxDistrow.Item("taxAmt")
                            End If

                            ' With no authority row, project allocation is skipped, and the tax
                            ' reaches jobTable only through the non-refundable included branch
                            ' below.
                            Dim taxAuthRow As DataRow = Me.GetLastTaxAuthRev(taxDistrow("lTaxAuth"))
                            If taxAuthRow IsNot Nothing Then

                                Dim costCodeTaxDist As DataRow = Nothing
                                ' A zero lAcPurTax means the authority has no purchase-tax
                                ' account, and the default distribution account is used instead
                                ' further down.
                                If taxAuthRow("lAcPurTax") <> 0 Then
                                    'get the sales tax account for this authority
                                    Dim acctIdArr(0) As Integer
                                    acctIdArr(0) = taxAuthRow("lAcPurTax")
                                    costCodeTaxDist = Me.ReadRecord("tAccount", acctIdArr)
                                    ' clear buf because dest saved by reference - want to build new object here
                                    Array.Clear(buf, 0, buf.Length)
                                End If

                                ' Tax is allocated to a project only for lines that have a job.
                                If IsDBNull(poLineRow.Item("jobId")) = False AndAlso CStr(poLineRow.Item("jobId")).Length > 0 Then
                                    Dim allocateTax As Boolean = False
                                    ' The authority's own account decides bAllocate first. Failing
                                    ' that the default account's flag decides, and with neither no
                                    ' tax is allocated.
                                    If Not costCodeTaxDist Is Nothing Then
                                        allocateTax = costCodeTaxDist.Item("bAllocate")
                                    ElseIf Not defaultCostCodeTaxDistId Is Nothing Then
                                        allocateTax = isCostCodeTaxDistAllocated
                                    Else
                                        ' Do nothing, taxDist was never defined
                                    End If

                                    If allocateTax = True Then
                                        ' Tax amounts from several authorities on the same line
                                        ' add up under one line-number key.
                                        If Not jobTaxTable.ContainsKey(lineNum.ToString) Then
                                            jobTaxTable.Add(lineNum.ToString, taxDistrow.Item("taxAmt"))
                                        Else
                                            jobTaxTable(lineNum.ToString) += taxDistrow.Item("taxAmt")
                                        End If
                                    End If
                                End If

                            End If

                            ' For example, 113 with a non-refundable included tax of 13:
                            ' linePrcAmt drops to 100, then the 13 goes back under the expense
                            ' key, so the expense account still receives 113.
                            If Not taxDistrow.Item("taxRefundbl") AndAlso taxDistrow.Item("taxIncld") Then
                                ' if the tax cant be refunded and the tax is included then add the tax amt to the price amt 
                                ' because it wont be dist to the tax doc
                                If Not jobTable.ContainsKey(jobName) Then
                                    jobTable.Add(jobName, taxDistrow.Item("taxAmt"))
                                Else
                                    jobTable(jobName) += taxDistrow.Item("taxAmt")
                                End If
                            ElseIf Not taxAuthRow Is Nothing Then
                                Dim taxAuthAcct As String
                                ' Without the authority's own account, the default distribution
                                ' account is used with department 0. If that is missing too,
                                ' posting stops with an error naming the authority.
                                If taxAuthRow("lAcPurTax") = 0 Then
                                    If defaultCostCodeTaxDistId Is Nothing Then
                                        Dim args(0) As String
                                        args(0) = taxAuthRow.Item("sName")
                                        Dim errMsg = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "invalidTaxAcct", args)
                                        InsertErrRow(errTable, 0, "", errMsg)
                                        wSDBTransRollback(iDBLink)
                                        Exit Sub
                                    End If
                                    If IsDBNull(poLineRow.Item("jobId")) = True OrElse poLineRow.Item("jobId").Trim.Length = 0 Then
                                        ' With default id 2650 and authority 3 the key is
                                        ' "2650|0|3", and a job appends "|" and the class name.
                                        ' Keying by authority keeps each authority on its own
                                        ' journal line.
                                        taxAuthAcct = defaultCostCodeTaxDistId & "|0|" & CInt(taxDistrow.Item("lTaxAuth"))
                                    Else
                                        taxAuthAcct = defaultCostCodeTaxDistId & "|0|" & CInt(taxDistrow.Item("lTaxAuth")) & "|" & ClassNameFromJob(poLineRow("jobId"), poLineRow("jobName"))
                                    End If
                                Else
                                    If IsDBNull(poLineRow.Item("jobId")) = True OrElse poLineRow.Item("jobId").Trim.Length = 0 Then
                                        ' Uses the authority's own purchase-tax account and
                                        ' department in the first two key positions.
                                        taxAuthAcct = taxAuthRow("lAcPurTax") & "|" & taxAuthRow("lDpPurTax") & "|" & CInt(taxDistrow.Item("lTaxAuth"))
                                    Else
                                        taxAuthAcct = taxAuthRow("lAcPurTax") & "|" & taxAuthRow("lDpPurTax") & "|" & CInt(taxDistrow.Item("lTaxAuth")) & "|" & ClassNameFromJob(poLineRow("jobId"), poLineRow("jobName"))
                                    End If
                                End If

                                ' Tax for the same account, department, authority and class from
                                ' several lines accumulates into one entry.
                                If Not jobTable.ContainsKey(taxAuthAcct) Then
                                    jobTable.Add(taxAuthAcct, taxDistrow.Item("taxAmt"))
                                Else
                                    jobTable(taxAuthAcct) += taxDistrow.Item("taxAmt")
                                End If

                            End If

                        Next
                    End If

                    ' Adds the line price, net of included taxes, under the expense key.
                    If Not jobTable.ContainsKey(jobName) Then
                        jobTable.Add(jobName, linePrcAmt)
                    Else
                        jobTable(jobName) += linePrcAmt
                    End If
                    ' For a job line whose expense account has bAllocate set, the line price also
                    ' goes into jobTaxTable, which feeds the tITLULiP project split later.
                    If Not IsDBNull(poLineRow("jobId")) AndAlso CStr(poLineRow.Item("jobId")).Length > 0 Then
                        'get the object of expense for this acct and see if item is an asset
                        Dim iLocAcctId(0) As Integer

                        iLocAcctId(0) = GetSSAAccountId(poLineRow("acctId"))

                        Dim acctRow As DataRow = Me.ReadRecord("tAccount", iLocAcctId)
                        ' clear buf because dest saved by reference - want to build new object here
                        Array.Clear(buf, 0, buf.Length)
                        If acctRow("bAllocate") = True Then
                            If Not jobTaxTable.ContainsKey(lineNum.ToString) Then
                                jobTaxTable.Add(lineNum.ToString, linePrcAmt)
                            Else
                                jobTaxTable(lineNum.ToString) += linePrcAmt
                            End If
                        End If
                    End If
                    ' Holds the line's excluded tax under its line number, to be added back to the
                    ' line amount for tITRLine. Each lineNum is new, so Add never meets a
                    ' duplicate key.
                    AP_Accts.Add(lineNum.ToString, lineTaxAmt)
                    lineNum += 1
                Next

                ' All in-memory work is done. From here on every failed write rolls back this
                ' transaction and exits.
                wSDBTransBegin(iDBLink)

                Dim jourId As String
                ' The table name is chosen from txnDate. The journal line and project split tables
                ' are resolved the same way, so all three match the posting date.
                jourId = TransformJournalEntryTable("tJourEnt", txnDate)
                ' clear buf because dest saved by reference - want to build new object here
                Array.Clear(buf, 0, buf.Length)
                journalTxnId = GetNextRecId(iDBLink, jourId)
                SetBufValue(jourId, "lId", buf, journalTxnId)
                ' Company 1 is used here and again for the tCompShr lookup and update.
                SetBufValue(jourId, "lCompId", buf, 1)
                SetBufValue(jourId, "nModule", buf, CShort(1))
                SetBufValue(jourId, "nType", buf, CShort(1))
                SetBufValue(jourId, "lCurrncyId", buf, aRec("lCurrncyId"))
                SetBufValue(jourId, "dExchRate", buf, newVendorInvoiceFxRate)
                SetBufValue(jourId, "lRecId", buf, aRec("lId"))
                SetBufValue(jourId, "nPymtClass", buf, CShort(1))
                SetBufValue(jourId, "sSource", buf, INTEGRATION_SBMVENDOR)
                SetBufValue(jourId, "dtJourDate", buf, txnDate)
                SetBufValue(jourId, "sComment", buf, vendorName)
                ' Stored as 1 or 0 from isPostedAfterLastFYEnd(txnDate).
                SetBufValue(jourId, "bAftYEnd", buf, If(isPostedAfterLastFYEnd(txnDate), 1, 0))
                If Not InsertRecord(jourId, buf) Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If

                ' The AP account is checked only after the transaction has started, so its absence
                ' adds an error and also rolls back the journal header.
                Dim accountRec As DataRow = GetSSAAccountsPayable()
                If accountRec Is Nothing Then
                    InsertErrRow(errTable, 0, "", rmLocal.GetString("apAccountNotFound"))
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If

                Dim acctIdAP As Integer = accountRec("lId")
                ' Numbers the journal lines from 1. After the loop it holds the next free number,
                ' which the AP line takes.
                Dim iSplit As Short = 1
                ' The home and foreign totals are sums of the already-rounded per-line amounts, so
                ' the AP line equals the sum of the lines it balances.
                Dim curPayAmtTot As Double = 0.0
                Dim payAmtTot As Double = 0.0
                ' Holds the result of dateIsBeforeCurrentFY and is passed unchanged to the
                ' account, company and vendor updates.
                Dim dtAftCurFY As Boolean = dateIsBeforeCurrentFY(txnDate)

                Dim journal As String
                journal = TransformJournalEntryTable("tJEntAct", txnDate)
                ' Hashtable enumeration order is not defined, so journal line numbers need not
                ' follow the order in which keys were added.
                For Each key As String In jobTable.Keys

                    ' "5100|0|0|" splits into four parts with an empty last part, giving no
                    ' project name. "2650|0|3" splits into three parts, so a tax key without a job
                    ' also has no project name.
                    Dim acctInfo() As String = key.Split("|")
                    Dim strAcctId As String = acctInfo(0)
                    Dim strPrjName As String = ""
                    If acctInfo.Length > 3 Then
                        strPrjName = acctInfo(3)
                    End If

                    Dim iLocAcctId(0) As Integer

                    iLocAcctId(0) = GetSSAAccountId(strAcctId)

                    Dim arecTmp As DataRow = Me.ReadRecord("tAccount", iLocAcctId)
                    ' Math.Round(Double, Integer) uses round-half-to-even. Rounding each key here
                    ' is what keeps the totals matched to the lines.
                    Dim payAmt As Double = Math.Round(jobTable(key), 2)
                    Dim payAmtFor As Double = payAmt
                    ' For example, payAmt 125.00 with rate 1.25 gives 100.00 foreign. A rate of
                    ' 0.0000005 or less leaves the foreign amount equal to the home amount.
                    If Math.Abs(newVendorInvoiceFxRate) > 0.0000005 Then
                        payAmtFor = payAmtFor / newVendorInvoiceFxRate
                    End If
                    payAmtFor = Math.Round(payAmtFor, 2)
                    'update for first fields
                    Dim amount As Double
                    Dim dAmountFor As Double
                    ' CorrectCreditSign picks the sign from the account record and is applied to
                    ' both currencies. The totals below add the unsigned amounts.
                    amount = CorrectCreditSign(arecTmp, payAmt)
                    dAmountFor = CorrectCreditSign(arecTmp, payAmtFor)
                    ' clear buf because dest saved by reference - want to build new object here
                    Array.Clear(buf, 0, buf.Length)
                    SetBufValue(journal, "lJEntId", buf, journalTxnId)
                    SetBufValue(journal, "lCompId", buf, 1)
                    SetBufValue(journal, "nLineNum", buf, iSplit)
                    SetBufValue(journal, "dAmount", buf, amount)
                    SetBufValue(journal, "dAmountFor", buf, dAmountFor)
                    SetBufValue(journal, "lAcctId", buf, arecTmp.Item("lId"))
                    If Not InsertRecord(journal, buf) Then
                        wSDBTransRollback(iDBLink)
                        Exit Sub
                    End If

                    payAmtTot += payAmtFor
                    curPayAmtTot += payAmt

                    ' clear buf because dest saved by reference - want to build new object here
                    Array.Clear(buf, 0, buf.Length)

                    'project split
                    If strPrjName.Length > 0 AndAlso arecTmp("bAllocate") Then
                        Dim arecPrj As DataRow
                        Dim localSearchCrit As New Hashtable
                        localSearchCrit.Add("sName", strPrjName)
                        arecPrj = Me.ReadRecord("tProject", localSearchCrit, 1)
                        If Not arecPrj Is Nothing Then
                            Dim journalPrj As String
                            journalPrj = TransformJournalEntryTable("tJEntPrj", txnDate)
                            ' clear buf because dest saved by reference - want to build new object here
                            Array.Clear(buf, 0, buf.Length)
                            SetBufValue(journalPrj, "lJEntId", buf, journalTxnId)
                            ' Ties the split to its journal line, which is why iSplit is increased
                            ' only after this insert.
                            SetBufValue(journalPrj, "nLineNumAc", buf, iSplit)
                            SetBufValue(journalPrj, "lPrjId", buf, arecPrj("lId"))
                            SetBufValue(journalPrj, "lCompId", buf, 1)
                            SetBufValue(journalPrj, "nLineNumPj", buf, CShort(1))
                            SetBufValue(journalPrj, "dAmount", buf, amount)
                            SetBufValue(journalPrj, "dAmountFor", buf, dAmountFor)

                            If Not Me.InsertRecord(journalPrj, buf) Then
                                wSDBTransRollback(iDBLink)
                                Exit Sub
                            End If

                        End If
                    End If

                    iSplit += 1
                    ' Account balances take the signed amounts. The currency's bHome flag is
                    ' passed so the update knows whether the currency is the home one.
                    If Me.updateAccountRecord(arecTmp, dtAftCurFY, amount, arecCur("bHome"), dAmountFor) = False Then
                        wSDBTransRollback(iDBLink)
                        Exit Sub
                    End If

                    ' Foreign balances are kept only when the vendor's currency is not the home
                    ' currency.
                    If Not arecCur("bHome") Then
                        If UpdateAccountForeignBalances(arecTmp("lId"), aRec("lCurrncyId"), amount, dAmountFor) = False Then
                            wSDBTransRollback(iDBLink)
                            Exit Sub
                        End If
                    End If

                Next

                ' clear buf because dest saved by reference - want to build new object here
                Array.Clear(buf, 0, buf.Length)
                ' The AP line balances the entry with the accumulated rounded totals and takes the
                ' line number after the last account line.
                SetBufValue(journal, "lJEntId", buf, journalTxnId)
                SetBufValue(journal, "lCompId", buf, 1)
                SetBufValue(journal, "nLineNum", buf, iSplit)
                SetBufValue(journal, "dAmount", buf, curPayAmtTot)
                SetBufValue(journal, "dAmountFor", buf, payAmtTot)
                SetBufValue(journal, "lAcctId", buf, acctIdAP)
                If Not InsertRecord(journal, buf) Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If

                ' update the Account Change Record for AP
                'create a 1 element array to hold account ids for record check
                iInvUnLk(0) = acctIdAP
                ' The AP account record is re-read by id before its balance is updated.
                accountRec = Me.ReadRecord("tAccount", iInvUnLk)
                If Me.updateAccountRecord(accountRec, dtAftCurFY, curPayAmtTot, arecCur("bHome"), payAmtTot) = False Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If

                If Not arecCur("bHome") Then
                    If UpdateAccountForeignBalances(acctIdAP, aRec("lCurrncyId"), curPayAmtTot, payAmtTot) = False Then
                        wSDBTransRollback(iDBLink)
                        Exit Sub
                    End If
                End If

                'update Company Information Record  (posted-to flag and last tran date
                Dim arecCompShr As DataRow = Nothing
                Dim cSHSelCrit As New Hashtable
                cSHSelCrit.Add("lCompId", 1)
                ' Reads the shared company record for company 1 by lCompId.
                arecCompShr = Me.ReadRecord("tCompShr", cSHSelCrit, 0)
                If Not Me.updateCompShrRecord(arecCompShr, dtAftCurFY, journalTxnId) Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If

                ' Re-read after updateCompShrRecord so the date comparison sees the stored record.
                arecCompShr = Me.ReadRecord("tCompShr", cSHSelCrit, 0)

                ' dtLtstTran only moves forward. An earlier-dated bill leaves it as it is.
                If txnDate > arecCompShr("dtLtstTran") Then
                    ' The key array is reset and reused for company record 1.
                    ReDim iInvUnLk(0)
                    iInvUnLk(0) = 1
                    Dim newRecInfo(0) As RecordChangeInfo
                    newRecInfo(0) = New RecordChangeInfo("dtLtstTran", txnDate, recordChangeType.setValue)
                    If Not UpdateRecord("tCompShr", iInvUnLk, newRecInfo) Then
                        wSDBTransRollback(iDBLink)
                        Exit Sub
                    End If


                End If

                ' clear buf because dest saved by reference - want to build new object here
                Array.Clear(buf, 0, buf.Length)

                movingAvgITId = GetNextRecId(iDBLink, "tITRec")

                SetBufValue("tITRec", "lId", buf, movingAvgITId)
                SetBufValue("tITRec", "lVenCusId", buf, aRec("lId"))
                SetBufValue("tITRec", "lJourId", buf, journalTxnId)
                ' A fixed journal code for this record, stored as a Short.
                SetBufValue("tITRec", "nJournal", buf, CShort(7))
                SetBufValue("tITRec", "dtJournal", buf, txnDate)
                SetBufValue("tITRec", "dtUsing", buf, txnDate)
                SetBufValue("tITRec", "sSource1", buf, acctInvoiceOptsCtl.invoiceNo)
                SetBufValue("tITRec", "dInvAmt", buf, payAmtTot)
                SetBufValue("tITRec", "bReversal", buf, False)
                SetBufValue("tITRec", "lCurIdUsed", buf, aRec("lCurrncyId"))
                SetBufValue("tITRec", "dExchRate", buf, newVendorInvoiceFxRate)
                SetBufValue("tITRec", "bUseMCurr", buf, Not arecCur("bHome"))
                SetBufValue("tITRec", "fDiscPer", buf, aRec("fDiscPay"))
                SetBufValue("tITRec", "nDiscDay", buf, aRec("nDiscDay"))
                SetBufValue("tITRec", "nNetDay", buf, aRec("nNetDay"))
                SetBufValue("tITRec", "bDiscBfTax", buf, aRec("bDiscBfrTx"))
                ' For example, a foreign total of 100 with fDiscPay 2 gives a discount of 2.00,
                ' rounded to cents.
                SetBufValue("tITRec", "dDiscAmt", buf, Math.Round(payAmtTot * aRec("fDiscPay") / 100, 2))

                If Not InsertRecord("tITRec", buf) Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If


                Dim iSeqNum As Short = 1
                For Each drPoLines As DataRow In procTable.Rows
                    ' The line amount plus its excluded tax, keyed by the same sequence as
                    ' lineNum. For example, 100 plus 13 at rate 1.25 gives 90.4, which is not
                    ' rounded.
                    Dim lineAmount As Double = drPoLines.Item("amount") + AP_Accts.Item(iSeqNum.ToString)
                    If Math.Abs(newVendorInvoiceFxRate) > 0.0000005 Then
                        lineAmount = lineAmount / newVendorInvoiceFxRate
                    End If
                    ' clear buf because dest saved by reference - want to build new object here
                    Array.Clear(buf, 0, buf.Length)
                    SetBufValue("tITRLine", "lITRecId", buf, movingAvgITId)
                    SetBufValue("tITRLine", "nLineNum", buf, iSeqNum)
                    SetBufValue("tITRLine", "sSource", buf, "")
                    SetBufValue("tITRLine", "lInventId", buf, 0)
                    ' acctId must parse as an Integer before being converted to the database
                    ' account id.
                    SetBufValue("tITRLine", "lAcctId", buf, GetSSAAccountId(Integer.Parse(drPoLines.Item("acctId"))))
                    SetBufValue("tITRLine", "dAmt", buf, lineAmount)
                    SetBufValue("tITRLine", "dCost", buf, lineAmount)
                    SetBufValue("tITRLine", "bReversal", buf, False)
                    SetBufValue("tITRLine", "lInvLocId", buf, 1)

                    If Not InsertRecord("tITRLine", buf) Then
                        wSDBTransRollback(iDBLink)
                        Exit Sub
                    End If

                    iSeqNum += 1
                Next

                Dim pchrVendorAddress() As String

                pchrVendorAddress = New String(4) {}
                Dim pintVendor As Integer = 0

                ' Packs up to four address lines. Street2 takes a slot only when it is not blank,
                ' so the lines after it move up to close the gap.
                pchrVendorAddress(pintVendor) = aRec("sStreet1")
                pintVendor += 1

                If aRec("sStreet2").Trim.Length > 0 Then

                    pchrVendorAddress(pintVendor) = aRec("sStreet2")
                    pintVendor += 1

                End If

                ' For example, "Springfield, IL  62701", with two spaces before the postal code.
                pchrVendorAddress(pintVendor) = aRec("sCity") & ", " & aRec("sProvState") & "  " & aRec("sPostalZip")
                pintVendor += 1

                pchrVendorAddress(pintVendor) = aRec("sCountry")

                ' With no street2, slot 3 is still unset, and slot 4 is never written. Both become
                ' empty strings so tITLU never gets Nothing. Only slots 0 to 3 are written below.
                If pchrVendorAddress(3) Is Nothing Then pchrVendorAddress(3) = ""
                If pchrVendorAddress(4) Is Nothing Then pchrVendorAddress(4) = ""


                Array.Clear(buf, 0, buf.Length)


                SetBufValue("tITLU", "lITRecId", buf, movingAvgITId)
                SetBufValue("tITLU", "sName", buf, vendorName)
                SetBufValue("tITLU", "sAddress1", buf, pchrVendorAddress(0))
                SetBufValue("tITLU", "sAddress2", buf, pchrVendorAddress(1))
                SetBufValue("tITLU", "sAddress3", buf, pchrVendorAddress(2))
                SetBufValue("tITLU", "sAddress4", buf, pchrVendorAddress(3))
                SetBufValue("tITLU", "dTotal", buf, payAmtTot)
                ' The PO reference is cut to 20 characters.
                SetBufValue("tITLU", "sPONum", buf, Truncate("IxviLorPO-" & drPOH("pohId"), 20))
                SetBufValue("tITLU", "bDistByAmt", buf, True)
                SetBufValue("tITLU", "lProjId", buf, -1)

                If Not InsertRecord("tITLU", buf) Then
                    wSDBTransRollback(iDBLink)

                    Exit Sub
                End If


                iSeqNum = 1
                For Each drPoLines As DataRow In procTable.Rows
                    Dim desc As String = "PO No. " & drPOH("pohId") & " Line " & drPoLines("poLine") & " for " & drPoLines("qtyPOUnits") & " " & drPoLines("uOfM") & " " & drPoLines("itemId") & " (" & drPoLines("descr") & ")"
                    If Not IsDBNull(drPoLines("comment")) AndAlso drPoLines("comment").Trim.Length > 0 Then
                        desc &= " " & drPoLines("comment")
                    End If
                    ' clear buf because dest saved by reference - want to build new object here
                    Array.Clear(buf, 0, buf.Length)
                    SetBufValue("tITLULi", "lITRecId", buf, movingAvgITId)
                    SetBufValue("tITLULi", "nLineNum", buf, iSeqNum)
                    SetBufValue("tITLULi", "sDesc", buf, desc)
                    ' The source-currency amounts are written as they are here, unlike tITRLine,
                    ' which divides home amounts by the rate.
                    SetBufValue("tITLULi", "dAmtInclTx", buf, drPoLines("srcAmount"))
                    SetBufValue("tITLULi", "lTaxCode", buf, CInt(aRec("lTaxCode")))
                    SetBufValue("tITLULi", "lTaxRev", buf, iLastTaxCodeRev)
                    SetBufValue("tITLULi", "dTaxAmt", buf, drPoLines("srcTaxAmount"))

                    If Not InsertRecord("tITLULi", buf) Then
                        wSDBTransRollback(iDBLink)
                        Exit Sub
                    End If

                    If Me.dtTaxDist IsNot Nothing AndAlso Me.dtTaxDist.Rows.Count > 0 Then
                        ' The same per-line filter as in the tax loop above, so each tITLULiT row
                        ' matches a distribution that was posted.
                        Dim taxDistRows() As DataRow = Me.dtTaxDist.Select("poLine = " & drPoLines.Item("poLine"))
                        For Each taxDistrow As DataRow In taxDistRows

                            ' clear buf because dest saved by reference - want to build new object here
                            Array.Clear(buf, 0, buf.Length)
                            SetBufValue("tITLULiT", "lITRecId", buf, movingAvgITId)
                            SetBufValue("tITLULiT", "nLineNum", buf, iSeqNum)
                            SetBufValue("tITLULiT", "lTaxAuth", buf, CInt(taxDistrow.Item("lTaxAuth")))
                            Dim bExrmpt As Boolean = False
                            ' nStatus 2 sets bExempt. Every other status leaves it False.
                            If taxDistrow.Item("nStatus") = 2 Then
                                bExrmpt = True
                            End If
                            SetBufValue("tITLULiT", "bExempt", buf, bExrmpt)
                            Dim dTaxAmt As Double = taxDistrow.Item("taxAmt")
                            ' The tax is converted to the foreign amount the same way as the line
                            ' amounts, without rounding.
                            If Math.Abs(newVendorInvoiceFxRate) > 0.0000005 Then
                                dTaxAmt = dTaxAmt / newVendorInvoiceFxRate
                            End If
                            SetBufValue("tITLULiT", "dTaxAmt", buf, dTaxAmt)

                            If Not InsertRecord("tITLULiT", buf) Then
                                wSDBTransRollback(iDBLink)
                                Exit Sub
                            End If
                        Next
                    End If

                    ' update the Job Table
                    If Not IsDBNull(drPoLines.Item("jobId")) AndAlso drPoLines.Item("jobId").Length > 0 Then
                        Dim costCodPrjName As New Hashtable
                        costCodPrjName.Add("sName", ClassNameFromJob(drPoLines("jobId"), drPoLines("jobName")))
                        Dim prjRow As DataRow = Me.ReadRecord("tProject", costCodPrjName, 1)
                        If Not prjRow Is Nothing Then
                            If jobTaxTable.ContainsKey(iSeqNum.ToString) = True Then
                                If Math.Abs(jobTaxTable(iSeqNum.ToString)) > 0.0000005 Then

                                    ' clear buf because dest saved by reference - want to build new object here
                                    Array.Clear(buf, 0, buf.Length)
                                    SetBufValue("tITLULiP", "lITRecId", buf, movingAvgITId)
                                    SetBufValue("tITLULiP", "nLineNumAc", buf, iSeqNum)
                                    SetBufValue("tITLULiP", "nLineNumPj", buf, CShort(1))
                                    SetBufValue("tITLULiP", "lProjId", buf, prjRow("lId"))
                                    Dim taxAmt As Double = jobTaxTable(iSeqNum.ToString)
                                    If Math.Abs(newVendorInvoiceFxRate) > 0.0000005 Then
                                        taxAmt = taxAmt / newVendorInvoiceFxRate
                                    End If
                                    ' The sign is corrected from the line's account id rather than
                                    ' a record.
                                    SetBufValue("tITLULiP", "dAmount", buf, CorrectCreditSign(CStr(drPoLines("acctId")), taxAmt))
                                    If Not InsertRecord("tITLULiP", buf) Then
                                        wSDBTransRollback(iDBLink)
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If

                    iSeqNum += 1
                Next

                ' Tax details are written only in per-line detail mode, when poTaxDistTable was
                ' built, and only when distributions exist.
                If Not poTaxDistTable Is Nothing And Me.dtTaxDist.Rows.Count > 0 Then

                    ' The sum over every tax code, so each tTaxDtl row gets the same dTotTax and
                    ' dTaxable.
                    Dim TotalTaxAmt As Object = Convert.ToDecimal(dtTaxDist.Compute("SUM(taxAmt)", String.Empty))
                    ' One tTaxDtl row is written for each distinct taxCode.
                    Dim Distinct As DataTable = Me.dtTaxDist.DefaultView.ToTable(True, "taxCode")

                    For Each dr As DataRow In Distinct.Rows

                        ' clear buf because dest saved by reference - want to build new object here
                        Array.Clear(buf, 0, buf.Length)
                        ' The first distribution row for the code supplies the authority and
                        ' status. The matching PO tax row on that same line supplies the rate.
                        Dim taxRow As Object = dtTaxDist.Select("taxCode = '" & dr("taxCode") & "'")
                        Dim taxDistRow As Object = poTaxDistTable.Select("taxCode = '" & dr("taxCode") & "' AND poLine = " & taxRow(0).Item("poLine"))

                        ' Compute returns DBNull when no rows match, which is why both sums are
                        ' checked and default to 0.
                        Dim TotalRefundableTax As Object = Me.dtTaxDist.Compute("SUM(taxAmt)", "taxCode = '" & dr("taxCode") & "' AND taxRefundbl = True")
                        Dim TotalNonRefundableTax As Object = Me.dtTaxDist.Compute("SUM(taxAmt)", "taxCode = '" & dr("taxCode") & "' AND taxRefundbl = False")

                        Dim Taxes As Decimal = 0.0
                        Dim NonTaxes As Decimal = 0.0
                        If Not IsDBNull(TotalRefundableTax) Then
                            Taxes = Convert.ToDecimal(TotalRefundableTax)

                        End If
                        If Not IsDBNull(TotalNonRefundableTax) Then
                            NonTaxes = Convert.ToDecimal(TotalNonRefundableTax)

                        End If

                        SetBufValue("tTaxDtl", "lId", buf, GetNextRecId(iDBLink, "tTaxDtl"))
                        SetBufValue("tTaxDtl", "lTaxAuth", buf, Convert.ToInt16(taxRow(0).Item("lTaxAuth")))
                        SetBufValue("tTaxDtl", "sComment", buf, vendorName)
                        SetBufValue("tTaxDtl", "lRecId", buf, movingAvgITId)
                        SetBufValue("tTaxDtl", "nModule", buf, Convert.ToInt16(1))
                        SetBufValue("tTaxDtl", "sSource", buf, acctInvoiceOptsCtl.invoiceNo)
                        SetBufValue("tTaxDtl", "dtDate", buf, txnDate)
                        SetBufValue("tTaxDtl", "dTotal", buf, curPayAmtTot)
                        ' For example, a home total of 113 with 13 of distributed tax gives a
                        ' taxable amount of 100.
                        SetBufValue("tTaxDtl", "dTaxable", buf, curPayAmtTot - TotalTaxAmt)
                        SetBufValue("tTaxDtl", "dTax", buf, Taxes)
                        SetBufValue("tTaxDtl", "dNonRef", buf, NonTaxes)
                        SetBufValue("tTaxDtl", "dTotTax", buf, TotalTaxAmt)
                        SetBufValue("tTaxDtl", "dRate", buf, Convert.ToDouble(taxDistRow(0).Item("taxRate")))
                        SetBufValue("tTaxDtl", "lJourId", buf, journalTxnId)
                        SetBufValue("tTaxDtl", "nReport", buf, Convert.ToInt16(1))
                        SetBufValue("tTaxDtl", "nStatus", buf, Convert.ToInt16(taxRow(0).Item("nStatus")))
                        SetBufValue("tTaxDtl", "lTaxCode", buf, Convert.ToInt32(aRec("lTaxCode")))
                        SetBufValue("tTaxDtl", "lTaxRev", buf, Convert.ToInt16(iLastTaxCodeRev))

                        If Not Me.InsertRecord("tTaxDtl", buf) Then
                            wSDBTransRollback(iDBLink)
                            Exit Sub
                        End If

                    Next
                End If

                'build a Vendor Transaction Header record
                Array.Clear(buf, 0, buf.Length)
                ' The header's lId becomes the detail record's lVenTrId, so the header must be
                ' inserted first.
                venTrId = GetNextRecId(iDBLink, "tVenTr")
                SetBufValue("tVenTr", "lId", buf, venTrId)
                SetBufValue("tVenTr", "lVenId", buf, aRec("lId"))
                SetBufValue("tVenTr", "dtDate", buf, txnDate)
                SetBufValue("tVenTr", "sSource", buf, acctInvoiceOptsCtl.invoiceNo)
                SetBufValue("tVenTr", "dPreTaxAmt", buf, payAmtTot)
                SetBufValue("tVenTr", "dDiscPer", buf, aRec("fDiscPay"))
                SetBufValue("tVenTr", "nDiscDay", buf, aRec("nDiscDay"))
                SetBufValue("tVenTr", "nNetDay", buf, aRec("nNetDay"))
                SetBufValue("tVenTr", "bDiscBfrTx", buf, aRec("bDiscBfrTx"))
                SetBufValue("tVenTr", "bIsForCurr", buf, Not arecCur("bHome"))
                SetBufValue("tVenTr", "lCurrncyId", buf, aRec("lCurrncyId"))
                SetBufValue("tVenTr", "dExchRate", buf, newVendorInvoiceFxRate)

                If Not InsertRecord("tVenTr", buf) Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If

                'build a Vendor Transaction Detail record
                Array.Clear(buf, 0, buf.Length)
                venTrDtId = GetNextRecId(iDBLink, "tVenTrDt")
                SetBufValue("tVenTrDt", "lId", buf, venTrDtId)
                SetBufValue("tVenTrDt", "lVenTrId", buf, venTrId)
                SetBufValue("tVenTrDt", "dtDate", buf, txnDate)
                ' Records the foreign total and the home total side by side.
                SetBufValue("tVenTrDt", "dAmount", buf, payAmtTot)
                SetBufValue("tVenTrDt", "dAmtHm", buf, curPayAmtTot)
                SetBufValue("tVenTrDt", "dExchRate", buf, newVendorInvoiceFxRate)
                SetBufValue("tVenTrDt", "sSource", buf, acctInvoiceOptsCtl.invoiceNo)

                If Not InsertRecord("tVenTrDt", buf) Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If

                'update the Vendor Balance record
                If Not updateVendorRecord(aRec, dtAftCurFY, curPayAmtTot) Then
                    ' The vendor balance is updated with the home total. A failure here undoes
                    ' everything written since the transaction began.
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If

                ' OrElse stops at the first table whose status update fails, so the remaining ones
                ' are not attempted.
                If Not UpdateTableStatus("tAccount") OrElse Not UpdateTableStatus("tVendor") OrElse Not UpdateTableStatus("tVenTr") Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If

                ' The only point where the writes persist. Every earlier exit after the
                ' transaction began rolled it back.
                wSDBTransCommit(iDBLink)
            End If
        End If

    End Sub

#End Region

End Class
