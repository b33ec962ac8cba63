Imports IxviLor.NetControlLibrary
Imports SBAIAPI.helpers.IP3000
Imports IxviLor.ClientGlobals
Imports System.Resources
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Fills the base finder's SalesOrders and SODetails tables with open sales orders and sales
''' receipts from the accounting SDK within the chosen date range, so that a line can be picked and
''' linked to a manufacturing or work order. GetFirst sends two date-filtered queries in turn, turns
''' each response into a list of SalesTransaction and hands it to ProcessSalesTransactions, which
''' passes every line to ProcessSalesTransactionLine. That method keeps only open lines that match a
''' stock item through MiSourceComponent1. It gathers the MIMOH and MIWOD rows whose oeOrdNo begins
''' with the order's reference and TxnId, and adds a header row only together with that header's
''' first kept line. ConstructOeOrdNo builds the oeOrdNo key that those searches match against.
''' </summary>
Public Class MIQBSOFinder

    ''' <summary>
    ''' Set once in the constructor from the base's acctXfc, so both refer to one interface;
    ''' GetFirst uses it to build requests and ProcessSalesTransactionLine uses it to check
    ''' multilocation inventory.
    ''' </summary>
    Private ReadOnly _qbXfc As MIQBInterface

#Region " Constructor "
    Public Sub New(ByRef cmHeader As CurrencyManager, ByRef cmDetails As CurrencyManager, _
                          Optional ByVal singleLine As Boolean = False, _
                          Optional ByVal findMode As MIAccountingSOFinder.soFindMode = soFindMode.linkWO, _
                          Optional ByVal salesRef As String = Nothing)

        MyBase.New(cmHeader, cmDetails, singleLine, findMode, salesRef)

        ' CType throws InvalidCastException if the base has set acctXfc to any other type, so this
        ' finder works only with an MIQBInterface connection.
        _qbXfc = CType(acctXfc, MIQBInterface)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Get local QuickBooks resources
        Dim asm As System.Reflection.Assembly = Me.GetType().Assembly
        ' The resource name ends with the upper-case three-letter ISO code of the current culture,
        ' e.g. English gives ENG and so AssemblyName.QBResENG, and each language needs its own
        ' resource set for the status messages read through rmLocal.
        Dim langName As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New ResourceManager(asm.GetName.Name & ".QBRes" & langName, asm)

        aggregateDetails = False
    End Sub
#End Region

#Region "Retrieve Transactions"
    Protected Overrides Sub GetFirst()
        ' Returns before anything is cleared when logon fails, so the previous results stay in the
        ' grid.
        If Not acctXfc.LogOn(False, False) Then Return

        Cursor = Cursors.WaitCursor
        myDS.Tables("SODetails").Clear()
        myDS.Tables("SalesOrders").Clear()
        ' Clearing the error table first means CheckForErrors below reports only errors from this
        ' run's two requests.
        _qbXfc.ClearErrors()
        Using sts As New MIConnectStatus
            sts.Show()

            'first get all the sales orders
            _qbXfc.ClearRequests()
            Dim salesOrderRq = _qbXfc.msgSetRq.AppendSalesOrderQueryRq
            salesOrderRq.ORTxnNoAccountQuery.TxnFilterNoAccount.ORDateRangeFilter.TxnDateRangeFilter. _
                                            ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue( _
                                                CDate(fromDate.Value))
            salesOrderRq.ORTxnNoAccountQuery.TxnFilterNoAccount.ORDateRangeFilter.TxnDateRangeFilter. _
                                            ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue( _
                                                CDate(toDate.Value))
            ' When supportsSDK50 is set the query starts an iterator and the session is kept open
            ' at the end; MaxReturned is Integer.MaxValue so a single response can hold every
            ' match.
            If _qbXfc.supportsSDK50 Then salesOrderRq.iterator.SetValue(Interop.QBFC12.ENiterator.itStart)
            salesOrderRq.ORTxnNoAccountQuery.TxnFilterNoAccount.MaxReturned.SetValue(Integer.MaxValue)
            ' Line items are needed because open quantities and item matches are worked out per
            ' line.
            salesOrderRq.IncludeLineItems.SetValue(True)

            'Do the request
            Dim salesOrderRs As Interop.QBFC12.IResponse = _qbXfc.RequestResponse(True)
            'check for errors
            If MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                ' An error in either request ends the run here, so sales orders already added stay
                ' in the tables if the receipt query fails.
                If sts.Visible Then sts.Close()
                Cursor = Cursors.Default
                If Not _qbXfc.supportsSDK50 Then acctXfc.LogOff(False)
                Exit Sub
            End If
            ' Detail is cast to the sales order list type, and a Nothing result skips processing
            ' for this transaction type.
            Dim salesOrderList As Interop.QBFC12.ISalesOrderRetList = CType(salesOrderRs.Detail, Interop.QBFC12.ISalesOrderRetList)
            If Not salesOrderList Is Nothing Then
                Dim salesOrderTransactions As List(Of MIQBInterface.SalesTransaction) = _
                            MIQBInterface.SalesTransaction.GetSalesOrderTransactionList(salesOrderList)
                ProcessSalesTransactions(salesOrderTransactions)
            End If

            'repeat for sales receipts
            _qbXfc.ClearRequests()
            Dim salesReceiptRq = _qbXfc.msgSetRq.AppendSalesReceiptQueryRq
            salesReceiptRq.ORTxnQuery.TxnFilter.ORDateRangeFilter.TxnDateRangeFilter. _
                                            ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate. _
                                            SetValue(CDate(fromDate.Value))
            salesReceiptRq.ORTxnQuery.TxnFilter.ORDateRangeFilter.TxnDateRangeFilter. _
                                            ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate. _
                                            SetValue(CDate(toDate.Value))
            If _qbXfc.supportsSDK50 Then salesReceiptRq.iterator.SetValue(Interop.QBFC12.ENiterator.itStart)
            salesReceiptRq.ORTxnQuery.TxnFilter.MaxReturned.SetValue(Integer.MaxValue)
            salesReceiptRq.IncludeLineItems.SetValue(True)

            'Do the request
            Dim salesReceiptRs As Interop.QBFC12.IResponse = _qbXfc.RequestResponse(True)
            'check for errors
            If MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                If sts.Visible Then sts.Close()
                Cursor = Cursors.Default
                If Not _qbXfc.supportsSDK50 Then acctXfc.LogOff(False)
                Exit Sub
            End If
            Dim salesReceiptLRet As Interop.QBFC12.ISalesReceiptRetList = CType(salesReceiptRs.Detail, Interop.QBFC12.ISalesReceiptRetList)
            If Not salesReceiptLRet Is Nothing Then
                Dim salesReceiptTransactions As List(Of MIQBInterface.SalesTransaction) = _
                            MIQBInterface.SalesTransaction.GetSalesReceiptTransactionList(salesReceiptLRet)
                ProcessSalesTransactions(salesReceiptTransactions)
            End If
            If sts.Visible Then sts.Close()
        End Using

        Cursor = Cursors.Default

        ' Logs off only when no iterator was used; otherwise the session stays open after the
        ' queries.
        If Not _qbXfc.supportsSDK50 Then acctXfc.LogOff(False)

    End Sub

    'create the drSalesOrders row and insert as many detail rows (drSODetails) as sales lines that have
    'not been fully fulfilled
    Private Sub ProcessSalesTransactions(ByVal salesTransactions As List(Of MIQBInterface.SalesTransaction))
        Dim percent_complete As Double

        ' Opens its own status window, separate from the one in GetFirst, to report progress per
        ' transaction.
        Using sts As New MIConnectStatus
            sts.Show()
            For tx As Integer = 0 To salesTransactions.Count - 1
                Dim salesTxn As MIQBInterface.SalesTransaction = salesTransactions.Item(tx)
                ' A missing reference number becomes an empty string so the status message and
                ' OrderRef column always get a value.
                Dim orderRef As String = If(salesTxn.RefNumber, "")
                ' Progress is taken before the transaction is handled, so for 4 transactions it
                ' reads 0, 25, 50 and 75 and never reaches 100.
                percent_complete = (tx / salesTransactions.Count) * 100
                Dim statusMsg = If(salesTxn.TxnType = MIQBInterface.SalesTransaction.SalesTransactionType.SalesOrder, "readingSOsstatus", "readingSRsstatus")
                sts.UpdateStatus(MIUtils.MessageReplace(rmLocal, statusMsg, New String() {orderRef}), CInt(percent_complete))

                ' The header row is built here but added only by ProcessSalesTransactionLine with
                ' its first kept line, so a transaction with no open, matched line never shows.
                Dim drSO As DataRow = myDS.Tables("SalesOrders").NewRow
                drSO.Item("OrderRef") = orderRef
                drSO.Item("TxnId") = salesTxn.TxnID
                ' Date holds the ship date, not the transaction date, and stays null when there is
                ' none.
                If salesTxn.ShipDate.HasValue Then drSO.Item("Date") = salesTxn.ShipDate
                If salesTxn.CustomerName IsNot Nothing Then drSO.Item("Customer") = salesTxn.CustomerName
                If Not String.IsNullOrEmpty(salesTxn.Memo) Then drSO.Item("Memo") = salesTxn.Memo
                drSO.Item("TxnType") = salesTxn.TxnType.ToString
                ' Passed ByRef; the line method sets it False once the header is in the table, so
                ' later lines of the same transaction add only detail rows.
                Dim addHeader = True

                ' Counts every line, blank and closed ones included, so Line keeps the line's
                ' position within the transaction.
                Dim lineNum As Integer = 0
                If salesTxn.Lines IsNot Nothing Then
                    For Each line As MIQBInterface.SalesTransactionLine In salesTxn.Lines
                        lineNum += 1
                        ProcessSalesTransactionLine(salesTxn, line, drSO, addHeader, lineNum)
                    Next
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Reads the part of a TxnLineID before the first hyphen as hexadecimal, e.g. 1A3-9F00 gives
    ''' &amp;H01A3 = 419; the added 0 makes an empty first part read as 0. The result is compared
    ''' with oeOrdDtLn to find orders made for one specific line.
    ''' </summary>
    Private Function ExtractSOLineId(ByVal sotxnLineId As String) As Integer
        Dim lineId As Integer = 0
        Dim lineAry As String() = sotxnLineId.Split(New Char() {"-"c})
        If lineAry.Length > 0 Then
            lineId = CInt("&H0" & lineAry(0))
        End If

        Return lineId
    End Function
    ''' <summary>
    ''' Adds one SODetails row for a line only when it is open and matches a stock item, and on a
    ''' transaction's first such line also fills the header's MO and WO summary and adds the header.
    ''' Any Return before the Rows.Add steps drops the line and leaves addheader True for a later
    ''' line.
    ''' </summary>
    Private Sub ProcessSalesTransactionLine(ByVal salesTxn As MIQBInterface.SalesTransaction,
                                            ByVal line As MIQBInterface.SalesTransactionLine,
                                            ByRef drSO As DataRow,
                                            ByRef addheader As Boolean,
                                            ByVal lineNum As Integer)
        ' ignore lines that are blank or full invoiced
        If line IsNot Nothing AndAlso line.ItemName IsNot Nothing Then
            ' if this is to set the reserve pointer then ignore if this line item is not the one
            If transferSalesRef Is Nothing OrElse line.ItemName.ToUpper = transferSalesRef.ToUpper Then

                ' Missing quantities count as 0; ordered 10 with 4 invoiced keeps the line with an
                ' open Qty of 6, while a line with no quantity is never kept.
                Dim txnQty As Double = line.Quantity.GetValueOrDefault
                Dim invQty As Double = line.InvoicedQuantity.GetValueOrDefault


                If Not line.IsManuallyClosed AndAlso txnQty > invQty Then
                    Dim drSODetails As DataRow = myDS.Tables("SODetails").NewRow
                    drSODetails.Item("Item") = line.ItemName
                    If Not String.IsNullOrEmpty(line.ItemDescription) Then drSODetails.Item("ItemDescr") = line.ItemDescription
                    If salesTxn.RefNumber IsNot Nothing Then drSODetails.Item("OrderRef") = salesTxn.RefNumber
                    drSODetails.Item("TxnId") = salesTxn.TxnID
                    drSODetails.Item("TxnLineId") = ExtractSOLineId(line.TxnLineID)
                    drSODetails.Item("Line") = lineNum
                    drSODetails.Item("TxnType") = salesTxn.TxnType.ToString

                    ' get SB info for this item
                    Dim findClause As String
                    ' A target item id, when given, is searched by itemId instead of by the line's
                    ' sales name; single quotes are doubled so that names containing an apostrophe
                    ' keep the filter valid.
                    If targetItemId IsNot Nothing Then
                        findClause = String.Format("itemId = '{0}'", targetItemId.Replace("'", "''"))
                    Else
                        findClause = String.Format("sales = '{0}'", line.ItemName.Replace("'", "''"))
                    End If
                    MiSourceComponent1.FindByRecSearch("MIITEM", findClause, 0, Nothing, Nothing, False, 5, True, False)
                    ' A line with no matching item is dropped, since both Rows.Add calls are
                    ' inside this block; only the first returned item row is used.
                    If MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0 Then
                        Dim itemRow As DataRow = MiSourceComponent1.DS.Tables("MIITEM").Rows(0)
                        ' A sales-name search is rechecked case-insensitively against the item's
                        ' sales field, and a target-id search against itemId, before the line is
                        ' accepted.
                        If transferSalesRef Is Nothing Then
                            ' this is a regular sales order finder (not for setting pointer references)
                            If itemRow.Item("sales").ToUpper <> line.ItemName.ToUpper Then Return
                        Else
                            ' this IS for setting pointer reference so check for targetItem
                            If targetItemId IsNot Nothing AndAlso itemRow.Item("itemId") <> targetItemId Then Return
                        End If

                        drSODetails("SBMItem") = itemRow.Item("itemId")
                        drSODetails("itemType") = itemRow.Item("type")
                        drSODetails("revId") = itemRow.Item("revId")

                        ' SalesLoc is filled only when multilocation inventory is in use, which is
                        ' also when MIQBSOFinder_Load keeps the detail SalesLoc column visible.
                        If _qbXfc.UsingMultilocationInventory(False) Then
                            If line.InventorySiteName IsNot Nothing Then
                                drSODetails.Item("SalesLoc") = line.InventorySiteName
                            End If
                        End If

                        ' look for WOs
                        If addheader Then
                            ' Runs only for the transaction's first kept line and matches every
                            ' oeOrdNo that begins with OrderRef|TxnId as built by
                            ' ConstructOeOrdNo, whatever TxnType follows; order 1001 with TxnId
                            ' 5-123 gives oeOrdNo LIKE '1001|5-123%'. Later lines use whatever
                            ' MIMOH and MIWOD rows MiSourceComponent1.DS then holds.
                            findClause = String.Format("oeOrdNo LIKE '{0}|{1}%'", _
                                             CStr(drSO.Item("OrderRef")).Replace("'", "''"), _
                                             drSO.Item("TxnId"))
                            MiSourceComponent1.FindByRecSearch("MIMOH", findClause, -1, Nothing, Nothing, False, 5, True, False)
                            MiSourceComponent1.FindByRecSearch("MIWOD", findClause, -1, Nothing, Nothing, False, 5, True, False)
                            'find any that may not be affected has_yet
                            If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                                ' Lists every MO id separated by commas; SBMMODescr keeps the last
                                ' row's description, and with two or more rows the shared
                                ' multiple-MOs message replaces it.
                                drSO.Item("SBMMO") = ""
                                For Each nextRow As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                                    If drSO.Item("SBMMO").Length > 0 Then drSO.Item("SBMMO") &= ", "
                                    drSO.Item("SBMMO") &= nextRow.Item("mohId")
                                    drSO.Item("SBMMODescr") = nextRow.Item("descr")
                                Next
                                If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 1 Then
                                    drSO.Item("SBMMODescr") = rmCommon.GetString("SOFinder.multipleMOs")
                                End If
                            End If
                            If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                                ' One work order can have several MIWOD rows for the same sale, so
                                ' each wohId is compared with the trimmed ids already listed; rows
                                ' W1, W1, W2 give W1, W2.
                                drSO.Item("SBMWO") = ""
                                For Each nextRow As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                                    Dim found As Boolean = False
                                    If drSO.Item("SBMWO").Length > 0 Then
                                        'see if it has already been added
                                        Dim wos() As String = CStr(drSO.Item("SBMWO")).Split(New Char() {","C})

                                        For check As Integer = 0 To wos.Length - 1
                                            If wos(check).Trim = CStr(nextRow.Item("wohId")).Trim Then
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                        If Not found Then drSO.Item("SBMWO") &= ", "
                                    End If
                                    If Not found Then
                                        drSO.Item("SBMWO") &= nextRow.Item("wohId")
                                        drSO.Item("SBMWODescr") = nextRow.Item("wohId@MIWOH>descr")
                                    End If
                                Next
                                If CStr(drSO.Item("SBMWO")).Contains(",") Then
                                    drSO.Item("SBMWODescr") = rmCommon.GetString("SOFinder.multipleWOs")
                                End If
                            End If
                        End If

                        ' Rows with oeOrdDtLn 0 are listed when their buildItem equals this line's
                        ' item; a row whose oeOrdDtLn equals this line's id replaces the list and
                        ' sets SBMItem from its buildItem, and also itemType unless buildNonItem
                        ' is set.
                        If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                            drSODetails.Item("SBMMO") = ""
                            For Each nextRow As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                                ' look for non-line MOs that have not been affected has yet
                                If nextRow.Item("oeOrdDtLn") = 0 Then
                                    If nextRow.Item("buildItem") = drSODetails("SBMItem") Then
                                        If drSODetails.Item("SBMMO").Length > 0 Then drSODetails.Item("SBMMO") &= ", "
                                        drSODetails.Item("SBMMO") &= nextRow.Item("mohId")
                                    End If
                                ElseIf nextRow.Item("oeOrdDtLn") = ExtractSOLineId(line.TxnLineID) Then
                                    ' look for line MOs that was created against this specific line
                                    drSODetails.Item("SBMMO") = nextRow.Item("mohId")
                                    ' This may replace the item found by the sales-name search, so
                                    ' the detail row shows what the MO actually builds.
                                    drSODetails.Item("SBMItem") = nextRow.Item("buildItem")
                                    If Not nextRow.Item("buildNonItem") Then
                                        drSODetails.Item("itemType") = nextRow.Item("buildItem@MIITEM>type")
                                    End If
                                End If
                            Next
                        End If
                        ' WOLine holds wohId-lineNbr pairs such as W7-2, W9-1; order-level rows
                        ' count only when their part is this line's item and of type kIATypeAI,
                        ' while a row for this specific line sets SBMWO to its own id but still
                        ' appends to WOLine.
                        If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                            drSODetails.Item("WOLine") = ""
                            drSODetails.Item("SBMWO") = ""
                            For Each nextRow As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                                ' see if this is an non-line WO
                                If nextRow.Item("oeOrdDtLn") = 0 Then
                                    'check that the wo item matches
                                    If nextRow.Item("partId") = drSODetails("SBMItem") _
                                                     AndAlso nextRow.Item("partId@MIITEM>type") = gItemType.kIATypeAI Then
                                        ' THIS SHOULD NOT HAPPEN. THE MIWOD SHOULD BE FOR THE ITEM'S ASSEMBLY
                                        ' OTHER OPERATIONS ARE NOT FOR customer SO LINES.

                                        If drSODetails.Item("SBMWO").Length > 0 Then drSODetails.Item("SBMWO") &= ", "
                                        drSODetails.Item("SBMWO") &= nextRow.Item("wohId")
                                        If drSODetails.Item("WOLine").Length > 0 Then drSODetails.Item("WOLine") &= ", "
                                        drSODetails.Item("WOLine") &= String.Format("{0}-{1}", nextRow.Item("wohId"), nextRow.Item("lineNbr"))
                                    End If
                                Else
                                    ' see if this WOS are for this sales line
                                    If nextRow.Item("oeOrdDtLn") = ExtractSOLineId(line.TxnLineID) Then
                                        ' this must be a WO that was created from this specific line
                                        drSODetails("SBMWO") = nextRow.Item("wohId")
                                        If drSODetails.Item("WOLine").Length > 0 Then drSODetails.Item("WOLine") &= ", "
                                        drSODetails.Item("WOLine") &= String.Format("{0}-{1}", nextRow.Item("wohId"), nextRow.Item("lineNbr"))
                                    End If
                                End If
                            Next
                        End If

                        ' Always positive, because the line was kept only when its quantity
                        ' exceeded the invoiced quantity.
                        drSODetails("Qty") = txnQty - invQty

                        ' Adding the header before its first detail keeps every detail row behind
                        ' a header that is already in the table.
                        If addheader Then
                            myDS.Tables("SalesOrders").Rows.Add(drSO)
                            addheader = False
                        End If
                        myDS.Tables("SODetails").Rows.Add(drSODetails)
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "Methods"
    'ensures the construction of unique OeOrdNo field
    Protected Overrides Function ConstructOeOrdNo(ByRef gr As UltraGridRow) As String

        ' Joins OrderRef, TxnId and TxnType with pipes, e.g. 1001|5-123|SalesOrder; the MIMOH and
        ' MIWOD searches match on the first two parts as a prefix.
        Return String.Format("{0}|{1}|{2}", _
                             gr.Cells("OrderRef").Value, _
                             gr.Cells("TxnId").Value, _
                             gr.Cells("TxnType").Value)

    End Function
#End Region

#Region "Event Handlers"
    Private Sub MIQBSOFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQBSOFinder_base)
        ' Marking the event handled stops the help request from passing on to the parent once the
        ' topic is shown.
        hlpevent.Handled = True
    End Sub

    Private Sub MIQBSOFinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'remove some things from the form to tidy it up
        lblFromLocation.Hide()
        cmbFromLocation.Hide()

        ' Header TxnType is shown so that sales orders and sales receipts can be told apart in one
        ' list, while the location columns are hidden since no source location is picked here.
        Me.SalesOrdersGrid.DisplayLayout.Bands(0).Columns("TxnType").Hidden = False

        Me.SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True
        Me.SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True
        ' Detail SalesLoc stays visible only with multilocation inventory, the only case in which
        ' ProcessSalesTransactionLine fills it.
        If Not _qbXfc.UsingMultilocationInventory(False) Then
            Me.SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = True
        End If
        Me.SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True
        ' Detail Date is hidden because only header rows get a date.
        Me.SalesOrdersGrid.DisplayLayout.Bands(1).Columns("Date").Hidden = True

        btnGetMore.Hide()
    End Sub

#End Region


End Class
