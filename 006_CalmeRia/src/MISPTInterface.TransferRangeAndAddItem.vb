Imports System.Text
Imports System.Xml
Imports IxviLor.ClientGlobals


Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Writes one inventory adjustment per row with a nonzero rounded qty into a temporary XML
    ''' file, then imports that file into Peachtree. Problems become rows in errTable, which is
    ''' always the return value; the import is only reached when errTable has no rows after the
    ''' writing loop.
    ''' </summary>
    Public Overrides Function TransferRangeToSales(ByRef procTable As DataTable, ByVal transDate As Date, ByVal refId As String, ByVal reverse As Boolean, ByRef accountingTxnIds As Collections.Hashtable) As DataTable
        'once we know that some records have qtys, proceed

        Dim qtyFound As Boolean
        Dim nextRecord As DataRow

        qtyFound = False
        ' Pre-scan so that when every row rounds to zero, the method returns before logging on,
        ' creating files or showing any window.
        For Each nextRecord In procTable.Rows
            If Math.Round(nextRecord.Item("qty"), glQtyDec) <> 0.0 Then
                qtyFound = True
                Exit For
            End If
        Next

        If Not qtyFound Then 'if no qtys found, no problem; procTable should be empty in all cases when qty = 0 for every record 
            Return errTable
        End If

        Dim weLoggedOn As Boolean
        ' weLoggedOn is set by this check and decides whether this method logs off on each exit,
        ' so a session opened elsewhere is left open.
        If Not VerifyLogonCompany(weLoggedOn) Then
            Return errTable
        End If

        If Not CheckValidSessionDate(transDate) Then
            'userAbort has been called
            If weLoggedOn Then LogOff(False)
            Return errTable
        End If

        Dim tfName As String

        ' The file name is fixed once here and used both by the writer below and by the importer.
        tfName = getTempFileName()

        'make sure both inventory and sales accts are in the reclassAccts table

        MIAccountingInterface.CheckMatchingGLAccounts(procTable, Me)

        Dim statusDisplay As MIConnectStatus
        statusDisplay = New MIConnectStatus(Me.InterfaceDisplayName)

        ' Any unexpected exception in this block becomes a single error row built from
        ' sptErrPrefix and the exception message. The Finally block still runs.
        Try
            'check if everything is setup to call the dll -- pricesource, costsource, validdates

            Me.CheckTransAccounts(procTable)
            ' These checks test the total row count of errTable, so rows already present before
            ' this call also stop the transfer here.
            If errTable.Rows.Count > 0 Then
                If weLoggedOn Then LogOff(False)
                Return errTable
            End If

            'verify the sbm vendor exists in Peachtree
            Me.CreateSBMVendor()
            If errTable.Rows.Count > 0 Then
                If weLoggedOn Then LogOff(False)
                Return errTable
            End If

            Me.CreateNeededClasses(procTable, Nothing)
            If errTable.Rows.Count > 0 Then
                If weLoggedOn Then LogOff(False)
                Return errTable
            End If

            ' From here on the status window doubles as a cancel signal (see the Visible test
            ' after the file is written).
            statusDisplay.Show()

            'creat the xml file
            Dim txnCount As Integer
            txnCount = 0
            ' The Using block disposes the writer, which closes the file before the importer below
            ' reads it.
            Using tWriter As XmlTextWriter = New XmlTextWriter(tfName, System.Text.Encoding.UTF8)
                'position to start of xml file
                With tWriter
                    .WriteStartElement("PAW_Items")
                    .WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
                    .WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/XMLSchema-instance")
                    .WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/XMLSchema-datatypes")

                    'iterate through the rows of the proc table, create a Assembly adjustment record for each row
                    For Each nextRecord In procTable.Rows

                        ' Same rounding as the pre-scan. Rows that round to zero write nothing,
                        ' but they still advance txnCount.
                        If Math.Round(nextRecord.Item("qty"), glQtyDec) <> 0.0 Then


                            ' Progress counts every row, including skipped ones. The / operator is
                            ' floating division. With 4 rows, the third row shows 2 / 4 * 100 =
                            ' 50.
                            statusDisplay.UpdateStatus(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "creatingBillForTransfer", New String() {nextRecord.Item("sales")}), txnCount / procTable.Rows.Count * 100)

                            'get the peachtree sales item, make sure it exists
                            Dim pi As Object
                            ' A Nothing result means the sales item is missing and sends the row
                            ' to the error branch below.
                            pi = Me.GetSalesItem(nextRecord.Item("sales"))

                            Dim PawItem As PeachtreeItem

                            If Not pi Is Nothing Then
                                PawItem = CType(pi, PeachtreeItem)

                                Dim qty, cost As Double
                                Dim curDisc As Double

                                qty = nextRecord.Item("qty")
                                cost = nextRecord.Item("cost")

                                ' The negative-cost check is skipped for reversals. The error row
                                ' it adds only takes effect after the loop, where any error row
                                ' stops the method before import.
                                If Not reverse And cost < 0 Then
                                    Dim errParams(0) As String
                                    errParams(0) = PawItem.PTID
                                    Dim mstr As String
                                    mstr = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "sptNegativeItemCost", errParams)
                                    Me.InsertErrRow(Me.errTable, 0, "", mstr, 0, "", "", False)
                                End If

                                Dim sCost As Decimal, sQty As Decimal
                                sCost = CType(cost, Decimal)
                                sQty = CType(qty, Decimal)
                                ' qty and cost are reassigned from the Decimal copies, so the file
                                ' carries the same values used to work out the rounded unit cost
                                ' in curDisc.
                                Dim priceSt As Decimal = PeachtreeUnitCostRound(sCost, sQty, True) ' round all special calcs for unit cost
                                qty = CType(sQty, Double)
                                cost = CType(sCost, Double)
                                curDisc = CType(priceSt, Double)

                                Dim invAcctId As String
                                invAcctId = PawItem.InventoryAccountID

                                '-----------------------------------------------------------------------------------
                                'BEGIN Transfer Code
                                If PawItem.PTType = "Serialized Stock item" Or PawItem.PTType = "Serialized Assembly" Then
                                    'serial items transfer in the Item Receipts source module where the serials are selected
                                    Me.InsertErrRow(Me.errTable, 0, "", rmLocal.GetString("sltNeedSerialNumbersForTransfer"), 0, "", "", False)
                                End If

                                tWriter.WriteStartElement("PAW_Item")
                                tWriter.WriteAttributeString("xsi:type", "paw:item")

                                tWriter.WriteStartElement("ID")
                                tWriter.WriteAttributeString("xsi:type", "paw:ID")
                                tWriter.WriteString(CStr(nextRecord.Item("sales")))
                                tWriter.WriteEndElement()

                                tWriter.WriteStartElement("Reference")
                                tWriter.WriteAttributeString("xsi:type", "paw:ID")
                                ' The reference is cut to at most 20 characters.
                                tWriter.WriteString(MIAccountingInterface.Truncate(refId, 20))
                                tWriter.WriteEndElement()

                                tWriter.WriteStartElement("Date")
                                tWriter.WriteAttributeString("xsi:type", "paw:date")
                                tWriter.WriteString(PeachtreeExportDate(transDate))
                                tWriter.WriteEndElement()

                                ' JobID is written only when jobId is present, not DBNull and not
                                ' blank after Trim. Otherwise the element is omitted.
                                If nextRecord.Item("jobId") IsNot Nothing AndAlso Not IsDBNull(nextRecord.Item("jobId")) AndAlso Trim(nextRecord.Item("jobId")).Length <> 0 Then
                                    tWriter.WriteStartElement("JobID")
                                    tWriter.WriteAttributeString("xsi:type", "paw:ID")
                                    tWriter.WriteString(Me.ClassNameFromJob(nextRecord.Item("jobId"), nextRecord.Item("jobName")))
                                    tWriter.WriteEndElement()
                                End If

                                ' Every adjustment carries the same fixed reason text.
                                tWriter.WriteElementString("ReasonToAdjust", "IxviLorTRANSFER")
                                tWriter.WriteStartElement("InventoryAccount")
                                tWriter.WriteAttributeString("xsi:type", "paw:ID")
                                tWriter.WriteString(invAcctId)
                                tWriter.WriteEndElement()
                                ' AmountAdjusted holds the positive cost, while Amount below holds
                                ' its negation. For example, a cost of 125.5 writes AmountAdjusted
                                ' 125.5 and Amount -125.5.
                                tWriter.WriteElementString("AmountAdjusted", CStr(cost))     'optional
                                ' Exactly one AdjustmentItem is written below, matching this
                                ' count.
                                tWriter.WriteElementString("Number_of_Distributions", "1")

                                tWriter.WriteStartElement("AdjustmentItems")

                                tWriter.WriteStartElement("AdjustmentItem")   'normally don't need this
                                tWriter.WriteStartElement("GLSourceAccount")
                                tWriter.WriteAttributeString("xsi:type", "paw:ID")
                                ' The GL source account comes from the row's AcctID column, not
                                ' from the item.
                                tWriter.WriteString(CStr(nextRecord.Item("AcctID")))
                                tWriter.WriteEndElement()

                                tWriter.WriteElementString("UnitCost", CStr(curDisc)) 'optional
                                tWriter.WriteElementString("Quantity", CStr(qty)) 'optional
                                tWriter.WriteElementString("Amount", (-cost).ToString()) 'optional creates an adjustment debit to the InventoryAsset account

                                tWriter.WriteEndElement() 'AdjustmentItem

                                tWriter.WriteEndElement()  'Adjustment Items
                                tWriter.WriteEndElement() 'PAW_Item
                                'END Transfer code
                                '-------------------------------------------------------------------
                            Else
                                Dim errStr As String
                                errStr = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "sptItemNotFound2", New String() {nextRecord.Item("sales")})
                                ' A missing item writes nothing for this row, but it still counts
                                ' toward txnCount.
                                Me.InsertErrRow(Me.errTable, 2, "", errStr, 5000, "", "", True)
                            End If


                        End If
                        ' Counted for every row so the progress fraction reaches the full row
                        ' count.
                        txnCount += 1
                    Next

                    ' Leaving here skips the closing WriteEndElement. The file is left behind
                    ' unimported, and the Finally block still logs off and closes the window.
                    If errTable.Rows.Count > 0 Then
                        Return errTable
                    End If

                    'end XML file
                    '-------------------------------------------------------------------------------------------------
                    .WriteEndElement()
                End With
            End Using
            ' A hidden status window is treated as the user stopping the transfer. UserAbort is
            ' called and nothing is imported.
            If statusDisplay.Visible Then
                statusDisplay.UpdateStatus(rmLocal.GetString("WaitingonPeachtreeImportStatus"), 0)
                'Import the XML file into Peachtree
                Try
                    ' The field list is cleared first so that only the fields added below apply to
                    ' this import. The file name is set last, just before Import.
                    With PeachtreeInstance.CreateImporter(19)
                        .ClearImportFieldList()
                        .AddToImportFieldList(6)
                        .AddToImportFieldList(2)
                        .AddToImportFieldList(5)
                        .AddToImportFieldList(0)
                        .AddToImportFieldList(3)
                        .AddToImportFieldList(8)
                        .AddToImportFieldList(4)
                        .AddToImportFieldList(1)
                        .AddToImportFieldList(9)
                        .AddToImportFieldList(12)
                        .AddToImportFieldList(11)
                        .AddToImportFieldList(10)
                        .SetFileType(1)
                        .SetFilename(tfName)
                        .Import()
                    End With
                Catch pe As Exception
                    Dim errParams(0) As String
                    errParams(0) = pe.Message
                    Dim mstr As String
                    mstr = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "thisErrorOccurredTransferringToSales", errParams)
                    Me.InsertErrRow(Me.errTable, 2, "", mstr, 5000, "", "", True)
                    Return errTable
                End Try
            Else
                UserAbort()
                Return errTable 'user stopped the transfer
            End If

        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            ' Runs for every exit from the Try block, including the early returns, so the status
            ' window is always closed.
            If weLoggedOn Then LogOff(False)
            statusDisplay.Close()
            System.IO.File.Delete(tfName)
        End Try

        Return errTable

    End Function

    ''' <summary>
    ''' Creates or rewrites one item by copying costing, GL accounts, stock levels and class from a
    ''' template item, then importing a one-item XML file. Returns itemName when a new item is
    ''' confirmed after import, or when the item already exists and modifyExisting is False. Returns
    ''' "" for rejected input or a failed import, and Nothing when the template lookup throws.
    ''' </summary>
    Public Overrides Function AddInventoryItem(ByVal itemName As String, ByVal descr As String, ByVal cost As Decimal, ByVal unitOfMeasure As String, ByVal templateItem As String, ByVal modifyExisting As Boolean, Optional ByVal extendedDescription As String = "") As String
        ' gets the accounts from the item template
        ' verifies that the item template is a non-serialized, not assembly item
        ' verifies that the item either doesn't exist if we're NOT modifying,
        Dim xfilename As String
        Dim PTItem As PeachtreeItem
        Dim serialization As Boolean

        ' Each call writes its own temporary file.
        xfilename = getTempFileName()
        Dim successItems As String

        Dim weLoggedOn As Boolean
        If Not VerifyLogonCompany(weLoggedOn) Then
            Return "" 'no items added or modified
        End If

        ' A blank or whitespace-only template name is rejected before any lookup.
        If Trim(templateItem) <> "" Then
            Try
                PTItem = CType(GetSalesItem(templateItem), PeachtreeItem)
            Catch pe As Exception
                ' A lookup exception adds an error row and returns Nothing, unlike the
                ' empty-string returns below.
                Me.InsertErrRow(Me.errTable, 3, "", rmLocal.GetString("sptErrPrefix") & pe.Message, 0, "", "", False)
                If weLoggedOn Then LogOff(False)
                Return Nothing
            End Try
        Else
            Me.InsertErrRow(Me.errTable, 3, "", rmLocal.GetString("sptTemplateBlank"), 0, "", "", False)
            If weLoggedOn Then LogOff(False)
            Return ""
        End If

        If PTItem Is Nothing Then
            Me.InsertErrRow(Me.errTable, 3, "", IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "sptItemNotFound2", New String() {templateItem}), 0, "", "", False)
            If weLoggedOn Then LogOff(False)
            Return ""
        End If

        ' AndAlso means the license is only checked when the lotTrackSw option is on.
        serialization = CBool(IxviLor.ClientGlobals.MIConfigManager.Options("lotTrackSw")) AndAlso IxviLor.ClientGlobals.MIPermissions.CheckLicense(21, False, Nothing)
        ' Stock, substock and assembly templates are always accepted. Serialized templates are
        ' accepted only when serialization is allowed. Any other type is rejected.
        Select Case PTItem.PTType
            Case "Stock item", "Substock item", "Assembly"

            Case "Serialized Assembly", "Serialized Stock item"
                If Not serialization Then
                    Me.InsertErrRow(Me.errTable, 3, "", rmLocal.GetString("sptTemplateSerialnoSLT"), 0, "", "", False)
                    If weLoggedOn Then LogOff(False)
                    Return ""
                End If
            Case Else
                Me.InsertErrRow(Me.errTable, 3, "", rmLocal.GetString("sptTemplateNonStock"), 0, "", "", False)
                If weLoggedOn Then LogOff(False)
                Return ""
        End Select

        successItems = ""

        ' An existing item blocks creation only when modifyExisting is False. With it True, the
        ' import below overwrites the existing item's fields.
        If Me.GetSalesItem(itemName) IsNot Nothing AndAlso Not modifyExisting Then
            'item exists
            Dim sErr As String
            sErr = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "sptItemAlreadyExists", New String() {itemName})
            Me.InsertErrRow(Me.errTable, 3, "", sErr, 0, "", "", False)
            ' Returns itemName, not "", even though an error row was added.
            If weLoggedOn Then LogOff(False)
            Return itemName
        Else
            'valid template, continue

        End If

        'write the file
        Using xWriter As XmlTextWriter = New XmlTextWriter(xfilename, System.Text.Encoding.UTF8)
            'position to start of xml file
            With xWriter
                ' Same root element and namespace declarations as the transfer file.
                .WriteStartElement("PAW_Items")
                .WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
                .WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/XMLSchema-instance")
                .WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/XMLSchema-datatypes")

                .WriteStartElement("PAW_Item")
                .WriteAttributeString("xsi:type", "paw:Item")

                .WriteStartElement("ID")
                .WriteAttributeString("xsi:type", "paw:ID")
                .WriteString(itemName)
                .WriteEndElement()

                .WriteElementString("Description", descr)
                ' New items are always written as active.
                .WriteElementString("isInactive", CStr(False))

                ' All accounting settings are inherited from the template, while ID and
                ' Description come from the arguments.
                .WriteElementString("Costing_Method", PTItem.PTCostingType)
                .WriteElementString("GL_Inventory_Account", PTItem.InventoryAccountID)
                .WriteElementString("GL_Sales_Account", PTItem.SalesAccountID)
                .WriteElementString("GL_COGSSalary_Acct", PTItem.COGSAccountID)
                .WriteElementString("Minimum_Stock", CStr(PTItem.MinimumStock))
                .WriteElementString("Reorder_Quantity", CStr(PTItem.ReorderQuantity))

                ' Assembly and Serialized Assembly templates get fixed class values. Every other
                ' accepted type passes through the template's own PTTypeCode.
                If PTItem.PTType = "Assembly" Then
                    .WriteElementString("Class", "1")
                ElseIf PTItem.PTType = "Serialized Assembly" Then
                    .WriteElementString("Class", "10")
                Else
                    .WriteElementString("Class", PTItem.PTTypeCode)
                End If

                .WriteEndElement()  'item

                .WriteEndElement()  'body

            End With
        End Using

        '-------------------------------------------------------------------------------------------------
        'Import the XML file into Peachtree
        Try
            ' Field list cleared and rebuilt for this import only, then file type and file name
            ' are set before Import.
            With PeachtreeInstance.CreateImporter(17)
                .ClearImportFieldList()

                .AddToImportFieldList(0)
                .AddToImportFieldList(1)
                .AddToImportFieldList(3)
                .AddToImportFieldList(22)
                .AddToImportFieldList(20)
                .AddToImportFieldList(19)
                .AddToImportFieldList(21)
                .AddToImportFieldList(27)
                .AddToImportFieldList(28)
                .AddToImportFieldList(2)

                .SetFileType(1)
                .SetFilename(xfilename)
                .Import()
            End With

            ' When creating, success is confirmed by looking the item up again after import. When
            ' modifying, successItems stays "" even if the import succeeds.
            If Not modifyExisting Then
                If GetSalesItem(itemName) IsNot Nothing Then
                    successItems &= itemName
                Else
                    Me.InsertErrRow(Me.errTable, 2, "", rmLocal.GetString("sptAnErrorOccurredCreatingItem"), 5000, "", "", True)
                    successItems = ""
                End If

            End If
        Catch ex As Exception
            ' Any exception from the import or the follow-up lookup yields the same error row and
            ' an empty result.
            Me.InsertErrRow(Me.errTable, 2, "", rmLocal.GetString("sptAnErrorOccurredCreatingItem"), 5000, "", "", True)
            successItems = ""
        End Try

        ' Holds itemName only when the post-import lookup found the new item.
        AddInventoryItem = successItems
        System.IO.File.Delete(xfilename)
        If weLoggedOn Then LogOff(False)

    End Function

End Class
