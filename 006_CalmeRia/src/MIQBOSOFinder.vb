Imports IxviLor.ClientGlobals
Imports System.Text
Imports System.Linq
Imports CalmeRia.CalvoVan
Imports System.ServiceModel
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Lists sales estimates and sales receipts from the online accounting service in a two-level grid
''' (orders, then their stocked item lines), along with any manufacturing and work orders whose
''' oeOrdNo points back at each sale.
''' </summary>
Public Class MIQBOSOFinder
    Inherits MIAccountingSOFinder

    ''' <summary>
    ''' The base class's acctXfc, cast once in the constructor so that the service-specific queries
    ''' and the multilocation flag can be reached.
    ''' </summary>
    Private ReadOnly _qboXfc As MIQBOInterface
    ''' <summary>
    ''' Estimates followed by receipts, as returned by GetFirst; populateDataTable filters this list
    ''' again on every rebuild.
    ''' </summary>
    Private Property _salesTransactions As List(Of QBOSalesTransaction)
    Private _items As System.Data.DataTable
    Private _MOs As System.Data.DataTable
    Private _WOs As System.Data.DataTable

    ''' <summary>
    ''' The ByRef currency managers and the optional arguments are passed unchanged to the base
    ''' finder, which owns the selection and linking behaviour.
    ''' </summary>
    Public Sub New(ByRef cmHeader As CurrencyManager, ByRef cmDetails As CurrencyManager, Optional singleLine As Boolean = False, Optional findMode As soFindMode = soFindMode.linkWO, Optional salesRef As String = Nothing)
        MyBase.New(cmHeader, cmDetails, singleLine, findMode, salesRef)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim asm As Reflection.Assembly = Me.GetType.Assembly
        'Get current culture (language) so we can load the correct .resx file
        Dim culture As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        ' The resource name is the assembly name, then ".QBORes", then the upper-case three-letter
        ' culture code, for example ".QBORes" followed by "ENG" for English.
        rmLocal = New System.Resources.ResourceManager(asm.GetName.Name & ".QBORes" & culture, asm)

        aggregateDetails = False

        ' DirectCast throws InvalidCastException if the base class's interface is not an
        ' MIQBOInterface, so this form works only with that interface.
        _qboXfc = DirectCast(acctXfc, MIQBOInterface)
        
    End Sub

    ''' <summary>
    ''' Loads both transaction types for the chosen date range, then loads the local item, MO and WO
    ''' rows that populateDataTable matches against.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        Dim qualifiers As New List(Of String)
        ' The dates are written as yyyy-MM-dd literals, and both bounds are inclusive, so a range
        ' of 2024-03-01 to 2024-03-01 returns that single day.
        qualifiers.Add(String.Format("TxnDate >= '{0}'", CDate(fromDate.Value).ToString("yyyy-MM-dd")))
        qualifiers.Add(String.Format("TxnDate <= '{0}'", CDate(toDate.Value).ToString("yyyy-MM-dd")))

        Dim sortInfoColl As New List(Of SortInfo)
        sortInfoColl.Add(New SortInfo() With {.PropertyName = "DocNumber", .Direction = ListSortDirection.Ascending})
        ' Each query is sorted by DocNumber on its own; after AddRange the estimates still come
        ' before the receipts, so the combined list is not sorted as a whole.
        _salesTransactions = _qboXfc.GetAllSalesTransactions(Enums.SalesTransactionTypeEnum.Estimate, rmLocal.GetString("gettingSalesEstimateData"), qualifiers, sortInfoColl, True)
        ' If either query returns Nothing, neither the local tables nor the grid are refreshed.
        If _salesTransactions IsNot Nothing Then
            Dim srx = _qboXfc.GetAllSalesTransactions(Enums.SalesTransactionTypeEnum.SalesReceipt, rmLocal.GetString("gettingSalesReceiptData"), qualifiers, sortInfoColl, True)
            If srx IsNot Nothing Then
                _salesTransactions.AddRange(srx)
                ' The table reference is taken before the search runs; populateDataTable reads its
                ' rows only after all three searches have finished.
                _items = MiSourceComponent1.DS.Tables("MIITEM")
                ' Only items with a non-blank sales reference are loaded, because a line can match
                ' only through that column.
                MiSourceComponent1.FindByRecSearch("MIITEM", "sales <> '' AND sales <> ' '", -1, Nothing, Nothing, False, 5, True, False)
                _MOs = MiSourceComponent1.DS.Tables("MIMOH")
                MiSourceComponent1.FindByRecSearch("MIMOH", "oeOrdNo <> '' AND oeOrdNo <> ' '", -1, Nothing, Nothing, False, 5, True, False)
                _WOs = MiSourceComponent1.DS.Tables("MIWOD")
                MiSourceComponent1.FindByRecSearch("MIWOD", "oeOrdNo <> '' AND oeOrdNo <> ' '", -1, Nothing, Nothing, False, 5, True, False)
                populateDataTable()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the SalesOrders and SODetails tables from _salesTransactions and reports any
    ''' problems through acctXfc.errTable in the Finally block.
    ''' </summary>
    Private Sub populateDataTable()
        Try
            myDS.Tables("SODetails").Clear()
            myDS.Tables("SalesOrders").Clear()
            btnGetMore.Hide()
            Dim salesTransactions As IEnumerable(Of QBOSalesTransaction) = _salesTransactions
            'Check for Single Location context if Multilocation enabled
            If _qboXfc.UsingMultilocationInventory AndAlso Not String.IsNullOrEmpty(cmbFromLocation.Value) AndAlso CStr(cmbFromLocation.Value).ToString() <> allLocsVal Then
                salesTransactions = salesTransactions.ToList().Where(Function(e) e.DepartmentRef.name = CStr(cmbFromLocation.Value).ToString())
            End If
            ' Transactions with no DocNumber are counted after the location filter and then
            ' dropped, so the message at the end reports only those from the chosen location.
            Dim nullDocNumber As IEnumerable(Of QBOSalesTransaction) = salesTransactions.ToList().Where(Function(e) String.IsNullOrEmpty(e.DocNumber))
            If nullDocNumber.Any Then
                salesTransactions = salesTransactions.ToList().Where(Function(e) Not String.IsNullOrEmpty(e.DocNumber))
            End If
            For Each salesTrans As QBOSalesTransaction In salesTransactions
                ' The link key, such as "1001|57|Estimate", uses the same pattern as
                ' ConstructOeOrdNo, so MO/WO rows saved from a grid row match here.
                Dim oeOrdNo As String = $"{salesTrans.DocNumber}|{salesTrans.Id}|{salesTrans.Type.ToString}"
                ' Makes sure each transaction gets at most one header row, and only once one of
                ' its lines has matched an item; a transaction with no matching lines is not
                ' shown.
                Dim copiedMode As Boolean = False

                ' Group rows, subtotals and other non-item lines are skipped.
                For Each line In salesTrans.Line.Where(Function(l) l.DetailType = Enums.LineDetailTypeEnum.SalesItemLineDetail)

                    'Only create a group (item) row if there exists an item source with the same sales ref and items Id as the QBO item name
                    For Each srcItemRow As System.Data.DataRow In _items.Rows().Cast(Of System.Data.DataRow).Where(Function(itemRow) String.Compare(itemRow("sales"), If(Not String.IsNullOrEmpty(transferSalesRef), transferSalesRef, line.SalesItemLineDetail.ItemRef.name), True) = 0 AndAlso
                                                                                                                                                            ((Not String.IsNullOrEmpty(transferSalesRef) AndAlso String.Compare(line.SalesItemLineDetail.ItemRef.name, transferSalesRef, True) = 0) OrElse (Not String.IsNullOrEmpty(targetItemId) AndAlso itemRow("itemId") = targetItemId AndAlso String.Compare(itemRow("sales"), line.SalesItemLineDetail.ItemRef.name, True) = 0) OrElse
                                                                                                                                                            String.IsNullOrEmpty(targetItemId)))

                        Dim moRows As DataRow() = _MOs.Rows().Cast(Of System.Data.DataRow).Where(Function(moRow) moRow("oeOrdNo").ToString = oeOrdNo).ToArray()
                        Dim woRows As DataRow() = _WOs.Rows().Cast(Of System.Data.DataRow).Where(Function(woRow) woRow("oeOrdNo").ToString = oeOrdNo).ToArray()
                        If Not copiedMode Then
                            Dim row As System.Data.DataRow = myDS.Tables("SalesOrders").NewRow
                            row("OrderRef") = salesTrans.DocNumber
                            row("TxnId") = salesTrans.Id
                            ' A ShipDate equal to Nothing is the default date, so TxnDate is used
                            ' instead.
                            row("Date") = If(salesTrans.ShipDate <> Nothing, salesTrans.ShipDate, salesTrans.TxnDate)
                            row("Memo") = salesTrans.PrivateNote
                            row("Customer") = salesTrans.CustomerRef.name
                            row("SalesLoc") = salesTrans.DepartmentRef.name
                            row("TxnType") = salesTrans.Type.ToString
                            If moRows.Length > 0 Then
                                ' The header shows only the first linked MO and WO; the detail
                                ' rows list all of them.
                                row("SBMMO") = moRows(0)("mohId")
                                row("SBMMODescr") = moRows(0)("descr")
                            End If
                            If woRows.Length > 0 Then
                                row("SBMWO") = woRows(0)("wohId")
                                row("SBMWODescr") = woRows(0)("wohId@MIWOH>descr")
                            End If
                            myDS.Tables("SalesOrders").Rows.Add(row)
                            copiedMode = True
                        End If

                        Dim dtlrow = myDS.Tables("SODetails").NewRow
                        dtlrow("OrderRef") = salesTrans.DocNumber
                        dtlrow("TxnId") = salesTrans.Id
                        dtlrow("Item") = line.SalesItemLineDetail.ItemRef.name
                        dtlrow("Qty") = line.SalesItemLineDetail.Qty
                        dtlrow("ItemDescr") = line.Description
                        dtlrow("Line") = line.LineNum
                        dtlrow("Date") = If(salesTrans.ShipDate <> Nothing, salesTrans.ShipDate, salesTrans.TxnDate)
                        dtlrow("SBMItem") = srcItemRow("itemId")
                        dtlrow("itemType") = srcItemRow("type")
                        dtlrow("revId") = srcItemRow("revId")
                        dtlrow("TxnType") = salesTrans.Type.ToString
                        If moRows.Length > 0 Then
                            dtlrow("SBMMO") = String.Empty
                            For Each moRow As System.Data.DataRow In moRows
                                If moRow("oeOrdDtLn") = 0 OrElse moRow("oeOrdDtLn") = line.LineNum Then
                                    If dtlrow("SBMMO").Length > 0 Then
                                        dtlrow("SBMMO") &= ", "
                                    End If
                                    dtlrow("SBMMO") &= moRow("mohId")
                                End If
                            Next
                        End If
                        If woRows.Length > 0 Then
                            dtlrow("SBMWO") = String.Empty
                            For Each woRow As System.Data.DataRow In woRows
                                If woRow("oeOrdDtLn") = 0 OrElse woRow("oeOrdDtLn") = line.LineNum Then
                                    If dtlrow("SBMWO").Length > 0 Then
                                        dtlrow("SBMWO") &= ", "
                                        ' WOLine gets a separator at the same points as SBMWO, so
                                        ' its entries line up one-to-one with the work order IDs.
                                        dtlrow("WOLine") &= ", "
                                    End If
                                    dtlrow("SBMWO") &= woRow("wohId")
                                    dtlrow("WOLine") &= woRow("lineNbr")
                                End If
                            Next
                        End If
                        myDS.Tables("SODetails").Rows.Add(dtlrow)
                    Next
                Next
            Next
            If nullDocNumber.Any Then
                MessageBox.Show(MIUtils.MessageReplace(rmLocal, "salesEstimatesReceiptsWithNoNumber", {CStr(nullDocNumber.Count)}), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' An unexpected exception is added to the error table instead of being thrown, and the
            ' Finally block below shows it.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message, "", False)
        Finally
            If MIShowErrors.CheckForErrors(acctXfc.errTable, rmLocal.GetString("errorGettingSalesTransactions"), True, False, "") Then
                ' The errors are cleared only when CheckForErrors returns True, so they are not
                ' shown again on the next rebuild.
                acctXfc.ClearErrors()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same DocNumber|Id|Type key as populateDataTable, from the header cells OrderRef,
    ''' TxnId and TxnType.
    ''' </summary>
    Protected Overrides Function ConstructOeOrdNo(ByRef gr As UltraGridRow) As String
        Return $"{gr.Cells("OrderRef").Value}|{gr.Cells("TxnId").Value}|{gr.Cells("TxnType").Value}"
    End Function

    Private Sub MIQBOSOFinder_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, CType(HelpIndex.MIQBOSOFinder_base, System.Int32))
        ' Marking the event handled stops it from going on to parent controls after the topic is
        ' shown.
        hlpevent.Handled = True
    End Sub

    Private Sub MIQBOSOFinder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("TxnType").Hidden = False
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True
        ' The location filter is shown only when multilocation inventory is on; populateDataTable
        ' applies it only in that case.
        If _qboXfc.UsingMultilocationInventory Then
            acctXfc.FillSalesLocsCombo(cmbFromLocation, True, False)
        Else
            lblFromLocation.Hide()
            cmbFromLocation.Hide()
        End If

        Me.SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = True
        Me.SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True

        ' Every transaction is fetched in one query, so no further batches are loaded.
        btnGetMore.Hide()

    End Sub

End Class
