''' <summary>
''' Loads stock items from the accounting system's views into salesItemTable one page at a time and
''' imports the selected grid rows as MIITEM records, optionally building bills of materials
''' afterwards. btnFind_Click turns the search controls into itemFilter and calls GetFirst, which
''' clears lastPart before ReadICItems logs on, browses with the filter and resume point, and
''' refills the table. btnGetMore_Click calls ReadICItems again without clearing lastPart, so
''' reading resumes at the saved item. loggedIn tells the Closed handler whether a log-off is owed.
''' ImportSelectedItems checks permission, validates each selected row, builds and saves one MIITEM
''' row per item, then offers BOM creation and closes the form.
''' </summary>
Public Class MISAEItemFinder : Inherits MIAccountingItemFinder

#Region "Data Members"
    ' More data pending
    Dim loggedIn As Boolean = False
    ''' <summary>
    ''' Set by ReadICItems when a page fills up, meaning more items may remain to be fetched.
    ''' </summary>
    Dim moreParts As Boolean = False
    ''' <summary>
    ''' Item number where the next browse resumes; empty means start from the first item.
    ''' </summary>
    Dim lastPart As String = ""

    ' Search Methods
    Dim itemFilter As String = ""

#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Mode 1 is the import mode; any other mode shows only the select path. The optional title
    ''' replaces the designer caption when given.
    ''' </summary>
    Public Sub New(ByVal mode As Integer, Optional ByVal dialogTitle As String = Nothing)
        MyBase.New(mode)

        InitializeComponent()

        ' We want to extend the resource management to include our
        ' own form resources.  We can get at the name of the assembly
        ' dynamically
        Dim commAssembly As Reflection.Assembly
        Dim AssemblyName As String
        Dim resourceLanguage As String

        commAssembly = Me.GetType().Assembly
        AssemblyName = commAssembly.GetName().Name
        resourceLanguage = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        ' Resource name is the assembly name plus ".SAERes" plus the upper-cased three-letter
        ' culture language, so an English culture looks up "<assembly>.SAERes" + "ENG".
        rmLocal = New System.Resources.ResourceManager(AssemblyName + ".SAERes" + resourceLanguage, commAssembly)

        If dialogTitle IsNot Nothing Then
            Me.Text = dialogTitle
        End If

        ' We only want importation things to appear when we are in find mode.
        If (mode = 1) Then
            btnSelect.Hide()
        Else
            ' In non-import modes the import, template and select-all controls are hidden, and the
            ' help handler relies on btnImport's visibility to pick its topic.
            btnImport.Hide()
            btnImportRange.Hide()
            Me.templateItemId.Hide()
            Me.useTemplate.Hide()
            btnSelectAll.Hide()
        End If

    End Sub

