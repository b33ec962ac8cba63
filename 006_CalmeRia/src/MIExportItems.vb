Imports IxviLor.Client.MIUltraDataGrid
Imports IxviLor.NetControlLibrary
Imports CalmeRia.MIAccountingInterface
Imports IxviLor.ClientGlobals.MIGlobals
Imports IxviLor.ClientGlobals.MIUtils
Imports IxviLor.ClientGlobals.MIConfigManager
Imports IxviLor.TblDefManager.MITblDefManager
Imports IxviLor.ClientGlobals
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Lists manufacturing items or bill-of-materials component lines in one grid, sends the selected
''' rows to the accounting package as inventory items copied from a chosen template item, and writes
''' each returned item reference back into the item's sales field.
''' </summary>
Public Class MIExportItems
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Resource strings for messages, taken from the accounting interface on load; the export's
    ''' "nothing selected" and completion messages read from it.
    ''' </summary>
    Dim rmCommon As System.Resources.ResourceManager
    ''' <summary>
    ''' Interface created on load and used for the display name, the template mask, the paging limit
    ''' and the help topic; the export creates and disposes its own separate instance.
    ''' </summary>
    Dim acctXfc As MIAccountingInterface
    ''' <summary>
    ''' Accounting reference of the template item, set by the find button or when the template box
    ''' is validated; the export refuses to run while it is blank or not found in the accounting
    ''' package.
    ''' </summary>
    Dim templateSalesItem As String


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' acctXfc must be created before SetGridForItems runs, because that method checks the
    ''' interface type to choose a page size.
    ''' </summary>
    Private Sub MIExportItems_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        acctXfc = CreateAccountingInterface()
        If acctXfc Is Nothing Then
            Me.Close()
            Exit Sub
        End If
        rmCommon = acctXfc.rmCommon
        SetGridForItems()
        Text &= acctXfc.InterfaceDisplayName()
        Label1.Text = acctXfc.InterfaceDisplayName() + " " + Label1.Text
        templateItem.InputMask = acctXfc.GetSalesItemMask()
        chkUpdateExistingItems.Text &= acctXfc.InterfaceDisplayName()
    End Sub
    ''' <summary>
    ''' Loads MIITEM into the grid; the toolbar gets the same base filter, so its searches stay
    ''' within the mapped or non-mapped choice.
    ''' </summary>
    Private Sub SetGridForItems()
        ItemsDataGrid.DataSource = Nothing
        ' Eight column definitions, indices 0 to 7.
        Dim gridstruct(7) As DataGridCtl
        gridstruct(0) = New DataGridCtl("MIITEM", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, True, 0, False, Nothing, False, False, False, False)
        gridstruct(1) = New DataGridCtl("MIITEM", "descr", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, True, 0, False, Nothing, False, False, False, False)
        gridstruct(2) = New DataGridCtl("MIITEM", "type", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(3) = New DataGridCtl("MIITEM", "status", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(4) = New DataGridCtl("MIITEM", "ref", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(5) = New DataGridCtl("MIITEM", "pick", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(6) = New DataGridCtl("MIITEM", "sales", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(7) = New DataGridCtl("MIITEM", "uOfM", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        ' When checked, only items with an empty sales reference (not yet mapped) are shown;
        ' otherwise every item with an itemId is shown.
        Dim baseFilter As String = "MIITEM.sales = ''"
        If Not chkOnlySHowNonMapped.Checked Then
            baseFilter = "MIITEM.itemId <> ''"
        End If
        ' Page size stays 0 for every interface except QBO, where it is the smaller of the
        ' configured page size and the interface's export maximum, e.g. 500 and 100 give 100.
        Dim pageSize As Integer = 0
        If TypeOf acctXfc Is MIQBOInterface Then
            pageSize = Math.Min(MIConfigManager.GetPageSize(True), DirectCast(acctXfc, MIQBOInterface).MaximumExportRecordsPerPage)
        End If
        MiSourceComponent1.FindByRecSearch("MIITEM", baseFilter, pageSize, Nothing, Nothing, False, 5, True, False)
        ItemsDataGrid.SetContext(MiSourceComponent1, "MIITEM", gridstruct, False, Nothing, -1, Nothing, False, True, Nothing, "", True, False, False, True, "", False)
        ItemsFindToolbar.SetContext(ItemsDataGrid, baseFilter, True, False, True, False, True, False, True, True, False, Nothing)
        ' Whole rows can be multi-selected without limit, and cells and columns cannot be
        ' selected, so Selected.Rows is the export list.
        ItemsDataGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
        ItemsDataGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 0 'no limit to selected rows

        ItemsDataGrid.DisplayLayout.Bands(0).Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        ItemsDataGrid.DisplayLayout.Bands(0).Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
    End Sub
    ''' <summary>
    ''' Same as SetGridForItems but lists MIBOMD lines, showing the component's item fields through
    ''' the partId@MIITEM lookups that the designer's implicit list provides; the page size is
    ''' always 0.
    ''' </summary>
    Private Sub SetGridForBOMComponents()
        ItemsDataGrid.DataSource = Nothing
        Dim gridstruct(10) As DataGridCtl
        gridstruct(0) = New DataGridCtl("MIBOMD", "bomItem", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, True, 0, False, Nothing, False, False, False, False)
        gridstruct(1) = New DataGridCtl("MIBOMD", "bomRev", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, True, 0, False, Nothing, False, False, False, False)
        gridstruct(2) = New DataGridCtl("MIBOMD", "lineNbr", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(3) = New DataGridCtl("MIBOMD", "partId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(4) = New DataGridCtl("MIBOMD", "partId@MIITEM>descr", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(5) = New DataGridCtl("MIBOMD", "partId@MIITEM>type", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(6) = New DataGridCtl("MIBOMD", "partId@MIITEM>status", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(7) = New DataGridCtl("MIBOMD", "partId@MIITEM>ref", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(8) = New DataGridCtl("MIBOMD", "partId@MIITEM>pick", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(9) = New DataGridCtl("MIBOMD", "partId@MIITEM>sales", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        gridstruct(10) = New DataGridCtl("MIBOMD", "partId@MIITEM>uOfM", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)
        ' In this mode the mapped test is made on the component item's sales reference, not on the
        ' BOM line itself.
        Dim baseFilter As String = "[partId@MIITEM>sales] = ''"
        If Not chkOnlySHowNonMapped.Checked Then
            baseFilter = "MIBOMD.partId <> ''"
        End If

        MiSourceComponent1.FindByRecSearch("MIBOMD", baseFilter, 0, Nothing, Nothing, False, 5, True, False)
        ItemsDataGrid.SetContext(MiSourceComponent1, "MIBOMD", gridstruct, False, Nothing, -1, Nothing, False, True, Nothing, "", True, False, False, True, "", False)
        ItemsFindToolbar.SetContext(ItemsDataGrid, baseFilter, True, False, True, False, True, False, True, True, False, Nothing)
        ItemsDataGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
        ItemsDataGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 0 'no limit to selected rows

        ItemsDataGrid.DisplayLayout.Bands(0).Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        ItemsDataGrid.DisplayLayout.Bands(0).Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the selection and template, logs on, sends each selected item with a progress window,
    ''' logs off, then saves the returned references only when the accounting side reported no
    ''' errors.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        If ItemsDataGrid.Selected.Rows.Count = 0 Then
            MessageBox.Show(rmCommon.GetString("selectItemRowFirst"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' A failed interface creation or logon closes the whole form; the Using block disposes
            ' this instance on every exit path.
            Using acctXfc As MIAccountingInterface = CreateAccountingInterface()
                If acctXfc Is Nothing Then
                    Me.Close()
                    Exit Sub
                End If

                Dim bLogOn As Boolean = acctXfc.LogOn(False, False)
                If Not bLogOn Then
                    Me.Close()
                    Exit Sub
                End If
                Dim _templSaleItem As String = templateSalesItem
                ' Returning here also skips the refresh at the end of this method.
                If _templSaleItem Is Nothing OrElse _templSaleItem.Trim.Length = 0 OrElse acctXfc.GetSalesItem(_templSaleItem) Is Nothing Then
                    MessageBox.Show(acctXfc.rmLocal.GetString("templateItemNotFound"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Dim msgElems(0) As String

                Dim itemCount As Integer = 0

                Using ConnectStatus As New MIConnectStatus(acctXfc.InterfaceDisplayName())
                    ConnectStatus.Show()
                    Dim ProgressPct As Double
                    ' In BOM mode the grid holds MIBOMD rows, but the cost, description and sales
                    ' fields come from MIITEM, so the MIITEM records for the selected parts are
                    ' loaded first with an IN list, e.g. parts A and O'B give itemId IN ('A',
                    ' 'O''B'), doubling quotes.
                    If ItemsDataGrid.DataMember = "MIBOMD" Then
                        Dim _bcFilter As String = "itemId IN ("
                        Dim _first As Boolean = True
                        For Each _row As UltraGridRow In ItemsDataGrid.Selected.Rows
                            If _first Then
                                _first = False
                            Else
                                _bcFilter &= ", "
                            End If
                            _bcFilter &= String.Format("'{0}'", Convert.ToString(_row.Cells("partId").Value).Replace("'", "''"))
                        Next
                        _bcFilter &= ")"
                        MiSourceComponent1.FindByRecSearch("MIITEM", _bcFilter, 0, Nothing, Nothing, False, 5, True, False)
                    End If
                    For Each GridRow As UltraGridRow In ItemsDataGrid.Selected.Rows
                        Dim _itemId As String
                        Dim _uofm As String
                        If ItemsDataGrid.DataMember = "MIBOMD" Then
                            _itemId = GridRow.Cells("partId").Value
                            _uofm = GridRow.Cells("partId@MIITEM>uOfM").Value
                        Else
                            _itemId = GridRow.Cells("itemId").Value
                            _uofm = GridRow.Cells("uOfM").Value
                        End If
                        ' The item is looked up by key in the loaded MIITEM table; rows with no
                        ' match are skipped and are not counted in itemCount.
                        Dim miRow As DataRow = MiSourceComponent1.DS.Tables("MIITEM").Rows.Find(_itemId)
                        If miRow IsNot Nothing Then
                            msgElems(0) = GetFormattedStringFromFieldMask("MIITEM", "itemId", _itemId, True)
                            itemCount += 1
                            ' Percentage of selected rows done so far, e.g. the 3rd of 4 rows
                            ' gives 75; skipped rows keep it from reaching 100.
                            ProgressPct = itemCount / ItemsDataGrid.Selected.Rows.Count * 100
                            ConnectStatus.UpdateStatus(MessageReplace(acctXfc.rmLocal, "exportingStatus", msgElems), CInt(ProgressPct))
                            Dim iCost As Decimal
                            ' Standard cost is sent when the cost method option is FIFO standard,
                            ' otherwise average cost.
                            If MIConfigManager.Options("costMethod") = gCostMethod.fIFOStd Then
                                iCost = miRow.Item("cStd")
                            Else
                                iCost = miRow.Item("cAvg")
                            End If
                            Dim salesItem As String
                            ' An item that already has a sales reference is sent under that
                            ' reference, which with the update checkbox set can update the
                            ' existing accounting item; otherwise the itemId is used.
                            If Not IsDBNull(miRow.Item("sales")) AndAlso CStr(miRow.Item("sales")).Trim.Length > 0 Then
                                salesItem = acctXfc.AddInventoryItem(miRow.Item("sales"), miRow.Item("descr"), iCost, _uofm, _templSaleItem, chkUpdateExistingItems.Checked, miRow.Item("xdesc"))
                            Else
                                salesItem = acctXfc.AddInventoryItem(_itemId, miRow.Item("descr"), iCost, _uofm, _templSaleItem, chkUpdateExistingItems.Checked, miRow.Item("xdesc"))
                            End If
                            ' A returned reference is stored in the row's sales field; Nothing
                            ' leaves the row unchanged.
                            If salesItem IsNot Nothing Then
                                miRow.BeginEdit()
                                miRow.Item("sales") = salesItem
                                miRow.EndEdit()
                            End If
                        End If
                        ' Closing the progress window counts as cancel: the interface is told to
                        ' abort and the loop stops, and references already written to rows are
                        ' still saved below.
                        If Not ConnectStatus.Visible Then
                            acctXfc.UserAbort()
                            Exit For
                        End If
                    Next
                End Using
                ' Logged off before the error check, so the session ends even when the results are
                ' not saved.
                acctXfc.LogOff(False)

                Dim _bSuccess As Boolean = False
                ' References are saved only when the accounting error table is clear, and the
                ' database update is skipped when no row changed; the completion message needs
                ' both checks to pass.
                If Not MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "") Then
                    If MiSourceComponent1.DS.Tables("MIITEM").GetChanges() IsNot Nothing Then
                        MiSourceComponent1.Update()
                        If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(MiSourceComponent1.ErrorTable, Me.Text, True, False, "") Then
                            _bSuccess = True
                        End If
                    Else
                        _bSuccess = True
                    End If
                End If
                If _bSuccess Then
                    ' Resized to two elements for the item count and the interface name in the
                    ' completion message.
                    ReDim msgElems(1)
                    msgElems(0) = itemCount.ToString
                    msgElems(1) = acctXfc.InterfaceDisplayName()
                    MessageBox.Show(MessageReplace(rmCommon, "MIExportItems.completion", msgElems), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Using
        End If
        ' Exported items now have a sales reference, so they no longer match the non-mapped filter
        ' and must drop out of the grid.
        If chkOnlySHowNonMapped.Checked Then
            'refresh data that we exported which no longer matches filter
            ItemsFindToolbar.DoFind()
        End If
    End Sub

    ''' <summary>
    ''' Picks the template from the accounting package's own item lookup; the raw reference is kept
    ''' in templateSalesItem and its displayable form is shown in the box.
    ''' </summary>
    Private Sub btnFindInQB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindInQB.Click
        Dim isi As String = MIAccountingInterface.FindSalesItem(System.DBNull.Value, gItemTrack.Disabled, Nothing, True)
        If isi IsNot Nothing Then
            templateSalesItem = isi
            templateItem.Value = DisplayableSalesItem(isi)
        End If
    End Sub

    ''' <summary>
    ''' Adds every grid row to the selection, so Export sends all of them.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ItemsDataGrid.Selected.Rows.AddRange(ItemsDataGrid.Rows.All)
    End Sub

    ''' <summary>
    ''' Chooses the help topic by the type of the load-time interface, starting from the QB topic
    ''' when no type matches.
    ''' </summary>
    Private Sub MIExportItemsToQB_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Dim strTopicInFile As String = HelpIndex.MIExportIemsToQB_base
        If TypeOf acctXfc Is MIQBInterface Then
            strTopicInFile = HelpIndex.MIExportIemsToQB_base
        ElseIf TypeOf acctXfc Is MISBAInterface Then
            strTopicInFile = HelpIndex.MIExportIemsToSBA_base
        ElseIf TypeOf acctXfc Is MISAEInterface Then
            strTopicInFile = HelpIndex.MIExportIemsToSAE_base
        ElseIf TypeOf acctXfc Is LorsaNix Then
            strTopicInFile = HelpIndex.MIExportIemsToSSA_base
        ElseIf TypeOf acctXfc Is MISPTInterface Then
            strTopicInFile = HelpIndex.MIExportIemsToSPT_base
        ElseIf TypeOf acctXfc Is MIIntacctInterface Then
            strTopicInFile = HelpIndex.MIExportIemsToIntacct_base
        ElseIf TypeOf acctXfc Is MIQBOInterface Then
            strTopicInFile = HelpIndex.MIExportItemsToQBO_base
        End If
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, strTopicInFile)
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' Runs only after the grid has been loaded once; the base filter strings set here must stay
    ''' the same as those in SetGridForItems and SetGridForBOMComponents.
    ''' </summary>
    Private Sub chkOnlySHowNonMapped_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOnlySHowNonMapped.CheckedChanged
        If ItemsDataGrid.DataSource IsNot Nothing Then
            ' Reloads the grid for the current mode with the new filter before the toolbar runs
            ' its find.
            setGrid()   'explicitly requery based on changes in display
            If showBOMParts.Checked Then
                If chkOnlySHowNonMapped.Checked Then
                    Dim baseFilter As String = "[partId@MIITEM>sales] = ''"
                    ItemsFindToolbar.SetBaseFilter(baseFilter)
                Else
                    Dim baseFilter As String = "MIBOMD.partId <> ''"
                    ItemsFindToolbar.SetBaseFilter(baseFilter)
                End If
            Else
                If chkOnlySHowNonMapped.Checked Then
                    Dim baseFilter As String = "MIITEM.sales = ''"
                    ItemsFindToolbar.SetBaseFilter(baseFilter)
                Else
                    Dim baseFilter As String = "MIITEM.itemId <> ''"
                    ItemsFindToolbar.SetBaseFilter(baseFilter)
                End If
            End If
            ItemsFindToolbar.DoFind()
        End If

    End Sub

    ''' <summary>
    ''' The radio buttons raise this on both check and uncheck, and setGrid reads showBOMParts to
    ''' choose the mode.
    ''' </summary>
    Private Sub showBOMParts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showBOMParts.CheckedChanged
        setGrid()

    End Sub

    ''' <summary>
    ''' A click keeps the caret and selection within the characters actually typed.
    ''' </summary>
    Private Sub templateItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles templateItem.Click
        BoundMSSelection(False)
    End Sub

    ''' <summary>
    ''' Focus selects all typed characters and leaves out the empty mask positions after them.
    ''' </summary>
    Private Sub templateItem_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles templateItem.GotFocus
        BoundMSSelection(True)
    End Sub

    ''' <summary>
    ''' The shown text is parsed back into an accounting reference; a DBNull value leaves
    ''' templateSalesItem with its previous value.
    ''' </summary>
    Private Sub templateItem_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles templateItem.Validated
        If templateItem.Value IsNot System.DBNull.Value Then
            templateSalesItem = ParseSalesItem(CStr(templateItem.Value), System.DBNull.Value, gItemTrack.Disabled)
        End If
    End Sub
    Private Sub setGrid()
        If showBOMParts.Checked Then
            SetGridForBOMComponents()
        Else
            SetGridForItems()
        End If
    End Sub

#Region "Code to fix selection bug in Infragistics.Win.UltraWinMaskedEdit.UltraTextEditorUIElement"
    ''' <summary>
    ''' Finds iLastChar, one past the last filled display character, then either selects 0 to
    ''' iLastChar or clamps the current selection to it, e.g. with "AB12" typed iLastChar is 4, a
    ''' caret at 7 moves to 4, and start 2 with length 5 becomes length 2; an empty box leaves
    ''' iLastChar at 0.
    ''' </summary>
    Private Sub BoundMSSelection(ByVal autoSelect As Boolean)
        Dim iSelStart As Integer = templateItem.SelectionStart
        Dim iSelLen As Integer = templateItem.SelectionLength
        ' The selection is cleared before the new start and length are set.
        templateItem.SelectionLength = 0
        templateItem.SelectionStart = 0
        Dim iLastChar As Integer
        For i As Integer = templateItem.DisplayChars.Count - 1 To 0 Step -1
            If templateItem.DisplayChars.Item(i).Char <> Nothing Then
                iLastChar = i + 1
                Exit For
            End If
        Next
        If autoSelect Then
            iSelStart = 0
            iSelLen = iLastChar
        ElseIf iSelStart > iLastChar Then
            iSelStart = iLastChar
            iSelLen = 0
        ElseIf iSelStart + iSelLen > iLastChar Then
            iSelLen = iLastChar - iSelStart
        End If
        templateItem.SelectionStart = iSelStart
        templateItem.SelectionLength = iSelLen
    End Sub
#End Region
End Class
