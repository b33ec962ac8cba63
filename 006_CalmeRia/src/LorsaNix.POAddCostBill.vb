Imports CalmeRia.SimplyData.SimplyTable.Table

Imports System.Math
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Runtime.InteropServices
Imports ZenveNor.Client
Imports SB.classes.bankID


Partial Public Class LorsaNix
    Inherits MIAccountingInterface


    ''' <summary>
    ''' Posts the bill in a fixed order. It first validates without writing anything: the GL
    ''' mapping, a non-blank invoice number, the currency, whether the invoice number is already
    ''' used, and the account class. Then, inside one transaction, it writes the journal header, the
    ''' detail account line, an optional project line, one line per tax row, and the AP line. After
    ''' that it updates the company share and writes the bill records, the vendor transaction, the
    ''' vendor totals and the table status. Validation failures add a row to errTable. Most write
    ''' failures roll back and return without adding an error row.
    ''' </summary>
    Public Overrides Sub CreatePOAddCostBill(ByRef drPOH As DataRow, ByRef pocRow As DataRow, amount As Decimal, _
                                    ByVal vendorName As String, ByVal memo As String, _
                                    ByVal txnDate As DateTime, ByVal dueDate As DateTime, _
                                    ByVal jobId As Object, ByVal jobName As Object, ByVal billRefId As String, _
                                    ByVal taxAmount As Decimal, _
                                    ByVal srcAmount As Decimal, ByVal srcTaxAmount As Decimal, ByVal rate As Decimal)

        ' One shared record buffer is used for every insert below. Each record first clears it, so
        ' fields set for the previous record cannot carry into the next one.
        Dim bufPtr(4000) As Byte
        Dim accountNum As String
        Dim accountName As String
        Dim checkId As Integer
        Dim transId As Integer

        ' The account number and the display name both come from the additional-cost row.
        ' CheckMatchingGLAccounts compares them before anything else is read.
        accountNum = CStr(pocRow("glAcct"))
        accountName = CStr(pocRow("glAcct@MIGLACCT>name"))

        '' check GL account mapping , if account not found, the function CheckMatchingGLAcounts will write out an Err record.
        If CheckMatchingGLAccounts(accountNum, accountName, Me).missingAccountsCount > 0 Then Return

        ' A blank or whitespace-only invoice number is rejected here. No transaction has started
        ' yet, so there is nothing to roll back.
        If billRefId.Trim.Length = 0 Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("missingInvoiceNo"), 0, "", "", False)
            Exit Sub
        End If

        ''POI shall always have job, therefore, jobid should always be an integer and non-zero.
        If jobId IsNot Nothing AndAlso Not IsDBNull(jobId) AndAlso jobId.Trim.Length > 0 Then
            ' The class name is built from the job id and job name. ClassNameFromJob is called
            ' again further down to find the project record.
            CreateClass(ClassNameFromJob(jobId, jobName))
        End If

        ' whereField and recChgInfo are set up here but are only filled near the end, for the
        ' single-field update of dtLtstTran on tCompShr.
        Dim whereField(0) As Integer
        Dim recChgInfo(0) As SimplyData.RecordChangeInfo
        Dim tmpRow As DataRow

        ''Read the vendor record
        Dim vendorC As New Collections.Hashtable
        Dim vendorDetailC As New Collections.Hashtable
        vendorC.Add("sName", vendorName)
        ' The vendor is looked up by name only. Its currency, tax code, discount terms and address
        ' feed almost every record written below.
        Dim vRow As DataRow = ReadRecord("tVendor", vendorC, 1)
        If vRow Is Nothing Then
            InsertErrRow(errTable, 0, "", "Vendor not found!", 0, "", "", False)
            Exit Sub
        End If

        ''read the tax code record referred by the vendor record
        Dim taxRevision As Integer = GetLastTaxCodeRev(CInt(vRow("lTaxCode")))
        ' The tax code detail rows are keyed by the vendor's tax code. The same lTaxCode is later
        ' stored on the unposted bill line.
        vendorDetailC.Add("lTaxId", vRow("lTaxCode"))
        ReadAllChildRecords("tTxCdDtl", vendorDetailC, True)
        ''read all tax authority, we will need to read tax authority for each tax code detail.
        ReadAllRecords("tTaxAuth", True)

        ' This optional distribution account is the fallback for tax authorities that have no
        ' purchase tax account (lAcPurTax = 0). Without it, such an authority stops the posting
        ' with an invalidTaxAcct error.
        Dim ssaDistributionAccount As DataRow = GetSSATaxDistributionAccount()
        Dim distAccountId2 As Object = Nothing
        Dim distributedCostBasedOnAmount2 As Object = False
        If ssaDistributionAccount IsNot Nothing Then
            distAccountId2 = CInt(ssaDistributionAccount("lId"))
            distributedCostBasedOnAmount2 = CBool(ssaDistributionAccount("bAllocate"))
        End If

        'Read the currency record
        Dim currencyWhere(0) As Integer
        ' The currency is found through the vendor's lCurrncyId, not through the cost row. The
        ' check below then ties the two together.
        currencyWhere(0) = CInt(vRow("lCurrncyId"))
        Dim currRow As DataRow = ReadRecord("tCurrncy", currencyWhere)

        ' If the currency record is missing, or its code differs from the cost row's curId,
        ' posting stops. For example, if the cost row is in USD and the vendor's currency is CAD,
        ' the message is filled with {"USD","CAD"}. If the currency record is missing, the second
        ' value is an empty string.
        If IsNothing(currRow) OrElse currRow("sCurCode") <> pocRow("curId") Then
            Dim errstr() As String = {CStr(pocRow("curId")), If(currRow Is Nothing, "", CStr(currRow("sCurCode")))}
            Dim msg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "mismatchedCurrencyCode", errstr)
            InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
            Exit Sub
        End If

        ''check that the invoice number has not been used within the vendor


        If (Not CBool(CheckInvoiceNoUsed(vRow, billRefId))) Then


            ''valid invoice number, no duplicate entries
            ''check detail account id to make sure it's not expense type.

            Dim acctWhere(0) As Integer
            ' This point is reached only when CheckInvoiceNoUsed reports that the number is unused
            ' for this vendor. Otherwise execution falls to the final End If, and nothing is
            ' posted and no error row is added.
            acctWhere(0) = GetSSAAccountId(CInt(pocRow("glAcct")))

            ''make sure the account is not an expense account.
            If acctWhere(0) >= 20000000 AndAlso acctWhere(0) < 30000000 AndAlso ReadRecord("tAccount", acctWhere)("nAcctClass") = 4 Then
                ' The account class is read only for mapped ids from 20000000 up to 29999999,
                ' because AndAlso short-circuits. An id such as 20000150 with nAcctClass 4 is
                ' rejected, while 10000150 is never read here.
                InsertErrRow(errTable, 0, "", rmLocal.GetString("invalidBillAcct"), 0, "", "", False)
                Exit Sub
            End If

            ''prepare detail tax table

            Dim dtTaxDetail As DataTable = Nothing
            Dim pocDr As DataRow
            Dim n As Short
            'insert tax code 1 to 5 detail into dtTaxDetail Table
            If CBool(IxviLor.ClientGlobals.MIConfigManager.Options("poTaxSw")) Then
                ' The detail table is built only when the poTaxSw option is on. Otherwise
                ' dtTaxDetail stays Nothing when it is passed to SetTaxDistributions.
                dtTaxDetail = CreatePOTaxDetailTable()
                For n = 1 To 5
                    ' The cost row carries five numbered tax slots. A slot whose code is null or
                    ' blank adds no detail row, so gaps between slots are allowed.
                    If Not IsDBNull(pocRow("taxCode" & n)) AndAlso CStr(pocRow("taxCode" & n)).Trim.Length > 0 Then

                        pocDr = dtTaxDetail.NewRow
                        pocDr("poLine") = pocRow("lineNbr")
                        pocDr("txIdx") = n
                        pocDr("podId") = pocRow("pocId")
                        pocDr("taxCode") = pocRow("taxCode" & n)
                        pocDr("taxClass") = pocRow("taxClass" & n)
                        ' The base and amount are scaled by the cost row's own rate. For example,
                        ' a taxBase1 of 100 at a rate of 1.3 becomes 130.
                        pocDr("taxBase") = pocRow("taxBase" & n) * pocRow("rate")
                        pocDr("taxRate") = pocRow("taxRate" & n)
                        pocDr("taxAmt") = pocRow("taxAMT" & n) * pocRow("rate")
                        pocDr("taxIncl") = pocRow("taxIncl" & n)
                        dtTaxDetail.Rows.Add(pocDr)

                    End If
                Next
            End If
            ''dtTaxDetail is built based on pocRow
            ''Distribute the tax amounts onto taxRevision, lineNum(POC lineNbr),dtTaxDetail
            ''the amount and taxamout and dist account in this function are in source currency.
            ''All ready for bill creations.
            CreateTaxDistributionTable()
            ' From here on, every tax step reads its rows from dtTaxDist. These two calls must
            ' therefore run before the adjustment loop and the posting loops.
            SetTaxDistributions(taxRevision, pocRow("lineNbr"), amount, taxAmount, dtTaxDetail)

            ''assuming the amount payable is pre-tax only, if it's tax inclusive, need more logic.
            Dim payableAmount As Decimal = amount, taxableAmt As Double = amount  'amount in source.
            ' This total collects the amount charged to the project: the taxable amount when the
            ' detail account allocates, plus every tax row whose posting account allocates. It is
            ' converted by rate only when the project line is written.
            Dim distributedAmt As Double = 0.0
            ' Journal line numbers run in this order: 1 for the detail account, then one per tax
            ' row, and the AP line last. The project rows point back to these numbers through
            ' nLineNumAc.
            Dim arLineNum As Short = 1

            ''deduct the included tax from the payableAmount, but also track the raw amount to be allocated to project.
            If Not (dtTaxDist Is Nothing) AndAlso dtTaxDist.Rows.Count > 0 Then
                For Each dr As DataRow In dtTaxDist.Rows
                    ' Included refundable tax comes out of the expense portion, and excluded tax is
                    ' added to what is owed. For example, an amount of 100 with 5 of included
                    ' refundable tax and 13 of excluded tax gives a taxableAmt of 95 and a
                    ' payableAmount of 113. Included non-refundable tax stays in the expense portion.
                    If dr("taxIncld") Then
                        If dr("taxRefundbl") Then taxableAmt -= dr("taxAmt")
                    Else
                        payableAmount += dr("taxAmt")
                    End If
                Next
            End If

            Dim jeId As Integer

            ' From this point, every failure path must call wSDBTransRollback before leaving, so
            ' that no partial journal or bill remains.
            wSDBTransBegin(iDBLink)
            Try

            ''insert the journal entry header
            Dim jeTable As String = TransformJournalEntryTable("tJourEnt", txnDate)
            System.Array.Clear(bufPtr, 0, bufPtr.Length)
            ' jeId links every journal line, project line and the bill header (lJourId) to this
            ' journal entry.
            jeId = GetNextRecId(iDBLink, jeTable)
            SetBufValue(jeTable, "lId", bufPtr, jeId)
            SetBufValue(jeTable, "lCompId", bufPtr, 1)
            SetBufValue(jeTable, "nModule", bufPtr, CShort(1))
            SetBufValue(jeTable, "nType", bufPtr, CShort(1))
            SetBufValue(jeTable, "lCurrncyId", bufPtr, vRow("lCurrncyId"))
            SetBufValue(jeTable, "dExchRate", bufPtr, rate)
            SetBufValue(jeTable, "lRecId", bufPtr, vRow("lId"))
            SetBufValue(jeTable, "nPymtClass", bufPtr, CShort(1))
            SetBufValue(jeTable, "sSource", bufPtr, INTEGRATION_SBMVENDOR)
            SetBufValue(jeTable, "dtJourDate", bufPtr, txnDate)
            SetBufValue(jeTable, "sComment", bufPtr, vendorName)
            ' The after-year-end flag is stored as 1 or 0, following isPostedAfterLastFYEnd for
            ' the transaction date.
            SetBufValue(jeTable, "bAftYEnd", bufPtr, If(isPostedAfterLastFYEnd(txnDate), 1, 0))

            ' A failed header insert rolls back and returns without adding a row to errTable.
            If Not InsertRecord(jeTable, bufPtr) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ''get the SSA detail account record
            acctWhere(0) = GetSSAAccountId(CInt(pocRow("glAcct")))
            tmpRow = ReadRecord("tAccount", acctWhere)

            ' Only the taxable (expense) portion is added here, and only for a non-blank job on an
            ' allocating account.
            If Not IsDBNull(jobId) AndAlso jobId.trim.Length > 0 AndAlso tmpRow("bAllocate") Then
                distributedAmt += taxableAmt
            End If

            ''forAmt and homeAmt are in transaction currency.
            ''Use home currency for home bill(it's also the transaction currency).
            ''Use foreign currency for foreign bill(it's also the transaction currency)
            Dim forAmt As Double = taxableAmt
            ' Amounts are converted to the foreign value by dividing by the rate, unless the rate
            ' is effectively zero (|rate| ≤ 0.0000005). In that case the value is used unchanged.
            ' For example, 95 at a rate of 1.25 gives 76.
            If Math.Abs(rate) > 0.0000005 Then forAmt /= rate

            ' Both values pass through CorrectCreditSign with the same account row, so the home
            ' and foreign amounts always get the same sign treatment.
            Dim homeAmount As Double = CorrectCreditSign(tmpRow, taxableAmt)
            Dim forAmount As Double = CorrectCreditSign(tmpRow, forAmt)

            Dim jeActTable As String = TransformJournalEntryTable("tJEntAct", txnDate)


            ''Important.
            ''insert the non-distributable and untaxed detail account item into JournalEntryAccouunt Table
            System.Array.Clear(bufPtr, 0, bufPtr.Length)
            SetBufValue(jeActTable, "lJEntId", bufPtr, jeId)
            SetBufValue(jeActTable, "lCompId", bufPtr, 1)
            SetBufValue(jeActTable, "nLineNum", bufPtr, arLineNum)
            SetBufValue(jeActTable, "dAmount", bufPtr, homeAmount)
            SetBufValue(jeActTable, "dAmountFor", bufPtr, forAmount)
            SetBufValue(jeActTable, "lAcctId", bufPtr, tmpRow("lId"))

            If Not InsertRecord(jeActTable, bufPtr) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ' The same updateTotal flag goes to every account, company and vendor update below, so
            ' all totals follow the fiscal year of txnDate.
            Dim updateTotal As Boolean = dateIsBeforeCurrentFY(txnDate)

            ''tmpRow is account record.
            If Not updateAccountRecord(tmpRow, updateTotal, homeAmount, currRow("bHome"), forAmount) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ' Foreign balances are touched only for a non-home vendor currency. AndAlso skips the
            ' call completely for home-currency bills.
            If Not currRow("bHome") AndAlso Not UpdateAccountForeignBalances(tmpRow("lId"), _
                                              vRow("lCurrncyId"), homeAmount, forAmount) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ''read the jobRow
            Dim jobRow As DataRow = Nothing
            ' The job name is rebuilt here because the project lookup needs it in its derived
            ' class-name form.
            Dim jobName2 As String = ClassNameFromJob(jobId, jobName)
            System.Array.Clear(bufPtr, 0, bufPtr.Length)

            ' The project is read only for a non-blank job, an allocating detail account and a
            ' non-zero taxable amount. Otherwise jobRow stays Nothing, and every project row,
            ' lProjId and the tITLULiP line below are skipped.
            If jobName2.Trim.Length > 0 AndAlso tmpRow("bAllocate") AndAlso Math.Abs(taxableAmt) > 0.0000005 Then
                Dim projectC As New Collections.Hashtable
                projectC.Add("sName", jobName2)
                jobRow = ReadRecord("tProject", projectC, 1)
                System.Array.Clear(bufPtr, 0, bufPtr.Length)
            End If

            ''if jobRow is valid, insert the JEntPrj

            If Not jobRow Is Nothing Then


                Dim jeprojTable As String = TransformJournalEntryTable("tJEntPrj", txnDate)
                System.Array.Clear(bufPtr, 0, bufPtr.Length)
                SetBufValue(jeprojTable, "lJEntId", bufPtr, jeId)
                SetBufValue(jeprojTable, "nLineNumAc", bufPtr, arLineNum)
                SetBufValue(jeprojTable, "lPrjId", bufPtr, jobRow("lId"))
                SetBufValue(jeprojTable, "lCompId", bufPtr, 1)
                SetBufValue(jeprojTable, "nLineNumPj", bufPtr, CShort(1))
                SetBufValue(jeprojTable, "dAmount", bufPtr, homeAmount)
                SetBufValue(jeprojTable, "dAmountFor", bufPtr, forAmount)

                If Not InsertRecord(jeprojTable, bufPtr) Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If

            End If

            arLineNum += 1
            Dim taxAuthRow As DataRow
            If Not (dtTaxDist Is Nothing) AndAlso dtTaxDist.Rows.Count > 0 Then
                For Each dr2 As DataRow In dtTaxDist.Rows
                    Dim taxWhere(0) As Integer
                    ''read the tax authority record

                    taxAuthRow = GetLastTaxAuthRev(CInt(dr2("lTaxAuth")))

                    ' A tax row whose authority revision cannot be read writes nothing, but it
                    ' still consumes a line number at the end of the loop body.
                    If Not taxAuthRow Is Nothing Then
                        tmpRow = Nothing

                        ' When the authority has a purchase tax account, that account receives the
                        ' tax posting, and its bAllocate flag drives the project allocation.
                        If taxAuthRow("lAcPurTax") <> 0 Then
                            taxWhere(0) = CInt(taxAuthRow("lAcPurTax"))
                            tmpRow = ReadRecord("tAccount", taxWhere)

                            System.Array.Clear(bufPtr, 0, bufPtr.Length)
                        End If

                        If Not jobRow Is Nothing Then

                            ' The allocation flag comes from the purchase tax account if one
                            ' exists, otherwise from the distribution account's bAllocate. Included
                            ' non-refundable tax is already part of taxableAmt, so it is not added
                            ' here.
                            Dim distributedCostBasedOnAmount As Boolean = False

                            If Not tmpRow Is Nothing Then
                                distributedCostBasedOnAmount = CBool(tmpRow("bAllocate"))
                            ElseIf Not distAccountId2 Is Nothing Then
                                distributedCostBasedOnAmount = distributedCostBasedOnAmount2
                            End If

                            If distributedCostBasedOnAmount AndAlso (dr2("taxRefundbl") OrElse Not dr2("taxIncld")) Then
                                distributedAmt += dr2("taxAmt")
                            End If

                        End If

                        ' Included, non-refundable tax gets no journal line, no balance update and
                        ' no project row. Continue For also skips the increment at the bottom, so
                        ' it does not use up a line number.
                        If Not dr2("taxRefundbl") AndAlso dr2("taxIncld") Then
                            Continue For
                        End If

                        ' With no purchase tax account, the tax posts to the distribution account.
                        ' If there is none, the authority's name goes into the error message and
                        ' the whole transaction rolls back.
                        If taxAuthRow("lAcPurTax") = 0 Then
                            If distAccountId2 Is Nothing Then
                                Dim errstr() As String = {taxAuthRow("sName")}
                                Dim msg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "invalidTaxAcct", errstr)
                                InsertErrRow(errTable, 0, "", msg, 0, "", "", False)

                                wSDBTransRollback(iDBLink)
                                Exit Sub
                            Else
                                taxWhere(0) = CInt(distAccountId2)
                                tmpRow = ReadRecord("tAccount", taxWhere)
                                System.Array.Clear(bufPtr, 0, bufPtr.Length)
                            End If

                        End If

                        SetBufValue(jeActTable, "lJEntId", bufPtr, jeId)
                        SetBufValue(jeActTable, "lCompId", bufPtr, 1)
                        SetBufValue(jeActTable, "nLineNum", bufPtr, arLineNum)

                        Dim taxAmount2 As Double = dr2("taxAmt")
                        If Abs(rate) > 0.0000005 Then taxAmount2 = taxAmount2 / rate

                        Dim taxHomeAmt As Double = CorrectCreditSign(tmpRow, CDbl(dr2("taxAmt")))
                        Dim taxForAmt As Double = CorrectCreditSign(tmpRow, taxAmount2)


                        SetBufValue(jeActTable, "dAmount", bufPtr, taxHomeAmt)
                        SetBufValue(jeActTable, "dAmountFor", bufPtr, taxForAmt)
                        SetBufValue(jeActTable, "lAcctId", bufPtr, tmpRow("lId"))

                        If Not InsertRecord(jeActTable, bufPtr) Then
                            wSDBTransRollback(iDBLink)
                            Exit Sub
                        End If

                        ''update the account record
                        If Not updateAccountRecord(tmpRow, updateTotal, taxHomeAmt, currRow("bHome"), taxForAmt) Then
                            wSDBTransRollback(iDBLink)
                            Exit Sub
                        End If

                        If Not currRow("bHome") AndAlso Not UpdateAccountForeignBalances(tmpRow("lId"), _
                                        vRow("lCurrncyId"), taxHomeAmt, taxForAmt) Then
                            wSDBTransRollback(iDBLink)
                            Exit Sub
                        End If

                        ' Unlike the journal line above, this project row stores the raw taxAmt
                        ' and its converted value without CorrectCreditSign.
                        If Not (jobRow Is Nothing) AndAlso tmpRow("bAllocate") AndAlso Math.Abs(taxAmount2) > 0.0000005 Then

                            Dim taxProjTable As String = TransformJournalEntryTable("tJEntPrj", txnDate)
                            System.Array.Clear(bufPtr, 0, bufPtr.Length)
                            SetBufValue(taxProjTable, "lJEntId", bufPtr, jeId)
                            SetBufValue(taxProjTable, "nLineNumAc", bufPtr, arLineNum)
                            SetBufValue(taxProjTable, "lPrjId", bufPtr, jobRow("lId"))
                            SetBufValue(taxProjTable, "lCompId", bufPtr, 1)
                            SetBufValue(taxProjTable, "nLineNumPj", bufPtr, CShort(1))
                            SetBufValue(taxProjTable, "dAmount", bufPtr, dr2("taxAmt"))
                            SetBufValue(taxProjTable, "dAmountFor", bufPtr, taxAmount2)

                            If Not InsertRecord(taxProjTable, bufPtr) Then
                                wSDBTransRollback(iDBLink)
                                Exit Sub
                            End If
                        End If

                    End If

                    ' This increment is reached for rows that were posted and for rows with no
                    ' authority record, but not for rows skipped by Continue For.
                    arLineNum = arLineNum + 1
                Next
            End If

            ''insert AP
            ''insert JournalEntryAcct using the proeprties from ssaAccount(20000000) (AP account)
            Dim ssaAccountsPayable As DataRow = GetSSAAccountsPayable()
            ' A missing AP account is reported with a fixed English message rather than a resource
            ' string. The message is added before the rollback.
            If ssaAccountsPayable Is Nothing Then
                InsertErrRow(errTable, 0, "", "Account Payable account not found!", 0, "", "", False)
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ''For AP account, the home amount is in source currency,

            Dim apForAmt As Double = payableAmount
            ' The AP foreign amount uses the same conversion. For example, a payable of 113 at a
            ' rate of 1.25 gives 90.4. The bill, vendor transaction and discount all use this
            ' apForAmt.
            If Math.Abs(rate) > 0.0000005 Then apForAmt /= rate

            ''Important.
            ''insert AP into JournalEntryAccouunt Table
            System.Array.Clear(bufPtr, 0, bufPtr.Length)
            SetBufValue(jeActTable, "lJEntId", bufPtr, jeId)
            SetBufValue(jeActTable, "lCompId", bufPtr, 1)
            SetBufValue(jeActTable, "nLineNum", bufPtr, arLineNum)
            ' The AP home amount is payableAmount as it is. Unlike the detail and tax lines, it
            ' does not pass through CorrectCreditSign.
            SetBufValue(jeActTable, "dAmount", bufPtr, payableAmount)
            SetBufValue(jeActTable, "dAmountFor", bufPtr, apForAmt)
            SetBufValue(jeActTable, "lAcctId", bufPtr, ssaAccountsPayable("lId"))

            If Not InsertRecord(jeActTable, bufPtr) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            If Not updateAccountRecord(ssaAccountsPayable, updateTotal, payableAmount, currRow("bHome"), apForAmt) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            If Not currRow("bHome") AndAlso Not UpdateAccountForeignBalances(ssaAccountsPayable("lId"), _
                                        vRow("lCurrncyId"), payableAmount, apForAmt) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ''get the SSA detail account record

            tmpRow = ReadRecord("tAccount", acctWhere)


            ''Update CompShr record
            Dim compShrW As New Collections.Hashtable
            Dim compShrRow As DataRow
            ' The company share record is fixed to company 1, matching the lCompId written on
            ' every journal record above.
            compShrW.Add("lCompId", 1)

            compShrRow = ReadRecord("tCompShr", compShrW, 0)
            ' jeId is passed so that updateCompShrRecord can record this journal entry along with
            ' updateTotal.
            If Not updateCompShrRecord(compShrRow, updateTotal, jeId) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ' The record is re-read after the update so the date comparison below sees its current
            ' values.
            compShrRow = ReadRecord("tCompShr", compShrW, 0)

            ' The latest transaction date only moves forward. If dtLtstTran is the 10th and
            ' txnDate is the 12th, it becomes the 12th. An earlier txnDate leaves it unchanged.
            If txnDate > compShrRow("dtLtstTran") Then
                ReDim whereField(0)
                whereField(0) = 1
                ReDim recChgInfo(0)
                recChgInfo(0) = New SimplyData.RecordChangeInfo("dtLtstTran", txnDate, SimplyData.recordChangeType.setValue)

                If Not UpdateRecord("tCompShr", whereField, recChgInfo) Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If
            End If


            ''insert the ITRec


            System.Array.Clear(bufPtr, 0, bufPtr.Length)
            ' checkId is the bill header id. Every tITRLine, tITLU, tITLULi, tITLULiT and tITLULiP
            ' row below links to it through lITRecId.
            checkId = GetNextRecId(iDBLink, "tITRec")

            SetBufValue("tITRec", "lId", bufPtr, checkId)
            SetBufValue("tITRec", "lVenCusId", bufPtr, vRow("lId"))
            SetBufValue("tITRec", "lJourId", bufPtr, jeId)
            SetBufValue("tITRec", "nJournal", bufPtr, CShort(7))
            SetBufValue("tITRec", "dtJournal", bufPtr, txnDate)
            SetBufValue("tITRec", "dtUsing", bufPtr, txnDate)
            SetBufValue("tITRec", "sSource1", bufPtr, billRefId)
            ' The invoice amount is the tax-inclusive payable in transaction currency, the same
            ' value as on the AP journal line.
            SetBufValue("tITRec", "dInvAmt", bufPtr, apForAmt)
            SetBufValue("tITRec", "bReversal", bufPtr, False)
            SetBufValue("tITRec", "lCurIdUsed", bufPtr, vRow("lCurrncyId"))
            SetBufValue("tITRec", "dExchRate", bufPtr, rate)
            SetBufValue("tITRec", "bUseMCurr", bufPtr, Not currRow("bHome"))
            SetBufValue("tITRec", "fDiscPer", bufPtr, vRow("fDiscPay"))
            SetBufValue("tITRec", "nDiscDay", bufPtr, vRow("nDiscDay"))
            SetBufValue("tITRec", "nNetDay", bufPtr, vRow("nNetDay"))
            SetBufValue("tITRec", "bDiscBfTax", bufPtr, vRow("bDiscBfrTx"))
            ' The discount is apForAmt × fDiscPay / 100, rounded to 2 places. For example, 90.4 at
            ' 2 percent gives 1.808, which becomes 1.81.
            SetBufValue("tITRec", "dDiscAmt", bufPtr, Math.Round(apForAmt * vRow("fDiscPay") / 100, 2))
            If Not InsertRecord("tITRec", bufPtr) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            System.Array.Clear(bufPtr, 0, bufPtr.Length)

            ''insert a line record into ITRec
            SetBufValue("tITRLine", "lITRecId", bufPtr, checkId)
            SetBufValue("tITRLine", "nLineNum", bufPtr, CShort(1))
            SetBufValue("tITRLine", "sSource", bufPtr, "")
            SetBufValue("tITRLine", "lInventId", bufPtr, 0)
            ' tmpRow was re-read from acctWhere after the tax loop, so this is the detail account
            ' again and not the last tax account.
            SetBufValue("tITRLine", "lAcctId", bufPtr, tmpRow("lId"))

            ''If the account is fixed assets, we use dCost to pass down the info, ClientSDK will convert the numbers into DB.

            SetBufValue("tITRLine", "dAmt", bufPtr, apForAmt)
            ' dCost is given the same payable amount as dAmt.
            SetBufValue("tITRLine", "dCost", bufPtr, apForAmt)
            SetBufValue("tITRLine", "bReversal", bufPtr, False)
            SetBufValue("tITRLine", "lInvLocId", bufPtr, 1)

            If Not InsertRecord("tITRLine", bufPtr) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ' The five slots hold street 1, an optional street 2, the city line and the country.
            ' Without a street 2, the country lands in slot 2 and slot 3 is left Nothing. Slot 4
            ' is never filled, so the Nothing checks below turn the unused slots into empty
            ' strings.
            Dim addrs(4) As String
            Dim addr As Integer = 0

            addrs(addr) = vRow("sStreet1")
            addr = addr + 1

            If vRow("sStreet2").Trim.Length > 0 Then
                addrs(addr) = vRow("sStreet2")
                addr = addr + 1
            End If

            ' The city line is "City, Province" followed by two spaces and the postal code.
            addrs(addr) = vRow("sCity") & ", " & vRow("sProvState") & "  " & vRow("sPostalZip")
            addr = addr + 1
            addrs(addr) = vRow("sCountry")
            If addrs(3) Is Nothing Then addrs(3) = ""
            If addrs(4) Is Nothing Then addrs(4) = ""

            ' The line description is built from the additional-cost id. The memo parameter is not
            ' used for it.
            Dim memoStr As String = "PO Additional Cost " & pocRow("addCostId")
            System.Array.Clear(bufPtr, 0, bufPtr.Length)
            SetBufValue("tITLU", "lITRecId", bufPtr, checkId)
            SetBufValue("tITLU", "sName", bufPtr, vendorName)
            SetBufValue("tITLU", "sAddress1", bufPtr, addrs(0))
            SetBufValue("tITLU", "sAddress2", bufPtr, addrs(1))
            SetBufValue("tITLU", "sAddress3", bufPtr, addrs(2))
            SetBufValue("tITLU", "sAddress4", bufPtr, addrs(3))
            ' The PO reference is the header's pohId with a fixed prefix, passed through Truncate
            ' with a width of 20.
            SetBufValue("tITLU", "sPONum", bufPtr, Truncate(("IxviLorPO-" & drPOH("pohId")), 20))

            SetBufValue("tITLU", "dTotal", bufPtr, apForAmt)
            SetBufValue("tITLU", "bDistByAmt", bufPtr, True)
            ' lProjId is set only when a project row was found. Otherwise the cleared buffer
            ' leaves the field zero.
            If Not jobRow Is Nothing Then
                SetBufValue("tITLU", "lProjId", bufPtr, jobRow("lId"))
            End If

            If Not InsertRecord("tITLU", bufPtr) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ''insert ITREC liniUnPosted use source values.
            System.Array.Clear(bufPtr, 0, bufPtr.Length)
            SetBufValue("tITLULi", "lITRecId", bufPtr, checkId)
            SetBufValue("tITLULi", "nLineNum", bufPtr, CShort(1))
            SetBufValue("tITLULi", "sDesc", bufPtr, memoStr)
            ' The unposted line keeps the caller's source values (srcAmount, srcTaxAmount), not
            ' the converted ledger amounts.
            SetBufValue("tITLULi", "dAmtInclTx", bufPtr, srcAmount)
            SetBufValue("tITLULi", "lTaxCode", bufPtr, CInt(vRow("lTaxCode")))
            SetBufValue("tITLULi", "lTaxRev", bufPtr, taxRevision)
            SetBufValue("tITLULi", "dTaxAmt", bufPtr, srcTaxAmount)

            If Not InsertRecord("tITLULi", bufPtr) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ''insert multiple unposted tx line
            If Not (dtTaxDist Is Nothing) AndAlso dtTaxDist.Rows.Count > 0 Then
                For Each dr2 As DataRow In dtTaxDist.Rows
                    System.Array.Clear(bufPtr, 0, bufPtr.Length)
                    SetBufValue("tITLULiT", "lITRecId", bufPtr, checkId)
                    SetBufValue("tITLULiT", "nLineNum", bufPtr, CShort(1))
                    SetBufValue("tITLULiT", "lTaxAuth", bufPtr, CInt(dr2("lTaxAuth")))

                    Dim isTaxExempt As Boolean = False
                    ' Rows with nStatus 2 are written as exempt. Their tax amount is still stored.
                    If dr2("nStatus") = 2 Then
                        isTaxExempt = True
                    End If

                    SetBufValue("tITLULiT", "bExempt", bufPtr, isTaxExempt)

                    ''the tax amount is in source currency, convert it if rate > 0
                    Dim taxAmount2 As Double = dr2("taxAmt")
                    ' The same rate conversion as the journal tax lines is applied, so these
                    ' amounts match taxAmount2 there.
                    If Abs(rate) > 0.0000005 Then taxAmount2 = taxAmount2 / rate

                    SetBufValue("tITLULiT", "dTaxAmt", bufPtr, taxAmount2)


                    If Not InsertRecord("tITLULiT", bufPtr) Then
                        wSDBTransRollback(iDBLink)
                        Exit Sub
                    End If
                Next
            End If

            ' The project line is written only when a project was found and some amount was
            ' allocated. The total is converted by the rate and sign-corrected against the detail
            ' account row.
            If Not jobRow Is Nothing AndAlso Math.Abs(distributedAmt) > 0.0000005 Then

                System.Array.Clear(bufPtr, 0, bufPtr.Length)
                ''insert unposted vendor project line from source values
                SetBufValue("tITLULiP", "lITRecId", bufPtr, checkId)
                SetBufValue("tITLULiP", "nLineNumAc", bufPtr, CShort(1))
                SetBufValue("tITLULiP", "nLineNumPj", bufPtr, CShort(1))
                SetBufValue("tITLULiP", "lProjId", bufPtr, jobRow("lId"))

                If Abs(rate) > 0.0000005 Then distributedAmt = distributedAmt / rate
                SetBufValue("tITLULiP", "dAmount", bufPtr, CorrectCreditSign(tmpRow, distributedAmt))

                If Not InsertRecord("tITLULiP", bufPtr) Then
                    wSDBTransRollback(iDBLink)
                    Exit Sub
                End If
            End If

            '' insert VenTr transaction record
            System.Array.Clear(bufPtr, 0, bufPtr.Length)
            ' transId links the detail row below through lVenTrId.
            transId = GetNextRecId(iDBLink, "tVenTr")
            SetBufValue("tVenTr", "lId", bufPtr, transId)
            SetBufValue("tVenTr", "lVenId", bufPtr, vRow("lId"))
            SetBufValue("tVenTr", "dtDate", bufPtr, txnDate)
            SetBufValue("tVenTr", "sSource", bufPtr, billRefId)
            ' dPreTaxAmt receives apForAmt, which already includes the excluded tax.
            SetBufValue("tVenTr", "dPreTaxAmt", bufPtr, apForAmt)

            SetBufValue("tVenTr", "dDiscPer", bufPtr, vRow("fDiscPay"))
            SetBufValue("tVenTr", "nDiscDay", bufPtr, vRow("nDiscDay"))
            SetBufValue("tVenTr", "nNetDay", bufPtr, vRow("nNetDay"))
            SetBufValue("tVenTr", "bDiscBfrTx", bufPtr, vRow("bDiscBfrTx"))
            SetBufValue("tVenTr", "bIsForCurr", bufPtr, Not currRow("bHome"))
            SetBufValue("tVenTr", "lCurrncyId", bufPtr, vRow("lCurrncyId"))
            SetBufValue("tVenTr", "dExchRate", bufPtr, rate)

            If Not InsertRecord("tVenTr", bufPtr) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If


            ''insert transaction link table tVenTrDt, use the same source data


            System.Array.Clear(bufPtr, 0, bufPtr.Length)
            Dim transDetailId As Integer = GetNextRecId(iDBLink, "tVenTrDt")
            SetBufValue("tVenTrDt", "lId", bufPtr, transDetailId)
            SetBufValue("tVenTrDt", "lVenTrId", bufPtr, transId)
            SetBufValue("tVenTrDt", "dtDate", bufPtr, txnDate)
            SetBufValue("tVenTrDt", "dAmount", bufPtr, apForAmt)
            ' The home amount here is payableAmount without conversion, unlike dAmount.
            SetBufValue("tVenTrDt", "dAmtHm", bufPtr, payableAmount) 'still in source currency.
            SetBufValue("tVenTrDt", "dExchRate", bufPtr, rate)
            SetBufValue("tVenTrDt", "sSource", bufPtr, billRefId)


            If Not InsertRecord("tVenTrDt", bufPtr) Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If


            ''update the vendor total pay
            ''amount is gross amount.

            If Not updateVendorRecord(vRow, updateTotal, amount) Then ''amount is in source currency, however, it doesn't matter
                ' Vendor totals are increased by the pre-tax gross amount, not by payableAmount.
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If

            ''update table status for Account, Vendor and VenTr tables
            If Not UpdateTableStatus("tAccount") OrElse Not UpdateTableStatus("tVendor") OrElse Not UpdateTableStatus("tVenTr") Then
                wSDBTransRollback(iDBLink)
                Exit Sub
            End If


            Catch
                wSDBTransRollback(iDBLink)
                Throw
            End Try

            ' The commit is reached only when every insert and update above has succeeded.
            wSDBTransCommit(iDBLink)

        End If  'If invoice number is not used before for the vendor

    End Sub

End Class
