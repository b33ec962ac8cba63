Imports CalmeRia.AccountingListener.LoggingService
Imports Accpac.Advantage
Imports MISharedNET.NetCSDBConnect
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.ClientGlobals
Imports System.Math

Partial Public Class MISAEInterface
	Inherits MIAccountingInterface
#Region " Open/Close "
	''' <summary>
	''' Turns a purchase-order bill into payables entries. First it checks the bill reference and
	''' logs on if needed. It then sums the procTable amounts into an invoice total and a credit
	''' total. Inside one transaction it writes an invoice entry (TEXTTRX 1) when the invoice total
	''' is nonzero and a separate credit entry (TEXTTRX 3) when the credit total is nonzero, and the
	''' two share the same header and detail views. After the commit it reports the batch number
	''' and, if configured, posts the batch. Every path that reaches the Try afterwards rolls back
	''' an open transaction, logs off only a session it opened itself, and resets mTXCLASS.
	''' </summary>
	Public Overrides Sub CreatePOBill(ByRef drPOH As DataRow, ByRef procTable As DataTable, ByVal vendorName As String, _
	  ByVal memo As String, ByVal txnDate As Date, ByVal dueDate As Date, ByVal billRefId As String, ByRef acctInvoiceOptsCtl As MIAccountingInvoiceOpts, _
	  ByVal taxAmount As Decimal)
		Dim bWeLoggedOn As Boolean
		Dim pohId As String

		' An empty bill reference records an error row and returns before any logon, so nothing is
		' written.
		If (billRefId.Length = 0) Then
			MIAccountingInterface.InsertErrRow(errTable, 1, "", rmLocal.GetString("err.NoInvoiceDocumentNumber"), 0, "", "", False)
			Exit Sub
		End If

		' bWeLoggedOn makes the final LogOff close only a session this call opened, and a session
		' the caller already had stays open.
		bWeLoggedOn = False
		If Not IsLoggedOn Then
			If Not LogOn(False, False) Then
				Exit Sub
			End If
			bWeLoggedOn = True
		End If

		pohId = CStr(drPOH("pohId"))

		' Every Exit Try lands on the rollback check after the block; exits before
		' TransactionBegin have nothing open to undo.
		Try	 'this will ensure the log off at the end in case of error
			Dim objCurr As Object
			Dim dlrAmt, crAmt As Decimal

			dlrAmt = 0
			crAmt = 0

			CheckMatchingGLAccounts(procTable, Me)

			objCurr = GetAccpacCurrencyBlock()
			If objCurr Is Nothing Then Exit Try

			OpenAPInvoiceBatch()
			If CreateVendor(vendorName) = False Then Exit Try

			mAPVEN.Read(False)

			Dim dr As DataRow

			' Rows go to dlrAmt or crAmt by IsInvoice/IsCreditNote, and rows matching neither are
			' left out. These totals only decide which entries get written, because the header
			' amounts are later read back from AMTUNDISTR.
			For Each dr In procTable.Rows
				If IsInvoice(dr, objCurr.Decimals) Then
					dlrAmt += dr("srcAmount")
				ElseIf IsCreditNote(dr, objCurr.Decimals) Then
					crAmt += dr("srcAmount")
				End If
			Next

			' start the txn
			dbCmpLnk.TransactionBegin()

			' A failed batch exits with the transaction already open, so the rollback below
			' discards it.
			If Not CreateAPBatch() Then
				Exit Try
			End If


			' A table holding only credit rows skips this block and writes the credit entry alone.
			If dlrAmt <> 0 Then
				' write the A/P entry (header) 
				mAPIBH.RecordGenerate(False)
				mAPIBH.Fields.FieldByName("PROCESSCMD").SetValue(4, True)
				mAPIBH.Process()

				mAPIBH.Fields.FieldByName("IDVEND").SetValue(vendorName, True)
				mAPIBH.Fields.FieldByName("IDINVC").SetValue(billRefId, True)
				mAPIBH.Fields.FieldByName("PONBR").SetValue(pohId, True)
				' The credit entry below sets the same fields with TEXTTRX 3 and without TERMCODE.
				mAPIBH.Fields.FieldByName("TEXTTRX").SetValue(1, True)
				mAPIBH.Fields.FieldByName("TERMCODE").SetValue(mAPVEN.Fields.FieldByName("TERMSCODE").Value, True)
				mAPIBH.Fields.FieldByName("DATEINVC").SetValue(txnDate, True)
				mAPIBH.Fields.FieldByName("CODECURN").SetValue(mAPVEN.Fields.FieldByName("CURNCODE").Value, True)
				mAPIBH.Fields.FieldByName("RATETYPE").SetValue(mAPVEN.Fields.FieldByName("RATETYPE").Value, True)
				mAPIBH.Fields.FieldByName("CODETAXGRP").SetValue(mAPVEN.Fields.FieldByName("CODETAXGRP").Value, True)
				mAPIBH.Fields.FieldByName("DATEDUE").SetValue(dueDate, True)

				' Disable the sales tax processing
				mAPIBH.Fields.FieldByName("SWCALCTX").SetValue(0, True)

				' Copy the taxes
				CopyPOHTaxes(drPOH, vendorName, objCurr.Decimals)

				For Each dr In procTable.Rows
					' The line is skipped if the amount rounds to zero at the currency's decimals.
					' Every row that is not a credit note is taken here, including rows that
					' IsInvoice rejected.
					If (Round(dr("srcAmount"), objCurr.Decimals) <> 0) Then
						If Not IsCreditNote(dr, objCurr.Decimals) Then
							mAPIBD.RecordGenerate(False)
							mAPIBD.Fields.FieldByName("PROCESSCMD").SetValue(0, True)
							mAPIBD.Process()

							mAPIBD.Fields.FieldByName("IDGLACCT").SetValue(dr("acctId"), True)
							Dim lineItemText As String = dr("itemId") & " (" & dr("descr") & ")"
							mAPIBD.Fields.FieldByName("TEXTDESC").SetValue(lineItemText, True)

							If Not IsDBNull(dr("comment")) Then
								If dr("comment").Trim.Length > 0 Then
									mAPIBD.Fields.FieldByName("COMMENT").SetValue(dr("comment"), True)
								End If
							End If

							Dim dblTemp As Decimal

							' The unit cost is the amount divided by quantity and rounded to 6
							' places, e.g. 100 over 3 units gives 33.333333. With zero quantity
							' the whole amount becomes the cost and QTYINVC becomes 1.
							dblTemp = dr("srcAmount")
							If dr("qtyPOUnits") <> Decimal.Zero Then
								dblTemp /= dr("qtyPOUnits")
							End If

							dblTemp = Math.Round(dblTemp, 6)

							mAPIBD.Fields.FieldByName("AMTCOST").SetValue(Math.Abs(dblTemp), True)

							' The tax per unit is rounded to 3 places, e.g. 13 over 3 units gives
							' 4.333. Its absolute value is stored, like the cost.
							dblTemp = dr("srcTaxAmount")
							If dr("qtyPOUnits") <> Decimal.Zero Then
								dblTemp /= dr("qtyPOUnits")
							End If
							dblTemp = Math.Round(dblTemp, 3)

							mAPIBD.Fields.FieldByName("AMTTOTTAX").SetValue(Math.Abs(dblTemp), True)

							If dr("qtyPOUnits") <> Decimal.Zero Then
								mAPIBD.Fields.FieldByName("QTYINVC").SetValue(Math.Abs(dr("qtyPOUnits")), True)
							Else
								mAPIBD.Fields.FieldByName("QTYINVC").SetValue(1D, True)
							End If
							' UNITMEAS receives the raw, signed quantity, while QTYINVC gets its
							' absolute value.
							mAPIBD.Fields.FieldByName("UNITMEAS").SetValue(dr("qtyPOUnits"), True)

							CopyPODTaxes(drPOH, vendorName, dr, objCurr.Decimals)

							mAPIBD.Insert()
						End If
					End If
				Next

				' Processing the header again after the lines lets it total them. The absolute
				' undistributed amount then becomes the gross total, the distribution set amount
				' and, for vendors with TAXRPTSW set, the 1099 amount.
				mAPIBH.Fields.FieldByName("PROCESSCMD").SetValue(0, True)
				mAPIBH.Process()
				dlrAmt = (Math.Abs(mAPIBH.Fields.FieldByName("AMTUNDISTR").Value))
				mAPIBH.Fields.FieldByName("AMTGROSTOT").SetValue(dlrAmt, True)
				If mAPVEN.Fields.FieldByName("TAXRPTSW").Value <> 0 Then
					mAPIBH.Fields.FieldByName("AMT1099").SetValue(dlrAmt, True)
				End If
				mAPIBH.Fields.FieldByName("AMTDISTSET").SetValue(dlrAmt, True)
				mAPIBH.Insert()
			End If

			' The credit entry reuses the same bill reference and PO number as the invoice entry.
			If crAmt <> 0 Then
				' should figure out better way to handle this
				' this will only create one credit note on the vendor
				' probably won't happen often
				' accpac doesn't allow it so we create another bill (and it becomes a credit to the vendor)

				mAPIBH.RecordGenerate(False)
				mAPIBH.Fields.FieldByName("PROCESSCMD").SetValue(4, True)
				mAPIBH.Process()

				mAPIBH.Fields.FieldByName("IDVEND").SetValue(vendorName, True)
				mAPIBH.Fields.FieldByName("IDINVC").SetValue(billRefId, True)
				mAPIBH.Fields.FieldByName("PONBR").SetValue(pohId, True)
				mAPIBH.Fields.FieldByName("TEXTTRX").SetValue(3, True)
				mAPIBH.Fields.FieldByName("DATEINVC").SetValue(txnDate, True)
				mAPIBH.Fields.FieldByName("CODECURN").SetValue(mAPVEN.Fields.FieldByName("CURNCODE").Value, True)
				mAPIBH.Fields.FieldByName("RATETYPE").SetValue(mAPVEN.Fields.FieldByName("RATETYPE").Value, True)
				mAPIBH.Fields.FieldByName("CODETAXGRP").SetValue(mAPVEN.Fields.FieldByName("CODETAXGRP").Value, True)
				mAPIBH.Fields.FieldByName("DATEDUE").SetValue(dueDate, True)

				' Disable the sales tax processing
				mAPIBH.Fields.FieldByName("SWCALCTX").SetValue(0, True)

				' Copy the taxes
				CopyPOHTaxes(drPOH, vendorName, objCurr.Decimals)

				' Here every row that IsInvoice rejects is taken, which mirrors the invoice loop's
				' test.
				For Each dr In procTable.Rows
					' rounding for float fuzz bug
					If (Round(dr("srcAmount"), objCurr.Decimals) <> Decimal.Zero) Then
						'filter out invoice vs credit (negative)
						If Not IsInvoice(dr, objCurr.Decimals) Then

							mAPIBD.RecordGenerate(False)
							mAPIBD.Fields.FieldByName("PROCESSCMD").SetValue(0, True)
							mAPIBD.Process()

							Dim lineItemText As String = dr("itemId") & " (" & dr("descr") & ")"
							mAPIBD.Fields.FieldByName("TEXTDESC").SetValue(lineItemText, True)

							If Not IsDBNull(dr("comment")) Then
								If dr("comment").Trim.Length > 0 Then
									mAPIBD.Fields.FieldByName("COMMENT").SetValue(dr("comment"), True)
								End If
							End If

							mAPIBD.Fields.FieldByName("IDGLACCT").SetValue(dr("acctId"), True)

							Dim dblTemp As Decimal

							' Unlike invoice lines, the amount is rounded to currency decimals
							' before the division and the quotient is left unrounded. For example,
							' -50 over -4 units gives 12.5.
							dblTemp = Round(dr("srcAmount"), objCurr.Decimals)
							If dr("qtyPOUnits") <> Decimal.Zero Then
								dblTemp /= dr("qtyPOUnits")
							End If

							mAPIBD.Fields.FieldByName("AMTCOST").SetValue(Math.Abs(dblTemp), True)

							dblTemp = Round(dr("srcTaxAmount"), objCurr.Decimals)
							If dr("qtyPOUnits") <> Decimal.Zero Then
								dblTemp /= dr("qtyPOUnits")
							End If

							mAPIBD.Fields.FieldByName("AMTTOTTAX").SetValue(Math.Abs(dblTemp), True)

							' As on invoice lines, a zero quantity gives QTYINVC 1.
							If dr("qtyPOUnits") <> Decimal.Zero Then
								mAPIBD.Fields.FieldByName("QTYINVC").SetValue(Math.Abs(dr("qtyPOUnits")), True)
							Else
								mAPIBD.Fields.FieldByName("QTYINVC").SetValue(1D, True)
							End If
							mAPIBD.Fields.FieldByName("UNITMEAS").SetValue(dr("qtyPOUnits"), True)

							CopyPODTaxes(drPOH, vendorName, dr, objCurr.Decimals)
							mAPIBD.Insert()
						End If
					End If
				Next
				mAPIBH.Fields.FieldByName("PROCESSCMD").SetValue(0, True)
				mAPIBH.Process()
				crAmt = Math.Abs(mAPIBH.Fields.FieldByName("AMTUNDISTR").Value)
				mAPIBH.Fields.FieldByName("AMTGROSTOT").SetValue(crAmt, True)
				If mAPVEN.Fields.FieldByName("TAXRPTSW").Value <> 0 Then
					mAPIBH.Fields.FieldByName("AMT1099").SetValue(crAmt, True)
				End If
				mAPIBH.Fields.FieldByName("AMTDISTSET").SetValue(crAmt, True)
				mAPIBH.Insert()
			End If

			' Commit happens before posting, so a posting failure leaves the entries saved.
			dbCmpLnk.TransactionCommit()

			ReportAPBatchNo()

			' Posting runs only when the option is "1" and CheckAPForceListing returns False.
			If IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("SAEPostAPInvoice") = "1" Then
				If Not CheckAPForceListing() Then
					mAPIBC.Read(False)
					mAPIBC.Fields.FieldByName("BTCHSTTS").SetValue(7, True)
					mAPIBC.Update()

					' Using the header's batch number as both the from and to bound limits posting
					' to this one batch.
					Dim intBatchNo As Decimal = mAPIBH.Fields.FieldByName("CNTBTCH").Value

					mAPIVPT.Fields.FieldByName("BATCHIDFR").SetValue(intBatchNo, True)
					mAPIVPT.Fields.FieldByName("BATCHIDTO").SetValue(intBatchNo, True)
					mAPIVPT.Process()
				End If
			End If

		Catch ex As Exception
			' The exception is reported and not rethrown, so control continues to the rollback and
			' logoff.
			ReportSAEError(ex)
		End Try


		' A nonzero level means the commit was not reached, so the open transaction is undone.
		If dbCmpLnk.TransactionGetLevel <> 0 Then
			dbCmpLnk.TransactionRollback()
		End If

		If bWeLoggedOn Then
			LogOff(False)
		End If

		' This reset runs after every path through the Try but not after the early returns before
		' it.
		mTXCLASS = Nothing		 'Reset to NULL (to go back to the first Tax Class).

	End Sub
#End Region

End Class
