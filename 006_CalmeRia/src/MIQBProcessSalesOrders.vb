Imports Interop.QBFC12
Imports IxviLor.ClientGlobals
Imports CalmeRia.MIQBInterface

''' <summary>
''' Screen that loads sales orders, and optionally sales receipts, from the accounting file for the
''' chosen date range. It turns each still-open line into a row in the SalesOrders and SODetails
''' tables of myDS. Each row is matched to a local item and to any manufacturing or work orders
''' already linked to that order.
''' </summary>
Public Class MIQBProcessSalesOrders
    Inherits MIProcessSalesOrders

    ''' <summary>
    ''' Holds the same object as the inherited acctXfc, cast once so the QBFC-specific members such
    ''' as msgSetRq, RequestResponse and supportsSDK50 can be reached without repeated casts.
    ''' </summary>
    Private ReadOnly _qbXfc As MIQBInterface

    Public Sub New()

        ' The cast runs before InitializeComponent; if acctXfc is not an MIQBInterface, CType
        ' throws InvalidCastException and the screen is never built.
        _qbXfc = CType(acctXfc, MIQBInterface)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' replace resource manager with one specific to our assembly
        Dim asm As Reflection.Assembly = Me.GetType().Assembly
        ' The culture's three-letter language code is upper-cased to pick the resource set. For
        ' example, English gives "ENG", so the name becomes "<assembly name>.QBResENG".
        Dim lang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(asm.GetName().Name + ".QBRes" + lang, asm)
    End Sub

    Public Overrides Sub GetFirst(Optional ByVal confirm As Boolean = False)
        ' When confirm is set and the user answers No, nothing is cleared or fetched and the
        ' current grid contents stay.
        If confirm AndAlso MessageBox.Show(rmLocal.GetString("askFetchSalesOrdersReceipts"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return

        ' If LogOn returns False, the method does nothing at all.
        If acctXfc.LogOn(False, False) Then
            btnFind.Enabled = False
            Cursor = Cursors.WaitCursor

            ' Both tables are emptied so a refetch replaces the previous result instead of
            ' appending to it.
            myDS.Tables("SODetails").Clear()
            myDS.Tables("SalesOrders").Clear()

            ' Old errors are cleared so the CheckForErrors calls below only see errors from these
            ' requests. Old requests are cleared so the message set carries only the sales order
            ' query.
            _qbXfc.ClearErrors()
            statfrm = New MIConnectStatus
            statfrm.Show()
            _qbXfc.ClearRequests()
            ' Set up the request for sales orders
            Dim salesOrderQuery As ISalesOrderQuery = _qbXfc.msgSetRq.AppendSalesOrderQueryRq
            ' The date range is filtered here on the accounting side. ProcessSalesTransactions
            ' checks the same range again on the returned transactions.
            salesOrderQuery.ORTxnNoAccountQuery.TxnFilterNoAccount.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(CDate(fromDate.Value))
            salesOrderQuery.ORTxnNoAccountQuery.TxnFilterNoAccount.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(CDate(toDate.Value))
            ' The iterator is started only when supportsSDK50 is set. In that case the session is
            ' also left logged on at the end of the method.
            If _qbXfc.supportsSDK50 Then
                salesOrderQuery.iterator.SetValue(ENiterator.itStart)
            End If
            ' MaxReturned is set to Int32.MaxValue so every matching order comes back in this one
            ' response.
            salesOrderQuery.ORTxnNoAccountQuery.TxnFilterNoAccount.MaxReturned.SetValue(Int32.MaxValue) ' ReturnAll)
            salesOrderQuery.IncludeLineItems.SetValue(True)

            ' Make the request
            Dim response As Interop.QBFC12.IResponse = _qbXfc.RequestResponse(True)

            ' CheckForErrors returns True when the request produced errors. The status form is
            ' then closed and no rows are loaded.
            If MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                Cursor = Cursors.Default
                btnFind.Enabled = True
                If Not _qbXfc.supportsSDK50 Then acctXfc.LogOff(False)
                If statfrm.Visible Then
                    statfrm.Close()
                    Exit Sub
                End If
            Else
                ' otherwise, start processing records
                Dim salesOrderRes As Interop.QBFC12.ISalesOrderRetList = response.Detail
                If salesOrderRes IsNot Nothing Then
                    ' Orders are converted to the shared SalesTransaction shape so orders and
                    ' receipts go through the same ProcessSalesTransactions path.
                    Dim salesOrderTransactions As List(Of SalesTransaction) = SalesTransaction.GetSalesOrderTransactionList(salesOrderRes)
                    ProcessSalesTransactions(salesOrderTransactions)
                End If

                ' Receipts are fetched only when the box is unchecked. The designer sets it
                ' checked, so by default only sales orders load.
                If chkExcludeSalesReceipts.Checked = False Then
                    ' The request set is cleared again so the sales order query is not sent a
                    ' second time along with the receipt query.
                    _qbXfc.ClearRequests()

                    Dim salesReceiptQuery As ISalesReceiptQuery = _qbXfc.msgSetRq.AppendSalesReceiptQueryRq()
                    salesReceiptQuery.ORTxnQuery.TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(CDate(fromDate.Value))
                    salesReceiptQuery.ORTxnQuery.TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(CDate(toDate.Value))
                    If _qbXfc.supportsSDK50 Then
                        salesReceiptQuery.iterator.SetValue(ENiterator.itStart)
                    End If
                    salesReceiptQuery.ORTxnQuery.TxnFilter.MaxReturned.SetValue(Int32.MaxValue)
                    salesReceiptQuery.IncludeLineItems.SetValue(True)

                    response = _qbXfc.RequestResponse(True)

                    If MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                        Cursor = Cursors.Default
                        btnFind.Enabled = True
                        If Not _qbXfc.supportsSDK50 Then acctXfc.LogOff(False)
                        If statfrm.Visible Then
                            statfrm.Close()
                            Exit Sub
                        End If
                    Else
                        Dim salesReceiptRes As Interop.QBFC12.ISalesReceiptRetList = response.Detail

                        If salesReceiptRes IsNot Nothing Then
                            Dim salesReceiptTransactions As List(Of SalesTransaction) = SalesTransaction.GetSalesReceiptTransactionList(salesReceiptRes)
                            ProcessSalesTransactions(salesReceiptTransactions)
                        End If

                    End If
                End If

                ' The status form is closed only on this success path, after both queries are
                ' processed.
                If statfrm.Visible Then statfrm.Close()

                Cursor = Cursors.Default

                ' Without SDK 5.0 support, the session is ended right after the fetch. Otherwise
                ' it stays open until the screen is hidden or disposed.
                If Not _qbXfc.supportsSDK50 Then
                    acctXfc.LogOff(False)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Walks the transactions in list order. Each one is kept only if its date lies within
    ''' fromDate..toDate inclusive, it is not closed, and it has a ship date. Each kept line is
    ''' handed to ProcessSalesTransactionLine, which decides whether the header row is added at all.
    ''' </summary>
    Private Sub ProcessSalesTransactions(ByVal salesTransactions As List(Of SalesTransaction))
        For lind As Integer = 0 To salesTransactions.Count - 1
            Dim st = salesTransactions(lind)
            If st.TxnDate >= fromDate.Value AndAlso st.TxnDate <= toDate.Value Then
                Dim refNum As String = If(st.RefNumber, "")
                ' Progress is the position in the list, not a count of kept rows. For example,
                ' index 3 of 8 gives 37.5, which CInt rounds to 38.
                Dim progress As Double = lind / salesTransactions.Count * 100
                Dim key As String = If(st.TxnType = MIQBInterface.SalesTransaction.SalesTransactionType.SalesOrder, "readingSOsstatus", "readingSRsstatus")
                statfrm.UpdateStatus(MIUtils.MessageReplace(rmLocal, key, {refNum}), CInt(progress))

                ' if transaction is open
                If st.IsClosed = False Then
                    ' firstTime is passed ByRef as addedSO. It stays False until some line adds
                    ' the header row, so the header is added once and the order's work and
                    ' manufacturing order lookup repeats until then.
                    Dim firstTime As Boolean = False, lineCount As Integer = 0
                    ' A transaction with no ship date gets no header row and none of its lines are
                    ' read.
                    If st.ShipDate.HasValue Then
                        Dim drSO As DataRow = myDS.Tables("SalesOrders").NewRow
                        drSO("OrderRef") = refNum
                        drSO("TxnId") = st.TxnID
                        drSO("Date") = st.TxnDate
                        ' The row date is the later of the transaction date and the ship date. For
                        ' example, a ship date two days after the transaction date makes the ship
                        ' date the row date.
                        If st.ShipDate > st.TxnDate Then
                            drSO("Date") = st.ShipDate
                        End If
                        If st.CustomerName IsNot Nothing Then drSO("Customer") = st.CustomerName
                        If Not String.IsNullOrEmpty(st.Memo) Then drSO("Memo") = st.Memo
                        drSO("TxnType") = st.TxnType.ToString

                        ' lineCount increases for every line, including lines later skipped, so
                        ' Line reflects the position within the transaction.
                        If st.Lines IsNot Nothing Then
                            For Each stl As SalesTransactionLine In st.Lines
                                lineCount += 1
                                ProcessSalesTransactionLine(st, stl, drSO, firstTime, lineCount)
                            Next
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one SODetails row for a line and decides whether it, and on first success the header
    ''' drSO, are added to myDS. The line must have an item name, remaining quantity, a matching
    ''' location and a local item. It must then also pass the FG-only and exclude-processed boxes.
    ''' </summary>
    Private Sub ProcessSalesTransactionLine(ByVal salesTxn As SalesTransaction, ByVal line As SalesTransactionLine, ByRef drSO As DataRow, ByRef addedSO As Boolean, ByVal lineNum As Integer)
        If line?.ItemName Is Nothing Then Exit Sub
        Dim txnID As String = salesTxn.TxnID
        Dim refNum As String = If(salesTxn.RefNumber, "")
        ' Missing quantities count as 0. The remaining quantity is ordered minus invoiced: for
        ' example, 10 ordered and 4 invoiced leaves 6. A line with nothing remaining is dropped.
        Dim lqty As Double = line.Quantity.GetValueOrDefault()
        Dim qtyInvoiced As Double = line.InvoicedQuantity.GetValueOrDefault()
        If line.IsManuallyClosed = False AndAlso lqty > qtyInvoiced Then
            ' Check MI Item
            If _qbXfc.UsingMultilocationInventory(False) AndAlso cmbFromLocation.Value <> allLocsVal AndAlso line.InventorySiteName IsNot Nothing AndAlso line.InventorySiteName <> cmbFromLocation.Value Then
                Exit Sub 'wrong inv loc
            End If
            Dim isWO, foundMO As Boolean
            isWO = False : foundMO = False
            Dim drSODtl As DataRow = myDS.Tables("SODetails").NewRow
            Dim lind As String = line.ItemName
            drSODtl("Item") = lind

            If _qbXfc.UsingMultilocationInventory(False) AndAlso line.InventorySiteName IsNot Nothing Then
                drSODtl("SalesLoc") = line.InventorySiteName
            End If

            If Not String.IsNullOrEmpty(line.ItemDescription) Then drSODtl("ItemDescr") = line.ItemDescription

            If salesTxn.RefNumber IsNot Nothing Then
                drSODtl("OrderRef") = salesTxn.RefNumber
            End If
            drSODtl("TxnId") = txnID
            ' The stored line id is the integer parsed by ExtractSOLineId, which is the form
            ' compared with oeOrdDtLn below.
            drSODtl("TxnLineId") = ExtractSOLineId(line.TxnLineID)
            drSODtl("Line") = lineNum
            drSODtl("Date") = drSO("Date")
            drSODtl("TxnType") = salesTxn.TxnType.ToString
            ' The local item is found by matching the item's sales field to the accounting item
            ' name. If nothing matches, the line is dropped entirely.
            Dim filter = $"sales = '{SanitizeFilter(lind)}'"
            MiSourceComponent1.FindByRecSearch("MIITEM", filter, 0, Nothing, Nothing, False, 5, True, False)
            If MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0 Then
                Dim drItem As DataRow = MiSourceComponent1.DS.Tables("MIITEM").Rows(0)
                drSODtl("SBMItem") = drItem("itemId")
                drSODtl("SBMItemDesc") = drItem("descr")
                drSODtl("itemType") = drItem("type")
                drSODtl("itemTrack") = drItem("track")
                drSODtl("revId") = drItem("revId")

                ' With FG only checked, non-FG items are kept only if a linked work or
                ' manufacturing order is found below.
                Dim addLine As Boolean = (Not chkFGOnly.Checked OrElse drItem("type") = gItemType.AssemblyFG)

                If Not addedSO Then
                    ' Searches local orders whose oeOrdNo starts with "refNum|txnID". This is the
                    ' prefix written by ConstructOeOrdNo.
                    filter = $"oeOrdNo LIKE '{SanitizeFilter(refNum)}|{SanitizeFilter(txnID)}%'"
                    MiSourceComponent1.FindByRecSearch("MIWOD", filter, -1, Nothing, Nothing, False, 5, True, False)
                    MiSourceComponent1.FindByRecSearch("MIMOH", filter, -1, Nothing, Nothing, False, 5, True, False)
                    ' The header lists every linked manufacturing order, comma-separated. Its
                    ' description is the last order's description, or a resource text when there
                    ' is more than one.
                    If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                        drSO("SBMMO") = ""
                        For Each drMO As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                            If drSO("SBMMO").Length > 0 Then drSO("SBMMO") &= ","
                            drSO("SBMMO") &= drMO("mohId")
                            drSO("SBMMODescr") = drMO("descr")
                        Next
                        If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 1 Then
                            Dim key As String = If(salesTxn.TxnType = MIQBInterface.SalesTransaction.SalesTransactionType.SalesOrder, "SOFinder.multipleMOs", "SRFinder.multipleMOs")
                            drSO("SBMMODescr") = rmCommon.GetString(key)
                        End If
                    End If

                    If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                        drSO("SBMWO") = ""
                        For Each drWO As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                            If drSO("SBMWO").Length > 0 Then drSO("SBMWO") &= ","
                            drSO("SBMWO") &= drWO("wohId")
                            drSO("SBMWODescr") = drWO("wohId@MIWOH>descr")
                        Next
                        If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 1 Then
                            Dim key As String = If(salesTxn.TxnType = MIQBInterface.SalesTransaction.SalesTransactionType.SalesOrder, "SOFinder.multipleWOs", "SRFinder.multipleWOs")
                            drSO("SBMWODescr") = rmCommon.GetString(key)
                        End If
                    End If

                End If

                ' Uses the MIMOH and MIWOD results last loaded into MiSourceComponent1 by the
                ' order lookup above. An oeOrdDtLn of 0 marks an order-level link, which is
                ' matched by item and may add several ids. A nonzero value must equal this line's
                ' id; it then replaces the item and stops the loop.
                If MiSourceComponent1.DS.Tables("MIMOH").Rows.Count > 0 Then
                    drSODtl("SBMMO") = ""
                    For Each drMO As DataRow In MiSourceComponent1.DS.Tables("MIMOH").Rows
                        If drMO("oeOrdDtLn") = 0 Then
                            If drMO("buildItem") = drSODtl("SBMItem") Then
                                If drSODtl("SBMMO").Length > 0 Then drSODtl("SBMMO") &= ", "
                                drSODtl("SBMMO") &= drMO("mohId")
                                foundMO = True
                            End If
                        Else
                            Dim SOlineId As Integer = ExtractSOLineId(line.TxnLineID)
                            If drMO("oeOrdDtLn") = SOlineId Then
                                drSODtl("SBMMO") = drMO("mohId")
                                drSODtl("SBMItem") = drMO("buildItem")
                                ' When the build is a real item, its type, tracking and
                                ' description replace those from the sales item match.
                                If Not drMO("buildNonItem") Then
                                    drSODtl("itemType") = drMO("buildItem@MIITEM>type")
                                    drSODtl("itemTrack") = drMO("buildItem@MIITEM>track")
                                    drSODtl("SBMItemDesc") = drMO("buildItem@MIITEM>descr")
                                End If
                                foundMO = True
                                Exit For
                            End If
                        End If
                    Next
                End If
                If MiSourceComponent1.DS.Tables("MIWOD").Rows.Count > 0 Then
                    drSODtl("WOLine") = ""
                    drSODtl("SBMWO") = ""
                    For Each drWO As DataRow In MiSourceComponent1.DS.Tables("MIWOD").Rows
                        ' Order-level work orders count only when their part equals the matched
                        ' item and is an FG assembly. WOLine collects "wohId-lineNbr" pairs, such
                        ' as "W1-2, W3-1".
                        If drWO("oeOrdDtLn") = 0 Then
                            If drWO("partId") = drSODtl("SBMItem") AndAlso drWO("partId@MIITEM>type") = gItemType.AssemblyFG Then
                                If drSODtl("SBMWO").Length > 0 Then drSODtl("SBMWO") &= ", "
                                drSODtl("SBMWO") &= drWO("wohId")
                                If drSODtl("WOLine").Length > 0 Then drSODtl("WOLine") &= ", "
                                drSODtl("WOLine") &= String.Format("{0}-{1}", drWO("wohId"), drWO("lineNbr"))
                                isWO = True
                            End If
                        Else
                            Dim SOlineId As Integer = ExtractSOLineId(line.TxnLineID)
                            If drWO("oeOrdDtLn") = SOlineId Then
                                drSODtl("SBMWO") = drWO("wohId")
                                drSODtl("WOLine") = drWO("lineNbr")
                                drSODtl("SBMItem") = drWO("partId")
                                drSODtl("revId") = drWO("bomRev")
                                drSODtl("itemType") = drWO("partId@MIITEM>type")
                                drSODtl("SBMItemDesc") = drWO("partId@MIITEM>descr")
                                isWO = True
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' With exclude processed checked, any line that already has a linked work or
                ' manufacturing order is skipped.
                If Not chkExcludeProcessed.Checked OrElse Not (isWO OrElse foundMO) Then
                    If addLine Or isWO Or foundMO Then
                        If Not addedSO Then
                            ' The header row is added only together with its first kept line, so
                            ' orders whose lines are all dropped never appear.
                            myDS.Tables("SalesOrders").Rows.Add(drSO)
                            addedSO = True
                        End If
                        ' Qty is the remaining open quantity, which ComputeTransferQty later
                        ' reads.
                        drSODtl("Qty") = lqty - qtyInvoiced
                        myDS.Tables("SODetails").Rows.Add(drSODtl)
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sets column visibility and the location filter, then triggers the first fetch with a
    ''' confirmation prompt.
    ''' </summary>
    Private Sub MIQBProcessSalesOrders_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("TxnType").Hidden = False
        companyName.Size = New Size(260, companyName.Height)
        btnGetMore.Hide()
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("BackOrder").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMWO").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMWODescr").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMMO").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SBMMODescr").Hidden = True
        If _qbXfc.UsingMultilocationInventory(False) Then
            acctXfc.FillSalesLocsCombo(cmbFromLocation, True, False)
            ' allLocsVal turns off the per-site line filter in ProcessSalesTransactionLine.
            cmbFromLocation.Value = allLocsVal
        Else
            lblFromLocation.Hide()
            cmbFromLocation.Hide()
            SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = True
        End If
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("Date").Hidden = True
        GetFirst(True)
    End Sub


    ''' <summary>
    ''' Builds "OrderRef|TxnId|TxnType". For example, "1001", "X" and "SalesOrder" give
    ''' "1001|X|SalesOrder", whose first two parts are what the LIKE lookup in
    ''' ProcessSalesTransactionLine matches.
    ''' </summary>
    Protected Overrides Function ConstructOeOrdNo(ByRef gr As Infragistics.Win.UltraWinGrid.UltraGridRow) As String
        Return String.Format("{0}|{1}|{2}", gr.Cells("OrderRef").Value, gr.Cells("TxnId").Value, gr.Cells("TxnType").Value)
    End Function

    ''' <summary>
    ''' The transfer quantity is the row's open Qty, negated when reverse is set.
    ''' noTransferNoBackorders is not changed.
    ''' </summary>
    Protected Overrides Function ComputeTransferQty(ByRef gr As Infragistics.Win.UltraWinGrid.UltraGridRow, ByVal reverse As Boolean, ByRef noTransferNoBackorders As String) As Double
        ComputeTransferQty = CDbl(gr.Cells("Qty").Value)
        If reverse Then ComputeTransferQty = -ComputeTransferQty
    End Function

    Protected Overrides Function SanitizeFilter(str As String) As String
        Return MyBase.SanitizeFilter(str)
    End Function

    ''' <summary>
    ''' Hiding the screen ends the accounting session, including the one left open when the SDK 5.0
    ''' iterator is used.
    ''' </summary>
    Private Sub MIQBProcessSalesOrders_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then acctXfc.LogOff(False)
    End Sub

    Private Sub SalesOrdersGrid_ClickCellButton(sender As Object, e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles SalesOrdersGrid.ClickCellButton
        If e.Cell.Column.Key = "OrderRef" Then
            ' Clicking the OrderRef cell opens the transaction by its TxnId.
            acctXfc.DisplaySalesOrder(CStr(e.Cell.Row.Cells("TxnId").Value))
        End If
    End Sub

    ''' <summary>
    ''' Logs off, if still set, and clears acctXfc when the screen is disposed.
    ''' </summary>
    Private Sub MIQBProcessSalesOrders_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If Not acctXfc Is Nothing Then
            acctXfc.LogOff(False)
        End If
        acctXfc = Nothing
    End Sub

    Public Overrides Sub ShowHelp()
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQBProcessSalesOrders_base)
    End Sub

    Private Sub MIQBProcessSalesOrders_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ShowHelp()
        ' Marking the event handled keeps it from being passed on after this screen's help topic
        ' is shown.
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' Reloads through GetFirst, asking first.
    ''' </summary>
    Private Sub MIWorkOrderDetails_FormClosed(sender As Object, e As FormClosedEventArgs)
        GetFirst(True)
    End Sub

    Private Sub MIMODetails_FormClosed(sender As Object, e As FormClosedEventArgs)
        GetFirst(True)
    End Sub

    ''' <summary>
    ''' Takes the part of a TxnLineID before the first hyphen and parses it as hexadecimal. For
    ''' example, "5-1" gives 5 and "1A-3" gives 26, and an empty left part gives 0 because "&amp;H0"
    ''' alone is zero.
    ''' </summary>
    Private Function ExtractSOLineId(ByVal sotxnLineId As String) As Integer
        Dim soLineId As Integer = 0
        ' txnlineid 5-1, take left portion 
        Dim fId = sotxnLineId.Split("-"c)
        If fId.Length > 0 Then
            Dim flId As String = fId(0)
            soLineId = CInt("&H0" & flId)

        End If
        Return soLineId
    End Function
End Class
