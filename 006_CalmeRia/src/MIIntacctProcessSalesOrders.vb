#Region "Namespaces"
Imports Infragistics.Win.UltraWinGrid
Imports IntacctAPI
Imports IxviLor.Client
Imports IxviLor.ClientGlobals
#End Region

Public Class MIIntacctProcessSalesOrders : Inherits MIProcessSalesOrders

#Region "Member Variables"

    ''' <summary>
    ''' DirectCast runs when the control is constructed and throws InvalidCastException unless
    ''' acctXfc is an MIIntacctInterface, so this screen works only with that interface.
    ''' </summary>
    Private ReadOnly _interface As MIIntacctInterface = DirectCast(acctXfc, MIIntacctInterface)
    Private _orders As List(Of SOTransaction)
    Private _quotes As List(Of SOTransaction)
    Private _locations As Dictionary(Of String, IntacctAPI.Location)
    Private _customers As Dictionary(Of String, Customer)
    Private _items As DataTable
    Private _MOs As DataTable
    Private _WOs As DataTable

#End Region

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        refSpecificSOLine = True
    End Sub

#Region "Overrides"
    ''' <summary>
    ''' Get the initial sales orders.
    ''' </summary>
    Public Overrides Sub GetFirst(Optional ByVal confirm As Boolean = False)
        Try
            ' When confirm is True, answering anything but Yes returns before any fetch, so the
            ' grids keep their current rows.
            If confirm AndAlso MessageBox.Show(rmLocal.GetString("askFetchSalesOrders"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return
            End If
            ' Show the connection status message.
            _interface.ChangeConnectionStatus(rmLocal.GetString("gettingSalesOrders"), 0)
            ' Orders are fetched on every call. Quotes are fetched only while the checkbox is
            ' ticked, which is the same condition PopulateDataTable uses to append them.
            _orders = _interface.GetSOTransactions(SOTransaction.Classes.Order)
            If chkIncludeQuotes.Checked Then
                _quotes = _interface.GetSOTransactions(SOTransaction.Classes.Quote)
            End If
            ' Customers are keyed by Id so PopulateDataTable can look up each order's customer
            ' name. A duplicate Id makes ToDictionary throw, which the Catch turns into an error
            ' row.
            _customers = _interface.GetCustomers({"customerid", "name"}).ToDictionary(Function(c) c.Id)
            ' get Items table for looking up whether sales items have been converted
            _items = MiSourceComponent1.DS.Tables("MIITEM")
            ' Loads only items whose sales field is neither empty nor a single space, so only
            ' items mapped to a sales item can match an order line.
            MiSourceComponent1.FindByRecSearch("MIITEM", "sales <> '' AND sales <> ' '", -1, Nothing, Nothing, False, 5, True, False)
            _MOs = MiSourceComponent1.DS.Tables("MIMOH")
            ' Only MIMOH rows with a sales order number are loaded, because PopulateDataTable
            ' matches them on oeOrdNo.
            MiSourceComponent1.FindByRecSearch("MIMOH", "oeOrdNo <> '' AND oeOrdNo <> ' '", -1, Nothing, Nothing, False, 5, True, False)
            _WOs = MiSourceComponent1.DS.Tables("MIWOD")
            MiSourceComponent1.FindByRecSearch("MIWOD", "oeOrdNo <> '' AND oeOrdNo <> ' '", -1, Nothing, Nothing, False, 5, True, False)

            ' If no orders came back, the tables are not cleared and the previous rows stay on
            ' screen.
            If _orders IsNot Nothing Then
                PopulateDataTable()
            End If

        Catch ex As Exception

            ' Errors are collected in errTable and shown once in the Finally block, after the
            ' connection status message is closed.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message, "", False)

        Finally
            ' Clear the connection status message.
            _interface.CloseConnectionStatus()

            ' Errors are cleared only when CheckForErrors returns True, so the next fetch starts
            ' with an empty error table.
            If MIShowErrors.CheckForErrors(acctXfc.errTable, rmLocal.GetString("errorGettingSalesOrders"), True, False, "") Then
                acctXfc.ClearErrors()
            End If

        End Try
    End Sub

    Private Sub PopulateDataTable()
        Try
            ' Both tables are rebuilt from scratch on every call, so rows from earlier filters
            ' never linger.
            myDS.Tables("SODetails").Clear()
            myDS.Tables("SalesOrders").Clear()

            Dim predicate As List(Of SOTransaction) = _orders
            If chkIncludeQuotes.Checked Then
                ' Concat builds a new list, so _orders itself is never extended with quotes.
                predicate = predicate.Concat(_quotes).ToList()
            End If
            ' Both date bounds are inclusive. With a range of 1 to 31 March, an order due on 31
            ' March is kept.
            Dim filtered = predicate.Where(Function(o) o.Due >= fromDate.Value And o.Due <= toDate.Value)
            For Each txn As SOTransaction In filtered
                ' flag to indicate whether the transaction has been converted
                Dim converted = False
                For Each item In txn.Items
                    ' A line passes when the location filter is all locations or empty, or when it
                    ' equals the line's location. With the filter set to a specific location,
                    ' lines elsewhere are skipped.
                    If ((cmbFromLocation.Value <> allLocsVal AndAlso item.Location = cmbFromLocation.Value) OrElse _
                        cmbFromLocation.Value = allLocsVal OrElse cmbFromLocation.Value = Nothing) Then
                        ' include or exclude processed (i.e., converted/transferred)
                        ' get count of rows in items table matching the sales item ID
                        Dim itemList = _items.Select("sales = '" & SanitizeFilter(item.ID) & "'")
                        ' A sales line with no MIITEM row mapped to its ID produces no detail row.
                        If itemList.Length > 0 Then
                            ' One detail row is built for each matching item row, so a sales item
                            ' mapped to two items gives two detail rows.
                            For Each theItem In itemList
                                ' When finished-goods-only is ticked, item rows of any other type
                                ' are skipped.
                                If (chkFGOnly.Checked AndAlso theItem("type") = gItemType.FinishedGood) OrElse Not chkFGOnly.Checked Then
                                    ' These lookups use the whole order number, so each holds
                                    ' every linked row for the transaction. The per-line match
                                    ' happens below.
                                    Dim moRows() As DataRow = _MOs.Select("oeOrdNo = '" + SanitizeFilter(txn.ID) + "'")
                                    Dim woRows() As DataRow = _WOs.Select("oeOrdNo = '" + SanitizeFilter(txn.ID) + "'")
                                    ' add the sales order to the order detail table.                            
                                    Dim nr As DataRow = myDS.Tables("SODetails").NewRow()
                                    nr.Item("Item") = item.ID
                                    nr.Item("ItemDescr") = item.Description
                                    nr.Item("OrderRef") = txn.ID
                                    nr.Item("TxnId") = txn.FullId
                                    nr.Item("Line") = CInt(item.Line) + 1
                                    nr.Item("SalesLoc") = item.Location ' this item needs to be hidden
                                    ' A location missing from the dictionary is shown by its ID
                                    ' instead of a name.
                                    nr.Item("SalesLocDesc") = If(_locations.ContainsKey(item.Location), _locations(item.Location).Name, item.Location)
                                    nr.Item("Date") = txn.Due ' for sorting the children by creation date
                                    nr.Item("SBMItem") = theItem("itemId")
                                    nr.Item("itemType") = theItem("type")
                                    nr.Item("itemTrack") = theItem("track")
                                    nr.Item("revId") = theItem("revId")
                                    nr.Item("Qty") = item.Quantity
                                    ' see if there are MO or WO rows for the current sales order details row; if so, count as converted order
                                    Dim isProcessedItem As Boolean = False
                                    ' Resetting to an empty string lets the loop append. If the
                                    ' order has no linked rows at all, the cell stays DBNull.
                                    If moRows.Length > 0 Then
                                        nr.Item("SBMMO") = String.Empty
                                        ' Search the MOs to find a match
                                        For Each moRow In moRows
                                            If moRow.Item("oeOrdDtLn") = CInt(item.Line) + 1 Then
                                                ' add a comma and space to separate multiple MOs
                                                If nr.Item("SBMMO").Length > 0 Then nr.Item("SBMMO") &= ", "
                                                ' Two matches give a value like "A, B".
                                                nr.Item("SBMMO") &= moRow.Item("mohId")
                                                isProcessedItem = True
                                            End If
                                        Next
                                    End If
                                    If woRows.Length > 0 Then
                                        nr.Item("SBMWO") = String.Empty
                                        ' Search the WOs to find a match
                                        For Each woRow In woRows
                                            If woRow.Item("oeOrdDtLn") = CInt(item.Line) + 1 Then
                                                ' add a comma and space to separate multiple WOs
                                                If nr.Item("SBMWO").Length > 0 Then
                                                    nr.Item("SBMWO") &= ", "
                                                    ' WOLine gets the same separator as SBMWO, so the
                                                    ' nth work order number pairs with the nth line
                                                    ' number.
                                                    nr.Item("WOLine") &= ", "
                                                End If
                                                nr.Item("SBMWO") &= woRow.Item("wohId")
                                                nr.Item("WOLine") &= woRow.Item("lineNbr")
                                                ' Any line-level match marks the detail as
                                                ' processed, which the exclude-processed filter
                                                ' below relies on.
                                                isProcessedItem = True
                                            End If
                                        Next
                                    End If
                                    ' add the order detail row to the table of details if its being included
                                    If (chkExcludeProcessed.Checked AndAlso Not isProcessedItem) OrElse Not chkExcludeProcessed.Checked Then
                                        ' if we find at least one item that is not converted, the parent order is eligible for processing
                                        If Not converted Then
                                            ' The parent row is created only when the first
                                            ' included detail is found. An order whose lines are
                                            ' all filtered out never appears.
                                            Dim p As DataRow = myDS.Tables("SalesOrders").NewRow
                                            p.Item("OrderRef") = txn.ID
                                            p.Item("TxnId") = txn.FullId
                                            p.Item("Date") = txn.Due
                                            p.Item("Memo") = txn.Reference
                                            ' The customer must be in _customers. A missing ID
                                            ' throws, and the Catch stops the rest of the
                                            ' population.
                                            p.Item("Customer") = _customers(txn.CustomerId).Name
                                            If moRows.Length > 0 Then
                                                ' The parent shows the first linked row of the whole
                                                ' order, not one matched to a particular line.
                                                p.Item("SBMMO") = moRows(0).Item("mohId")
                                                p.Item("SBMMODescr") = moRows(0).Item("descr")
                                            End If
                                            If woRows.Length > 0 Then
                                                p.Item("SBMWO") = woRows(0).Item("wohId")
                                                p.Item("SBMWODescr") = woRows(0).Item("wohId@MIWOH>descr")
                                            End If
                                            ' The parent is added before its first detail row, so
                                            ' every detail has its order already in SalesOrders.
                                            myDS.Tables("SalesOrders").Rows.Add(p)
                                            converted = True
                                        End If
                                        myDS.Tables("SODetails").Rows.Add(nr)
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            Next
        Catch ex As Exception

            ' Failures here are reported through the same errTable that GetFirst uses.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", ex.Message, 0, "", "", False)

        Finally
            If (MIShowErrors.CheckForErrors(acctXfc.errTable, "Error populating Sales Order table.", True, False, "")) Then
                acctXfc.ClearErrors()
            End If
        End Try
    End Sub

    Protected Overrides Function ComputeTransferQty(ByRef gr As UltraGridRow, _
                                                    ByVal reverse As Boolean, _
                                                    ByRef noTransferNoBackorders As String) As Double
        ' The transfer quantity is the line's full Qty, negated when reverse is True, so 5 becomes
        ' -5.
        Return If(reverse, -gr.Cells("Qty").Value, gr.Cells("Qty").Value)
    End Function

    Public Overrides Sub ShowHelp()
        Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIIntacctProcessSalesOrders_base)
    End Sub


#End Region

#Region "Methods"
    Protected Overrides Function SanitizeFilter(str As String) As String
        ' Defers entirely to the base implementation. Both filter-building calls in
        ' PopulateDataTable go through it.
        Return MyBase.SanitizeFilter(str)
    End Function
#End Region

#Region "Events"
    Private Sub MIIntacctProcessSalesOrders_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles MyBase.HelpRequested
        ShowHelp()
        ' Marking the event handled stops the request from passing on after the help topic opens.
        hlpevent.Handled = True
    End Sub


    Private Sub MIWorkOrderDetails_FormClosed(sender As Object, e As FormClosedEventArgs)
        GetFirst(True)
    End Sub

    Private Sub MIMODetails_FormClosed(sender As Object, e As FormClosedEventArgs)
        GetFirst(True)
    End Sub

    Private Sub SalesOrdersGrid_ClickCellButton(sender As Object, e As CellEventArgs) Handles SalesOrdersGrid.ClickCellButton
        MessageBox.Show("The functionality is not currently supported by Intacct.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub MIIntacctProcessSalesOrders_Load(sender As Object, e As EventArgs) Handles Me.Load
        btnGetMore.Hide()
        ' The location columns are hidden at load time because the location filter combo already
        ' covers them.
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True
        ' Locations are loaded only while the combo is empty, so they are fetched once per screen.
        If cmbFromLocation.Items.Count = 0 Then
            Dim tmp As List(Of IntacctAPI.Location) = _interface.GetLocations()
            If MIShowErrors.CheckForErrors(_interface.errTable, rmLocal.GetString("errorGettingSalesLocation"), True, False, "") Then
                acctXfc.ClearErrors()
                ' A location failure returns before GetFirst, so no orders are fetched without the
                ' location dictionary.
                Return
            End If
            ' Keyed by Id, matching the item.Location values that PopulateDataTable looks up.
            _locations = tmp.ToDictionary(Function(l) l.Id)
            cmbFromLocation.Items.Clear()
            cmbFromLocation.Items.Add(New Infragistics.Win.ValueListItem(allLocsVal, rmCommon.GetString("allLocs")))
            If _locations IsNot Nothing Then
                For Each [Loc] As IntacctAPI.Location In _locations.Values
                    cmbFromLocation.Items.Add(New Infragistics.Win.ValueListItem([Loc].Id, [Loc].Name))
                Next
            End If
            ' Defaulting to all locations means the first fetch shows lines from every location.
            cmbFromLocation.Value = allLocsVal
        End If
        'needed for the populating of the MO and WO grids as certain sales orders have MOs and WOs against it
        GetFirst(True)
    End Sub

#End Region

End Class
