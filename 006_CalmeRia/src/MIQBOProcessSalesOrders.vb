Imports System.Linq
Imports System.Reflection
Imports System.Runtime.InteropServices.WindowsRuntime
Imports System.Resources
Imports Infragistics.Win.UltraWinGrid
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinEditors
Imports CalmeRia.CalvoVan.Enums
Imports IxviLor.MIPolicy
Imports IxviLor.Client
Imports IxviLor.ClientGlobals
Imports Infragistics

''' <summary>
''' Loads sales estimates, and sales receipts when the checkbox is cleared, into the base form's
''' SalesOrders header table and SODetails line table. Each transaction is identified by the key
''' "DocNumber|Id|Type", which populateDataTable compares against the oeOrdNo of local MO and WO
''' rows and ConstructOeOrdNo rebuilds from a grid row.
''' </summary>
Public Class MIQBOProcessSalesOrders
    Inherits CalmeRia.MIProcessSalesOrders

    ''' <summary>
    ''' Set once in the constructor by casting the inherited acctXfc; CType throws
    ''' InvalidCastException if that object is not an MIQBOInterface.
    ''' </summary>
    Private ReadOnly _qboXfc As CalmeRia.MIQBOInterface
    ''' <summary>
    ''' Replaced by every successful fetch in GetFirst and read by populateDataTable. It holds
    ''' estimates first, then receipts, each group sorted by DocNumber on its own.
    ''' </summary>
    Private Property _salesTransactions As List(Of CalmeRia.CalvoVan.QBOSalesTransaction)
    ''' <summary>
    ''' The item, MO and WO tables are references into MiSourceComponent1.DS, taken in GetFirst
    ''' before the searches that load them. populateDataTable matches against their rows.
    ''' </summary>
    Private _items As DataTable
    Private _MOs As DataTable
    Private _WOs As DataTable

    ''' <summary>
    ''' The cast runs before InitializeComponent, so _qboXfc is already set when the form's Load
    ''' handler uses it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        _qboXfc = CType(acctXfc, MIQBOInterface)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim asm As Assembly = Me.GetType().Assembly
        ' The resource set name is the assembly name plus ".QBORes" plus the upper-cased
        ' three-letter language code. For an English culture this gives "<assembly>.QBOResENG".
        Dim cultureName As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        rmLocal = New ResourceManager(asm.GetName.Name + ".QBORes" + cultureName, asm)
    End Sub


    ''' <summary>
    ''' Declining the prompt returns before logon, and a failed logon or fetch also leaves the
    ''' grid's current rows in place. The Finally block runs on every one of these returns, so
    ''' errors logged by LogOn or the fetch are always reported.
    ''' </summary>
    Public Overrides Sub GetFirst(Optional ByVal confirm As Boolean = False)

        Try
            ' Set before the prompt, so the company name updates even when the user declines.
            companyName.Text = _qboXfc.companyFileName
            If confirm Then
                If MessageBox.Show(rmLocal.GetString("askFetchSalesEstimatesReceipts"), "", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                    Return
                End If


            End If
            ' If logon returns False, nothing below runs and the tables are not rebuilt.
            If _qboXfc.LogOn(False, False) Then

                Dim whereClauseItems As New List(Of String)
                ' Both bounds are inclusive and use yyyy-MM-dd. CDate throws on a value it cannot
                ' convert, and the Catch below records that as an error row.
                whereClauseItems.Add(String.Format("TxnDate >= '{0}'", CDate(fromDate.Value).ToString("yyyy-MM-dd")))
                whereClauseItems.Add(String.Format("TxnDate <= '{0}'", CDate(toDate.Value).ToString("yyyy-MM-dd")))

                ' The same filter and sort are passed to both fetches. Because the receipts are
                ' appended afterwards, the combined list is not sorted by DocNumber as a whole.
                Dim sortInfo As New List(Of CalmeRia.CalvoVan.SortInfo)
                sortInfo.Add(New CalmeRia.CalvoVan.SortInfo With {.PropertyName = "DocNumber", .Direction = CalmeRia.CalvoVan.ListSortDirection.Ascending})

                _salesTransactions = _qboXfc.GetAllSalesTransactions(CalmeRia.CalvoVan.Enums.SalesTransactionTypeEnum.Estimate, _
                                                                   rmLocal.GetString("gettingSalesEstimateData"), whereClauseItems, sortInfo, True)

                ' A Nothing result skips the receipt fetch and the rebuild. _salesTransactions
                ' then stays Nothing until the next successful fetch.
                If _salesTransactions Is Nothing Then
                    Return
                End If
                ' The designer starts this box checked, so receipts are fetched only after the
                ' user clears it. A receipt fetch that returns Nothing is ignored and the
                ' estimates are still shown.
                If Not chkExcludeSalesReceipts.Checked Then
                    Dim salesReceipts = _qboXfc.GetAllSalesTransactions(CalmeRia.CalvoVan.Enums.SalesTransactionTypeEnum.SalesReceipt, _
                                                                       rmLocal.GetString("gettingSalesReceiptData"), whereClauseItems, sortInfo, True)

                    If salesReceipts IsNot Nothing Then
                        _salesTransactions.AddRange(salesReceipts)
                    End If
                End If
                ' Only items whose sales field is neither empty nor a single space are searched,
                ' because lines are matched to items by that field.
                _items = MiSourceComponent1.DS.Tables("MIITEM")
                MiSourceComponent1.FindByRecSearch("MIITEM", "sales <> '' AND sales <> ' '", -1, Nothing, Nothing, False, 5, True, False)

                ' MOs and WOs are limited to rows with an oeOrdNo set, since that is the composite
                ' key populateDataTable compares.
                _MOs = MiSourceComponent1.DS.Tables("MIMOH")
                MiSourceComponent1.FindByRecSearch("MIMOH", "oeOrdNo <> '' AND oeOrdNo <> ' '", -1, Nothing, Nothing, False, 5, True, False)
                _WOs = MiSourceComponent1.DS.Tables("MIWOD")
                MiSourceComponent1.FindByRecSearch("MIWOD", "oeOrdNo <> '' AND oeOrdNo <> ' '", -1, Nothing, Nothing, False, 5, True, False)
                populateDataTable()

            End If
        Catch ex As Exception
            ' The exception message becomes an error row; the Finally block shows it.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message, "", False)
        Finally
            ' The error table is cleared only when CheckForErrors returns True.
            If MIShowErrors.CheckForErrors(acctXfc.errTable, rmLocal.GetString("errorGettingSalesTransactions"), True, False, "") Then
                acctXfc.ClearErrors()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both tables from _salesTransactions. A header row is added only with a
    ''' transaction's first kept detail row, so a transaction with no matching item lines, or with
    ''' all lines excluded, does not appear.
    ''' </summary>
    Private Sub populateDataTable()
        Try
            ' Both tables are emptied, so every call fully replaces the grid's contents.
            myDS.Tables("SODetails").Clear()
            myDS.Tables("SalesOrders").Clear()

            btnGetMore.Hide()
            Dim filteredList = _salesTransactions
            Dim noSalesLocList As New List(Of CalmeRia.CalvoVan.QBOSalesTransaction)
            If _qboXfc.UsingMultilocationInventory Then
                ' With a specific site chosen, only transactions whose DepartmentRef name equals
                ' it are kept. Transactions with no site name are then removed and reported by
                ' count at the end.
                If Not String.IsNullOrEmpty(cmbFromLocation.Value) AndAlso cmbFromLocation.Value.ToString() <> allLocsVal Then
                    filteredList = (From e In filteredList Where e.DepartmentRef.name = cmbFromLocation.Value.ToString()).ToList()
                End If
                ' only include estimates/sales receipts that are missing the DepartmentRef object
                noSalesLocList = (From e In filteredList Where String.IsNullOrEmpty(e.DepartmentRef.name)).ToList()
                If noSalesLocList.Any Then
                    filteredList.RemoveAll(Function(e) String.IsNullOrEmpty(e.DepartmentRef.name))
                End If
            End If

            ' Transactions without a DocNumber are dropped and counted, because DocNumber is the
            ' OrderRef column and the first part of the key.
            Dim noDocNumberList = (From e In filteredList Where String.IsNullOrEmpty(e.DocNumber)).ToList()
            If noDocNumberList.Any Then
                filteredList = (From e In filteredList Where Not String.IsNullOrEmpty(e.DocNumber)).ToList()
            End If


            Dim oeOrdNo As String
            For Each est As CalvoVan.QBOSalesTransaction In filteredList
                ' Inside an interpolated string the enum Type gives its member name. DocNumber
                ' "1001", Id "45" and type Estimate therefore give "1001|45|Estimate", the same
                ' text ConstructOeOrdNo builds from the stored TxnType.
                oeOrdNo = $"{est.DocNumber}|{est.Id}|{est.Type}"
                ' Tracks whether this transaction's header row has been added yet.
                Dim firstOrder As Boolean = False
                For Each l In est.Line.Where(Function(ln) ln.DetailType = CalvoVan.Enums.LineDetailTypeEnum.SalesItemLineDetail AndAlso Not String.IsNullOrEmpty(ln.SalesItemLineDetail.ItemRef.name))
                    ' SanitizeFilter prepares the item name for DataTable.Select. If several local
                    ' items share the sales value, each one produces its own detail row for the
                    ' line.
                    Dim filterStr As String = $"sales = '{SanitizeFilter(l.SalesItemLineDetail.ItemRef.name)}'"

                    Dim itemRows() As DataRow = _items.Select(filterStr)
                    ' With finished goods only, items of any other type are dropped, and their
                    ' lines add no rows.
                    If chkFGOnly.Checked Then
                        itemRows = itemRows.Where(Function(dr) chkFGOnly.Checked AndAlso (dr("type") = IxviLor.Globals.gItemType.FinishedGood)).ToArray()
                    End If

                    For Each itemRow In itemRows
                        ' The MO and WO lists match on the whole transaction key; the line filter
                        ' below narrows them per line.
                        Dim moResultRows = _MOs.Rows.Cast(Of DataRow)().Where(Function(moRow) moRow("oeOrdNo").ToString() = oeOrdNo).ToArray()
                        Dim woResultRows = _WOs.Rows.Cast(Of DataRow)().Where(Function(woRow) woRow("oeOrdNo").ToString() = oeOrdNo).ToArray()

                        Dim newDetailRow As DataRow = myDS.Tables("SODetails").NewRow
                        With newDetailRow
                            .Item("OrderRef") = est.DocNumber
                            .Item("TxnId") = est.Id
                            .Item("Item") = l.SalesItemLineDetail.ItemRef.name
                            .Item("Qty") = l.SalesItemLineDetail.Qty
                            .Item("ItemDescr") = l.Description
                            .Item("Line") = l.LineNum
                            ' Uses ShipDate when it is set, otherwise TxnDate.
                            .Item("Date") = If(est.ShipDate <> Nothing, est.ShipDate, est.TxnDate)
                            .Item("SBMItem") = itemRow("itemId")
                            .Item("itemType") = itemRow("type")
                            .Item("itemTrack") = itemRow("track")
                            .Item("revId") = itemRow("revId")
                            .Item("TxnType") = est.Type.ToString()
                        End With
                        Dim anythingChanged As Boolean = False
                        If moResultRows.Length > 0 Then
                            ' Initialised to an empty string so the Length check and the appends
                            ' below work on a string.
                            newDetailRow.Item("SBMMO") = String.Empty
                            For Each r In moResultRows
                                If r("oeOrdDtLn") = 0 OrElse r("oeOrdDtLn") = l.LineNum Then
                                    If newDetailRow.Item("SBMMO").Length > 0 Then
                                        newDetailRow.Item("SBMMO") &= ", "
                                    End If
                                    newDetailRow.Item("SBMMO") &= r("mohId")
                                    anythingChanged = True
                                End If
                            Next
                        End If
                        If woResultRows.Length > 0 Then
                            newDetailRow.Item("SBMWO") = String.Empty
                            For Each r In woResultRows
                                If r("oeOrdDtLn") = 0 OrElse r("oeOrdDtLn") = l.LineNum Then
                                    ' The separator is added to SBMWO and WOLine together, so the
                                    ' nth WO id lines up with the nth work order line number.
                                    If newDetailRow.Item("SBMWO").Length > 0 Then
                                        newDetailRow.Item("SBMWO") &= ", "
                                        newDetailRow.Item("WOLine") &= ", "
                                    End If
                                    newDetailRow.Item("SBMWO") &= r("wohId")
                                    newDetailRow.Item("WOLine") &= r("lineNbr")
                                    anythingChanged = True
                                End If
                            Next
                        End If
                        ' Equivalent to "not excluding processed, or nothing linked". When
                        ' excluding processed, any line already tied to an MO or WO is skipped.
                        If (chkExcludeProcessed.Checked AndAlso Not anythingChanged) OrElse Not chkExcludeProcessed.Checked Then
                            ' The header's SBMMO and SBMWO show the first match for the whole
                            ' order, whether or not that MO or WO passed this line's filter.
                            If Not firstOrder Then
                                Dim newRow As DataRow = myDS.Tables("SalesOrders").NewRow
                                With newRow
                                    .Item("OrderRef") = est.DocNumber
                                    .Item("TxnId") = est.Id
                                    .Item("Date") = If(est.ShipDate <> Nothing, est.ShipDate, est.TxnDate)
                                    .Item("Memo") = est.PrivateNote
                                    .Item("Customer") = est.CustomerRef.name
                                    .Item("SalesLoc") = est.DepartmentRef.name
                                    .Item("TxnType") = est.Type.ToString()
                                    If moResultRows.Length > 0 Then
                                        .Item("SBMMO") = moResultRows(0)("mohId")
                                        .Item("SBMMODescr") = moResultRows(0)("descr")
                                    End If
                                    If woResultRows.Length > 0 Then
                                        .Item("SBMWO") = woResultRows(0)("wohId")
                                        .Item("SBMWODescr") = woResultRows(0)("wohId@MIWOH>descr")
                                    End If
                                    myDS.Tables("SalesOrders").Rows.Add(newRow)
                                End With
                                firstOrder = True
                            End If
                            myDS.Tables("SODetails").Rows.Add(newDetailRow)
                        End If
                    Next
                Next
            Next
            ' The count messages appear only after the tables are fully rebuilt.
            If noSalesLocList.Any() Then
                MessageBox.Show(MIUtils.MessageReplace(rmLocal, "salesEstimatesReceiptsWithoutSite", CStr(noSalesLocList.Count)), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            If noDocNumberList.Any() Then
                MessageBox.Show(MIUtils.MessageReplace(rmLocal, "salesEstimatesReceiptsWithNoNumber", CStr(noDocNumberList.Count)), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message, "", False)
        Finally
            If MIShowErrors.CheckForErrors(acctXfc.errTable, rmLocal.GetString("errorGettingSalesTransactions"), True, False, "") Then
                acctXfc.ClearErrors()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The site combo is filled only when multilocation inventory is in use; otherwise the combo
    ''' and its label are hidden. GetFirst(True) runs last, so the user is asked before the first
    ''' fetch.
    ''' </summary>
    Private Sub MIQBOProcessSalesOrders_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("TxnType").Hidden = False
        SalesOrdersGrid.DisplayLayout.Bands(0).Columns("SalesLocDesc").Hidden = True
        If _qboXfc.UsingMultilocationInventory() Then
            acctXfc.FillSalesLocsCombo(cmbFromLocation, True, False)
        Else
            lblFromLocation.Hide()
            cmbFromLocation.Hide()
        End If
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLoc").Hidden = True
        SalesOrdersGrid.DisplayLayout.Bands(1).Columns("SalesLocDesc").Hidden = True
        btnGetMore.Hide()
        ' Fixed width and top-left anchor keep the company name clear of the added checkbox.
        companyName.Size = New Size(203, companyName.Height)
        companyName.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        GetFirst(True)
    End Sub
    Private Sub MIQBOProcessSalesOrders_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Me.ShowHelp()
        hlpevent.Handled = True
    End Sub
    ''' <summary>
    ''' Re-runs GetFirst with confirmation after a work order details form closes, so the user can
    ''' reload the links.
    ''' </summary>
    Private Sub MIWorkOrderDetails_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        GetFirst(True)

    End Sub

    ''' <summary>
    ''' Same reload with confirmation after an MO details form closes.
    ''' </summary>
    Private Sub MIMODetails_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        GetFirst(True)

    End Sub
    Private Sub SalesOrdersGrid_ClickCellButton(ByVal sender As Object, ByVal e As CellEventArgs) Handles SalesOrdersGrid.ClickCellButton
        If e.Cell.Column.Key = "OrderRef" Then
            ' Opens the transaction in the accounting service, using the composite key rebuilt
            ' from the clicked row.
            _qboXfc.DisplaySalesOrder(ConstructOeOrdNo(e.Cell.Row), 0)
        End If
    End Sub


    ''' <summary>
    ''' Runs the pre-validation, then logs a level 2 error for every selected detail row with no
    ''' revId. The base CreateWOs runs only when no errors are reported, and False is passed because
    ''' the check has already run here.
    ''' </summary>
    Protected Overrides Sub CreateWOs(Optional ByVal performPreValidationCheck As Boolean = True)
        If CreateWOsPreValidationCheck() Then
            acctXfc.ClearErrors()

            For Each gr As UltraGridRow In GetSelectedDetailRows()
                If IsDBNull(gr.Cells("revId").Value) Then
                    Dim errStr As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "revisionNeededForItemInSalesEstimateReceiptDetail", CStr(gr.Cells("Item").Value), CStr(gr.Cells("OrderRef").Value), CStr(gr.Cells("Line").Value))
                    MIAccountingInterface.InsertErrRow(acctXfc.errTable, 2, "", errStr, 0, "", "", False)
                End If
            Next
            If Not MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "") Then
                MyBase.CreateWOs(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Must produce the same "OrderRef|TxnId|TxnType" format that populateDataTable uses to find
    ''' linked MOs and WOs.
    ''' </summary>
    Protected Overrides Function ConstructOeOrdNo(ByRef gr As UltraGridRow) As String
        Return $"{gr.Cells("OrderRef").Value}|{gr.Cells("TxnId").Value}|{gr.Cells("TxnType").Value}"
    End Function
    ''' <summary>
    ''' Opens the help topic for this screen from the shared help file.
    ''' </summary>
    Public Overrides Sub ShowHelp()
        System.Windows.Forms.Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIQBOProcessSalesOrders_base)
    End Sub
    ''' <summary>
    ''' Simply returns the base result; populateDataTable uses it on item names before
    ''' DataTable.Select.
    ''' </summary>
    Protected Overrides Function SanitizeFilter(ByVal str As String) As String
        Return MyBase.SanitizeFilter(str)
    End Function

End Class
