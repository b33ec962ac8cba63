Option Explicit On

Imports System.Data
Imports Infragistics.Win
Imports IntacctAPI
Imports CalmeRia.MIIntacctInterface
Imports IxviLor
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MIEditControl
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.TblDefManager

''' <summary>
''' Lists cloud inventory items in the grid and imports the selected ones into the MIITEM table,
''' with optional BOMs for assemblies. Every lookup runs against one cached item list that is
''' fetched on first use. The constructor's mode picks which buttons appear. Import and BOM creation
''' count their results in the base-class counters importedItems, newItemsImported and importedBOMs.
''' </summary>
Public Class MIIntacctItemFinder
    Inherits MIAccountingItemFinder

#Region "local vars"

    ''' <summary>
    ''' The single revision used for every BOM header and detail row created here. It is also the
    ''' value written to the parent item's revId. The inactive-component error messages quote it
    ''' too.
    ''' </summary>
    Private Const BOM_REV = "0"
    ''' <summary>
    ''' Counts rows added by the current PopulateDataTable pass. It is reset to 0 at the start of
    ''' each pass and is not incremented when the page size is ignored.
    ''' </summary>
    Private _currentReturned As Integer
    ''' <summary>
    ''' The paging limit. It starts at MAX_RETURNED and grows by MAX_RETURNED on each Get More
    ''' click. Nothing here shrinks it again, so a new Find keeps the enlarged limit.
    ''' </summary>
    Private _currentReturnable As Integer
    ''' <summary>
    ''' Lazily filled cache of every cloud item. Search, range import, description lookup, BOM
    ''' creation and the inactive-part check all read from it.
    ''' </summary>
    Private _ICItemList As List(Of Item) = Nothing
    ''' <summary>
    ''' The Find button's designer X position, captured in the constructor before
    ''' findType_ValueChanged can move the button.
    ''' </summary>
    Private btnFindXLoc As Integer
    ''' <summary>
    ''' The same object as acctXfc, typed as MIIntacctInterface so the connection-status calls can
    ''' be made.
    ''' </summary>
    Private _interface As MIIntacctInterface = CType(acctXfc, MIIntacctInterface)
    Private _isTemplate As Boolean
    ''' <summary>
    ''' Ensures the invalid-component-type notice in CreateBOM is shown at most once per dialog
    ''' instance, however many BOMs are built.
    ''' </summary>
    Private _hasBeenWarned As Boolean = False

#End Region


#Region "Properties, Constructors, and Load"

    Private ReadOnly Property ICItemList() As List(Of Item)
        Get
            ' Loads the cache only once. Later calls return the same list, including the list left
            ' after template filtering.
            If _ICItemList Is Nothing Then
                Try
                    _interface.ChangeConnectionStatus(rmLocal.GetString("gettingICItemData"), 0)
                    ' Integer.MaxValue is passed as the limit, so the whole item set is fetched in
                    ' one call and paging happens only locally in PopulateDataTable.
                    _ICItemList = CType(acctXfc, MIIntacctInterface).GetICItems(Integer.MaxValue)
                    If _isTemplate Then
                        ' In template mode, items of type IC are removed from the cache, so they
                        ' can never be listed, searched or range-imported.
                        _ICItemList.RemoveAll(Function(i) i.Type = Item.ItemType.IC)
                    End If
                Finally
                    ' The Finally always closes the status window and reports any errors queued in
                    ' errTable, even when GetICItems throws. Errors are cleared only after
                    ' CheckForErrors reports them, so they are not shown again.
                    _interface.CloseConnectionStatus()
                    If MIShowErrors.CheckForErrors(acctXfc.errTable, rmLocal.GetString("errorGettingICItemData"), True, False, "") Then
                        acctXfc.ClearErrors()
                    End If
                End Try
            End If
            Return _ICItemList
        End Get
    End Property

    ''' <summary>
    ''' Mode 1 configures the dialog for importing; any other mode configures it for selection only.
    ''' A non-Nothing dialogTitle replaces the designer caption.
    ''' </summary>
    Public Sub New(ByVal mode As Integer, Optional dialogTitle As String = Nothing, Optional isTemplate As Boolean = False)
        MyBase.New(mode)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim thisExec = Me.GetType().Assembly
        Dim twoLetterLanguage = Application.CurrentCulture.ThreeLetterISOLanguageName().ToUpper()
        ' The resource base name is the assembly name plus ".IntacctRes" plus the uppercased
        ' three-letter ISO language of the current culture. For an English culture that gives
        ' "<assembly>.IntacctResENG".
        rmLocal = New System.Resources.ResourceManager(thisExec.GetName().Name & ".IntacctRes" & twoLetterLanguage, thisExec)
        If dialogTitle IsNot Nothing Then
            Me.Text = dialogTitle
        End If
        btnFindXLoc = btnFind.Location.X
        ' The first page shows at most MAX_RETURNED rows.
        _currentReturnable = MAX_RETURNED
        _isTemplate = isTemplate
        ' The Import Range button is hidden in both branches. findType_ValueChanged shows it
        ' later, and only in mode 1 while Range is selected.
        If mode = ItemFinderMode.Import Then
            btnSelect.Hide()
            btnImportRange.Hide()
        Else
            btnImport.Hide()
            btnImportRange.Hide()
            templateItemId.Hide()
            useTemplate.Hide()
            btnSelectAll.Hide()
        End If
    End Sub
#End Region

#Region "Find Functions"

    Private Sub MIIntacctItemFinder_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Without a logged-on accounting session the dialog closes during Load, so the grid setup
        ' and the location combo are skipped.
        If acctXfc.IsLoggedOn Then
            inventoryGrid.DisplayLayout.Bands(0).Columns("Price").Hidden = True
            inventoryGrid.DisplayLayout.Bands(0).Columns("DispFullName").Hidden = True
            inventoryGrid.DisplayLayout.Bands(0).Columns("OnHand").Hidden = True
            inventoryGrid.DisplayLayout.Bands(0).Columns("friendlytrack").Hidden = True
            ' The Name column carries the cloud item ID, so it is relabelled to match what
            ' PopulateDataTable writes into it.
            inventoryGrid.DisplayLayout.Bands(0).Columns("Name").Header.Caption = "Item ID"

            If acctXfc IsNot Nothing Then
                ' Fills the location filter that PopulateDataTable compares against
                ' acctXfc.allLocsVal.
                acctXfc.FillSalesLocsCombo(cmbFromLocation, True, False)
            End If
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uses the current search text if there is any. Otherwise it lists the whole cache, still
    ''' subject to the location filter and page limit.
    ''' </summary>
    Protected Overrides Sub GetFirst()
        If findText.Text.Length > 0 Then
            DoFind()
        Else
            PopulateDataTable(ICItemList)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds salesItemTable from scratch on every call. Rows are first restricted to items
    ''' stocked at the selected location, then capped at _currentReturnable unless IgnorePageSize is
    ''' True.
    ''' </summary>
    Private Sub PopulateDataTable(tItemList As List(Of Item), Optional IgnorePageSize As Boolean = False)
        _currentReturned = 0
        salesItemTable.Clear()
        btnGetMore.Hide()
        ' When a specific location is chosen, only items whose Locations contain that ID are kept.
        ' The "all locations" value passes the list through unchanged.
        Dim filteredList = If(cmbFromLocation.Value <> acctXfc.allLocsVal,
            tItemList.Where(Function(i) i.Locations.Any(Function(l) l.ID = cmbFromLocation.Value)),
            tItemList)

        Dim newRow As DataRow
        For Each curr_item As Item In filteredList
            ' The cap is checked before a row is added. For example, with _currentReturnable at
            ' twice MAX_RETURNED, rows are taken from the start of the list again until that many
            ' have been added.
            If Not IgnorePageSize AndAlso _currentReturned = _currentReturnable Then
                ' Get More is offered when the whole cache is larger than the number of rows
                ' shown, whatever the location or search filter left.
                If ICItemList.Count > _currentReturned Then
                    btnGetMore.Show()
                    Exit For
                Else
                    Exit For
                End If
            End If
            ' Item types not named in the Select Case fall back to the inventory item type name.
            Dim itemType = AccountingItemTypes.inventoryItem
            Select Case curr_item.Type
                Case Item.ItemType.Inventory : itemType = AccountingItemTypes.inventoryItem
                Case Item.ItemType.IC : itemType = AccountingItemTypes.inventoryAssembly
                Case Item.ItemType.NonInventory : itemType = AccountingItemTypes.nonInventoryItem
            End Select

            newRow = salesItemTable.NewRow
            ' FullName and Name both hold the raw cloud ID. Import later cleans Name for the IxviLor
            ' key and keeps FullName for the sales link and cache lookups.
            newRow("FullName") = curr_item.ID
            newRow("Name") = curr_item.ID
            newRow("descr") = curr_item.Name
            newRow("StockUOfM") = curr_item.Unit
            newRow("Type") = AccountingItemTypeNames(itemType)
            ' Stored as a Boolean. Import turns it back into an active or inactive MIITEM status.
            newRow("Active") = curr_item.Status = Item.StatusType.Active
            newRow("Cost") = curr_item.Cost

            ' The AsAssembly flag drives assembly typing and BOM creation during import. It is
            ' written only if the base table defines that column.
            If newRow.Table.Columns.Contains("AsAssembly") Then newRow("AsAssembly") = curr_item.Type = Item.ItemType.IC

            salesItemTable.Rows.Add(newRow)
            If Not IgnorePageSize Then
                _currentReturned += 1
            End If
        Next
    End Sub


    ''' <summary>
    ''' Enlarges the page and reruns the current search, so the next page is shown together with all
    ''' earlier rows.
    ''' </summary>
    Private Sub btnGetMore_Click(sender As Object, e As EventArgs) Handles btnGetMore.Click
        _currentReturnable += MAX_RETURNED
        DoFind()
    End Sub
    Protected Sub DoFind()
        ' Only spaces are trimmed. Both the pattern and the IDs are lowercased, which makes every
        ' match case-insensitive.
        Dim startsWith As String = findText.Text.Trim(" ").ToLower()
        Dim tList As New List(Of Item)
        Me.Cursor = Cursors.WaitCursor
        If startsWith.Length > 0 Then
            ' findType allows free typing. Any value other than the four named filters, including
            ' "All", lists the whole cache.
            Select Case findType.Value
                Case "StartsWith"
                    tList.AddRange(ICItemList.Where(Function(tItem) tItem.ID.Length >= startsWith.Length AndAlso
                                tItem.ID.ToLower.StartsWith(startsWith)))
                Case "Contains"
                    tList.AddRange(ICItemList.Where(Function(tItem) tItem.ID.Length >= startsWith.Length AndAlso
                                tItem.ID.ToLower.Contains(startsWith)))
                Case "EndsWith"
                    tList.AddRange(ICItemList.Where(Function(tItem) tItem.ID.Length >= startsWith.Length AndAlso
                                tItem.ID.ToLower.EndsWith(startsWith)))
                Case "Range"
                    ' The search text is the lower bound and findTo the upper bound. Both are
                    ' lowercased to match how DoItemRangeFilter compares IDs.
                    tList = DoItemRangeFilter(startsWith, findTo.Text.ToLower().Trim())
                Case Else
                    tList = ICItemList
            End Select
            PopulateDataTable(tList)
        Else
            ' An empty search lists everything regardless of the selected find type.
            PopulateDataTable(ICItemList)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Keeps cached items whose lowercased ID falls between the two bounds, inclusive. Callers pass
    ''' bounds that are already lowercased. IDs shorter than the lower bound are skipped: with
    ''' bounds "ab" to "b", the ID "b" is excluded because its length 1 is below 2.
    ''' </summary>
    Public Function DoItemRangeFilter(tFrom As String, tTo As String) As List(Of Item)
        Dim listRtrn As New List(Of Item)
        Dim str As String
        For Each i In ICItemList
            str = i.ID
            If str.Length >= tFrom.Length Then
                If str.ToLower >= tFrom And str.ToLower <= tTo Then listRtrn.Add(i)
            End If
        Next
        Return listRtrn
    End Function

    Private Sub findType_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles findType.ValueChanged
        ' Range mode shows the To field and puts Find back at its original X. The other modes hide
        ' the To field and move Find into its place.
        If findType.Value = "Range" Then
            btnFind.Location = New Point(btnFindXLoc, btnFind.Location.Y)
            ToLabel.Show()
            findTo.Show()
            ' Range import is offered only in mode 1, the import mode set up by the constructor.
            If fmode = ItemFinderMode.Import Then
                btnImportRange.Show()
            End If
        Else
            btnFind.Location = findTo.Location
            ToLabel.Hide()
            findTo.Hide()
            btnImportRange.Hide()
        End If
    End Sub
    Private Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click
        DoFind()
    End Sub
    Private Sub findText_KeyPress(sender As Object, e As KeyPressEventArgs) Handles findText.KeyPress
        'if you hit enter, then the find button is clicked!
        If e.KeyChar = Convert.ToChar(13) Then
            ' Reuses the Find click handler, so pressing Enter and clicking Find run the same
            ' search.
            Me.btnFind_Click(sender, e)
        End If
    End Sub
    Private Sub findTo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles findTo.KeyPress
        'if you hit enter, then the find button is clicked!
        If e.KeyChar = Convert.ToChar(13) Then
            ' Enter in the upper-bound field also runs the current find, which uses findTo only
            ' when Range is selected.
            Me.btnFind_Click(sender, e)
        End If
    End Sub

#End Region

    Private Sub MIIntacctItemFinder_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ' Import visibility follows the constructor mode, so it selects the import help topic or
        ' the base help topic.
        If btnImport.Visible Then
            Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MIIntacctItemFinder_import)
        Else
            Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MIIntacctItemFinder_base)
        End If
        ' Marks the request handled so the default help processing does not also run.
        hlpevent.Handled = True
    End Sub

    Private Sub btnImportRange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImportRange.Click
        ' Uses the same lowercased bounds as a Range find, but the page size is ignored below, so
        ' every match is imported, not just the visible page.
        Dim tList = DoItemRangeFilter(findText.Text.Trim(" ").ToLower, findTo.Text.ToLower().Trim())
        inventoryGrid.BeginUpdate()
        Try
            ' The rebuilt table still applies the location filter, so only range matches stocked at
            ' the chosen location are selected.
            PopulateDataTable(tList, True)
            ' Selects every grid row so that ImportSelectedItems treats the whole range as the user's
            ' selection. That method closes the dialog when it finishes.
            inventoryGrid.Selected.Rows.AddRange(CType(inventoryGrid.Rows.All, UltraWinGrid.UltraGridRow()))
            ImportSelectedItems()
        Finally
            inventoryGrid.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Writes each selected row as a new MIITEM record, saving one row at a time. Assemblies that
    ''' pass the inactive-component rules can then have their BOMs built. It always ends by closing
    ''' the dialog, except when the user stops during BOM creation.
    ''' </summary>
    Protected Overrides Sub ImportSelectedItems()
        If inventoryGrid.Selected.Rows.Count = 0 Then
            MessageBox.Show(rmCommon.GetString("selectItemRowFirst"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Permission 5 gates item import. On failure, nothing has been counted or changed yet.
        If MIPermissions.CheckPermission(5, True) = False Then
            Exit Sub
        End If
        ' The existence check below reads into this same table, and new rows are added to it.
        Dim destDataTable As DataTable = source.DS.Tables("MIITEM")

        importedItems = 0
        newItemsImported = 0
        importedBOMs = 0
        Dim anyAsmsToProcess As Boolean

        Dim totalSelectedRows As Integer = inventoryGrid.Selected.Rows.Count
        Dim totalReadiedRows As Integer = 0
        Dim statForm As New MIConnectStatus()
        Try
            ' Once the user answers Yes to always continue, later invalid, mask-failing or
            ' duplicate rows are skipped without further prompts.
            Dim batchWarnedToContinue As Boolean = False
            statForm.Show()
            Dim inactiveAsmParts As New List(Of String)
            Dim restrictInactiveItemsOnBOMs As Boolean = MIConfigManager.RestrictInactiveItemsOnBOMs
            Dim asmRows As IEnumerable(Of UltraWinGrid.UltraGridRow)

            For Each row As UltraWinGrid.UltraGridRow In inventoryGrid.Selected.Rows
                Dim inventoryItemDes As String = CStr(row.Cells("Name").Value)
                Dim fullName As String = CStr(row.Cells("FullName").Value)
                totalReadiedRows += 1
                ' The percentage is based on rows handled so far, including skipped ones. For
                ' example, the third of four rows gives CInt(100 * 0.75) = 75.
                Dim pctDone = CInt(100 * (totalReadiedRows / totalSelectedRows))
                statForm.UpdateStatus(inventoryItemDes, pctDone)
                ' The cleaned value becomes the MIITEM key. The raw FullName is kept for the sales
                ' link and for cache lookups.
                inventoryItemDes = MiUtils.CleanPKString(inventoryItemDes, False, False, True)
                ' Both the cleaned key and the raw cloud ID must fit the item mask. A failure on
                ' either one skips the row.
                If Not MiGlobalUtils.FitsMask(inventoryItemDes, Me.itemMask) Or
                        Not MiGlobalUtils.FitsMask(fullName, Me.itemMask) Then
                    If Not batchWarnedToContinue Then
                        ' Answering No stops the whole loop. Rows already saved stay saved, and
                        ' BOM processing still runs for eligible assemblies.
                        If MessageBox.Show(MiUtils.MessageReplace(rmCommon, "itemNameTooLong", fullName, MiGlobalUtils.MaxMaskChars(Me.itemMask)), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit For
                        If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then batchWarnedToContinue = True
                    End If
                    Continue For
                End If
                ' Cleaning can leave nothing usable. Such rows are skipped with the same prompt
                ' pattern as mask failures.
                If String.IsNullOrEmpty(inventoryItemDes) Then
                    If Not batchWarnedToContinue Then
                        If MessageBox.Show(MiUtils.MessageReplace(rmCommon, "invalidItemName", CStr(row.Cells("Name").Value)), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit For
                        If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then batchWarnedToContinue = True
                    End If
                    Continue For
                End If
                ' Loads any existing MIITEM row with the cleaned key. A row count above zero right
                ' after this call is what marks the item as a duplicate.
                source.ReadOne("MIITEM", New Object() {inventoryItemDes}, False, 5)
                Dim itemAlreadyExists As String = ""

                If source.DS.Tables("MIITEM").Rows.Count > 0 Then
                    itemAlreadyExists = MiUtils.MessageReplace(rmCommon, "itemAlreadyExists", inventoryItemDes)

                    'If the item already exists, but it's an assembly and restricting inactive components on BOMs is turned on,
                    'check if this assembly is inactive and take note of it
                    If restrictInactiveItemsOnBOMs AndAlso
                            row.Cells("AsAssembly").Value = True AndAlso
                            source.DS.Tables("MIITEM").Rows(0)("status") = gMIITEMStatus.itemStatusInactive Then
                        ' Listing an existing inactive assembly here keeps it out of asmRows, so
                        ' no BOM is attempted for it.
                        inactiveAsmParts.Add(CStr(row.Cells("Fullname").Value))
                    End If
                End If

                If itemAlreadyExists.Length > 0 Then
                    If Not batchWarnedToContinue Then
                        If MessageBox.Show(itemAlreadyExists, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit For
                        If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then batchWarnedToContinue = True
                    End If
                    Continue For
                End If

                'If restricting inactive items on BOMs and the item is a built assembly, check for inactive items
                If restrictInactiveItemsOnBOMs AndAlso
                        row.Cells("AsAssembly").Value = True AndAlso
                        GetInactiveAssemblyItemParts(
                            rootItemName:=CStr(row.Cells("Fullname").Value),
                            parentName:=Nothing,
                            statForm:=statForm).Any() Then
                    'this assembly has inactive components, so it's not ready to add to the import table yet.
                    inactiveAsmParts.Add(CStr(row.Cells("Fullname").Value))
                    ' The assembly is listed in inactiveAsmParts, which also keeps it out of the
                    ' BOM step. The top-level call to GetInactiveAssemblyItemParts has already
                    ' shown the inactive-component errors.
                    Continue For
                End If

                Dim newDR As DataRow = destDataTable.NewRow
                ' Descr is cut to 60 characters to fit the MIITEM description.
                Dim inventoryItem As String = MIAccountingInterface.Truncate(CStr(row.Cells("Descr").Value), 60)
                Dim pm_xdesc As String = ""

                ' The extended description comes from the cached cloud item with the same raw ID.
                ' It stays empty if no such item is found.
                Dim matchItem As IntacctAPI.Item = ICItemList.FirstOrDefault(Function(i) i.ID = fullName)

                If matchItem IsNot Nothing Then
                    pm_xdesc = matchItem.Description
                End If

                newDR("itemId") = inventoryItemDes
                newDR("descr") = inventoryItem
                newDR("xdesc") = pm_xdesc
                ' Rows whose type name equals entry 2 of AccountingItemTypeNames get no sales
                ' link.
                If row.Cells("TYPE").Value <> AccountingItemTypeNames(2) Then
                    newDR("sales") = fullName
                End If
                If Not IsDBNull(row.Cells("ReorderPoint").Value) Then newDR("ordLvl") = row.Cells("ReorderPoint").Value
                ' Cost wins when it is non-null and non-zero. Otherwise Price is used under the
                ' same test. If both are zero or null, itemCost is left unset.
                If Not IsDBNull(row.Cells("Cost").Value) AndAlso row.Cells("Cost").Value <> 0 Then
                    newDR("itemCost") = row.Cells("Cost").Value
                ElseIf Not IsDBNull(row.Cells("Price").Value) AndAlso row.Cells("Price").Value <> 0 Then
                    newDR("itemCost") = row.Cells("Price").Value
                End If
                ' The unit is set only when it is non-blank after trimming, and it is cut to 20
                ' characters.
                If Not IsDBNull(row.Cells("StockUOfM").Value) AndAlso row.Cells("StockUOfM").Value.Trim().Length > 0 Then newDR("uOfM") = MIAccountingInterface.Truncate(CStr(row.Cells("StockUOfM").Value), 20)
                If row.Cells("AsAssembly").Value = True Then
                    newDR("type") = gItemType.itemTypeAssembly
                End If
                If Not IsDBNull(row.Cells("track").Value) Then newDR("track") = row.Cells("track").Value
                ' An Active value of True maps to the active status and False to the inactive
                ' status.
                If Not IsDBNull(row.Cells("Active")) Then newDR("status") = If(CBool(row.Cells("Active").Value), gMIITEMStatus.itemStatusActive, gMIITEMStatus.itemStatusInactive)
                ' Template values copy over the row's own values only if a template record is
                ' loaded in MiSourceComponent1.
                If useTemplate.Checked Then
                    If MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0 Then
                        Dim templateDR As DataRow
                        Dim colName As String
                        templateDR = MiSourceComponent1.DS.Tables("MIITEM").Rows(0)
                        ' Assemblies keep the assembly type set above. All other items also take
                        ' the template's type.
                        If row.Cells("AsAssembly").Value = True Then
                            For Each colName In {"ordLvl", "ordQty", "minLvl", "maxLvl", "glId", "track"}
                                newDR(colName) = templateDR(colName)
                            Next
                        Else
                            For Each colName In {"type", "ordLvl", "ordQty", "minLvl", "maxLvl", "glId", "track"}
                                newDR(colName) = templateDR(colName)
                            Next
                        End If
                    End If
                End If

                destDataTable.Rows.Add(newDR)
                ' Each row is saved on its own, so an error affects only that item.
                source.Update()
                If MIShowErrors.CheckForErrors(source.ErrorTable, Me.Text, True, False, "") = True Then
                    If MessageBox.Show(rmCommon.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = MsgBoxResult.No Then
                        Exit For
                    Else
                        ' When the user continues past a failed save, the row is deleted and
                        ' accepted so the next Update does not send it again.
                        newDR.Delete()
                        newDR.AcceptChanges()
                    End If
                Else
                    importedItems += 1
                End If
                ' Accepting changes after every row keeps already-saved rows from being resent by
                ' later Update calls.
                source.DS.AcceptChanges()
                newDR = Nothing
            Next

            ' Only selected rows marked AsAssembly and not recorded in inactiveAsmParts are
            ' eligible for BOMs.
            asmRows = inventoryGrid.Selected.Rows.Cast(Of UltraWinGrid.UltraGridRow).Where(Function(row) Not inactiveAsmParts.Contains(CStr(row.Cells("Fullname").Value)) AndAlso
                    row.Cells("AsAssembly").Value = True)
            anyAsmsToProcess = asmRows.Any()
            ' The conditions short-circuit, so the BOM question appears only when there are
            ' eligible assemblies and permission 11 is granted.
            If anyAsmsToProcess AndAlso
                Me.CanReadBOMs() AndAlso
                MiPermissions.CheckPermission(11, False) AndAlso
                MessageBox.Show(rmLocal.GetString("askCreateBOMs"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = MsgBoxResult.Yes Then
                For Each asmRow In asmRows
                    ' A failed BOM triggers a prompt, and answering No stops the loop.
                    If Not CreateBOM(CStr(asmRow.Cells("Fullname").Value), Nothing, statForm) AndAlso
                        MessageBox.Show(rmCommon.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo,
                                        MessageBoxIcon.Question) = MsgBoxResult.No Then
                        ' Leaves the method directly. The Finally still closes the status window,
                        ' but the summary and the dialog close below are skipped.
                        Return
                    End If
                Next
            End If
        Finally
            statForm.Close()
        End Try

        ' The summary mentions BOMs whenever any assembly was eligible, even if the user declined
        ' to create BOMs.
        If importedItems > 0 OrElse importedBOMs > 0 Then
            Dim importSuccess As String

            If anyAsmsToProcess Then
                importSuccess = MiUtils.MessageReplace(rmCommon, "itemAndBOMImportSuccess", importedItems, importedBOMs)
            Else
                importSuccess = MiUtils.MessageReplace(rmCommon, "itemImportSuccess", importedItems)
            End If
            Me.DialogResult = MessageBox.Show(importSuccess, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' Closes the dialog whether or not anything was imported.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Makes sure a BOM component exists as an MIITEM row. It returns True for an item already in
    ''' memory or in the database, and True after staging a new row in MiSourceComponent2 without
    ''' saving it. It returns False after logging an error to acctXfc.errTable.
    ''' </summary>
    Private Function AddBomComponent(ByVal sales_item As Item) As Boolean
        Dim new_item_name As String = MiUtils.CleanPKString(sales_item.ID, False, False, True)
        ' Names containing an apostrophe are rejected before any lookup.
        If new_item_name.Contains("'") Then
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 1, "", MiUtils.MessageReplace(rmCommon, "invalidItemNameBadChar", new_item_name, "'"), 0, "", "", False)
            Return False
        End If
        Dim itemMask = MITblDefManager.GetFieldMask("MIITEM", "itemId", True)
        ' The character count is used only to report the limit in the too-long message.
        Dim maxNameLen As Integer = MiGlobalUtils.MaxMaskChars(Me.itemMask)

        'Check to see if the item name would overflow with present itemId mask
        If Not MiGlobalUtils.FitsMask(new_item_name, itemMask) Then
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 1, "",
                         MiUtils.MessageReplace(rmCommon, "itemNameTooLong", new_item_name, maxNameLen), 0, "", "", False)
            Return False
        End If

        ' The in-memory table is checked first, then the database, so a component shared by
        ' several BOMs is staged only once.
        If MiSourceComponent2.DS.Tables("MIITEM").Rows.Find(new_item_name) IsNot Nothing Then
            Return True
        ElseIf MiSourceComponent2.CheckRecordExists("MIITEM", New Object() {new_item_name}) Then
            Return True
        End If

        Dim newItem As DataRow = MiSourceComponent2.DS.Tables("MIITEM").NewRow
        With newItem
            ' Descriptions longer than 60 characters keep their first 60. For example, a
            ' 75-character name is cut to its first 60 characters.
            Dim mi_description As String = If(sales_item.Name.Length > 60, sales_item.Name.Substring(0, 60), sales_item.Name)
            .Item("itemid") = new_item_name
            .Item("descr") = mi_description
            .Item("sales") = sales_item.ID
            ' IC items become assemblies, and all other items become stocked items.
            .Item("type") = If(sales_item.Type = Item.ItemType.IC, gItemType.itemTypeAssembly, gItemType.itemTypeStocked)
            .Item("itemCost") = sales_item.Cost
            .Item("uOfM") = sales_item.Unit
            .Item("status") = If(sales_item.Status = Item.StatusType.Active,
                                 gMIITEMStatus.itemStatusActive, gMIITEMStatus.itemStatusInactive)
            If useTemplate.Checked AndAlso
                MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0 Then
                Dim templateDR As DataRow = MiSourceComponent1.DS.Tables("MIITEM").Rows(0)
                ' A template overrides the type only for non-IC items. Unlike a top-level import,
                ' no track value is copied here.
                If sales_item.Type <> Item.ItemType.IC Then
                    .Item("type") = templateDR("type")
                End If
                For Each cName As String In New String() {"ordLvl", "ordQty", "minLvl", "maxLvl", "glId"}
                    .Item(cName) = templateDR(cName)
                Next
            End If
        End With
        MiSourceComponent2.DS.Tables("MIITEM").Rows.Add(newItem)
        ' Counted separately from importedItems. CreateBOM adds this count only after the BOM
        ' saves, so components of a rolled-back BOM are never reported.
        newItemsImported += 1
        Return True
    End Function


    ''' <summary>
    ''' Always True, so the BOM question depends only on eligible assemblies and permission 11.
    ''' </summary>
    Protected Overrides Function CanReadBOMs() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Builds revision BOM_REV for rootItemName from its cached component list. New component items
    ''' are staged and IC components recurse into their own BOMs. The method saves only when no
    ''' inactive-component error was recorded, and it rolls back all pending changes in
    ''' MiSourceComponent2 on any save error.
    ''' </summary>
    Protected Overrides Function CreateBOM(rootItemName As String, parentName As String, ByRef statForm As MIConnectStatus) As Boolean
        Dim dontWarnAboutImportTypeCorrect As Object = False
        Try
            ' The parent is looked up in the cache that ICItemList has already loaded during
            ' listing and import.
            Dim parentItem As IntacctAPI.Item = _ICItemList.Find(Function(i) i.ID = rootItemName)
            If parentItem IsNot Nothing Then
                Dim cleanName As String = MiUtils.CleanPKString(parentItem.ID, False, False, True)
                statForm.UpdateStatus(MiUtils.MessageReplace(rmLocal, "creatingBOM", parentItem.ID), 0)

                Dim parentDR As DataRow = MiSourceComponent2.DS.Tables("MIITEM").Rows.Find(cleanName)
                If parentDR Is Nothing Then
                    MiSourceComponent2.ReadOne("MIITEM", New Object() {cleanName}, False, 5)
                    If MiSourceComponent2.DS.Tables("MIITEM").Rows.Count <> 0 Then
                        parentDR = MiSourceComponent2.DS.Tables("MIITEM").Rows(0)
                    Else
                        MIAccountingInterface.InsertErrRow(acctXfc.errTable, 1, "",
                                     MiUtils.MessageReplace(rmLocal, "errorMissingItemInIxviLor", cleanName), 0, "", "", False)
                        Return False
                    End If
                End If

                'If the mark as BOM checkbox has already been ticked for the BOM header, then treat it as a non-assembly item and exit
                If Not IsDBNull(parentDR("revId")) Then Return True

                'If we're making a BOM that already exists, simply exit
                If MiSourceComponent2.DS.Tables("MIBOMH").Rows.Find({cleanName, BOM_REV}) IsNot Nothing Then Return True
                ' A BOM that exists in memory or in the database also counts as success, so a
                ' shared sub-assembly is built only once.
                If MiSourceComponent2.CheckRecordExists("MIBOMH", New Object() {cleanName, BOM_REV}) Then Return True
                'Begin making the BOM
                Dim bomHead As DataRow = MiSourceComponent2.DS.Tables("MIBOMH").NewRow
                bomHead("bomItem") = cleanName
                bomHead("bomRev") = BOM_REV
                MiSourceComponent2.DS.Tables("MIBOMH").Rows.Add(bomHead)
                ' The parent's revId is set in memory only. It is saved or rolled back together
                ' with the BOM rows.
                parentDR("revId") = BOM_REV

                Dim randomBomID As Integer = 1000
                Dim currentLineNbr As Integer = 1
                Dim errTable As DataTable = BuildErrTable()
                Dim successfulComponentImport As Boolean = True
                ' Each component must exist in the cache. Components that are missing are skipped
                ' and trigger the one-time type notice.
                If parentItem.Components.Count > 0 Then
                    For Each currComp As IntacctAPI.Item.Component In parentItem.Components
                        Dim tComp = currComp
                        Dim componentItem As IntacctAPI.Item = _ICItemList.Find(Function(i) i.ID = tComp.Id)
                        If componentItem IsNot Nothing Then
                            Dim addComponentSuccess As Boolean = AddBomComponent(componentItem)
                            If addComponentSuccess Then
                                'A new item was added successfully, or an existing item was found, time to make the BOMs!
                                Dim newCompID As String = MiUtils.CleanPKString(tComp.Id, False, False, True)

                                If MiConfigManager.RestrictInactiveItemsOnBOMs Then
                                    Dim itemDr = MiSourceComponent2.DS.Tables("MIITEM").Rows.Find({newCompID})
                                    If itemDr Is Nothing Then
                                        'item may not have been in the DS already, try loading it for a final answer
                                        Using itemSrcComp As MISourceComponent = LoadItemIntoSourceComponent(newCompID)
                                            'if we're pulling the ultimate BOM from the server, then any item still not in the system must be soft deleted/inactive
                                            If itemSrcComp.DS.Tables("MIITEM").Rows.Count = 0 Then
                                                ' A component that is still not found in the
                                                ' database at this point makes the BOM fail.
                                                Return False
                                            End If
                                            itemDr = itemSrcComp.DS.Tables("MIITEM").Rows(0)
                                        End Using
                                    End If
                                    If itemDr("status") = gMIITEMStatus.itemStatusInactive Then
                                        ' The header is removed and the flag stays False. Every
                                        ' later component is then skipped, and the error recorded
                                        ' here blocks the save below.
                                        bomHead.Delete()
                                        successfulComponentImport = False
                                        InsertErrRow(errTable, gErrLevels.levelError, MiUtils.MessageReplace(
                                            rmLocal, "err.inactiveItemOnBOMDFix",
                                            newCompID, cleanName, BOM_REV), "", 0, "", "")
                                    End If
                                End If
                                If Not successfulComponentImport Then Continue For

                                Dim newComponent As DataRow = MiSourceComponent2.DS.Tables("MIBOMD").NewRow
                                newComponent("bomItem") = cleanName
                                newComponent("bomRev") = BOM_REV
                                newComponent("bomEntry") = randomBomID
                                newComponent("lineNbr") = currentLineNbr
                                newComponent("partId") = newCompID
                                ' The quantity is copied exactly as the cloud component gives it.
                                newComponent("qty") = currComp.Quantity

                                'increment these two to give it a unique and increasing order, would otherwise cause errors from duplicates
                                randomBomID += 1
                                currentLineNbr += 1

                                MiSourceComponent2.DS.Tables("MIBOMD").Rows.Add(newComponent)
                                ' A nested failure fails this BOM too, so the recursion ends at
                                ' the first failing sub-assembly.
                                If componentItem.Type = Item.ItemType.IC AndAlso Not CreateBOM(componentItem.ID, parentItem.ID, statForm) Then
                                    MiSourceComponent2.DS.RejectChanges()
                                    Return False
                                End If
                            Else
                                MiSourceComponent2.DS.RejectChanges()
                                Return False
                            End If
                        Else
                            ' Marks that at least one component is missing from the cache. This
                            ' triggers the notice shown after a successful save.
                            dontWarnAboutImportTypeCorrect = True
                        End If
                    Next
                End If

                ' Errors in the local errTable, such as inactive components, are shown and skip
                ' the save. They fall through to the rollback below.
                If Not MIShowErrors.CheckForErrors(errTable, Me.Text, True, False, "") Then
                    MiSourceComponent2.Update()

                    ' Save errors may land in acctXfc.errTable or in the source component's own
                    ' table. Either one clears the queued errors and discards every pending
                    ' change.
                    If MIShowErrors.CheckForErrors(acctXfc.errTable, rmLocal.GetString("errorCreatingBOM"), True, False, "") OrElse
                            MIShowErrors.CheckForErrors(MiSourceComponent2.ErrorTable, rmLocal.GetString("errorCreatingBOM"), True, False, "") Then
                        acctXfc.ClearErrors()
                        MiSourceComponent2.DS.RejectChanges()
                        Return False
                    End If
                    If dontWarnAboutImportTypeCorrect AndAlso Not _hasBeenWarned Then
                        _hasBeenWarned = True
                        MessageBox.Show(rmLocal.GetString("creatingBOMInvalidType"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    ' On success, the staged component items are added to importedItems and
                    ' newItemsImported is reset for the next BOM.
                    MiSourceComponent2.DS.AcceptChanges()
                    importedBOMs += 1
                    importedItems += newItemsImported
                    newItemsImported = 0
                    Return True
                End If
                MiSourceComponent2.DS.RejectChanges()
                Return False
            Else
                MIAccountingInterface.InsertErrRow(acctXfc.errTable, 1, "", MiUtils.MessageReplace(rmLocal, "errorMissingItem", rootItemName), 0, "", "", False)
                Return False
            End If
        Catch ex As Exception
            ' Any exception is recorded as an error and the method returns False. The caller then
            ' offers to stop.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the cleaned IDs of inactive components anywhere under rootItemName, recursing into
    ''' IC components. A part counts as inactive if the cache marks it inactive, or if it is active
    ''' in the cache but inactive in the IxviLor database. Errors are queued per part and shown once
    ''' by the top-level call.
    ''' </summary>
    Protected Overrides Function GetInactiveAssemblyItemParts(rootItemName As String, parentName As String, ByRef statForm As MIConnectStatus) As List(Of String)
        statForm.UpdateStatus(String.Concat(rmLocal.GetString("statusCheckingAssemblyParts"), rootItemName), 0)

        Dim inactiveParts As New List(Of String)()
        Dim parentItem As IntacctAPI.Item = _ICItemList.Find(Function(i) i.ID = rootItemName)
        ' An assembly that is not in the cache reports no inactive parts.
        If parentItem Is Nothing Then
            Return New List(Of String)()
        End If

        Dim compStatusDict = New Dictionary(Of String, Item.StatusType)()
        For Each currComp As IntacctAPI.Item.Component In parentItem.Components
            Dim tComp = currComp
            Dim componentItem As IntacctAPI.Item = _ICItemList.Find(Function(i) i.ID = tComp.Id)
            If componentItem IsNot Nothing Then
                Dim compID = MiUtils.CleanPKString(tComp.Id, False, False, True)
                ' Keyed by cleaned ID, so a component listed twice counts once, with the status
                ' from its last listing.
                compStatusDict(compID) = componentItem.Status
                If componentItem.Type = Item.ItemType.IC Then
                    'component is itself a built assembly, so check that too
                    inactiveParts.AddRange(
                        GetInactiveAssemblyItemParts(
                            rootItemName:=componentItem.ID,
                            parentName:=parentItem.ID,
                            statForm:=statForm))
                End If
            End If
        Next

        ' An assembly with no cached components adds only what its sub-assemblies returned.
        If compStatusDict.Any() Then
            Dim allInactiveComponents As New List(Of String)()

            Dim inactiveCompNames = (From itemKV As KeyValuePair(Of String, Item.StatusType) In compStatusDict
                Where itemKV.Value = Item.StatusType.Inactive
                Select itemKV.Key)
            For Each failure As String In inactiveCompNames
                allInactiveComponents.Add(failure)
                Dim failString As String = MiUtils.MessageReplace(
                    rmLocal, "err.inactiveItemOnBOMDFix",
                    failure, rootItemName, BOM_REV)
                InsertErrRow(acctXfc.errTable, gErrLevels.levelError, failString, "", 0, "", "")
            Next
            Dim activeCompIDs = (From itemKV As KeyValuePair(Of String, Item.StatusType) In compStatusDict
                Where itemKV.Value = Item.StatusType.Active
                Select itemKV.Key)
            If activeCompIDs.Any() Then
                ' Components active in the cache are reloaded from the database, so a part
                ' inactive only in IxviLor is still caught.
                Using potentiallyOrphanedComponents As MISourceComponent = LoadItemsIntoSourceComponent(activeCompIDs.ToList())
                    If potentiallyOrphanedComponents IsNot Nothing Then
                        For Each itemRow As DataRow In potentiallyOrphanedComponents.DS.Tables("MIITEM").Rows
                            If itemRow("status") = gMIITEMStatus.itemStatusInactive Then
                                allInactiveComponents.Add(CStr(itemRow("itemID")))
                                Dim failString As String = MiUtils.MessageReplace(
                                    rmLocal, "err.inactiveItemOnBOMDFix",
                                    CStr(itemRow("itemID")), rootItemName, BOM_REV)
                                InsertErrRow(acctXfc.errTable, gErrLevels.levelError, failString, "", 0, "", "")
                            End If
                        Next
                    End If
                End Using
            End If
            ' Only the outermost call shows and clears the errors, so every nested assembly's
            ' errors appear together in one display.
            If parentName Is Nothing Then
                MiShowErrors.CheckForErrors(acctXfc.errTable, Me.Text, True, False, "")
                acctXfc.ClearErrors()
            End If
            inactiveParts.AddRange(allInactiveComponents)
        End If
        Return inactiveParts
    End Function

End Class
