Imports System.Collections.Generic
Imports System.Xml
Imports System.Xml.XPath
Imports IxviLor.ClientGlobals

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

#Region "Member Variables"
#End Region


#Region "Imports"

#Region "Vendor Defaults"
    ''' <summary>
    ''' Reads vendor default payment terms from an exported XML file and works out the due date
    ''' for txnDate. The return value is True only when at least one of the five term flags
    ''' (COD, Prepaid, month end, number of days, day of next month) is "TRUE". termsDesc,
    ''' DiscountDays and DiscountPercent are filled from the file whatever the result. The
    ''' Due_Days, Discount_Days and Discount_Percent texts are converted implicitly outside the
    ''' Try, so non-numeric text raises to the caller.
    ''' </summary>
    Private Function processVendorDefaultsXML(ByVal filename As String, ByVal txnDate As Date, ByRef dueDate As Date, ByRef termsDesc As String, ByRef DiscountDays As Integer, _
            ByRef DiscountPercent As Decimal) As Boolean
        Dim success As Boolean = False
        Dim numberDays As Integer
        ' -1 means no term flag has been seen yet; it leaves dueDate as the caller passed it.
        Dim defaultDueDateType As Integer = -1
        Dim xmlDoc As New System.Xml.XmlDocument
        Dim xmlNodes As Xml.XmlNodeList

        Try
            'Load the XML
            xmlDoc.Load(filename)
            'Get the default nodes
            xmlNodes = xmlDoc.GetElementsByTagName("PAW_Vendor_Default")
        Catch ex As Exception
            ' A load failure records an error row that includes the filename and returns False
            ' before any ByRef output is touched.
            Dim errString As String = rmLocal.GetString("sptErrPrefix") & _
                            ex.Message & vbNewLine & vbNewLine & _
                            "Filename: " & filename
            InsertErrRow(errTable, 0, "", errString, 0, "", "", False)
            Return success
        End Try
        ' Every PAW_Vendor_Default node is read in document order, so a later node's values
        ' overwrite an earlier one's. Within a node, a later TRUE flag also overwrites the
        ' due-date type set by an earlier one.
        For Each singleNode As XmlNode In xmlNodes
            Dim multiUserNonAdmin As Boolean = False
            For i As Integer = 0 To singleNode.ChildNodes.Count - 1
                Select Case singleNode.ChildNodes(i).Name
                    Case "COD"
                        If singleNode.ChildNodes(i).InnerText = "TRUE" Then
                            defaultDueDateType = 0
                            success = True
                        End If
                    Case "Prepaid"
                        If singleNode.ChildNodes(i).InnerText = "TRUE" Then
                            defaultDueDateType = 1
                            success = True
                        End If
                    Case "Due_Month_End_Terms"
                        If singleNode.ChildNodes(i).InnerText = "TRUE" Then
                            defaultDueDateType = 2
                            success = True
                        End If
                    Case "Due_In_Number_Of_Days"
                        If singleNode.ChildNodes(i).InnerText = "TRUE" Then
                            defaultDueDateType = 3
                            success = True
                        End If
                    Case "Due_On_Day_Of_Next_Month"
                        If singleNode.ChildNodes(i).InnerText = "TRUE" Then
                            defaultDueDateType = 4
                            success = True
                        End If
                    Case "Due_Days"
                        ' numberDays stays 0 when there is no Due_Days element, so types 3 and
                        ' 4 then fall back to txnDate and month end.
                        numberDays = singleNode.ChildNodes(i).InnerText
                    Case "Terms_String"
                        termsDesc = singleNode.ChildNodes(i).InnerText
                    Case "Discount_Days"
                        DiscountDays = singleNode.ChildNodes(i).InnerText
                    Case "Discount_Percent"
                        DiscountPercent = singleNode.ChildNodes(i).InnerText
                    Case Else
                        MsgBox(singleNode.ChildNodes(i).Name & " = " & singleNode.ChildNodes(i).InnerText)
                End Select
            Next
            If multiUserNonAdmin Then Exit For
        Next
        ' Type 2 example: txnDate 10 March gives 31 - 10 = 21 days, so the due date is 31
        ' March. Type 3 with Due_Days 30 gives 9 April. Type 4 with Due_Days 15 gives 21 + 15
        ' = 36 days, so 15 April. COD (0) and Prepaid (1) fall to Case Else and are due on
        ' txnDate.
        Select Case defaultDueDateType
            Case 2
                dueDate = txnDate.AddDays(DateTime.DaysInMonth(txnDate.Year, txnDate.Month) - txnDate.Day)
            Case 3
                dueDate = txnDate.AddDays(numberDays)
            Case 4
                dueDate = txnDate.AddDays(DateTime.DaysInMonth(txnDate.Year, txnDate.Month) - txnDate.Day + numberDays)
            Case -1
            Case Else
                dueDate = txnDate
        End Select
        Return success

    End Function


