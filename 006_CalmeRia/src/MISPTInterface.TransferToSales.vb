Imports System.Data.SqlClient
Imports CalmeRia.MIStringUtilities
Imports System.Xml
Imports CalmeRia.SBAUtils
Imports PAW
Imports PAW.PtjException
Imports CalmeRia.NetSuiteUtilities
Imports System.ServiceModel
Imports IxviLor.ClientGlobals.ExceptionUtils
Imports IxviLor.ClientGlobals

Partial Public Class MISPTInterface
	Inherits MIAccountingInterface

	''' <summary>
	''' Validates one transfer, normalises its sign, quantity, cost and reference, and then
	''' hands it to TransferToSales. Every rejection is logged to errTable with InsertErrRow and
	''' the method returns instead of throwing, so the caller keeps going with the next
	''' transfer.
	''' </summary>
	Private Sub SetupandTransferToSales(salesItem As String, quantity As Double, cost As Double, transDate As Date, refId As String, reverse As Boolean, transAcctId As String, jobId As Object, jobName As Object, Optional ByRef dtslprc As DataTable = Nothing)
		Dim objItem As Object = GetSalesItem(salesItem)
		If objItem Is Nothing Then
			Dim parms(0) As String
			parms(0) = salesItem
			Dim msg As String = MessageReplace(rmLocal, "sptItemNotFound2", parms)
			InsertErrRow(errTable, 0, "", msg, 0, "")
			Exit Sub
		End If
		Dim pdnitem As PeachtreeItem
		' A lookup result that is not a PeachtreeItem is reported with the same "item not
		' found" message as a missing item.
		Try
			pdnitem = CType(objItem, PeachtreeItem)
		Catch ex As Exception
			Dim parms(0) As String
			parms(0) = salesItem
			Dim msg As String = MessageReplace(rmLocal, "sptItemNotFound2", parms)
			InsertErrRow(errTable, 0, "", msg, 0, "")
			Exit Sub
		End Try
		Dim inventoryAcct As String = pdnitem.InventoryAccountID
		quantity = Math.Round(quantity, glQtyDec)
		' A quantity that rounds to zero is skipped silently and no file is written. With
		' glQtyDec 0, a quantity of 0.4 is skipped.
		If quantity = 0 Then Exit Sub
		' Reversal flips both quantity and cost together, so the unit cost keeps its sign. No
		' flip happens while InSLTRangeTransfer is set.
		If reverse AndAlso Not InSLTRangeTransfer Then
			quantity = -1 * quantity
			cost = -1 * cost
		End If
		If pdnitem.PTType = "Serialized Stock item" Or pdnitem.PTType = "Serialized Assembly" Then
			If dtslprc Is Nothing AndAlso quantity <> 0 Then
				InsertErrRow(errTable, 0, "", rmLocal.GetString("sltNeedSerialNumbersForTransfer"), 0, "")
				Exit Sub
			End If
			' This rejects fractional units. For example, 2.5 Mod 1 is 0.5.
			If quantity Mod 1 <> 0 Then
				InsertErrRow(errTable, 0, "", rmLocal.GetString("sltQuantityMustBeWholeNumber"), 0, "")
				Exit Sub
			End If
			Dim Rows() As DataRow
			Rows = dtslprc.Select(" recQty > 0")
			' The count of serial rows must equal the absolute quantity, so either sign is
			' accepted. A quantity of -3 needs exactly three rows with recQty > 0.
			If Rows.Length <> quantity AndAlso Rows.Length <> -quantity Then
				InsertErrRow(errTable, 0, "", rmLocal.GetString("sltQuantitySerialNumMismatch"), 0, "")
				Exit Sub
			End If
			' Any row with recQty above 1 is a lot and is rejected. This leaves only rows with
			' a quantity of one per serial number.
			Rows = dtslprc.Select(" recQty > 1")
			If Rows.Length > 0 Then
				InsertErrRow(errTable, 0, "", rmLocal.GetString("sltLotsNotAllowed"), 0, "")
				Exit Sub
			End If
			Rows = dtslprc.Select(" recQty = 1 AND LEN(lotid) > 30")
			If Rows.Length > 0 Then
				InsertErrRow(errTable, 0, "", rmLocal.GetString("sltMustBeLessThanThirty"), 0, "")
				Exit Sub
			End If

		End If
		' One temp file name is shared by every per-unit call below, so each call overwrites
		' the file before importing it.
		Dim tempFileName As String = getTempFileName()
		Dim newCostDec As Decimal = CType(cost, Decimal)
		Dim quantityDec As Decimal = CType(quantity, Decimal)
		Dim newUnitCostDec As Decimal = PeachtreeUnitCostRound(newCostDec, quantityDec, True)
		' Quantity and cost are read back from the Decimal variables, so the later steps use
		' whatever values they hold after the unit-cost rounding call.
		quantity = CType(quantityDec, Double)
		cost = CType(newCostDec, Double)
		Dim unitcost As Double = CType(newUnitCostDec, Double)
		' A long reference is first cut at the first space found at or after index 5. It is
		' then hard-truncated to 20 characters if it is still too long.
		If refId.Length > 20 AndAlso refId.IndexOf(" ", 5) >= 0 Then
			refId = Left(refId, refId.IndexOf(" ", 5))
		End If
		If refId.Length > 20 Then
			refId = Truncate(refId, 20)
		End If
		If pdnitem.PTType = "Serialized Stock item" Or pdnitem.PTType = "Serialized Assembly" Then
			Dim Rows() As DataRow
			Rows = dtslprc.Select(" recQty = 1")
			' This repeats the count check on rows with recQty exactly 1, because those rows
			' supply the serial numbers used below.
			If Rows.Length <> quantity AndAlso Rows.Length <> -quantity Then
				InsertErrRow(errTable, 0, "", rmLocal.GetString("sltNeedSerialNumbersForTransfer"), 0, "")
				Exit Sub
			End If
			If quantity > 0 Then 'for each transfer quantity must either be +1 or minus one. so we need to count out quantitys and break them apart
				'positive quantities
				While quantity > 0
					' Rows are consumed from the end of the array. A quantity of 3 uses
					' Rows(2), Rows(1), then Rows(0). Each line posts the unit cost as its
					' amount.
					TransferToSales(tempFileName, salesItem, refId, transDate, inventoryAcct, unitcost, unitcost, 1, transAcctId, jobId, jobName, Rows(quantity - 1)("lotid"))
					quantity = quantity - 1
				End While
			Else
				'negative quantities
				While quantity < 0
					TransferToSales(tempFileName, salesItem, refId, transDate, inventoryAcct, unitcost, unitcost, -1, transAcctId, jobId, jobName, Rows(-quantity - 1)("lotid"))
					quantity = quantity + 1
				End While
			End If
		Else
			' Non-serialized items post a single line carrying the total cost and the full
			' quantity.
			TransferToSales(tempFileName, salesItem, refId, transDate, inventoryAcct, cost, unitcost, CType(quantity, Decimal), transAcctId, jobId, jobName)
		End If
		System.IO.File.Delete(tempFileName)
	End Sub
	''' <summary>
	''' Writes a one-item adjustment XML file, overwriting any earlier content, and then imports
	''' it through PeachtreeInstance.
	''' </summary>
	Private Sub TransferToSales(ByVal filename As String, salesItem As String, refId As String, transDate As Date, InventoryAccount As String, cost As Double, unitcost As Double, quantity As Decimal, transAcctId As String, Optional JobId As Object = Nothing, Optional jobName As Object = Nothing, Optional serialnumber As String = Nothing)
		Using xmlwriter As New XmlTextWriter(filename, System.Text.Encoding.UTF8)
			With xmlwriter
				.WriteStartElement("PAW_Items")
				.WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
				.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/XMLSchema-instance")
				.WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/XMLSchema-datatypes")
				.WriteStartElement("PAW_Item")
				.WriteAttributeString("xsi:type", "paw:item")
				.WriteStartElement("ID")
				.WriteAttributeString("xsi:type", "paw:ID")
				.WriteString(salesItem)
				.WriteEndElement()
				.WriteStartElement("Reference")
				.WriteAttributeString("xsi:type", "paw:ID")
				.WriteString(refId)
				.WriteEndElement()
				.WriteStartElement("Date")
				.WriteAttributeString("xsi:type", "paw:date")
				.WriteString(PeachtreeExportDate(transDate))
				.WriteEndElement()
				' The job element is written only for a non-blank, non-null job. Its name
				' comes from ClassNameFromJob, the same derivation CreateNeededClasses uses,
				' so the names match the classes created there.
				If Not JobId Is Nothing AndAlso Not IsDBNull(JobId) AndAlso Trim(JobId) <> "" Then
					.WriteStartElement("JobID")
					.WriteAttributeString("xsi:type", "paw:ID")
					.WriteString(ClassNameFromJob(JobId, jobName))
					.WriteEndElement()
				End If
				.WriteElementString("ReasonToAdjust", "IxviLorTRANSFER")
				.WriteStartElement("InventoryAccount")
				.WriteAttributeString("xsi:type", "paw:ID")
				.WriteString(InventoryAccount)
				.WriteEndElement()
				' The header amount and the line amount have opposite signs. A cost of 150
				' writes AmountAdjusted 150 and Amount -150.
				.WriteElementString("AmountAdjusted", cost)
				.WriteElementString("Number_of_Distributions", "1")
				If Not serialnumber Is Nothing AndAlso serialnumber <> "" Then
					.WriteElementString("Serial_Number", serialnumber)
				End If
				.WriteStartElement("AdjustmentItems")
				.WriteStartElement("AdjustmentItem")
				.WriteStartElement("GLSourceAccount")
				.WriteAttributeString("xsi:type", "paw:ID")
				.WriteString(transAcctId)
				.WriteEndElement()
				.WriteElementString("UnitCost", unitcost)
				.WriteElementString("Quantity", quantity)
				.WriteElementString("Amount", (-1 * cost).ToString)
				.WriteEndElement()
				.WriteEndElement()
				.WriteEndElement()
				.WriteEndElement()
			End With
		End Using
		Try
			Dim objInventoryAdjustment As Object
			objInventoryAdjustment = PeachtreeInstance.CreateImporter(19)
			objInventoryAdjustment.ClearImportFieldList()
			With objInventoryAdjustment
				.AddToImportFieldList(6)
				.AddToImportFieldList(2)
				.AddToImportFieldList(5)
				.AddToImportFieldList(0)
				.AddToImportFieldList(3)
				.AddToImportFieldList(8)
				.AddToImportFieldList(4)
				.AddToImportFieldList(1)
				' The serial-number field is added only under the same condition that wrote
				' the Serial_Number element.
				If Not serialnumber Is Nothing AndAlso serialnumber <> "" Then
					.AddToImportFieldList(16)
				End If
				.AddToImportFieldList(9)
				.AddToImportFieldList(12)
				.AddToImportFieldList(11)
				.AddToImportFieldList(10)
				.SetFileType(1)
				.SetFilename(filename)
			End With
			objInventoryAdjustment.Import()
		Catch ex As Exception
			Dim parms(0) As String
			parms(0) = ex.Message
			Dim msg As String = MessageReplace(rmLocal, "thisErrorOccurredTransferringToSales", parms)
			InsertErrRow(errTable, 2, "", msg, 5000, "", "", True)
		End Try
	End Sub
	''' <summary>
	''' Makes sure an accounting class exists for every distinct job in procTbl0, reporting
	''' progress on a status form as it goes.
	''' </summary>
	Protected Overrides Sub CreateNeededClasses(ByRef procTbl0 As DataTable, Optional ByRef frm As MIConnectStatus = Nothing)
		Dim frmCreated As Boolean = False
		Dim fieldValue As Integer = 0
		Dim progressValue As Double
		' Distinct jobId/jobName pairs mean each class is checked only once, even when many
		' rows share a job.
		Dim uniqTbl As DataTable = procTbl0.DefaultView.ToTable(True, "jobId", "jobName")
		Dim PROGRESSMESSAGE As String = rmLocal.GetString("creatingJobClasses")
		' A status form is created only when the caller supplied none, and only that form is
		' closed at the end. Because frm is ByRef, the caller's variable ends up holding the
		' closed form.
		If frm Is Nothing Then
			frmCreated = True
			frm = New MIConnectStatus
			frm.Show()
		End If
		For Each row As DataRow In uniqTbl.Rows
			' Progress is computed before the counter is incremented. With four jobs the form
			' shows 0, 25, 50 and 75 percent.
			progressValue = fieldValue / uniqTbl.Rows.Count * 100
			fieldValue = fieldValue + 1
			frm.UpdateStatus(PROGRESSMESSAGE, CType(progressValue, Integer))
			' Rows with a null or empty jobId need no class and are skipped.
			If Not IsDBNull(row("jobId")) AndAlso row("jobId").Length > 0 Then
				Dim qbClassName As String = ClassNameFromJob(row("jobId"), row("jobName"))
				' A class is created only when it is missing, so running this again does not
				' create duplicates.
				If Not CheckJobExists(qbClassName) Then
					CreateClass(qbClassName)
				End If
			End If
		Next
		If frmCreated Then frm.Close()
	End Sub
End Class