#End Region

    Private Sub MISAEItemFinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the initial condition
        findType.Value = "All"

        'If we are in sales mode, get rid of the 'bom' column.
        If (fmode = 1) Then
            ' Mode 1 hides the assembly choice in the grid, and ReadICItems also forces AsAssembly
            ' to False in that mode.
            inventoryGrid.DisplayLayout.Bands(0).Columns("AsAssembly").Hidden = True
        End If

        'We don't want to show the price
        inventoryGrid.DisplayLayout.Bands(0).Columns("Price").Hidden = True

        If Not (acctXfc Is Nothing) Then
            ' The location chosen here is passed to the cost and reorder-level lookups in
            ' ReadICItems, so it must be filled before any read.
            acctXfc.FillSalesLocsCombo(cmbFromLocation, False, False)
        End If

    End Sub

    Private Sub MISAEItemFinder_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' loggedIn is only set by ReadICItems, so a form closed before any read does not log off.
        If (loggedIn) Then
            acctXfc.LogOff(False)
        End If
    End Sub

    '
    ' Start loading the data from the beginning
    '
    Protected Overrides Sub GetFirst()
        ' Clearing the resume point makes ReadICItems browse from the start of the filtered list.
        lastPart = ""
        ReadICItems()
    End Sub

    '
    ' Add the currently selected items to the list of items to be imported
    '
    Protected Overrides Sub ImportSelectedItems()
        ' Once the user chooses to always continue, every later skip in this import happens
        ' without prompting.
        Dim ignoreAll As Boolean = False
        Dim msgString As String
        Dim createBOMs As Boolean = False
        ' Reused as the argument array for message formatting; it is resized for the two-count
        ' success message.
        Dim multipleStrings(0) As String

        ' Without add-item permission nothing is read or saved.
        If IxviLor.ClientGlobals.MIPermissions.CheckPermission( _
            IxviLor.Globals.gPermissions.MaintainItems, True) = False Then
            Exit Sub
        End If

        If inventoryGrid.Selected.Rows.Count = 0 Then
            MessageBox.Show(rmCommon.GetString("selectItemRowFirst"), Me.Text, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The status window stays open across the item loop and is shown again for the BOM loop.
        Using sf As New MIConnectStatus
            sf.Show()

            Dim tb As DataTable = source.DS.Tables("MIITEM")

            ' These counters feed the closing success message and are also updated by CreateBOM.
            importedItems = 0
            importedBOMs = 0

            ' Starts at 1 so the first item already shows progress: with 3 selected rows the bar
            ' reads 33, 67 and 100.
            Dim importedRows As Integer = 1
            For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In inventoryGrid.Selected.Rows
                Dim itemName As String = CType(row.Cells("Name").Value, String)
                Dim itemFullName As String = CType(row.Cells("FullName").Value, String)

                ' Item names containing a single quote are skipped; No stops the whole import, Yes
                ' skips this item and asks whether to skip silently from now on.
                If (itemName.Contains("'")) Then
                    If (Not ignoreAll) Then
                        Dim argp As String() = {itemName, "'"}
                        If MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace( _
                                           rmCommon, "importItemNameBadChar", argp), Me.Text, _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Exclamation, _
                                           MessageBoxDefaultButton.Button2) = _
                                           DialogResult.No Then
                            Exit For
                        End If

                        If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Question, _
                                           MessageBoxDefaultButton.Button2) = _
                                           DialogResult.Yes Then
                            ' Skipped items are still counted as not imported, because Continue
                            ' For bypasses the save.
                            ignoreAll = True
                        End If
                    End If
                    Continue For
                End If                

                ' Update the status display and loop for a few cycles to give the user a feeling
                ' that something is going on!
                Dim inc As Integer = CInt(importedRows * 100 / inventoryGrid.Selected.Rows.Count)
                importedRows += 1
                sf.UpdateStatus(itemName, inc)

                ' Make sure this item will fit in the MAS item id filed
                If IxviLor.Globals.MIGlobalUtils.FitsMask(itemName, Me.itemMask) = False Then
                    Dim msgargp(1) As String
                    'Show full name if its descriptions are used as item ids
                    If Not IxviLor.Globals.MIGlobalUtils.FitsMask(itemName, Me.itemMask) Then
                        msgargp(0) = itemName
                    Else
                        msgargp(0) = itemFullName
                    End If

                    ' The message reports the longest item id allowed in the inventory so the user
                    ' sees why the name was rejected.
                    msgargp(1) = Me.maxItemIdLen.ToString
                    msgString = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmCommon, "itemNameTooLongSkip", msgargp)
                    If (Not ignoreAll) Then
                        If MessageBox.Show(msgString, Me.Text, _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Exclamation, _
                                           MessageBoxDefaultButton.Button2) = _
                                           DialogResult.No Then
                            Exit For
                        End If

                        If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Question, _
                                           MessageBoxDefaultButton.Button2) = _
                                           DialogResult.Yes Then
                            ignoreAll = True
                        End If
                    End If

                    Continue For
                End If

                ' Set before the duplicate check, so an assembly row that is skipped as existing
                ' still enables the BOM prompt later.
                If (row.Cells("AsAssembly").Value = True) Then
                    createBOMs = True
                End If
                ' Check to see if this item already exists
                Dim pkarg(0) As String
                ' The grid name is cleaned the same way as the itemId written below, so the lookup
                ' matches the key that would be saved.
                pkarg(0) = IxviLor.ClientGlobals.MIUtils.CleanPKString(CType(row.Cells("Name").Value, String), False, False, True)
                ' ReadOne loads any matching item into the MIITEM table of source; a non-empty
                ' table means the id is taken.
                source.ReadOne("MIITEM", pkarg, False, 5)
                If (source.DS.Tables("MIITEM").Rows.Count > 0) Then
                    multipleStrings(0) = CType(row.Cells("FullName").Value, String)
                    msgString = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmCommon, "itemAlreadyExists", multipleStrings)
                    If (Not ignoreAll) Then
                        If MessageBox.Show(msgString, Me.Text, _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Exclamation, _
                                           MessageBoxDefaultButton.Button2) = _
                                           DialogResult.No Then
                            Exit For
                        End If

                        If MessageBox.Show(rmCommon.GetString("askAlwaysContinueImport"), Me.Text, _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Question, _
                                           MessageBoxDefaultButton.Button2) = _
                                           DialogResult.Yes Then
                            ignoreAll = True
                        End If
                    End If
                    Continue For
                End If

                Dim tr As DataRow = tb.NewRow()
                Dim descr As String = CType(row.Cells("Descr").Value, String)
                ' Descriptions are cut to their first 60 characters, so a 75-character description
                ' keeps characters 1 to 60.
                If descr.Length > 60 Then
                    descr = descr.Substring(0, 60)
                End If
                tr("itemId") = IxviLor.ClientGlobals.MIUtils.CleanPKString(itemName, _
                                                                         False, False, True)
                ' We put sales names into description since the way item ids are parsed 
                ' contain lots of /, \ characters.
                tr("descr") = descr
                ' The full "ITEMNO|FMTITEMNO" name is stored in sales, and CreateBOM is later
                ' called with this same full name.
                tr("sales") = itemFullName
                tr("uOfM") = row.Cells("StockUOfM").Value
                tr("poUOfM") = row.Cells("StockUOfM").Value
                If (Information.IsDBNull(row.Cells("ReorderPoint").Value) = False) Then
                    tr("ordLvl") = row.Cells("ReorderPoint").Value
                End If

                'For ItemPrice vs ItemCost in MISAccounting and SE on Import                
                If (Information.IsDBNull(row.Cells("Cost").Value) = False AndAlso row.Cells("Cost").Value <> 0) Then
                    ' Cost wins when it is present and non-zero; Price is used only as a fallback,
                    ' and if both are missing or zero itemCost is left unset.
                    tr("itemCost") = row.Cells("Cost").Value
                ElseIf (Information.IsDBNull(row.Cells("Price").Value) = False AndAlso row.Cells("Price").Value <> 0) Then
                    tr("itemCost") = row.Cells("Price").Value
                End If

                If row.Cells("AsAssembly").Value = True Then
                    ' The assembly type is set before the template is applied, which is why the
                    ' template field list leaves out type for assemblies.
                    tr("type") = IxviLor.Globals.gItemType.assembly
                End If

                tr("track") = row.Cells("track").Value
                ' Active in the grid comes from the inverted INACTIVE flag read in ReadICItems.
                If CType(row.Cells("Active").Value, Boolean) = True Then
                    tr("status") = IxviLor.Globals.gMIITEMStatus.ACTIVE
                Else
                    tr("status") = IxviLor.Globals.gMIITEMStatus.INACTIVE
                End If

                ' Now - If we are using a template - we need to override
                ' settings with the values in the template BEFORE we
                ' add the record to the table.
                If (Me.useTemplate.Checked = True) Then
                    If (Me.MiSourceComponent1.DS.Tables("MIITEM").Rows.Count > 0) Then
                        ' Only the first row of the template source is used; with no template row
                        ' loaded the check box has no effect.
                        Dim templateRow As DataRow = Me.MiSourceComponent1.DS.Tables("MIITEM").Rows(0)
                        Dim fieldList As String
                        ' If this is an assembly/BOM - don't function on the item type -
                        ' or we might be in for problems!
                        If row.Cells("AsAssembly").Value = True Then
                            ' For an assembly the template supplies reorder, min, max and GL
                            ' values but never the type, so the assembly type set above survives.
                            fieldList = "ordLvl,ordQty,minLvl,maxLvl,glId"
                        Else
                            fieldList = "type,ordLvl,ordQty,minLvl,maxLvl,glId"
                        End If

                        ' Each listed field is copied by name, so every name here must exist as a
                        ' column in both the template row and the new row.
                        Dim fields() As String = fieldList.Split(CType(",", Char))
                        Dim i As String
                        For Each i In fields
                            tr(i) = templateRow(i)
                        Next

                    End If
                End If

                ' Each item is saved on its own, so items saved before a later Exit For stay in
                ' the inventory.
                tb.Rows.Add(tr)
                source.Update()
                ' On a save error the user can stop; otherwise the failed row is deleted and
                ' accepted so the next Update does not retry it.
                If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(source.ErrorTable, Me.Text, _
                                                                   True, False, "") = True Then
                    If (MessageBox.Show(rmCommon.GetString("askContinue"), Me.Text, _
                                        MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Question) = _
                                        DialogResult.No) Then
                        Exit For
                    End If
                    tr.Delete()
                    tr.AcceptChanges()
                Else
                    importedItems += 1
                End If
                ' Accepting changes after each item keeps the table from holding pending rows into
                ' the next iteration's save.
                source.DS.AcceptChanges()
            Next
            sf.Hide()

            ' The BOM step needs an assembly row, a readable BOM source, add-BOM permission and a
            ' Yes answer; if any fails, createBOMs is cleared so the summary reports items only.
            If (createBOMs AndAlso CanReadBOMs() _
                AndAlso IxviLor.ClientGlobals.MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.MaintainBOMs, _
                                            False) _
                AndAlso MessageBox.Show(rmLocal.GetString("askCreateBOMs"), Me.Text, _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Question) = DialogResult.Yes) Then
                sf.Show()
                ' This walks every selected row flagged as an assembly, including rows skipped
                ' during the item loop.
                For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In inventoryGrid.Selected.Rows
                    If (row.Cells("AsAssembly").Value = True) Then
                        ' A failed BOM offers a choice to stop; continuing moves to the next
                        ' assembly row.
                        Dim result = CreateBOM(CType(row.Cells("Fullname").Value, String), Nothing, sf)
                        If (Not result) Then
                            Dim flag As DialogResult
                            flag = MessageBox.Show(rmCommon.GetString("askContinue"), Me.Text, _
                                               MessageBoxButtons.YesNo, _
                                               MessageBoxIcon.Question)
                            If (flag = DialogResult.No) Then
                                ' Leaving here skips both the summary message and the Close call
                                ' below.
                                Exit Sub
                            End If
                        End If
                    End If
                Next
            Else
                createBOMs = False
            End If

        End Using

        ' No message is shown when nothing was imported, but the form still closes.
        If (importedItems > 0 OrElse importedBOMs > 0) Then
            If (createBOMs) Then
                ' Two placeholders are needed for the combined item and BOM message, e.g. 5 items
                ' and 2 BOMs.
                ReDim multipleStrings(1)
                multipleStrings(0) = importedItems.ToString()
                multipleStrings(1) = importedBOMs.ToString()
                msgString = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmCommon, "itemAndBOMImportSuccess", multipleStrings)
            Else
                multipleStrings(0) = importedItems.ToString()
                msgString = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmCommon, "itemImportSuccess", multipleStrings)
            End If
            MessageBox.Show(msgString, Me.Text, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' The form closes after every import that reaches this point, whether or not anything was
        ' saved.
        Me.Close()
    End Sub

    ' We provide our own help for this form.  Over-riding the event handler gives us that chance...
    Private Sub MISAEItemFinder_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ' 
        ' We can map context sensitive requests a couple of ways, from the previous form
        ' we would only change specify the proper index value...We really don't need this level
        ' of detail - but it provides a good way to deploy more specific help when we need it.
        '
        If (btnImport.Visible = True) Then ' Can only import when we are not in find mode
            ' The import topic is chosen when btnImport is visible, which the constructor allows
            ' only in mode 1.
            Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, _
                          IxviLor.ClientGlobals.HelpIndex.MISAEItemFinder_import)
        Else
            Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, _
                          IxviLor.ClientGlobals.HelpIndex.MISAEItemFinder_base)
        End If
        ' Marking the event handled stops the default help processing from running as well.
        hlpevent.Handled = True
    End Sub

    '
    ' Continue reading the data - starting where we left off.
    '
    Private Sub btnGetMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMore.Click
        ' Only the grid table is cleared; lastPart is kept so ReadICItems continues after the
        ' previous page.
        salesItemTable.Clear()

        ' Errors are cleared only when a previous page reported more items; on a last page the
        ' existing errors are kept.
        If (moreParts) Then
            ' Clean out the list of errors
            acctXfc.ClearErrors()
        End If

        ReadICItems()
    End Sub

    '
    ' Handle searching for a new part...
    '
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        ' A new search discards earlier errors and paging state before the first page is read.
        acctXfc.ClearErrors()

        salesItemTable.Clear()
        btnGetMore.Hide()
        moreParts = False

        ' Each choice becomes a filter on ITEMNO that ReadICItems appends to its browse criteria;
        ' "All" or any other value clears the filter.
        Select Case (findType.Value)
            Case "StartsWith"
                ' Text is trimmed and encoded before the wildcard is added, so " AB " gives ITEMNO
                ' LIKE "AB%".
                itemFilter = "ITEMNO LIKE """ & IxviLor.SharedGlobals.MIEncoding.DataSetFilterEncode(Trim(findText.Text)) & "%"""
            Case "Contains"
                itemFilter = "ITEMNO LIKE ""%" & IxviLor.SharedGlobals.MIEncoding.DataSetFilterEncode(Trim(findText.Text)) & "%"""
            Case "EndsWith"
                ' Ending With puts the wildcard only in front, so "10" gives ITEMNO LIKE "%10".
                itemFilter = "ITEMNO LIKE ""%" & IxviLor.SharedGlobals.MIEncoding.DataSetFilterEncode(Trim(findText.Text)) & """"
            Case "Range"
                itemFilter = ""
                If (findText.Text.Trim.Length > 0) Then
                    ' Range bounds are upper-cased; either end may be left blank, so From "A"
                    ' alone gives ITEMNO >= "A", and both blank gives no filter.
                    itemFilter = "ITEMNO >= """ & IxviLor.SharedGlobals.MIEncoding.DataSetFilterEncode(Trim(findText.Text.ToUpper())) & """"
                End If
                If (findTo.Text.Trim.Length > 0) Then
                    If (itemFilter.Trim.Length > 0) Then
                        itemFilter &= " AND "
                    End If
                    itemFilter &= "ITEMNO <= """ & IxviLor.SharedGlobals.MIEncoding.DataSetFilterEncode(Trim(findTo.Text.ToUpper())) & """"
                End If
            Case Else
                ' An empty filter lets ReadICItems browse all stock items.
                itemFilter = ""
        End Select

        ' GetFirst resets the resume point, so the new filter is applied from the first matching
        ' item.
        GetFirst()

    End Sub

    Private Sub ReadICItems()

        ' Without an accounting interface there is nothing to read, so the finder closes.
        If (acctXfc Is Nothing) Then
            Me.Close()
            Exit Sub
        End If

        acctXfc.LogOn(False, False)
        ' Marks that the Closed handler must log off.
        loggedIn = True

        ' The version string is compared below to decide whether the lot flag is read.
        Dim sagever As String = CType(acctXfc, MISAEInterface).GetApplicationVersion("IC")

        Dim view, view2, allQtys As Object
        ' Counts down once per fetched row; reaching zero means the page is full.
        Dim remainingRecords As Integer = MAX_RETURNED
        Dim sqlStatement As String


        ' All three views are opened on every call, one for the item list, one for per-location
        ' cost and one for quantities.
        CType(acctXfc, MISAEInterface).OpenView(view, "IC0290", True)
        CType(acctXfc, MISAEInterface).OpenView(view2, "IC0310", True)
        CType(acctXfc, MISAEInterface).OpenView(allQtys, "IC0374", True)

        view2.Init() ' Initialize the View



        ' Only stock items are browsed; the search filter and resume point are added as further
        ' AND conditions.
        sqlStatement = "STOCKITEM = 1"

        If (itemFilter.Trim.Length > 0) Then
            sqlStatement &= " AND " + itemFilter
        End If

        ' Resuming with >= starts the next page at the item number saved when the last page
        ' filled.
        If (lastPart.Trim.Length > 0) Then
            sqlStatement &= " AND ITEMNO >= """ & lastPart & """"
        End If

        ' Browse sets the criteria; rows are then pulled one at a time by Fetch.
        view2.Browse(sqlStatement, True)

        'Clear the table to reload it
        salesItemTable.Clear()

        While view2.Fetch(False)    ' The false parameter causes plain text to be returned for codes

            ' Joining the raw and formatted item numbers with "|" gives values like "A1|A-1",
            ' which the import keeps as the full name.
            Dim fullName As String = view2.Fields.FieldByName("ITEMNO").Value & "|" & _
                view2.Fields.FieldByName("FMTITEMNO").Value
            Dim trow As DataRow

            trow = salesItemTable.NewRow()

            trow("Name") = view2.Fields.FieldByName("ITEMNO").Value
            trow("FullName") = fullName
            trow("StockUOfM") = view2.Fields.FieldByName("STOCKUNIT").Value
            trow("Descr") = view2.Fields.FieldByName("DESC").Value

            ' Every row gets the first accounting item type name.
            trow("Type") = AccountingItemTypeNames(0)

            ' Serial tracking takes precedence over lot tracking, and the lot flag is checked only
            ' when the version string compares at or above "56A"; otherwise track stays unset.
            If (view2.Fields.FieldByName("SERIALNO").Value) Then
                trow("track") = IxviLor.Globals.gItemTrack.serialized
            ElseIf (sagever >= "56A" AndAlso view2.Fields.FieldByName("LOTITEM").Value) Then
                trow("track") = IxviLor.Globals.gItemTrack.lot
            End If
            ' In mode 1 the assembly option is forced off so the import never creates assemblies
            ' or BOMs.
            If ((fmode = 1)) Then
                trow("AsAssembly") = False
            End If
            ' The grid stores an active flag, the inverse of the view's INACTIVE field.
            trow("Active") = Not view2.Fields.FieldByName("INACTIVE").Value

            ' The quantity view is keyed by item number and processed before the on-hand total is
            ' read.
            allQtys.Fields.FieldByName("ITEMNO").SetValue(trow("Name"), False)
            allQtys.Process()
            trow("OnHand") = allQtys.Fields.FieldByName("QTONHANDA").Value

            'Get the purchase price
            trow("Cost") = Decimal.Zero

            ' The cost view is re-initialized for each item so values from the previous item are
            ' not carried over.
            view.Init()

            view.Fields.FieldByName("ITEMNO").SetValue(view2.Fields.FieldByName("ITEMNO").Value, _
                                                        False)

            ' Costs are looked up for the location chosen in cmbFromLocation.
            view.Fields.FieldByName("LOCATION").SetValue(cmbFromLocation.Value, False)


            ' Cost stays zero when the item has no record at that location; otherwise the cost
            ' method picks the field: 4 uses STDCOST, 5 uses LASTCOST, anything else AVGCOST.
            If (view.Exists AndAlso view.Read(False)) Then
                Dim costMethodI As Object = view.Fields.FieldByName("COSTMETHOD").Value
                If (costMethodI = 4) Then
                    trow("Cost") = view.Fields.FieldByName("STDCOST").Value
                ElseIf (costMethodI = 5) Then
                    trow("Cost") = view.Fields.FieldByName("LASTCOST").Value
                Else
                    trow("Cost") = view.Fields.FieldByName("AVGCOST").Value
                End If
            End If

            'Get Reorder Level
            trow("ReorderPoint") = CType(acctXfc, MISAEInterface).GetICReorderLevel(MIAccountingItemFinder.AccountingItemTypes.inventoryItem, _
                                                             trow("Name"), cmbFromLocation.Value)

            'Set the price to null
            trow("Price") = DBNull.Value

            ' Price is always null here, so the import's Price fallback never fires for rows read
            ' by this method.
            salesItemTable.Rows.Add(trow)


            ' The loop stops after MAX_RETURNED rows even when more items match.
            remainingRecords -= 1
            If (remainingRecords = 0) Then Exit While

        End While

        ' A full page shows Get More, even when exactly MAX_RETURNED items matched and none
        ' remain.
        If (remainingRecords = 0) Then
            moreParts = True
            ' The last fetched item number is saved so the next page starts from it.
            lastPart = view2.Fields.FieldByName("ITEMNO").Value
            btnGetMore.Show()
        Else
            moreParts = False
            lastPart = ""
            btnGetMore.Hide()
        End If

    End Sub

    Private Sub findText_KeyPress(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findText.KeyPress

        ' Pressing Enter in the search text runs the same search as the Find button.
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            btnFind_Click(sender, e)
        End If

    End Sub

    Private Sub findTo_KeyPress(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findTo.KeyPress

        ' Enter in the range end box also runs the search, so a range can be submitted from either
        ' box.
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            btnFind_Click(sender, e)
        End If
    End Sub

End Class
