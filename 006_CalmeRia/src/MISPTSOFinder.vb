Imports IxviLor.NetControlLibrary
Imports IxviLor.ClientGlobals
Imports InfragisticsWinGrid = Infragistics.Win.UltraWinGrid
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class MISPTSOFinder
    Inherits MIAccountingSOFinder
    ''' <summary>
    ''' Holds the exporter from the most recent CreateExporter call. It is declared without a type,
    ''' so it is Object and every member call on it is late-bound. GetSalesOrders and
    ''' GetSalesInvoices each replace it before they use it.
    ''' </summary>
    Private _exporter
    ''' <summary>
    ''' Gate for GetFirst. It stays False until the Load handler has hidden columns and added the
    ''' sptLineNumber column, so any earlier GetFirst call does nothing.
    ''' </summary>
    Private _readyForGetFirst As Boolean = False

    Public Sub New(ByRef cmHeader As CurrencyManager, ByRef cmDetails As CurrencyManager, _
                        Optional ByVal singleLine As Boolean = False, Optional ByVal findMode As soFindMode = soFindMode.linkWO, _
                        Optional salesRef As String = Nothing)

        ' The header and detail currency managers, the single-line flag, the find mode and the
        ' optional sales reference go straight to the base form, which decides how they are used.
        MyBase.New(cmHeader, cmDetails, singleLine, findMode, salesRef)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim a As Reflection.Assembly = Me.GetType.Assembly
        Dim lang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        ' The local resource name is the assembly name plus ".SPTRes" plus the upper-cased
        ' three-letter language code of the current culture, so assembly "X" under English gives
        ' "X.SPTResENG". rmLocal supplies every status and error text used below.
        rmLocal = New ResourceManager(a.GetName.Name + ".SPTRes" + lang, a)
    End Sub


    ''' <summary>
    ''' Loads every matching order in one pass. Without an interface object the form closes.
    ''' Otherwise it logs on if needed, and only when the company check passes does it run
    ''' GetResults under a wait cursor.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        If _readyForGetFirst Then
            If acctXfc Is Nothing Then
                Me.Close()
                Return
            End If

            If Not acctXfc.IsLoggedOn() Then
                ' The LogOn result is not checked here. GetResults checks the logon again and
                ' closes the form if it still fails.
                acctXfc.LogOn(False, False)
            End If
            If DirectCast(acctXfc, MISPTInterface).VerifyCompany(False) Then
                ' All orders for the date range are loaded at once, so the "get more" button has
                ' no use on this form.
                btnGetMore.Hide()

                Me.Cursor = Cursors.WaitCursor

                ' Any exception from GetResults becomes a row in the interface's error table,
                ' prefixed by the local "sptErrPrefix" text. It is then shown by the same
                ' CheckForErrors call as any errors the exporters recorded.
                Try
                    Me.GetResults()
                Catch exc As Exception
                    MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("sptErrPrefix") + exc.Message, 0, "", "", False)
                End Try

                ' Shows whatever errors built up during this run, whether they came from the catch
                ' above or from GetSalesOrders.
                MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "")

                Me.Cursor = Cursors.Default
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the SalesOrders and SODetails tables. It exports open sales orders for the date range
    ''' to a temp file and parses them, collecting the distinct customer IDs. Then, for each
    ''' customer, it exports that customer's invoices and subtracts the invoiced quantities. The
    ''' order matters, because ProcessSIXML can only reduce detail rows that ProcessSOXML has
    ''' already added.
    ''' </summary>
    Private Sub GetResults()
        Dim salesOrderFilename As String
        Dim salesInvoicesFilename As String
        Dim customerList As Hashtable
        Dim customerID As String
        Dim progress As Double
        Dim customerFilter As String()
        Dim index As Integer

        ' Errors from a previous run are cleared so that CheckForErrors in GetFirst reports only
        ' this run.
        acctXfc.ClearErrors()

        ' Details are cleared along with headers so that no line from an earlier search survives
        ' without its order.
        myDS.Tables("SODetails").Clear()
        myDS.Tables("SalesOrders").Clear()

        If Not acctXfc.IsLoggedOn() Then
            If Not acctXfc.LogOn(False, False) Then
                Me.Close()
                Return
            End If
        End If

        If DirectCast(acctXfc, MISPTInterface).VerifyCompany(False) Then
            ' The oldTransNum column holds the accounting transaction number next to the order
            ' reference, and ConstructOeOrdNo reads it from the grid row. The Contains check keeps
            ' a second search from adding the column again.
            If Not myDS.Tables("SalesOrders").Columns.Contains("oldTransNum") Then
                myDS.Tables("SalesOrders").Columns.Add("oldTransNum", GetType(String))
                ' The column only carries data for building the key, so it is hidden in the header
                ' band.
                SalesOrdersGrid.DisplayLayout.Bands(0).Columns("oldTransNum").Hidden = True
            End If
            ' A DataSet table lookup by name falls back to a case-insensitive match, so
            ' "soDetails" resolves to the SODetails table cleared above.
            If Not myDS.Tables("soDetails").Columns.Contains("oldTransNum") Then
                myDS.Tables("soDetails").Columns.Add("oldTransNum", GetType(String))
                SalesOrdersGrid.DisplayLayout.Bands(1).Columns("oldTransNum").Hidden = True
            End If

            Using connectionStatus As New MIConnectStatus
                ' One temp file is used for orders and one for invoices. The invoice file is
                ' overwritten for every customer in the loop below.
                salesOrderFilename = MIUtils.GetSafeTempFileName(0)
                salesInvoicesFilename = MIUtils.GetSafeTempFileName(0)

                connectionStatus.Show()

                customerList = New Hashtable

                ' The status window is hidden while ProcessSOXML runs, because that method shows
                ' its own progress window.
                Me.GetSalesOrders(salesOrderFilename, Me.fromDate.Text, Me.toDate.Text)
                connectionStatus.Hide()
                Me.ProcessSOXML(salesOrderFilename, customerList)
                ' progress is one percent of the customer count, so index / progress is the
                ' percent done. With 4 customers, progress is 0.04, and after the first customer
                ' index 1 gives 25. With no customers the loop body never runs, so no division by
                ' zero occurs.
                progress = customerList.Count / 100

                connectionStatus.Show()

                ' A one-element array is reused as the argument list for the status message
                ' template.
                customerFilter = New String(0) {}
                index = 0

                For Each customerID In customerList.Keys
                    customerFilter(0) = customerID
                    connectionStatus.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSIsstatus", customerFilter), index / progress)
                    ' Invoices are requested from the same start date as the orders through to
                    ' tomorrow, so invoices dated after the range's end date still reduce the
                    ' quantities.
                    Me.GetSalesInvoices(salesInvoicesFilename, customerID, Me.fromDate.Text)
                    ' Each customer's invoice file is parsed right after its export, before the
                    ' next export overwrites it.
                    If IO.File.Exists(salesInvoicesFilename) Then
                        Me.ProcessSIXML(salesInvoicesFilename)
                    End If
                    index += 1
                Next customerID
                IO.File.Delete(salesOrderFilename)
                IO.File.Delete(salesInvoicesFilename)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Exports sales orders dated between strFrom and strTo into filename as a text-format file,
    ''' sorted by entry number, which ProcessSOXML then loads as XML. Failures are recorded in the
    ''' error table and shown at once rather than rethrown.
    ''' </summary>
    Private Sub GetSalesOrders(ByVal filename As String, Optional ByVal strFrom As String = "", Optional ByVal strTo As String = "")
        _exporter = DirectCast(acctXfc, MISPTInterface).CreateExporter(MISPTExportTypes.eExportSalesOrder)

        Try
            With _exporter
                ' Clearing first means only the fields added below are exported, whatever the
                ' exporter held before.
                .ClearExportFieldList()
                .AddToExportFieldList(SOExportFields.eEntryNumber)
                .AddToExportFieldList(SOExportFields.eTransactionDate)
                .AddToExportFieldList(SOExportFields.eTransactionTime)
                .AddToExportFieldList(SOExportFields.eShipDate)
                .AddToExportFieldList(SOExportFields.eCustomer)
                .AddToExportFieldList(SOExportFields.eDescription)
                .AddToExportFieldList(SOExportFields.eMemo)
                .AddToExportFieldList(SOExportFields.eShipToLocationName)
                .AddToExportFieldList(SOExportFields.eShippingMethod)
                .AddToExportFieldList(SOExportFields.eShipToContactName)
                .AddToExportFieldList(SOExportFields.eLineItem)
                .AddToExportFieldList(SOExportFields.eQuantity)
                .AddToExportFieldList(SOExportFields.eDetailMemo)
                .SetFileType(MISPTFileTypes.eTextFormat)
                .SetFilename(filename)

                ' A blank start date, or one equal to DateTime.MinValue, is replaced by 1/1/1900,
                ' so an empty date box means no lower bound.
                If IsDBNull(strFrom) OrElse strFrom = "" OrElse DateTime.Compare(CDate(strFrom), DateTime.MinValue) = 0 Then
                    strFrom = "1/1/1900"
                End If
                ' Likewise, a blank end date or DateTime.MaxValue becomes 1/1/2300, which means no
                ' upper bound.
                If IsDBNull(strTo) OrElse strTo = "" OrElse DateTime.Compare(CDate(strTo), DateTime.MaxValue) = 0 Then
                    strTo = "1/1/2300"
                End If

                .SetDateFilterValue(MISPTFilterFields.eTransactionDate, strFrom, strTo)
                .SetSortField(MISPTSortFields.eEntryNumber)
                .Export()
            End With
        Catch ex As Exception
            ' The file name is added to the message so the export target can be identified.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("sptErrPrefix") + ex.Message + vbCrLf + vbCrLf + "Filename: " + filename, 0, "", "", False)
            MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "")
        End Try


    End Sub

    ''' <summary>
    ''' Parses the exported order file into SalesOrders header rows and SODetails line rows, keeping
    ''' only lines whose item maps to a manufacturing item, and records each order's customer ID in
    ''' customerList. An order header is added only together with its first kept line, so orders
    ''' with no matching lines never appear. Manufacturing and work orders already linked to the
    ''' order are looked up once per order and shown on both the header and its lines.
    ''' </summary>
    Private Sub ProcessSOXML(ByVal filename As String, ByRef customerList As Hashtable)
        Dim xmlDoc As Xml.XmlDocument
        Dim customerName As String
        Dim salesOrderNode As Xml.XmlNode
        Dim salesOrderLineItemNode As Xml.XmlNode
        Dim salesOrdersNodes As Xml.XmlNodeList
        Dim salesOrderFound As Boolean
        Dim salesOrderLineItemsNodes As Xml.XmlNodeList
        Dim salesOrderID As String
        Dim salesOrderNum As String
        Dim salesOrderDate As String
        Dim salesOrderTransNum As String
        Dim salesOrderGUId As String
        Dim salesOrderDS As DataRow
        Dim SBMItemTable As DataTable
        Dim msgArgs() As String
        Dim progressBar As MIConnectStatus
        Dim progress As Double
        Dim recCounter As Integer
        Dim totalRecs As Integer

        Dim soDetailDSDR As DataRow
        Dim buildNextSOLine As Boolean
        Dim buildNextSHLine As Boolean
        Dim filterString As String
        Dim filterDR() As DataRow
        Dim sbmItemDR As DataRow

        msgArgs = New String(0) {}
        xmlDoc = New Xml.XmlDocument()
        ' With no resolver, Load does not fetch external DTDs or entities referenced by the file.
        xmlDoc.XmlResolver = Nothing
        progressBar = New MIConnectStatus
        progressBar.Show()

        Try

        filterString = ""
        ' An empty filter reads the whole MIITEM table. The copy keeps the item list intact while
        ' later searches on MIMOH and MIWOD reuse the same component.
        MiSourceComponent1.FindByRecSearch("MIITEM", filterString, -1, Nothing, Nothing, False, 5, True, False)

        SBMItemTable = MiSourceComponent1.DS.Tables("MIITEM").Copy()

        xmlDoc.Load(filename)

        salesOrdersNodes = xmlDoc.GetElementsByTagName("PAW_SalesOrder")
        totalRecs = salesOrdersNodes.Count
        recCounter = 0

            ' Locals are reset for each order so that a value missing from one order node does not
            ' carry over from the previous one.
            For Each salesOrderNode In salesOrdersNodes
                salesOrderFound = False
                salesOrderID = ""
                customerName = ""
                salesOrderNum = ""
                salesOrderDate = ""
                salesOrderTransNum = ""
                salesOrderGUId = ""
                ' The header row is created now but added to the table only when its first line is
                ' kept.
                salesOrderDS = myDS.Tables("SalesOrders").NewRow()

                ' Child elements are matched by name in any order, and unknown elements are
                ' ignored.
                For index = 0 To salesOrderNode.ChildNodes.Count - 1
                    Select Case salesOrderNode.ChildNodes(index).Name
                        Case "Date"
                            salesOrderDate = salesOrderNode.ChildNodes(index).InnerText

                        Case "Ship_By"
                            salesOrderTransNum = salesOrderNode.ChildNodes(index).InnerText

                        Case "Customer_ID"
                            ' The customer ID goes both into the row and into customerList below.
                            salesOrderDS("Customer") = salesOrderNode.ChildNodes(index).InnerText
                            customerName = salesOrderNode.ChildNodes(index).InnerText

                        Case "Transaction_Number"
                            salesOrderNum = salesOrderNode.ChildNodes(index).InnerText

                        Case "GUID"
                            salesOrderGUId = salesOrderNode.ChildNodes(index).InnerText

                        Case "Sales_Order_Number"
                            salesOrderDS("OrderRef") = salesOrderNode.ChildNodes(index).InnerText
                            salesOrderID = salesOrderNode.ChildNodes(index).InnerText

                        Case "Note"
                            salesOrderDS("Memo") = salesOrderNode.ChildNodes(index).InnerText

                        ' Only the presence of SOLines marks the order as having lines to process.
                        Case "SOLines"
                            salesOrderLineItemsNodes = salesOrderNode.ChildNodes(index).ChildNodes
                            salesOrderFound = True


                    End Select
                Next

                ' The Ship_By text, when it is not blank, is used as the order date. Otherwise the
                ' Date element is used. Both pass through the interface's date conversion.
                If salesOrderTransNum IsNot Nothing AndAlso Trim(salesOrderTransNum) <> "" Then
                    salesOrderDS("Date") = DirectCast(acctXfc, MISPTInterface).ConvertPeachtreeDate(salesOrderTransNum)
                Else
                    salesOrderDS("Date") = DirectCast(acctXfc, MISPTInterface).ConvertPeachtreeDate(salesOrderDate)
                End If

                ' This is the percent of orders processed so far, and totalRecs is at least 1
                ' inside this loop. For example, the third of 8 orders gives (2 / 8) * 100 = 25.
                progress = (recCounter / totalRecs) * 100
                msgArgs(0) = salesOrderID
                progressBar.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSOsstatus", msgArgs), progress)

                ' TxnId holds the order GUID. oldTransNum holds the transaction number that,
                ' joined to the order number, forms the oeOrdNo key.
                salesOrderDS("TxnId") = salesOrderGUId
                salesOrderDS("oldTransNum") = salesOrderNum

                ' Hashtable keys keep each customer ID once, so GetResults exports invoices once
                ' per customer. Every parsed order's customer is recorded, even if none of its
                ' lines are kept later.
                If Not customerList.ContainsKey(customerName) Then
                    customerList.Add(customerName, customerName)
                End If
                msgArgs(0) = salesOrderID
                ' buildNextSOLine is cleared once the header is added. buildNextSHLine is cleared
                ' once the MO and WO lookups have run for this order.
                buildNextSOLine = True
                buildNextSHLine = True
                recCounter += 1

                If salesOrderFound Then
                    For Each salesOrderLineItemNode In salesOrderLineItemsNodes
                        Dim sbmMO As String
                        Dim lnNumber As String

                        sbmMO = ""
                        lnNumber = ""

                        soDetailDSDR = myDS.Tables("SODetails").NewRow()
                        soDetailDSDR("OrderRef") = salesOrderID
                        soDetailDSDR("TxnId") = salesOrderGUId
                        soDetailDSDR("oldTransNum") = salesOrderNum


                        For index = 0 To salesOrderLineItemNode.ChildNodes.Count - 1
                            Select Case salesOrderLineItemNode.ChildNodes(index).Name
                                Case "Item_ID"
                                    soDetailDSDR("Item") = salesOrderLineItemNode.ChildNodes(index).InnerText
                                    sbmMO = salesOrderLineItemNode.ChildNodes(index).InnerText
                                Case "SO_Description"
                                    soDetailDSDR("ItemDescr") = salesOrderLineItemNode.ChildNodes(index).InnerText
                                Case "Quantity"
                                    soDetailDSDR("Qty") = salesOrderLineItemNode.ChildNodes(index).InnerText
                                Case "DistributionNumber"
                                    'use line number from result instead of displayed line number
                                    ' as checking sptLineNumber for commitment
                                    lnNumber = salesOrderLineItemNode.ChildNodes(index).InnerText
                                    soDetailDSDR("Line") = lnNumber
                                    soDetailDSDR("sptLineNumber") = lnNumber
                            End Select
                        Next

                        ' With a transfer sales reference, only lines whose item equals it,
                        ' ignoring case, are considered. With none, every line is considered.
                        If transferSalesRef Is Nothing OrElse sbmMO.ToUpper = transferSalesRef.ToUpper Then
                            ' A target item ID takes precedence, and the item table is searched by
                            ' its manufacturing item ID. Otherwise the line's accounting item is
                            ' matched against the items' sales column, and a line with no item is
                            ' skipped.
                            If targetItemId IsNot Nothing Then
                                filterString = "itemId = '" + Replace(targetItemId, "'", "''") + "'"
                            ElseIf sbmMO <> "" Then
                                filterString = "sales = '" + Replace(sbmMO, "'", "''") + "'"
                            Else
                                Continue For        'BUG 449
                            End If

                            filterDR = SBMItemTable.Select(filterString)

                            ' Only the first matching item is used. The exact comparisons below
                            ' reject a match that Select accepted but the VB string comparison
                            ' does not, such as one that differs only in letter case when the
                            ' table compares without regard to case.
                            If filterDR.Length > 0 Then
                                sbmItemDR = filterDR(0)
                                If transferSalesRef Is Nothing Then
                                    If sbmItemDR("sales") <> sbmMO Then
                                        Continue For
                                    End If
                                ElseIf targetItemId IsNot Nothing Then
                                    If sbmItemDR("itemId") <> targetItemId Then
                                        Continue For
                                    End If
                                End If
                                ' The manufacturing item, its type and its revision are copied
                                ' from the item row onto the line.
                                soDetailDSDR("SBMItem") = sbmItemDR("itemId")
                                soDetailDSDR("itemType") = sbmItemDR("type")
                                soDetailDSDR("revId") = sbmItemDR("revId")
                                Dim lookupRow As DataRow
                                If buildNextSOLine Then
                                    'Since a SO can span several MRP11 works orders, we need
                                    ' to build the SO line for each occurrence of the MO or
                                    ' to check if there are work orders already defined 
                                    ' for that SO line.
                                    ' The work order check is only done with the SO line level is
                                    ' selected for commitment.
                                    If buildNextSHLine Then
                                        ' The key is the order number and transaction number
                                        ' joined by "|", the same form ConstructOeOrdNo produces,
                                        ' so "SO-10" and "57" give "SO-10|57". Single quotes are
                                        ' doubled so they cannot end the filter literal. The MIMOH
                                        ' and MIWOD results stay in the component's tables for the
                                        ' order's remaining lines.
                                        filterString = "oeOrdNo = '" + Replace(salesOrderID + "|" + salesOrderNum, "'", "''") + "'"
                                        MiSourceComponent1.FindByRecSearch("MIMOH", filterString, -1, Nothing, Nothing, False, 5, True, False)
                                        MiSourceComponent1.FindByRecSearch("MIWOD", filterString, -1, Nothing, Nothing, False, 5, True, False)

                                        If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                                            ' The field is set to an empty string first so that
                                            ' the Length test below works on a string rather than
                                            ' a null value.
                                            salesOrderDS("SBMMO") = ""
                                            For Each lookupRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                                                If salesOrderDS("SBMMO").Length > 0 Then
                                                    salesOrderDS("SBMMO") &= ", "
                                                End If
                                                ' IDs are joined with ", ", so rows M1 and M2 give
                                                ' "M1, M2". The description is the last row's, and
                                                ' it is replaced by a "multiple" caption when more
                                                ' than one row was found.
                                                salesOrderDS("SBMMO") &= lookupRow("mohId")
                                                salesOrderDS("SBMMODescr") = lookupRow("descr")
                                            Next
                                            If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 1 Then
                                                salesOrderDS("SBMMODescr") = rmCommon.GetString("SOFinder.multipleMOs")
                                            End If
                                        End If
                                        ' Work orders are handled the same way, with the
                                        ' description taken from the joined MIWOH header column.
                                        If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                                            salesOrderDS("SBMWO") = ""
                                            For Each lookupRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                                                If salesOrderDS("SBMWO").Length > 0 Then
                                                    salesOrderDS("SBMWO") &= ", "
                                                End If
                                                salesOrderDS("SBMWO") &= lookupRow("wohId")
                                                salesOrderDS("SBMWODescr") = lookupRow("wohId@MIWOH>descr")
                                            Next
                                            If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 1 Then
                                                salesOrderDS("SBMWODescr") = rmCommon.GetString("SOFinder.multipleWOs")
                                            End If
                                        End If
                                        buildNextSHLine = False
                                    End If
                                End If

                                ' The line shows the first MO whose order line number equals this
                                ' line's DistributionNumber, and stays empty if none matches. If
                                ' the order has no MO at all, the field is left untouched.
                                If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                                    soDetailDSDR("SBMMO") = ""
                                    For Each lookupRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                                        If lookupRow("oeOrdDtLn") = lnNumber Then
                                            soDetailDSDR("SBMMO") = lookupRow("mohId")
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' For work orders the loop does not stop, so the last matching row
                                ' wins. WOLine is the work order ID and its line number joined by
                                ' "-", for example "W5-2".
                                If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                                    soDetailDSDR("SBMWO") = ""
                                    soDetailDSDR("WOLine") = ""
                                    For Each lookupRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                                        If lookupRow("oeOrdDtLn") = lnNumber Then
                                            soDetailDSDR("SBMWO") = lookupRow("wohId")
                                            soDetailDSDR("WOLine") = lookupRow("wohId") & "-" & lookupRow("lineNbr")
                                        End If
                                    Next
                                End If
                                ' If a row already in SODetails matches this item-and-transaction
                                ' filter, the new line's quantity is added to it and its MO and WO
                                ' links are replaced. The new row is then not added.
                                filterString = "Item = '" & Replace(soDetailDSDR("Item"), "'", "''") & "' " & "AND TxnId = '" & Replace(salesOrderGUId, "'", "''") & "'"
                                filterDR = myDS.Tables("SODetails").Select(filterString, "Item ASC")
                                If filterDR IsNot Nothing AndAlso filterDR.Length > 0 Then
                                    filterDR(0)("Qty") += soDetailDSDR("Qty")
                                    filterDR(0)("SBMMO") = soDetailDSDR("SBMMO")
                                    filterDR(0)("SBMWO") = soDetailDSDR("SBMWO")
                                    filterDR(0)("WOLine") = soDetailDSDR("WOLine")
                                Else
                                    ' The header is added just before its first detail row, and
                                    ' buildNextSOLine is cleared so it is never added twice.
                                    If buildNextSOLine Then
                                        myDS.Tables("SalesOrders").Rows.Add(salesOrderDS)
                                    End If
                                    myDS.Tables("SODetails").Rows.Add(soDetailDSDR)
                                    buildNextSOLine = False
                                End If
                            End If
                        End If
                    Next salesOrderLineItemNode

                End If
            Next salesOrderNode
        Catch exc As Exception
            ' Any parse or lookup error stops processing of the remaining orders. Rows already
            ' added stay in the tables.
            Dim msg As String = rmLocal.GetString("sptErrPrefix")

            progressBar.Hide()
            MessageBox.Show(msg + exc.ToString + vbCrLf + vbCrLf + "Filename: " + filename, msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The progress window is closed whether or not parsing failed.
            progressBar.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Exports one customer's invoices with status "Sale" into filename, sorted by transaction
    ''' date. They are dated from strFrom, or 1/1/1900 when it is blank, through to tomorrow. The
    ''' sales order number and line fields let ProcessSIXML find the order lines each invoice line
    ''' fulfilled.
    ''' </summary>
    Private Sub GetSalesInvoices(ByVal filename As String, ByVal customerID As String, Optional ByVal strFrom As String = "")
        _exporter = DirectCast(acctXfc, MISPTInterface).CreateExporter(MISPTExportTypes.eExportSalesInvoice)

        Try
            With _exporter
                .ClearExportFieldList()
                .AddToExportFieldList(SIExportFields.eTransactionDate)
                .AddToExportFieldList(SIExportFields.eCustomer)
                .AddToExportFieldList(SIExportFields.eItemNumber)
                .AddToExportFieldList(SIExportFields.eQuantity)
                .AddToExportFieldList(SIExportFields.eLineItem)
                .AddToExportFieldList(SIExportFields.eSalesOrderNumber)
                .AddToExportFieldList(SIExportFields.eSalesOrderLineItem)
                .AddToExportFieldList(SIExportFields.eWorkOrderID)
                .AddToExportFieldList(SIExportFields.eWorkOrderLineItem)
                If strFrom = "" Then
                    ' Using tomorrow as the end date includes every invoice dated today.
                    .SetDateFilterValue(SIFilterFields.eTransactionDate, "1/1/1900", Now.AddDays(1).ToShortDateString)
                Else
                    .SetDateFilterValue(SIFilterFields.eTransactionDate, strFrom, Now.AddDays(1).ToShortDateString)
                End If

                ' The from and to values are both the customer ID, which limits the range to that
                ' one customer.
                .SetFilterValue(SIFilterFields.eCustomerIDRangeFrom, 0, customerID, customerID)

                .SetFilterValue(SIFilterFields.eTransactionStatus, 1, "Sale", "Sale")
                .SetSortField(SortFieldSI.eTransactionDate)
                .SetFileType(MISPTFileTypes.eTextFormat)
                .SetFilename(filename)
                .Export()

            End With
        Catch ex As Exception
            ' Errors here are shown in a message box rather than added to the error table, and
            ' GetResults then carries on with the next customer.
            IO.File.Delete(filename)
            Dim errorMessages(0) As String
            errorMessages(0) = ex.ToString
            Dim msg As String = MIUtils.MessageReplace(rmLocal, "sptErrorPrefix", errorMessages)
            MessageBox.Show(msg + " text: " + ex.ToString() + vbCrLf + vbCrLf + "Filename: " + filename, msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reduces SODetails quantities by what the invoices in filename have already invoiced against
    ''' each order line. Fully invoiced lines are deleted. When no lines remain on the order, the
    ''' order header is deleted too.
    ''' </summary>
    Private Sub ProcessSIXML(ByVal filename As String)
        Dim xmlDoc As Xml.XmlDocument
        Dim salesInvoiceNode As Xml.XmlNode
        Dim salesInvoiceLineItemNode As Xml.XmlNode
        Dim salesInvoicesNodes As Xml.XmlNodeList
        Dim salesInvoiceLineFound As Boolean
        Dim salesInvoiceLineItemsNodes As Xml.XmlNodeList
        Dim salesOrderNumber As String
        Dim itemId As String
        Dim salesOrderLine As Decimal
        Dim qty As Decimal
        Dim qtyToDecrement As Decimal
        Dim proceed As Boolean

        xmlDoc = New Xml.XmlDocument()
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(filename)

        salesInvoicesNodes = xmlDoc.GetElementsByTagName("PAW_Invoice")
        Try
            For Each salesInvoiceNode In salesInvoicesNodes
                salesInvoiceLineFound = False

                'Since we don't have a transaction date in the SO results, we rely on sales invoice results
                ' to show which SOs have actually been invoiced. So, we remove SO lines ad SOs that have 
                ' been invoiced


                For index = 0 To salesInvoiceNode.ChildNodes.Count - 1
                    Select Case salesInvoiceNode.ChildNodes(index).Name
                        Case "SalesLines"
                            salesInvoiceLineItemsNodes = salesInvoiceNode.ChildNodes(index).ChildNodes
                            salesInvoiceLineFound = True
                    End Select
                Next

                If salesInvoiceLineFound Then
                    For Each salesInvoiceLineItemNode In salesInvoiceLineItemsNodes
                        ' Per-line values are reset so that a missing element leaves a value that
                        ' fails the check below, rather than one left over from the previous line.
                        proceed = False
                        salesOrderNumber = ""
                        itemId = ""
                        qty = 0
                        qtyToDecrement = 0
                        salesOrderLine = 0

                        For index = 0 To salesInvoiceLineItemNode.ChildNodes.Count - 1
                            Select Case salesInvoiceLineItemNode.ChildNodes(index).Name
                                Case "Apply_To_Sales_Order"
                                    ' The element text is converted implicitly to Boolean, and
                                    ' only lines applied to a sales order go on.
                                    proceed = salesInvoiceLineItemNode.ChildNodes(index).InnerText
                                Case "Item_ID"
                                    itemId = salesInvoiceLineItemNode.ChildNodes(index).InnerText
                                Case "SalesOrderNumber"
                                    salesOrderNumber = salesInvoiceLineItemNode.ChildNodes(index).InnerText
                                Case "Quantity"
                                    ' A quantity that cannot be converted skips to the next child
                                    ' element and leaves qty at 0, so the line fails the qty <> 0
                                    ' check below.
                                    Try
                                        qty = salesInvoiceLineItemNode.ChildNodes(index).InnerText
                                    Catch exc As Exception
                                        Continue For
                                    End Try
                                Case "SalesOrderDistributionNumber"
                                    salesOrderLine = Convert.ToDecimal(salesInvoiceLineItemNode.ChildNodes(index).InnerText)
                            End Select
                        Next

                        ' A line needs an item, an order number and a nonzero quantity before it
                        ' is applied.
                        If proceed AndAlso (itemId <> "" And salesOrderNumber <> "" And qty <> 0) Then
                            Dim table As DataTable
                            Dim filterString As String
                            Dim sort As String
                            Dim drs() As DataRow
                            Dim orderRows() As DataRow
                            Dim dr As DataRow

                            'select all lines belonging to SO ticket
                            sort = "Qty DESC"
                            ' The candidates are this item's lines on the order, largest quantity
                            ' first. Only the one whose Line equals the invoice's order line
                            ' number is changed.
                            filterString = "Item = '" + Replace(itemId, "'", "''") + "' " + "AND OrderRef = '" + Replace(salesOrderNumber, "'", "''") + "'"
                            table = myDS.Tables("SODetails")
                            drs = table.Select(filterString, sort)
                            'First  find the SO line to adjust
                            For Each dr In drs
                                'BUG 449, don't invoice more than on MO
                                If CDec(dr("Line")) = salesOrderLine Then
                                    Try
                                        'If not then decrease qty
                                        qtyToDecrement = dr("Qty")
                                        ' Partial invoicing reduces the line, so 10 ordered and 4
                                        ' invoiced leaves 6.
                                        If qty < qtyToDecrement Then
                                            dr("Qty") = qtyToDecrement - qty
                                            Exit For
                                        Else
                                            'if more, remove the SODetails and adjust qty to remove 
                                            qty = qty - qtyToDecrement
                                            ' Invoicing the full quantity or more removes the
                                            ' line, so 10 ordered and 12 invoiced deletes it. For
                                            ' a row still in the Added state, Delete removes it
                                            ' from the table outright.
                                            dr.Delete()
                                            ' The header is deleted when no detail lines remain
                                            ' on the order.
                                            If myDS.Tables("SODetails").Select("OrderRef = '" + Replace(salesOrderNumber, "'", "''") + "'").Length = 0 Then
                                                ' we also need to remove corresponding
                                                ' Sales Order
                                                filterString = "OrderRef = '" + Replace(salesOrderNumber, "'", "''") + "'"
                                                table = myDS.Tables("SalesOrders")
                                                orderRows = table.Select(filterString)
                                                If orderRows.Length > 0 Then
                                                    dr = orderRows(0)
                                                    dr.Delete()
                                                End If
                                            End If
                                        End If
                                    Catch exc As Exception
                                        ' An error on one row, such as a quantity that cannot be
                                        ' converted, moves on to the next candidate row.
                                        Continue For
                                    End Try
                                End If
                            Next
                        End If
                    Next salesInvoiceLineItemNode

                End If
            Next salesInvoiceNode
        Catch exc As Exception
            Dim msg As String = rmLocal.GetString("sptErrPrefix")

            MessageBox.Show(msg + exc.ToString + vbCrLf + vbCrLf + "Filename: " + filename, msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adapts the shared finder layout. It hides location controls and columns not used here, adds
    ''' the sptLineNumber column and makes detail rows single-select. Only after that does it allow
    ''' GetFirst to load data.
    ''' </summary>
    Private Sub MISPTSOFinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblFromLocation.Hide()
        Me.cmbFromLocation.Hide()
        ' The Line column is hidden, and sptLineNumber, added below, carries the accounting line
        ' number instead.
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("Line").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("Date").Hidden = True
        'get the first set of items
        _readyForGetFirst = True
        ' BUG 449
        ' To avoid complicating process, we are not displaying the real MO line number
        '   which reflects SO line.  Instead we display sequentially the order of which the items related 
        '   to the SO are displayed.  We put that number in sptLineNumber
        '   This column is used to store the actual line number returned from Peachtree
        ' However, if the SO is branched, we need to display the line number
        '   (which is sptLineNumber) into the Line column as when the SO is branched, it creates 
        '   a WO with that line number.  Since duplicate work orders are not allowed
        '   we need to show the line number to avoid creating duplicate WOs / lines
        myDS.Tables("SODetails").Columns.Add("sptLineNumber", GetType(String))
        ' Only whole detail rows can be selected, one at a time, and cell and column selection is
        ' turned off.
        SalesOrdersGrid.DisplayLayout.Bands(1).Override.SelectTypeRow = InfragisticsWinGrid.SelectType.Single
        SalesOrdersGrid.DisplayLayout.Bands(1).Override.SelectTypeCell = InfragisticsWinGrid.SelectType.None
        SalesOrdersGrid.DisplayLayout.Bands(1).Override.SelectTypeCol = InfragisticsWinGrid.SelectType.None
        ' The MO and WO captions come from the shared resources, and the line number caption comes
        ' from the local resources.
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SBMMO").Header.Caption = rmCommon.GetString("colCaption.SBMMO")
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SBMWO").Header.Caption = rmCommon.GetString("colCaption.SBMWO")
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("sptLineNumber").Header.Caption = rmLocal.GetString("colCaption.sptLineNumber")
        ' Turns off the base form's aggregateDetails setting for this form.
        aggregateDetails = False

    End Sub

    ''' <summary>
    ''' Opens this form's help topic. Marking the event handled stops it from being passed on.
    ''' </summary>
    Private Sub MISPTSOFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MISPTSOFinder_base)
        hlpevent.Handled = True
    End Sub

    'BUG 3271 - For branching purposes, we want a different OeOrdnumber in 
    '    in MIMOH or MIWOH than for assignments.
    'BUG 7120 - allow multiple tickets to target the same SO line
    Protected Overrides Function ConstructOeOrdNo(ByRef gr As InfragisticsWinGrid.UltraGridRow) As String
        ' Builds the oeOrdNo key as OrderRef and oldTransNum joined by "|", for example
        ' "SO-10|57". This matches the filter ProcessSOXML uses to find MIMOH and MIWOD rows
        ' already linked to the order.
        Return gr.Cells("OrderRef").Value & "|" & gr.Cells("oldTransNum").Value
    End Function

End Class
