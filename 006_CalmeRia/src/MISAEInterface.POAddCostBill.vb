Imports IxviLor.ClientGlobals

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Create APInvoice batch for Cost
    ''' </summary>
    ''' <param name="srcAmount">Amount in source currency</param>
    ''' <param name="srcTaxAmount">Tax amount in source currency</param>
    ''' <param name="rate">Currency rate</param>
    Public Overrides Sub CreatePOAddCostBill(ByRef drPOH As DataRow, ByRef pocRow As DataRow, _
                                             ByVal amount As Decimal, ByVal vendorNum As String, _
                                             ByVal memo As String, ByVal txnDate As Date, _
                                             ByVal dueDate As Date, ByVal jobId As Object, _
                                             ByVal jobName As Object, _
                                             ByVal billRefId As String, ByVal taxAmount As Decimal, _
                                             ByVal srcAmount As Decimal, ByVal srcTaxAmount As Decimal, _
                                             ByVal rate As Decimal)

        Dim pohId As String
        Dim bIsLoggedOn As Boolean
        Dim curBlock As Object

        ' An empty invoice document number is logged as an error row and the method returns before
        ' logging on or touching the ledger, so no batch is started without a document number.
        If billRefId.Length = 0 Then
            InsertErrRow(errTable, 1, "", rmLocal.GetString("err.NoInvoiceDocumentNumber"), 0, "", "", False)
            Exit Sub
        End If

        ' The purchase order id is read once here and written to the invoice header's PONBR field;
        ' the tax lookup below reads drPOH("pohId") again for its filter.
        pohId = CStr(drPOH.Item("pohId"))

        ' --------------------------------------------------------------------------------
        ' User has entered the amounts in the Purchase orders tab  
        ' We need to work with the amounts w/o the currency fraction
        ' there should be no fraction at all 
        ' --------------------------------------------------------------------------------
        curBlock = GetAccpacCurrencyBlock()
        ' With no currency block nothing happens at all, since the decimal count used for every
        ' rounding below comes from it.
        If Not IsNothing(curBlock) Then
            ' Amounts that round to zero at the currency's precision create nothing, e.g. with 2
            ' decimals a srcAmount of 0.004 rounds to 0.00 and the method ends silently.
            If Math.Round(srcAmount, curBlock.Decimals) <> 0 Then
                ' bIsLoggedOn records whether this call made the logon, so the cleanup logs off
                ' only a session it opened itself and leaves an existing one alone.
                bIsLoggedOn = False
                If Not IsLoggedOn Then
                    If Not LogOn(False, False) Then
                        Exit Sub
                    End If

                    bIsLoggedOn = True
                End If
                ' Every failure inside this block is handed to ReportSAEError and not rethrown;
                ' control then falls through to the cleanup label.
                Try
                    ' CStr on a null GL account or description throws here and ends up in the
                    ' Catch before any batch is opened.
                    Dim glAcct As String = CStr(pocRow("glAcct"))
                    Dim glDescr As String = CStr(pocRow("glAcct@MIGLACCT>name"))

                    CheckMatchingGLAccounts(glAcct, glDescr, Me)
                    ' The batch is opened and the vendor created before the transaction begins;
                    ' only the batch, header and detail writes fall inside the transaction.
                    OpenAPInvoiceBatch()

                    'check for the Vendor record
                    If Not CreateVendor(vendorNum) Then
                        ' GoTo skips the Catch and goes straight to cleanup, which rolls back only
                        ' if a transaction is open.
                        GoTo CleanupAndExit
                    End If
                    'read in the Vendor row for validation to add the taxes
                    mAPVEN.Read(False)

                    ' Batch, header and detail are committed together; any exception after this
                    ' point leaves the transaction open for the rollback in the cleanup.
                    dbCmpLnk.TransactionBegin()

                    If Not CreateAPBatch() Then
                        GoTo CleanupAndExit
                    End If

                    'set the AP invoice header info 
                    mAPIBH.RecordGenerate(False)
                    ' The freshly generated header is processed with command 4 before vendor and
                    ' document fields are assigned; the command is set back to 0 before the totals
                    ' are computed.
                    mAPIBH.Fields.FieldByName("PROCESSCMD").SetValue(4, True)
                    mAPIBH.Process()

                    'Handle case when vendor number has changed
                    mAPIBH.Fields.FieldByName("IDVEND").SetValue(vendorNum, True)
                    ' billRefId is known to be non-empty here because of the check at the top.
                    mAPIBH.Fields.FieldByName("IDINVC").SetValue(billRefId, True)
                    mAPIBH.Fields.FieldByName("PONBR").SetValue(pohId, True)
                    ' The sign of the rounded amount picks the transaction type: positive gets
                    ' type 1 plus the vendor's terms code, otherwise the amount is made positive
                    ' and type 3 is used with no terms, e.g. -25.004 rounds to -25.00, becomes
                    ' 25.004 and is written as 25.00 on the detail.
                    If System.Math.Round(srcAmount, curBlock.Decimals) > 0 Then
                        mAPIBH.Fields.FieldByName("TEXTTRX").SetValue(1, True)
                        mAPIBH.Fields.FieldByName("TERMCODE").SetValue(mAPVEN.Fields.FieldByName("TERMSCODE").Value, True)
                    Else
                        srcAmount = Math.Abs(srcAmount)
                        mAPIBH.Fields.FieldByName("TEXTTRX").SetValue(3, True)
                    End If
                    ' Description is the additional cost id followed by its description in
                    ' brackets, e.g. FREIGHT(Inbound freight).
                    mAPIBH.Fields.FieldByName("INVCDESC").SetValue(pocRow("addCostId") & "(" & pocRow("addCostId@MIACST>descr") & ")", True)
                    mAPIBH.Fields.FieldByName("DATEINVC").SetValue(txnDate, True)
                    ' Currency, rate type and tax group come from the vendor record read above,
                    ' not from the purchase order; the tax group is compared with the PO's group
                    ' below.
                    mAPIBH.Fields.FieldByName("CODECURN").SetValue(mAPVEN.Fields.FieldByName("CURNCODE").Value, True)
                    mAPIBH.Fields.FieldByName("RATETYPE").SetValue(mAPVEN.Fields.FieldByName("RATETYPE").Value, True)
                    mAPIBH.Fields.FieldByName("CODETAXGRP").SetValue(mAPVEN.Fields.FieldByName("CODETAXGRP").Value, True)
                    mAPIBH.Fields.FieldByName("DATEDUE").SetValue(dueDate, True)
                    mAPIBH.Fields.FieldByName("SWCALCTX").SetValue(0, True)

                    'set the detail info
                    mAPIBD.RecordGenerate(False)
                    ' The detail line is generated and processed with command 0 before its GL
                    ' account, cost and quantity are set.
                    mAPIBD.Fields.FieldByName("PROCESSCMD").SetValue(0, True)
                    mAPIBD.Process()
                    mAPIBD.Fields.FieldByName("IDGLACCT").SetValue(pocRow("glAcct"), True)
                    ' The whole cost goes on one detail with quantity 1, rounded to the currency's
                    ' decimals.
                    mAPIBD.Fields.FieldByName("AMTCOST").SetValue(Math.Round(srcAmount, curBlock.Decimals), True)
                    mAPIBD.Fields.FieldByName("QTYINVC").SetValue(1D, True)

                    ' PO taxes are copied only when the poTaxSw option is on and the invoice
                    ' vendor matches the cost line's supplier; otherwise the detail carries no tax
                    ' fields from the PO.
                    If MIConfigManager.Options("poTaxSw") AndAlso MICompareEqual(vendorNum, pocRow("suplId")) Then
                        Dim drMIPOCV As DataRow = Nothing
                        'get the PO tax records
                        Using sc As New IxviLor.Client.MISourceComponent.MISourceComponent
                            Dim listDef As New IxviLor.Client.MISourceComponent.MyStructureClass
                            With listDef
                                .TableName = "MIPOCV"
                                .IsReadOnly = True
                                ' Only the first matching row is ever used, so one row per page is
                                ' enough.
                                .PageSize = 1
                                .ImplicitList = "" 'leave the '' , don't wantt to create a filter in the filter popup 
                                ' The filter matches PO id, revision and supplier; single quotes
                                ' in the text values are doubled so they stay inside the literals,
                                ' and pohRev is concatenated unquoted.
                                .TableFilter = "pohId = '" & Replace(drPOH("pohId").ToString(), "'", "''") & "' AND pohRev = " & drPOH("pohRev") & " AND poSuplId = '" & Replace(pocRow("suplId").ToString(), "'", "''") & "'"
                            End With
                            sc.ListCollection.Add(listDef)
                            sc.CreateDataSet(False, False)
                            If sc.DS.Tables.Contains("MIPOCV") AndAlso sc.DS.Tables("MIPOCV").Rows.Count > 0 Then
                                drMIPOCV = sc.DS.Tables("MIPOCV").Rows(0)
                            End If
                        End Using
                        'if the tax info is available get it and set it on the AP invoice
                        'only set it if TaxGroup is correct
                        If Not drMIPOCV Is Nothing Then
                            ' Taxes are applied only when the PO's tax group equals the group set
                            ' on the header from the vendor; a mismatch skips all five slots.
                            If MICompareEqual(drMIPOCV("txGroup"), mAPIBH.Fields.FieldByName("CODETAXGRP").Value) Then
                                Dim loopCounter As Integer
                                Dim tax As Object 'taxCode
                                Dim txClass As Integer 'taxClass
                                Dim txClassMIS As Integer 'MI's taxClass 
                                Dim txIncl As Boolean
                                Dim txBase As Decimal
                                Dim txRate As Decimal
                                Dim txAmt As Decimal
                                ' These are the IDs of the first field of each numbered set;
                                ' adding loopCounter reaches slots 2 to 5, so the five fields of
                                ' each set must have consecutive IDs.
                                Dim taxCodeIDFieldID As Integer = mAPIBH.Fields.FieldByName("CODETAX1").ID
                                Dim taxClassIDFieldID As Integer = mAPIBH.Fields.FieldByName("TAXCLASS1").ID
                                Dim txInclFieldID As Integer = mAPIBH.Fields.FieldByName("SWTAXINCL1").ID
                                Dim txBaseFieldID As Integer = mAPIBH.Fields.FieldByName("BASETAX1").ID
                                Dim txClassFieldID As Integer = mAPIBD.Fields.FieldByName("TAXCLASS1").ID
                                Dim txInclFieldIDD As Integer = mAPIBD.Fields.FieldByName("SWTAXINCL1").ID
                                Dim txBaseFieldIDD As Integer = mAPIBD.Fields.FieldByName("BASETAX1").ID
                                Dim txAmtFieldIDD As Integer = mAPIBD.Fields.FieldByName("AMTTAX1").ID
                                Dim txRateFieldIDD As Integer = mAPIBD.Fields.FieldByName("RATETAX1").ID

                                'don't want to duplicate the tax in the tax grid if the tax class and the detail class are the same because SAE will offset  
                                Dim bTxH As Boolean
                                Dim bTxD As Boolean

                                ' Slots 0 to 4 map to the numbered fields 1 to 5 on the cost row,
                                ' the PO tax row and both ledger records.
                                For loopCounter = 0 To 4
                                    ' The flags start True each pass, meaning skip the amounts;
                                    ' they turn False only when a tax class is found and its
                                    ' EXEMPT value is off.
                                    bTxH = True
                                    bTxD = True
                                    'get the tax info
                                    tax = pocRow("taxCode" & CStr(loopCounter + 1))
                                    If Not IsDBNull(tax) AndAlso CStr(tax).Trim.Length > 0 Then
                                        ' The header class comes from the PO-level tax row, while
                                        ' the detail class comes from the cost row itself.
                                        txClassMIS = drMIPOCV("taxClass" & CStr(loopCounter + 1))
                                        txClass = pocRow("taxClass" & CStr(loopCounter + 1))
                                        txIncl = pocRow("taxIncl" & CStr(loopCounter + 1))
                                        txBase = pocRow("taxBase" & CStr(loopCounter + 1))
                                        txRate = pocRow("taxRate" & CStr(loopCounter + 1))
                                        txAmt = pocRow("taxAmt" & CStr(loopCounter + 1))
                                        Dim decTotalTax As Decimal
                                        ' Base and amount are prorated by the share of this bill
                                        ' in the cost line's total, e.g. amt 100 and taxAmt 13
                                        ' give 113; a srcAmount of 56.50 scales a base of 100 to
                                        ' 50 and a tax of 13 to 6.50.
                                        decTotalTax = CDec(System.Math.Abs(pocRow.Item("amt") + pocRow.Item("taxAmt")))
                                        ' A zero total keeps the unscaled base and amount instead
                                        ' of dividing by zero.
                                        If decTotalTax <> Decimal.Zero Then 'div by zero
                                            txBase *= Math.Abs(srcAmount) / decTotalTax
                                            txAmt *= Math.Abs(srcAmount) / decTotalTax
                                        End If
                                        'if the tax info is available get it and set it on the AP invoice
                                        'skip the header taxes when the tax exempt for the SAE class mapped from the MIS's taxClass is ON
                                        If Me.ReadAccpacTXCLASS(CStr(tax), txClassMIS, CInt(drMIPOCV("classAxis"))) Then
                                            ' The header lookup and the detail lookup both load
                                            ' mTXCLASS, so EXEMPT is read immediately after each;
                                            ' a failed lookup leaves the flag True and the amounts
                                            ' unset.
                                            bTxH = mTXCLASS.Fields.FieldByName("EXEMPT").Value()
                                        End If
                                        'if the tax info is available get it and set it on the AP invoice
                                        'skip the detail taxes when the tax exempt for the tax class in SAE is ON
                                        If Me.ReadAccpacTXCLASS(CStr(tax), txClass, CInt(pocRow("classAxis"))) Then
                                            bTxD = mTXCLASS.Fields.FieldByName("EXEMPT").Value()
                                        End If
                                    Else
                                        ' An empty code clears the slot so nothing from an earlier
                                        ' pass or a default stays in it.
                                        tax = "" : txClassMIS = 0 : txClass = 0 : txIncl = False : txBase = 0 : txRate = 0 : txAmt = 0
                                    End If

                                    ' The code and class are written for all five slots, blank
                                    ' ones included, even when the amounts are skipped.
                                    mAPIBH.Fields.FieldByID(taxCodeIDFieldID + loopCounter).SetValue(tax, True)

                                    mAPIBH.Fields.FieldByID(taxClassIDFieldID + loopCounter).SetValue(txClassMIS, True)
                                    If Not bTxH Then
                                        mAPIBH.Fields.FieldByID(txInclFieldID + loopCounter).SetValue(txIncl, True)
                                        mAPIBH.Fields.FieldByID(txBaseFieldID + loopCounter).SetValue(Math.Round(txBase, curBlock.Decimals), True)
                                    End If
                                    mAPIBD.Fields.FieldByID(txClassFieldID + loopCounter).SetValue(txClass, True)
                                    If Not bTxD Then
                                        mAPIBD.Fields.FieldByID(txInclFieldIDD + loopCounter).SetValue(txIncl, True)
                                        mAPIBD.Fields.FieldByID(txBaseFieldIDD + loopCounter).SetValue(Math.Round(txBase, curBlock.Decimals), True)
                                        mAPIBD.Fields.FieldByID(txRateFieldIDD + loopCounter).SetValue(Math.Round(txRate, curBlock.Decimals), True)
                                        mAPIBD.Fields.FieldByID(txAmtFieldIDD + loopCounter).SetValue(Math.Round(txAmt, curBlock.Decimals), True)
                                    End If
                                Next
                            End If
                        End If
                    End If
                    ' The detail is inserted before the header is processed again, and only then
                    ' is the header's tax total read.
                    mAPIBD.Insert()

                    'clean up posting control - it will cause problems when posting and would let currency be posted to Terms
                    mAPIBH.Fields.FieldByName("PROCESSCMD").SetValue(0, True)
                    mAPIBH.Process()
                    ' Gross total is the cost plus the header's tax total, rounded, e.g. 50.00 +
                    ' 6.50 = 56.50; the same figure goes to the distribution set amount and, for
                    ' reporting vendors, to the 1099 amount.
                    Dim newDMAmount As Decimal = Math.Round(srcAmount + mAPIBH.Fields.FieldByName("AMTTAXTOT").Value, curBlock.Decimals)

                    mAPIBH.Fields.FieldByName("AMTGROSTOT").SetValue(newDMAmount, True)

                    ' The 1099 amount is set only for vendors whose TAXRPTSW is non-zero.
                    If mAPVEN.Fields.FieldByName("TAXRPTSW").Value <> 0 Then
                        mAPIBH.Fields.FieldByName("AMT1099").SetValue(newDMAmount, True)
                    End If

                    mAPIBH.Fields.FieldByName("AMTDISTSET").SetValue(newDMAmount, True)

                    ' The header is inserted last, after its detail, and only then is the
                    ' transaction committed.
                    mAPIBH.Insert()
                    dbCmpLnk.TransactionCommit()

                    'let the caller know what was the batch number
                    ReportAPBatchNo()

                    ' Automatic posting runs only when the SAEPostAPInvoice option is "1" and
                    ' CheckAPForceListing returns False; otherwise the batch stays unposted.
                    If MIConfigManager.GetOptionXML("SAEPostAPInvoice") = "1" AndAlso Not CheckAPForceListing() Then
                        ' The batch record is read and its status set to 7 and saved before the
                        ' posting process runs.
                        mAPIBC.Read(False) 'try to lock the batch for posting
                        mAPIBC.Fields.FieldByName("BTCHSTTS").SetValue(7, True)
                        mAPIBC.Update()

                        'extract the Batch Number value from CNTBTCH field 
                        Dim dBatchNum As Decimal = mAPIBH.Fields.FieldByName("CNTBTCH").Value

                        'set  the Batch range for posting
                        mAPIVPT.Fields.FieldByName("BATCHIDFR").SetValue(dBatchNum, True)
                        ' From and to are the same number, so the posting covers only the batch
                        ' just created.
                        mAPIVPT.Fields.FieldByName("BATCHIDTO").SetValue(dBatchNum, True)

                        'execute posting -something went wrong if the write did not work
                        mAPIVPT.Process()
                    End If

                Catch ex As Exception
                    ' Errors are reported rather than rethrown, so the caller gets no exception;
                    ' an open transaction is rolled back below.
                    ReportSAEError(ex)
                End Try
CleanupAndExit:
                ' This cleanup is reached by normal completion, by either GoTo and after the
                ' Catch; a non-zero transaction level means work is still open and is rolled back.
                If dbCmpLnk.TransactionGetLevel <> 0 Then
                    dbCmpLnk.TransactionRollback()
                End If
                ' Logs off only when this call made the logon.
                If bIsLoggedOn Then
                    LogOff(False)
                End If
            End If
        End If
    End Sub
End Class