#End Region

#Region "Settings"

#End Region

#End Region


#Region "Get Sales Item"

    ''' <returns>An item class</returns>
    Friend Overrides Function GetSalesItem(ByVal itemName As String) As Object
        ' The exporter writes the item's data to this temporary file, which is then read back
        ' as XML.
        Dim filename As String = getTempFileName()
        Dim tempItem As New PeachtreeItem
        Try
            ' parse the xml into our object
            Dim xmlItemInfo As XPath.XPathNavigator
            Dim multiUserNonAdmin As Boolean
            Dim itemInfo As Xml.XPath.XPathNodeIterator
            ' The field list is cleared first, so only the fields added below appear in the
            ' export. The ID filter uses itemName as both bounds, so only the item with
            ' exactly that ID is exported.
            Dim exporter As Object = PeachtreeInstance.CreateExporter(PeachtreeXMLExportType.Items)
            'set the export fields and the filter for the item name/id
            exporter.ClearExportFieldList()
            exporter.AddToExportFieldList(PeachtreeItemFields.ID)
            exporter.AddToExportFieldList(PeachtreeItemFields.Description)
            exporter.AddToExportFieldList(PeachtreeItemFields.Class_Description)
            exporter.AddToExportFieldList(PeachtreeItemFields.Class)
            exporter.AddToExportFieldList(PeachtreeItemFields.Income_Account)
            exporter.AddToExportFieldList(PeachtreeItemFields.Tax_Type)
            exporter.AddToExportFieldList(PeachtreeItemFields.GL_Inventory_Account)
            exporter.AddToExportFieldList(PeachtreeItemFields.GL_Sales_Account)
            exporter.AddToExportFieldList(PeachtreeItemFields.GL_COGSSalary_Acct)
            exporter.AddToExportFieldList(PeachtreeItemFields.QuantityOnSO)
            exporter.AddToExportFieldList(PeachtreeItemFields.QuantityOnHand)
            exporter.AddToExportFieldList(PeachtreeItemFields.Minimum_Stock)
            exporter.AddToExportFieldList(PeachtreeItemFields.Reorder_Quantity)
            exporter.AddToExportFieldList(PeachtreeItemFields.Costing_Method)
            exporter.AddToExportFieldList(PeachtreeItemFields.Location)
            exporter.AddToExportFieldList(PeachtreeItemFields.Stocking_UM)
            exporter.SetFileType(PeachtreeFileType.PAW)
            exporter.SetFilename(filename)
            exporter.SetFilterValue(PeachtreeItemFields.ID, 0, itemName, itemName)
            ' Export must finish before the file is opened below; the exporter reference is
            ' released straight afterwards.
            exporter.Export()
            exporter = Nothing

            'read the xml file
            Dim xDoc As New XPathDocument(filename)
            xmlItemInfo = xDoc.CreateNavigator()
            ' No PAW_Item element means the ID does not exist, so Nothing is returned and
            ' callers report the item as not found.
            If xmlItemInfo.Select("//PAW_Item").Count = 0 Then Return Nothing

            ' When the lotTrackSw option is off this is False without a licence check. When it
            ' is False, serialized item classes are rejected below.
            multiUserNonAdmin = If(MIConfigManager.Options("lotTrackSw"), MIPermissions.CheckLicense(21, False, Nothing), False)
            itemInfo = xmlItemInfo.Select("//PAW_Item")
            ' Only the first PAW_Item is read. Each child element is matched by name, and
            ' elements not listed are skipped.
            If itemInfo.MoveNext Then
                tempItem = New PeachtreeItem
                Dim hasNode As Boolean = itemInfo.Current.MoveToFirstChild()
                While hasNode
                    Select Case itemInfo.Current.Name
                        Case "ID"
                            tempItem.PTID = itemInfo.Current.Value
                        Case "Description"
                            tempItem.Description = itemInfo.Current.Value
                        Case "Class_Description"
                            tempItem.PTType = itemInfo.Current.Value
                            If multiUserNonAdmin = False Then
                                ' Returning from inside the loop discards the partly filled
                                ' item, so a rejected class always yields Nothing, wherever
                                ' Class_Description falls in the element order.
                                If tempItem.PTType = "Serialized Stock item" OrElse tempItem.PTType = "Serialized Assembly" Then
                                    Return Nothing
                                End If
                            End If
                            ' Only stock-like classes, whose quantities are tracked, are
                            ' accepted; any other class returns Nothing as if the item were
                            ' missing.
                            Select Case tempItem.PTType
                                Case "Assembly", "Stock item", "Serialized Stock item", "Substock item", "Serialized Assembly"
                                    'ok
                                Case Else
                                    Return Nothing
                            End Select
                        Case "Class"
                            tempItem.PTTypeCode = itemInfo.Current.Value
                        Case "GL_Inventory_Account"
                            tempItem.InventoryAccountID = itemInfo.Current.Value
                        Case "GL_Sales_Account"
                            tempItem.SalesAccountID = itemInfo.Current.Value
                        Case "GL_COGSSalary_Acct"
                            tempItem.COGSAccountID = itemInfo.Current.Value
                        Case "QuantityOnSO"
                            ' A blank or non-numeric quantity converts to 0 instead of failing
                            ' the whole lookup; the three quantity fields below follow the
                            ' same rule.
                            Try
                                tempItem.QuantityOnSalesOrder = itemInfo.Current.Value
                            Catch Ex As Exception
                                tempItem.QuantityOnSalesOrder = 0
                            End Try
                        Case "QuantityOnHand"
                            Try
                                tempItem.QuantityOnHand = itemInfo.Current.Value
                            Catch Ex As Exception
                                tempItem.QuantityOnHand = 0
                            End Try
                        Case "Minimum_Stock"
                            Try
                                tempItem.MinimumStock = itemInfo.Current.Value
                            Catch Ex As Exception
                                tempItem.MinimumStock = 0
                            End Try
                        Case "Reorder_Quantity"
                            Try
                                tempItem.ReorderQuantity = itemInfo.Current.Value
                            Catch Ex As Exception
                                tempItem.ReorderQuantity = 0
                            End Try
                        Case "Costing_Method"
                            tempItem.PTCostingType = (itemInfo.Current.Value)
                        Case "Tax_Type"
                            Try
                                ' The exported tax type is shifted up by one before it is
                                ' stored as text, so "2" becomes "3". Text that cannot be
                                ' converted becomes "1".
                                tempItem.TaxType = (itemInfo.Current.Value + 1).ToString
                            Catch ex As Exception
                                tempItem.TaxType = "1"
                            End Try
                    End Select
                    hasNode = itemInfo.Current.MoveToNext()
                End While
            End If

        Catch ex As Exception
            ' Any exception from the exporter or from reading the file is logged with the
            ' error prefix, and the caller gets Nothing.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
            Return Nothing
        Finally
            System.IO.File.Delete(filename)
        End Try

        ' Reached only when a PAW_Item was found and its class was accepted.
        Return tempItem
    End Function


#End Region

#Region "Sales Items"

#Region "Read Sales Inventory"
    ''' <summary>
    ''' Refreshes qStk for every row of siTable in place, looking up each row's salesId while a
    ''' status window shows progress. Items that are not found get a warning row, and all
    ''' collected errors are shown once at the end.
    ''' </summary>
    Public Overrides Sub ReadSalesInv(ByRef siTable As DataTable)
        Dim needsLogoff As Boolean = False
        If VerifyLogonCompany(needsLogoff) Then
            Using connectStatus As New MIConnectStatus(InterfaceDisplayName)
                Dim tempItem As PeachtreeItem
                connectStatus.Show()
                For Each dr As DataRow In siTable.Rows
                    'run through the list of sales items to read the qoh 
                    Dim optionString(0) As String
                    ' The status message shows itemId, while the lookup below uses salesId.
                    optionString(0) = dr.Item("itemId")
                    connectStatus.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSIstatus", optionString), 0)
                    tempItem = GetSalesItem(dr("salesId"))
                    ' qStk is zeroed before the lookup so that a missing item leaves 0 instead
                    ' of an earlier value.
                    dr("qStk") = 0
                    If tempItem Is Nothing Then
                        Dim errString As String
                        Dim errMsg(1) As String
                        'item not found
                        'output error to errTable
                        errMsg(0) = dr("salesId")
                        errMsg(1) = dr("itemId")
                        errString = MIUtils.MessageReplace(rmLocal, "sptItemNotFound", errMsg)
                        InsertErrRow(errTable, 3, "", errString, 0, "", "", False)
                    Else
                        dr("qStk") = tempItem.QuantityOnHand
                    End If
                    ' Closing the status window is treated as a user abort: UserAbort is
                    ' called and the remaining rows keep their old qStk.
                    If connectStatus.Visible = False Then
                        Call UserAbort()
                        Exit For
                    End If
                Next

                ' Logging off inside the Using block happens before the status window is
                ' disposed; the error display follows after it.
                If needsLogoff Then
                    LogOff(False)
                End If
            End Using
            MIShowErrors.CheckForErrors(errTable, "", True, False, "")
        ElseIf needsLogoff Then
            LogOff(False)
        End If
    End Sub
