Imports System.Collections
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.Client.MIUltraDataGrid
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

Namespace IxviLor.NetControlLibrary
''' <summary>
''' UserControl that drives a docked toolbar and a matching grid context menu over one bound table.
''' SetContext must run before any action, because every handler dereferences associatedGrid and
''' mySource. All row edits go through the CurrencyManager that BindingContext returns for
''' (mySource, DataMember). When ordering is on, the "lineNbr" column is kept as a 1..n sequence
''' that matches view positions.
''' </summary>
Public Class GridListToolbar
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised at the end of AddItem, and forwarded whenever the grid raises its own CountChanged.
    ''' </summary>
    Public Event CountChanged(ByVal grid As UltraGrid)
    ''' <summary>
    ''' Re-raised after the built-in action has run, so a host can react to any tool key, including
    ''' ones this class has no case for.
    ''' </summary>
    Public Event ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs)

    ''' <summary>
    ''' A handler that sets cancel to True stops AddItem before any edit begins, so no row is
    ''' created.
    ''' </summary>
    Public Event BeforeAddNew(ByVal sender As GridListToolbar, ByRef cancel As Boolean)
    Public Event AfterAddNew(ByVal sender As GridListToolbar)
    ''' <summary>
    ''' Raised only when AddItem was given a source row and skipFlush is False, after FlushDT has
    ''' run on the new row.
    ''' </summary>
    Public Event AfterDuplicateItem(ByVal sender As GridListToolbar, ByVal newRowView As DataRowView)

    ''' <summary>
    ''' Forwarded from the grid's BeforeDeleteLine; the ByRef cancel flows back to the grid
    ''' unchanged in meaning.
    ''' </summary>
    Public Event BeforeDeleteItem(ByVal sender As GridListToolbar, ByRef cancel As Boolean)
    Public Event AfterDeleteItem(ByVal sender As GridListToolbar, ByVal deletedRowView As DataRowView)

    Public Event AfterDrilldown(ByVal sender As GridListToolbar, ByVal rowView As DataRowView)
    ''' <summary>
    ''' A handler that sets handled to True replaces the built-in drill-down, and AfterDrilldown is
    ''' then not raised either.
    ''' </summary>
    Public Event BeforeDrillDown(ByVal sender As GridListToolbar, ByVal rowView As DataRowView, ByVal colName As String, ByRef handled As Boolean)

    ''' <summary>
    ''' The only work the CreateNew tool does is raise this event, so a host must handle it for the
    ''' tool to have any effect.
    ''' </summary>
    Public Event BeforeCreateNewMasterItem(ByVal sender As GridListToolbar, ByVal rowView As DataRowView, ByVal colName As String, ByRef handled As Boolean)
    ''' <summary>
    ''' The table name passed is the grid's DataMember.
    ''' </summary>
    Public Event EditCustomFields(ByVal sender As GridListToolbar, ByVal tableName As String)

    ''' <summary>
    ''' Raised after moves, adds and the delete tool, so a host can react to renumbered lines.
    ''' </summary>
    Public Event RowOrderChanged(ByVal sender As GridListToolbar)

    ''' <summary>
    ''' Context-menu items are created only in SetContext, and only for the groups it enables; the
    ''' rest stay Nothing, which is why SetEnable checks each one before using it.
    ''' </summary>
    Private WithEvents moveUpMenuItem As MenuItem
    Private WithEvents moveDownMenuItem As MenuItem
    Private WithEvents moveToTopMenuItem As MenuItem
    Private WithEvents moveToBottomMenuItem As MenuItem
    Private WithEvents addMenuItem As MenuItem
    Private WithEvents deleteMenuItem As MenuItem
    Private WithEvents duplicateMenuItem As MenuItem
    Private WithEvents drillDownMenuItem As MenuItem
    Private WithEvents createNewMenuItem As MenuItem

    'Variables
    Private WithEvents associatedGrid As MIUltraDataGrid
    ''' <summary>
    ''' Source that owns the DataSet and event switching; it is also the key for the BindingContext
    ''' lookups in the move and add code, while drill-down and create-new look up through the grid's
    ''' DataSource instead.
    ''' </summary>
    Private mySource As MISourceComponent
    ''' <summary>
    ''' KeyValuePair entries whose values are written into every new row; the list is held by
    ''' reference, so UpdatePreset changes it in place.
    ''' </summary>
    Private presetColVals As ArrayList
    ''' <summary>
    ''' Column key that AddItem makes the active cell after a row is added; Nothing skips that step.
    ''' </summary>
    Private fieldToEdit As String
    ''' <summary>
    ''' Column that AddItem fills with the highest existing value plus one, and that RepairLineNums
    ''' uses as a tie-breaker after lineNbr.
    ''' </summary>
    Private entryColName As String
    ''' <summary>
    ''' Set False when SetContext hides the navigation buttons; AddItem then never reads or writes
    ''' lineNbr, and RepairLineNums returns False at once.
    ''' </summary>
    Private isOrdered As Boolean = True
    ''' <summary>
    ''' An empty list means a duplicate copies every non-key column except lineNbr; otherwise only
    ''' the listed names are copied.
    ''' </summary>
    Private colNamesToCopy As New ArrayList

    Private asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
    Private resName As String = "Res"
    ''' <summary>
    ''' The upper-cased three-letter ISO language name of the current culture (for example "ENG") is
    ''' appended to resName to pick the resource set.
    ''' </summary>
    Private sLang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper

    ''' <summary>
    ''' Protected so that subclasses can look up the same localized messages.
    ''' </summary>
    Protected rmLocal As New System.Resources.ResourceManager(resName & sLang, asm)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Replaces the whole list; passing an empty array restores the copy-everything behavior used
    ''' when duplicating.
    ''' </summary>
    Public Sub SetCopyColumns(ByVal cols() As String)
        colNamesToCopy.Clear()
        For Each col As String In cols
            colNamesToCopy.Add(col)
        Next
    End Sub

    ' If associating with a UltraDataGrid then use this to setup it 
    Public Sub SetContext(ByVal source As MISourceComponent, ByVal grid As MIUltraDataGrid, ByVal navigateButtons As Boolean, _
     ByVal addDeleteButtons As Boolean, ByVal presets As ArrayList, ByVal initialField As String, ByVal entry As String, _
     Optional ByVal drillDown As Boolean = False, Optional ByVal dupRow As Boolean = False, _
     Optional ByVal createNew As Boolean = False, Optional ByVal allowEditCustomFields As Boolean = False)
        ' Stores the context that every later action depends on, then builds a fresh context menu
        ' and shows only the button groups the flags enable. Calling it again replaces the grid's
        ' menu but keeps any menu item fields set by an earlier call.
        associatedGrid = grid
        mySource = source
        presetColVals = presets
        fieldToEdit = initialField
        entryColName = entry

        ' Pre-emptively add a context menu so any sub-classes can
        ' simply append their own items
        ' if caller has set up a context menu on the grid, they will have to merge
        ' their menu items onto the contextMenu to avoid getting it with all grids
        associatedGrid.ContextMenu = New Infragistics.Win.IGControls.IGContextMenu
        ' The cast is needed because the grid's ContextMenu property is typed as the base menu
        ' class, which has no Style property.
        CType(associatedGrid.ContextMenu, Infragistics.Win.IGControls.IGContextMenu).Style = Infragistics.Win.IGControls.MenuStyle.Default

        ' find all the visible buttons
        If navigateButtons = False Then
            ' Hiding navigation also turns ordering off, which disables all lineNbr upkeep in
            ' AddItem and RepairLineNums.
            UltraToolbarsManager1.Tools("MoveUp").SharedProps.Visible = False
            UltraToolbarsManager1.Tools("MoveDown").SharedProps.Visible = False
            UltraToolbarsManager1.Tools("MoveToTop").SharedProps.Visible = False
            UltraToolbarsManager1.Tools("MoveToBottom").SharedProps.Visible = False
            isOrdered = False
        Else
            ' Menu captions are read from the toolbar tools, so both stay in step with the
            ' designer captions; the order of the Add calls sets the menu order.
            moveUpMenuItem = New MenuItem(UltraToolbarsManager1.Tools("MoveUp").SharedProps.Caption)
            associatedGrid.ContextMenu.MenuItems.Add(moveUpMenuItem)

            moveDownMenuItem = New MenuItem(UltraToolbarsManager1.Tools("MoveDown").SharedProps.Caption)
            associatedGrid.ContextMenu.MenuItems.Add(moveDownMenuItem)

            moveToTopMenuItem = New MenuItem(UltraToolbarsManager1.Tools("MoveToTop").SharedProps.Caption)
            associatedGrid.ContextMenu.MenuItems.Add(moveToTopMenuItem)

            moveToBottomMenuItem = New MenuItem(UltraToolbarsManager1.Tools("MoveToBottom").SharedProps.Caption)
            ' After this item is added, the bound view is sorted by lineNbr, so a new row numbered
            ' with the current count shows up last.
            associatedGrid.ContextMenu.MenuItems.Add(moveToBottomMenuItem)

            'Make sure new lines will be appended.. 
            CType(CType(Me.BindingContext(mySource, grid.DataMember), CurrencyManager).List, DataView).Sort = "lineNbr"
        End If

        ' Add and delete are switched as a pair, for both the toolbar and the menu.
        If addDeleteButtons = False Then
            UltraToolbarsManager1.Tools("AddItem").SharedProps.Visible = False
            UltraToolbarsManager1.Tools("DeleteItem").SharedProps.Visible = False
        Else
            addMenuItem = New MenuItem(UltraToolbarsManager1.Tools("AddItem").SharedProps.Caption)
            addMenuItem.Shortcut = Shortcut.CtrlI
            associatedGrid.ContextMenu.MenuItems.Add(addMenuItem)

            deleteMenuItem = New MenuItem(UltraToolbarsManager1.Tools("DeleteItem").SharedProps.Caption)
            deleteMenuItem.Shortcut = Shortcut.CtrlD
            associatedGrid.ContextMenu.MenuItems.Add(deleteMenuItem)

            If TypeOf associatedGrid Is MIUltraDataGrid Then
                Dim datagrid As MIUltraDataGrid = associatedGrid
                ' These flags let the grid create rows itself; each such row comes back through
                ' AfterRowInsert into AddItem with addedByGrid set.
                datagrid.AllowNewRow = True
                datagrid.AllowDeleteByKey = True
            End If
        End If
        If drillDown = False Then
            UltraToolbarsManager1.Tools("DrillDown").SharedProps.Visible = False
        Else
            drillDownMenuItem = New MenuItem(UltraToolbarsManager1.Tools("DrillDown").SharedProps.Caption)
            associatedGrid.ContextMenu.MenuItems.Add(drillDownMenuItem)
        End If
        If dupRow = False Then
            UltraToolbarsManager1.Tools("Dup").SharedProps.Visible = False
        Else
            duplicateMenuItem = New MenuItem(UltraToolbarsManager1.Tools("Dup").SharedProps.Caption)
            associatedGrid.ContextMenu.MenuItems.Add(duplicateMenuItem)
        End If
        If createNew = False Then
            UltraToolbarsManager1.Tools("CreateNew").SharedProps.Visible = False
        Else
            createNewMenuItem = New MenuItem(UltraToolbarsManager1.Tools("CreateNew").SharedProps.Caption)
            associatedGrid.ContextMenu.MenuItems.Add(createNewMenuItem)
        End If
        ' Custom fields has only a toolbar button and never a menu item.
        If allowEditCustomFields = False Then
            UltraToolbarsManager1.Tools("CustomFields").SharedProps.Visible = False
        End If
        ' The keyboard shortcut set is loaded per table, keyed by the grid's DataMember.
        UltraToolbarsManager1.LoadKeyboardShortcuts(associatedGrid.DataMember)
        Me.Height = UltraToolbarsManager1.Toolbars(0).Width
        Me.Width = UltraToolbarsManager1.Toolbars(0).Height
    End Sub

    ''' <summary>
    ''' Hides only the toolbar button; a menu item made for the same action by SetContext stays
    ''' visible.
    ''' </summary>
    Public Sub HideToolbarButton(ByVal key As String)
        UltraToolbarsManager1.Tools(key).SharedProps.Visible = False
    End Sub

    ''' <summary>
    ''' Dispatches on the tool key, so each string here must match a key set in the designer.
    ''' </summary>
    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick

        Dim sTool As String = e.Tool.Key

        Select Case sTool
            Case "MoveToTop"
                MoveToTop()
            Case "MoveToBottom"
                MoveToBottom()
            Case "MoveUp"
                MoveItemUp()
            Case "MoveDown"
                MoveItemDown()
            Case "AddItem"
                AddItem(Nothing)
            Case "DeleteItem"
                DeleteItem()
            Case "DrillDown"

                Dim rowView As DataRowView
                Dim cancel As Boolean
                ' Uses the grid's DataSource rather than mySource to find the current row.
                Dim cm As CurrencyManager = Me.BindingContext(associatedGrid.DataSource, associatedGrid.DataMember)
                Dim handled As Boolean = False

                ' An active cell is required because its column key is passed to BeforeDrillDown;
                ' returning here also skips the ToolClick event at the end.
                If associatedGrid.ActiveCell Is Nothing Then
                    MessageBox.Show(rmLocal.GetString("GridListToolbar.selectCellFirst"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ' cm.Current is the DataRowView at the currency position, which is the row a
                ' handler sees.
                RaiseEvent BeforeDrillDown(Me, cm.Current, associatedGrid.ActiveCell.Column.Key, handled)
                If Not handled Then
                    ' AfterDrilldown gets the current row as it stands after the shared DrillDown
                    ' call has returned.
                    DrillDown(associatedGrid, cm.List)
                    RaiseEvent AfterDrilldown(Me, cm.Current)
                End If
            Case "Dup"
                AddDuplicate()
            Case "CreateNew"
                CreateNewMasterItem()
            Case "CustomFields"
                RaiseEvent EditCustomFields(Me, associatedGrid.DataMember)
        End Select
        ' Raised after every handled case except the drill-down early return.
        RaiseEvent ToolClick(sender, e)

    End Sub

    Public Function RepairLineNums() As Boolean
        If Not associatedGrid Is Nothing Then
            ' False is returned when there is no DataMember, when ordering is off, or when the
            ' table has no rows.
            If associatedGrid.DataMember Is Nothing Then Return False
            If Not isOrdered Then Return False
            Dim table As String = associatedGrid.DataMember
            Dim cm As CurrencyManager
            cm = Me.BindingContext(mySource, table)
            Dim numRows As Int32 = cm.Count()
            If numRows = 0 Then Return False

            ' Commits the pending edit so that Select sees the values the user just typed.
            cm.EndCurrentEdit()
            Dim dv As DataView = cm.List
            Dim sortCols As String = "lineNbr ASC"
            If Not String.IsNullOrWhiteSpace(entryColName) Then
                sortCols = sortCols & ", " & entryColName & " ASC"
            End If
            ' Select on the table with an empty filter returns current rows (deleted ones are
            ' skipped) in sortCols order, whatever the bound view's sort is.
            Dim rows() As DataRow = mySource.DS.Tables(table).Select("", sortCols)
            Dim i As Integer

            Dim needsRepair As Boolean = False
            For i = 0 To rows.Length - 1
                If rows(i)("lineNbr") <> i + 1 Then
                    needsRepair = True
                    rows(i)("lineNbr") = i + 1
                End If
            Next

            ' Re-applying the sort makes the bound view pick up the new numbers.
            dv.Sort = "lineNbr ASC"

            If needsRepair Then
                MessageBox.Show(rmLocal.GetString("fixedLineNums"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub MoveToTop()

        If associatedGrid.ActiveRow Is Nothing Then
            [MsgBox](rmLocal.GetString("selectRowFirst"), MsgBoxStyle.Information)
            Return
        End If
        Dim table As String = associatedGrid.DataMember
        Dim cm As CurrencyManager
        cm = Me.BindingContext(mySource, table)
        If cm.Count = 0 Then Return
        Dim i As Integer
        Dim j As Integer
        ' Commits the currency edit, and Update pushes the grid's pending cell edits into the row
        ' before any number is read.
        cm.EndCurrentEdit()
        If associatedGrid.ActiveRow Is Nothing Then
        Else
            associatedGrid.ActiveRow.Update()

        End If
        ' Renumber all the lines
        Dim currentView As Integer = cm.Position + 1
        Dim count As Integer = cm.Count
        ' currentView is one-based, so a value of 1 means the row is already first.
        If currentView = 1 Then Return ' already first
        ' Unselect the objected, make the VIP = 0, select the row above
        ' and then renumber all the rows
        associatedGrid.ClearGrouping(True)
        ' Grouping was cleared so that grid.Rows indexes line up with view positions;
        ' ApplySavedGrouping restores it at the end.
        associatedGrid.Rows(currentView - 1).Selected = False
        Dim dv As DataView = cm.List
        Dim drv As DataRowView = dv(currentView - 1)
        ' Source events stay off during the many lineNbr writes and are switched back on below, on
        ' this method's only exit after this point.
        mySource.EnabledEvents(table, False)
        drv.BeginEdit()
        drv("lineNbr") = 0
        drv.EndEdit()
        ' Re-sorting moves the row numbered 0 to index 0 of the view.
        dv.Sort = "lineNbr"

        ' Now ascend the list in order
        Dim rows(cm.Count - 1) As DataRowView
        ' Writing lineNbr reorders a view sorted on it, so the rows are copied to an array first
        ' to keep each index fixed on one row while renumbering.
        dv.CopyTo(rows, 0)
        For i = count - 1 To 0 Step -1
            rows(i)("lineNbr") = i + 1
        Next
        cm.EndCurrentEdit()
        mySource.EnabledEvents(table, True)
        ' The moved row is now first, so both the currency and the grid selection move to index 0.
        cm.Position = 0
        associatedGrid.Rows(0).Selected = True
        associatedGrid.ApplySavedGrouping()
        RaiseEvent RowOrderChanged(Me)
    End Sub
    ''' <summary>
    ''' Mirror of MoveToTop: the active row gets count + 1, one above any valid line, so sorting
    ''' puts it last. For example, with three rows and the first active, [second, third, first] is
    ''' renumbered 1, 2, 3.
    ''' </summary>
    Private Sub MoveToBottom()

        If associatedGrid.ActiveRow Is Nothing Then
            [MsgBox](rmLocal.GetString("selectRowFirst"), MsgBoxStyle.Information)
            Return
        End If
        Dim table As String = associatedGrid.DataMember
        Dim cm As CurrencyManager
        cm = Me.BindingContext(mySource, table)
        If cm.Count = 0 Then Return
        Dim i As Integer
        Dim j As Integer
        cm.EndCurrentEdit()
        If associatedGrid.ActiveRow Is Nothing Then
        Else
            associatedGrid.ActiveRow.Update()

        End If
        ' Renumber all the lines
        Dim currentView As Integer = cm.Position + 1
        Dim count As Integer = cm.Count
        ' Returns without changes when the active row is already last.
        If currentView = count Then Return ' already last
        ' Unselect the objected, make the VIP = 0, select the row above
        ' and then renumber all the rows
        associatedGrid.ClearGrouping(True)
        associatedGrid.Rows(currentView - 1).Selected = False
        Dim dv As DataView = cm.List
        Dim drv As DataRowView = dv(currentView - 1)
        mySource.EnabledEvents(table, False)
        drv.BeginEdit()
        drv("lineNbr") = count + 1
        drv.EndEdit()
        dv.Sort = "lineNbr"

        ' Now ascend the list in order
        Dim rows(cm.Count - 1) As DataRowView
        dv.CopyTo(rows, 0)
        ' Renumbers from the array snapshot, which keeps each index on one row while the sorted
        ' view reorders.
        For i = 0 To count - 1
            rows(i)("lineNbr") = i + 1
        Next
        cm.EndCurrentEdit()
        mySource.EnabledEvents(table, True)
        ' The moved row is now at the last index, so both the currency and the grid selection move
        ' there.
        cm.Position = count - 1
        associatedGrid.Rows(count - 1).Selected = True
        associatedGrid.ApplySavedGrouping()
        RaiseEvent RowOrderChanged(Me)
    End Sub

    ''' <summary>
    ''' Swaps lineNbr with the row above. This relies on lineNbr matching view position 1..n, which
    ''' RepairLineNums restores. For example, with the third row active, it gets 2 and the row above
    ''' gets 3.
    ''' </summary>
    Private Sub MoveItemUp()

        If associatedGrid.ActiveRow Is Nothing Then
            [MsgBox](rmLocal.GetString("selectRowFirst"), MsgBoxStyle.Information)
            Return
        End If
        Dim table As String = associatedGrid.DataMember
        Dim cm As CurrencyManager
        cm = Me.BindingContext(mySource, table)
        If cm.Count = 0 Then Return
        cm.EndCurrentEdit()
        If associatedGrid.ActiveRow Is Nothing Then
        Else
            associatedGrid.ActiveRow.Update()
        End If
        ' Renumber all the lines
        Dim currentView As Integer = cm.Position + 1
        If currentView = 1 Then Return ' already first

        ' Unselect the objected, make the VIP = 0, select the row above
        ' and then renumber all the rows
        associatedGrid.ClearGrouping(True)
        Dim dv As DataView = cm.List
        ' The view is sorted before indexing so that dv(currentView - 1) is the active row and
        ' dv(currentView - 2) is the row above it.
        dv.Sort = "lineNbr"
        associatedGrid.Rows(currentView - 1).Selected = False
        Dim drv As DataRowView = dv(currentView - 1)
        Dim drv2 As DataRowView = dv(currentView - 2)
        mySource.EnabledEvents(table, False)
        drv.BeginEdit()
        drv("lineNbr") = currentView - 1
        drv2.BeginEdit()
        drv2("lineNbr") = currentView
        ' Both values are written before either edit ends, so the swap is committed as a pair.
        drv.EndEdit()
        drv2.EndEdit()
        cm.EndCurrentEdit()
        mySource.EnabledEvents(table, True)
        ' Currency and selection follow the moved row to its new zero-based index.
        cm.Position = currentView - 2
        associatedGrid.Rows(currentView - 2).Selected = True
        associatedGrid.ApplySavedGrouping()
        RaiseEvent RowOrderChanged(Me)
    End Sub
    ''' <summary>
    ''' Mirror of MoveItemUp: the active row swaps lineNbr with the row below it.
    ''' </summary>
    Private Sub MoveItemDown()

        If associatedGrid.ActiveRow Is Nothing Then
            [MsgBox](rmLocal.GetString("selectRowFirst"), MsgBoxStyle.Information)
            Return
        End If
        Dim table As String = associatedGrid.DataMember
        Dim cm As CurrencyManager
        cm = Me.BindingContext(mySource, table)
        If cm.Count = 0 Then Return
        cm.EndCurrentEdit()
        If associatedGrid.ActiveRow Is Nothing Then
        Else
            associatedGrid.ActiveRow.Update()
        End If
        ' Renumber all the lines
        Dim currentview As Integer = cm.Position + 1
        Dim count As Integer = cm.Count
        ' Returns without changes when the active row is already last.
        If currentview = count Then Return ' already last

        ' Unselect the objected, make the VIP = 0, select the row above
        ' and then renumber all the rows
        associatedGrid.ClearGrouping(True)
        Dim dv As DataView = cm.List
        dv.Sort = "lineNbr"
        associatedGrid.Rows(currentview - 1).Selected = False
        Dim drv As DataRowView = dv(currentview - 1)
        ' drv2 is the row below, because the one-based currentview equals its zero-based index.
        Dim drv2 As DataRowView = dv(currentview)
        mySource.EnabledEvents(table, False)
        drv.BeginEdit()
        drv("lineNbr") = currentview + 1
        drv2.BeginEdit()
        drv2("lineNbr") = currentview
        drv.EndEdit()
        drv2.EndEdit()

        cm.EndCurrentEdit()
        mySource.EnabledEvents(table, True)
        ' currentview, the old one-based line, is the moved row's new zero-based index.
        cm.Position = currentview
        associatedGrid.Rows(currentview).Selected = True
        associatedGrid.ApplySavedGrouping()
        RaiseEvent RowOrderChanged(Me)
    End Sub

    ' Add an item to the grid, and select the return newly created row
    Public Sub AddItem(Optional ByRef copyFromRow As DataRow = Nothing, Optional ByVal addedByGrid As Boolean = False, Optional ByVal skipFlush As Boolean = False)
        ' Figure out if the cancel event was handled
        Dim cancel As Boolean = False
        ' AddItem flow: find the insert point, compute the next entry value, add or reuse the
        ' current row, apply presets, entry value, lineNbr and any copied columns, reject a
        ' duplicate key, shift lines to insert after the selection, then notify. addedByGrid
        ' reuses the row the grid already created; skipFlush suppresses FlushDT and
        ' AfterDuplicateItem.
        RaiseEvent BeforeAddNew(Me, cancel)

        If cancel Then Return

        ' Handle the MIDataGrid Case and those who use the GridColumnListComponent
        ' Find out where we should insert the new item in the list (if ordered)
        Dim currentLine As Integer = -1
        ' The first selected row's lineNbr is the insert point; -1 means the new row is appended.
        If isOrdered AndAlso associatedGrid.Selected.Rows.Count > 0 Then
            currentLine = associatedGrid.Selected.Rows(0).Cells("lineNbr").Value
        End If

        ' Make sure this data is up to date
        Dim table As String = associatedGrid.DataMember
        Dim cm As CurrencyManager
        cm = Me.BindingContext(mySource, table)
        Dim entryfield As String = Nothing
        Dim dv As DataView = cm.List
        Dim drv As DataRowView
        Dim dr As DataRow
        Dim cols() As DataColumn
        Dim myo() As Object
        Dim i As Integer

        Dim entryValue As Integer = 0
        Dim sValue As String = Nothing

        cm.EndCurrentEdit()
        associatedGrid.PerformAction(CType(44, UltraGridAction))
        If associatedGrid.ActiveRow Is Nothing Then
        Else
            associatedGrid.ActiveRow.Update()
        End If
        ' With ordering on, the view is sorted by lineNbr so that the count-based number below
        ' lands the new row last.
        If isOrdered Then dv.Sort = "lineNbr"

        ' the new value for the entryfield is the highest value of all existing entries
        ' in entryfield plus 1 to create a new unique value
        If entryColName IsNot Nothing Then
            ' Deleted rows are read through their Original version, so their entry numbers are
            ' never reused. For example, values 1, 2 and a deleted 5 give 6; an empty table gives
            ' 1.
            For Each r As DataRow In mySource.DS.Tables(table).Rows
                If r.RowState = DataRowState.Deleted Then
                    If r(entryColName, DataRowVersion.Original) > entryValue Then
                        entryValue = r(entryColName, DataRowVersion.Original)
                    End If
                Else
                    If r(entryColName) > entryValue Then
                        entryValue = r(entryColName)
                    End If
                End If
            Next
            entryValue += 1

            'If entry column is an alpha then convert entryValue to string
            If mySource.DS.Tables(table).Columns(entryColName).DataType.ToString = "System.String" Then
                ' A string entry column is zero-padded to the field length from the table
                ' definitions; for example, length 4 and value 7 give "0007".
                sValue = entryValue.ToString("D" & TblDefManager.MITblDefManager.GetFieldDef(table, entryColName, True)("LENGTH"))
            End If

        End If
        If Not addedByGrid Then
            ' A grid-created row is already current, so a second row is added only when the grid
            ' did not add one.
            cm.AddNew()
        End If
        drv = cm.Current
        drv.BeginEdit()
        ' Events are off from here until one of the two re-enable calls, on the duplicate-key
        ' return or after the line shifting.
        mySource.EnabledEvents(table, False)
        If presetColVals IsNot Nothing Then
            For Each kvp As KeyValuePair In presetColVals
                ' Presets are written first, so copied source values can still overwrite non-key
                ' preset columns.
                drv(kvp.key) = kvp.value
            Next
        End If
        If entryColName IsNot Nothing Then
            If sValue IsNot Nothing Then
                drv(entryColName) = sValue
            Else
                drv(entryColName) = entryValue
            End If
        End If
        If isOrdered Then drv("lineNbr") = cm.Count

        ' Primary key columns are never copied from the source row, and neither is lineNbr, so a
        ' duplicate keeps its own key and position.
        cols = drv.Row.Table.PrimaryKey

        ' set all the key cols
        If copyFromRow IsNot Nothing Then
            For Each col As DataColumn In copyFromRow.Table.Columns
                Dim isKey As Boolean = False
                For Each keyCol As DataColumn In cols
                    If keyCol.ColumnName = col.ColumnName Then
                        isKey = True
                        Exit For
                    End If
                Next
                If Not isKey And col.ColumnName <> "lineNbr" Then
                    If colNamesToCopy.Count = 0 OrElse colNamesToCopy.Contains(col.ColumnName) Then
                        drv(col.ColumnName) = copyFromRow(col.ColumnName)
                    End If
                End If
            Next

        End If
        ' Make sure we don't add a duplicate
        ReDim myo(cols.Length - 1)
        ' Collects the new row's key values in primary key order for Rows.Find, which needs the
        ' table to define a primary key.
        For i = 0 To cols.Length - 1
            myo(i) = drv(cols(i).ColumnName)
        Next
        Dim foundrow As DataRow = drv.Row.Table.Rows.Find(myo)
        If foundrow IsNot Nothing Then
            ' Report Offending value
            Dim errcol As String = ""
            ' Reports the first key column that is neither preset nor, when ordered, the entry
            ' column, because that is the column the user supplied.
            For i = 0 To cols.Length - 1
                'wasPreset is used to determine if the current column is in 
                'the preset or if is a key field that has an assigned value
                Dim wasPreset As Boolean = False
                If presetColVals IsNot Nothing Then
                    For Each kvp As KeyValuePair In presetColVals
                        If kvp.key = cols(i).ColumnName Then
                            wasPreset = True
                            Exit For
                        End If
                    Next
                End If
                'if isOrdered and column is the entry column then set wasPreset to true
                'to bypass this column
                If isOrdered Then
                    If Not entryColName Is Nothing Then
                        If cols(i).ColumnName = entryColName Then
                            wasPreset = True
                        End If
                    End If
                End If
                'if wasPreset=false then the column is a key field and has no value assigned
                'and you have to assign the get an error.
                If Not wasPreset Then
                    errcol = cols(i).ColumnName
                    Exit For
                End If
            Next
            ' Three of the slots are used: the column caption, the table description and the
            ' clashing value, which MessageReplace fills into "dupKeyError".
            Dim args(3) As String
            args(0) = drv.Row.Table.Columns(errcol).Caption
            args(1) = TblDefManager.MITblDefManager.GetTableDesc(associatedGrid.DataMember, True)
            args(2) = drv(errcol)
            MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "dupKeyError", args), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Cancelling discards the new row, and events are switched back on before returning.
            cm.CancelCurrentEdit()
            mySource.EnabledEvents(table, True)
            Return
        End If
        ' Band 0's sorted-column collection is held as Object, so the calls on it below are
        ' late-bound.
        Dim ctint As Object = associatedGrid.DisplayLayout.Bands(0).SortedColumns

        ' Hide any sorts
        If currentLine > 0 AndAlso cm.Count > currentLine + 1 Then
            ctint.Clear()
            ' Sorting the grid by lineNbr ascending makes grid.Rows index i hold line i + 1.
            ctint.Add("lineNbr", False)
            ctint.RefreshSort(True)
            cm.EndCurrentEdit()
            dv.Sort = "lineNbr"
            associatedGrid.Rows(currentLine - 1).Selected = False
            ' The last grid row is the new one, since its lineNbr equals the count.
            Dim uEx As UltraGridRow = associatedGrid.Rows(cm.Count - 1)
            mySource.EnabledEvents(table, False)
            Dim whatso As DataRowView = uEx.ListObject
            whatso.BeginEdit()
            ' The new row is parked at Short.MaxValue so that its old number is free while the
            ' others shift.
            whatso("lineNbr") = Short.MaxValue
            whatso.EndEdit()
            Dim curs As DataRowView
            ' Walking from the bottom up means each increment moves into the number just freed, so
            ' no two rows share a line mid-loop.
            For i = cm.Count - 1 To currentLine + 1 Step -1
                curs = associatedGrid.Rows(i - 1).ListObject
                curs.BeginEdit()
                curs("lineNbr") += 1
                curs.EndEdit()
            Next
            ' The new row is moved into the gap just after the selected line.
            whatso = uEx.ListObject
            whatso.BeginEdit()
            whatso("lineNbr") = currentLine + 1
            whatso.EndEdit()
        End If

        ' Commits the inserted row and switches source events back on, pairing with the disable
        ' earlier in this method.
        cm.EndCurrentEdit()
        mySource.EnabledEvents(table, True)

        ' The position is captured here and restored after the source calls below.
        Dim pos As Integer = cm.Position

        If copyFromRow Is Nothing Then
            ' A plain new row goes to ProcessTable, while a duplicate goes to FlushDT unless
            ' skipFlush is set.
            mySource.ProcessTable(table, 0, True, False, drv.Row)
        End If
        If copyFromRow IsNot Nothing AndAlso skipFlush = False Then
            mySource.FlushDT(table, Nothing, drv.Row)
            RaiseEvent AfterDuplicateItem(Me, drv)
        End If
        cm.Position = pos

        RaiseEvent AfterAddNew(Me)

        ' Support the original AddItem() style if we know what the starting field is.
        If Not fieldToEdit Is Nothing Then

            ' Finds the grid row bound to the current row and makes fieldToEdit its active cell,
            ' then performs a grid action on it.
            Dim r As UltraGridRow
            For Each r In associatedGrid.Rows
                If r.ListObject Is cm.Current Then
                    associatedGrid.ActiveCell = r.Cells(fieldToEdit)
                    associatedGrid.PerformAction(CType(24, UltraGridAction))
                    Exit For
                End If
            Next

        End If

        ' Re-applies the band sort after the lineNbr writes above.
        ctint.RefreshSort(True)
        RaiseEvent CountChanged(associatedGrid)
        RaiseEvent RowOrderChanged(Me)
    End Sub

    ''' <summary>
    ''' Duplicates the current row through AddItem with that row as the source; it does nothing on
    ''' an empty table.
    ''' </summary>
    Private Sub AddDuplicate()
        Dim table As String = associatedGrid.DataMember
        Dim cm As CurrencyManager
        cm = Me.BindingContext(mySource, table)
        If cm.Count = 0 Then Return
        AddItem(CType(cm.Current, DataRowView).Row)
    End Sub

    ''' <summary>
    ''' The grid performs the delete, and its BeforeDeleteLine and AfterDeleteLine events are
    ''' forwarded by the handlers below; RowOrderChanged is raised whether or not a row was removed.
    ''' </summary>
    Private Sub DeleteItem()
        associatedGrid.DeleteSelectedGridRow()
        RaiseEvent RowOrderChanged(Me)
    End Sub


    'This sub was moved from GridColumnListComponent
    Private Sub CreateNewMasterItem()
        ' Needs an active cell because its column key goes to the event, which is the only action
        ' this method takes.
        Dim rowView As DataRowView
        Dim cancel As Boolean
        Dim cm As CurrencyManager = Me.BindingContext(associatedGrid.DataSource, associatedGrid.DataMember)
        Dim handled As Boolean = False

        If associatedGrid.ActiveCell Is Nothing Then
            MessageBox.Show(rmLocal.GetString("GridListToolbar.selectCellFirst"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        RaiseEvent BeforeCreateNewMasterItem(Me, cm.Current, associatedGrid.ActiveCell.Column.Key, handled)

        If Not handled Then
        End If
    End Sub

    ''' <summary>
    ''' Sets the toolbar button and its menu item, if one was made, together; CustomFields has no
    ''' menu item, so only its button changes.
    ''' </summary>
    Public Sub SetEnable(ByVal key As String, ByVal state As Boolean)
        UltraToolbarsManager1.Tools(key).SharedProps.Enabled = state

        Select Case key
            Case "MoveUp"
                If Not moveUpMenuItem Is Nothing Then moveUpMenuItem.Enabled = state
            Case "MoveDown"
                If Not moveDownMenuItem Is Nothing Then moveDownMenuItem.Enabled = state
            Case "MoveToTop"
                If Not moveToTopMenuItem Is Nothing Then moveToTopMenuItem.Enabled = state
            Case "MoveToBottom"
                If Not moveToBottomMenuItem Is Nothing Then moveToBottomMenuItem.Enabled = state
            Case "AddItem"
                If Not addMenuItem Is Nothing Then addMenuItem.Enabled = state
            Case "DeleteItem"
                If Not deleteMenuItem Is Nothing Then deleteMenuItem.Enabled = state
            Case "Dup"
                If Not duplicateMenuItem Is Nothing Then duplicateMenuItem.Enabled = state
            Case "DrillDown"
                If Not drillDownMenuItem Is Nothing Then drillDownMenuItem.Enabled = state
            Case "CreateNew"
                If Not createNewMenuItem Is Nothing Then createNewMenuItem.Enabled = state
        End Select
    End Sub
    ''' <summary>
    ''' Covers every tool and every item in the grid's context menu, including items that subclasses
    ''' appended.
    ''' </summary>
    Public Sub SetEnableAll(ByVal state As Boolean)
        Dim e As ToolEnumerator
        e = UltraToolbarsManager1.Tools.GetEnumerator
        Dim t As ToolBase
        While e.MoveNext()
            t = e.Current
            t.SharedProps.Enabled = state
        End While
        If Not associatedGrid Is Nothing AndAlso Not associatedGrid.ContextMenu Is Nothing Then
            For Each m As MenuItem In associatedGrid.ContextMenu.MenuItems
                m.Enabled = state
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shared, so other code can drill down without a toolbar. Loads the named assembly at run time
    ''' and calls DrillDown late-bound on an instance made with no arguments; any failure is shown
    ''' as a message. Nothing happens without an active row.
    ''' </summary>
    Public Shared Sub DrillDown(ByRef fromGrid As UltraGrid, ByRef dv As DataView, Optional ByVal navOption As Integer = 0)

        If Not fromGrid.ActiveRow Is Nothing Then
            Try
                Dim asm As Reflection.Assembly = Reflection.Assembly.Load("mitablemaintenance")
                Dim parms() As Object
                Dim mif As Object = Activator.CreateInstance(asm.GetType("GallaLio.MIFormUtils"), parms)
                mif.DrillDown(fromGrid, dv, navOption)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Changes the value of the first entry with this key in place, so the next added row uses it;
    ''' an unknown key is ignored.
    ''' </summary>
    Public Sub UpdatePreset(ByVal key As String, ByVal value As Object)
        If Not presetColVals Is Nothing Then
            For Each kvp As KeyValuePair In presetColVals
                If key = kvp.key Then
                    kvp.value = value
                    Return
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Replaces the list outright; Nothing turns presets off.
    ''' </summary>
    Public Sub SetPresets(ByVal presets As ArrayList)
        presetColVals = presets
    End Sub

    ''' <summary>
    ''' Runs only while the AddItem button is visible; addedByGrid set to True makes AddItem fill in
    ''' the grid's row instead of adding another.
    ''' </summary>
    Private Sub associatedGrid_AfterRowInsert(ByVal sender As Object, ByVal e As _
     Infragistics.Win.UltraWinGrid.RowEventArgs) Handles associatedGrid.AfterRowInsert
        If UltraToolbarsManager1.Tools("AddItem").SharedProps.Visible Then
            AddItem(Nothing, True)
        End If
    End Sub
    Private Sub moveDownMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles moveDownMenuItem.Click
        MoveItemDown()
    End Sub

    Private Sub moveUpMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles moveUpMenuItem.Click
        MoveItemUp()
    End Sub

    Private Sub moveToTopMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles moveToTopMenuItem.Click
        MoveToTop()
    End Sub

    Private Sub moveToBottomMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles moveToBottomMenuItem.Click
        MoveToBottom()
    End Sub

    ''' <summary>
    ''' Adds a line with default arguments, appended or inserted after the selected line, the same
    ''' as the toolbar button.
    ''' </summary>
    Private Sub AddMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles addMenuItem.Click
        AddItem()
    End Sub

    Private Sub deleteMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles deleteMenuItem.Click
        DeleteItem()
    End Sub

    ''' <summary>
    ''' The menu path calls DrillDown directly, without the active-cell check or the BeforeDrillDown
    ''' and AfterDrilldown events that the toolbar path uses.
    ''' </summary>
    Private Sub drillDownMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles drillDownMenuItem.Click
        Dim cm As CurrencyManager = Me.BindingContext(associatedGrid.DataSource, associatedGrid.DataMember)
        DrillDown(associatedGrid, cm.List)
    End Sub

    ''' <summary>
    ''' The right-clicked row is made active and selected first, so the duplicate copies that row.
    ''' </summary>
    Private Sub duplicateMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles duplicateMenuItem.Click
        SelectMouseUpRow()
        AddDuplicate()
    End Sub

    Private Sub createNewMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles createNewMenuItem.Click
        CreateNewMasterItem()
    End Sub

    ''' <summary>
    ''' Uses the grid's last mouse-up element to find the row under the pointer; it does nothing
    ''' when there is no element or no row in its context.
    ''' </summary>
    Private Sub SelectMouseUpRow()
        If TypeOf associatedGrid Is MIUltraDataGrid Then
            Dim datagrid As MIUltraDataGrid = associatedGrid
            If Not datagrid.mouseUpUIElement Is Nothing Then
                Dim row As UltraGridRow = datagrid.mouseUpUIElement.GetContext(GetType(UltraGridRow))
                If Not row Is Nothing Then
                    associatedGrid.ActiveRow = row
                    row.Selected = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The grid's request for a new line goes through the same AddItem path as the toolbar button.
    ''' </summary>
    Private Sub associatedGrid_AddNewLine(ByVal sender As MIUltraDataGrid) Handles associatedGrid.AddNewLine
        AddItem()
    End Sub

    Private Sub associatedGrid_CountChanged(ByVal sender As MIUltraDataGrid) Handles associatedGrid.CountChanged
        RaiseEvent CountChanged(associatedGrid)
    End Sub

    ''' <summary>
    ''' The ByRef cancel is passed through, so a host handler can stop the grid's delete.
    ''' </summary>
    Private Sub associatedGrid_BeforeDeleteLine(ByVal sender As MIUltraDataGrid, ByRef cancel As Boolean) Handles associatedGrid.BeforeDeleteLine
        RaiseEvent BeforeDeleteItem(Me, cancel)
    End Sub

    Private Sub associatedGrid_AfterDeleteLine(ByVal sender As MIUltraDataGrid, ByVal deletedRowView As System.Data.DataRowView) Handles associatedGrid.AfterDeleteLine
        RaiseEvent AfterDeleteItem(Me, deletedRowView)
    End Sub
End Class
End Namespace