#End Region

#Region "Get Item Sales"

    ''' <summary>
    ''' Starts from the base class table for this item and adds at most one row holding the
    ''' accounting package's stock and sales-order quantities. If logon or the company check
    ''' fails, the base table is returned without showing the errors.
    ''' </summary>
    Public Overloads Overrides Function ReadSalesInv(ByVal itemId As String, ByVal salesItem As String) As DataTable
        Dim siTable As DataTable = MyBase.ReadSalesInv(itemId, salesItem)

        Dim needsLogOff As Boolean = False
        If VerifyLogonCompany(needsLogOff) = False Then
            If needsLogOff Then LogOff(False)
            Return siTable
        End If

        Dim tempItem As PeachtreeItem
        tempItem = GetSalesItem(salesItem)
        If Not (tempItem Is Nothing) Then
            Dim sirow As DataRow
            sirow = siTable.NewRow
            sirow.Item("salesItem") = salesItem
            sirow.Item("salesLocId") = ""
            sirow.Item("salesLocName") = rmLocal.GetString("interfaceDisplayName")
            ' Description is set only when non-empty, so an item without one leaves the column
            ' at its default.
            If Not tempItem.Description Is Nothing AndAlso tempItem.Description <> "" Then
                sirow.Item("salesItemDesc") = tempItem.Description
            End If
            sirow.Item("qStk") = tempItem.QuantityOnHand
            sirow.Item("qOnSalesOrder") = tempItem.QuantityOnSalesOrder
            siTable.Rows.Add(sirow)
        Else
            'item not found
            'output error to errTable
            Dim errString As String
            Dim errMsg(1) As String
            Dim tempArr() As String
            ' salesItem may carry a "|" separator; the part after it names the item in the
            ' message. For example, "A|B" reports "B", and "A" reports "A".
            tempArr = salesItem.Split(CType("|", Char))
            If tempArr.Length > 1 Then
                errMsg(0) = tempArr(1)
            Else
                errMsg(0) = tempArr(0)
            End If
            errMsg(1) = itemId
            errString = MIUtils.MessageReplace(rmLocal, "sptItemNotFound", errMsg)
            InsertErrRow(errTable, 3, "", errString, 0, "", "", False)
        End If
        If needsLogOff Then
            LogOff(False)
        End If
        ' Errors are shown here whether or not the item was found, after any logoff.
        MIShowErrors.CheckForErrors(errTable, "", True, False, "")
        Return siTable
    End Function
#End Region

#Region "Display Sales Order"
    ''' <summary>
    ''' Only shows an information message; id and lineNum are ignored.
    ''' </summary>
    Public Overrides Sub DisplaySalesOrder(ByVal id As String, Optional ByVal lineNum As Integer = 0)
        MessageBox.Show(rmLocal.GetString("noSODisplay"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region

#End Region


#Region "GL Transfer"

#Region "Verify Logon Company"

    ''' <summary>
    ''' Logs on and then confirms the company. needslogoff becomes True as soon as logon
    ''' succeeds, even when the company check then fails, and each failure adds its own error
    ''' row and returns False.
    ''' </summary>
    Public Function VerifyLogonCompany(ByRef needslogoff As Boolean) As Boolean
        If LogOn(False, False) = False Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("SPTnoLogin"), 0, "", "", False)
            Return False
        Else
            needslogoff = True
            If VerifyCompany(False) = False Then
                InsertErrRow(errTable, 0, "", rmLocal.GetString("SPTcompanyChange"), 0, "", "", False)
                Return False
            Else
                Return True
            End If
        End If
    End Function


#End Region

#Region "Transfer Item To Sales"

    ''' <summary>
    ''' Runs the checks in order (quantity, cost, logon, account, session date, vendor, checking
    ''' account, job class) and then posts through SetupandTransferToSales. The result is
    ''' errTable, and callers judge success by its rows.
    ''' </summary>
    Public Overrides Function TransferItemToSales(ByVal salesItem As String, ByVal quantity As Decimal, ByVal cost As Decimal, _
                                                  ByVal transDate As Date, ByVal refId As String, ByVal reverse As Boolean, _
                                                ByVal transAcctId As String, ByVal transAcctName As String, ByRef qbTxnId As String, _
                                               ByVal jobId As Object, ByVal jobName As Object, ByVal salesLoc As Object, Optional ByRef dtslprc As DataTable = Nothing) As DataTable
        Dim needslogoff As Boolean = False
        ' check for negative cost when not reversing an inventory transfer
        If quantity = 0 Then
            ' A zero quantity posts nothing and returns errTable as it was.
            Return errTable
        ElseIf cost < 0 AndAlso Not reverse AndAlso quantity > 0 Then
            Dim msg(0) As String
            msg(0) = salesItem
            InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "sptNegativeItemCost", msg), 0, "", "", False)
            Return errTable
        End If
        If Not VerifyLogonCompany(needslogoff) Then
            If needslogoff Then
                LogOff(False)
            End If
            Return errTable
        End If
        ' The interactive account-matching step is skipped in silent mode.
        If Not silent Then
            CheckMatchingGLAccounts(transAcctId, transAcctName, Me)
        End If

        Try
            ' verify account
            If CheckAccountExists(transAcctId, transAcctName) = False Then
                InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "transAccountMissing", transAcctName), 0, "", "", False)
                If needslogoff Then
                    LogOff(False)
                End If
                Return errTable
            End If
            'check to see if date is within current dates for session date
            If CheckValidSessionDate(transDate) = False Then
                If needslogoff Then
                    LogOff(False)
                End If
                Return errTable
            End If

            'check SBM vendor
            CreateSBMVendor()
            ' Any row in errTable stops the transfer, including rows that were there before
            ' CreateSBMVendor ran.
            If errTable.Rows.Count > 0 Then
                If needslogoff Then
                    LogOff(False)
                End If
                Return errTable
            End If
            CreateAccount(Nothing, "Checking", CType(3, gGLAcctTypes))
            If errTable.Rows.Count > 0 Then
                If needslogoff Then
                    LogOff(False)
                End If
                Return errTable
            End If
            ' job check
            If Not jobId Is Nothing AndAlso Not IsDBNull(jobId) AndAlso jobId.Trim.Length > 0 Then
                Dim clsName As String = ClassNameFromJob(jobId, jobName)
                If Not CheckJobExists(clsName) Then
                    CreateClass(clsName)
                End If
            End If
            SetupandTransferToSales(salesItem, quantity, cost, transDate, refId, reverse, transAcctId, _
            jobId, jobName, dtslprc)

        Catch ex As Exception
            ' Exceptions from the checks or from posting are logged. The Finally block still
            ' logs off, and errTable is returned.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            If needslogoff Then
                LogOff(False)
            End If
        End Try
        Return errTable
    End Function
#End Region
#End Region

End Class
