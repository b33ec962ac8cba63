Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MISourceComponent
Imports System.ComponentModel
Imports System.Data
Imports System.Xml
Imports Infragistics.Win

Namespace IxviLor.Client.MIUltraDataGrid
Partial Public Class MIUltraDataGrid
    Inherits Infragistics.Win.UltraWinGrid.UltraGrid

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Binds the grid to one table of a source component and configures it. The custom column
    ''' settings and defaultTable_col are assigned before AddCustomCols, because that method reads
    ''' all three. rmLocal must already be set, since the menu captions are read from it.
    ''' </summary>
    Public Sub SetContext(ByRef source As MISourceComponent.MISourceComponent, table As String, ByRef colDefs() As DataGridCtl, Optional allowNew As Boolean = True,
                          Optional lineNumCol As Object = Nothing, Optional preferredCol As Integer = -1, Optional unboundColumnsToAdd As Array = Nothing,
                          Optional showGroupByBox As Boolean = False, Optional allowFixedCols As Boolean = True, Optional currencyIdField As String = Nothing,
                          Optional myTag As String = "", Optional showCustomCols As Boolean = True, Optional customColsEdittable As Boolean = False,
                          Optional allowDeleteByKey As Boolean = False, Optional allowShowHide As Boolean = True, Optional defaultParent As String = "", Optional multiSelection As Boolean = False)

        _defaultParent = defaultParent

        Me.Tag = myTag
        _rendering = True
        Me.table_col = colDefs
        Me.defaultTable_col = colDefs
        canEditCustCols = customColsEdittable
        showCustCols = showCustomCols
        myAllowDeleteByKey = allowDeleteByKey

        ' Multi-cell operations are limited to copying; paste data errors are also cancelled in
        ' UltraGrid_Error.
        DisplayLayout.Override.AllowMultiCellOperations = AllowMultiCellOperation.Copy
        If allowShowHide Then
            'This is the only way to make work the column chooser vb 2005 2007
            DisplayLayout.Override.RowSelectorHeaderStyle = RowSelectorHeaderStyle.ColumnChooserButton
            DisplayLayout.Override.RowSelectors = DefaultableBoolean.True
            ' Replaces the grid's built-in tooltip text for the column chooser button.
            Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("ColumnChooserButtonToolTip", "Click here to show Field Chooser")
        End If

        AddCustomCols(table)

        ThisSession = MISession.getCurrentSession

        Me.mySource = source

        If unboundColumnsToAdd Is Nothing Then
            addedUnboundColumns = Nothing
        Else
            addedUnboundColumns = New ArrayList
            addedUnboundColumns.AddRange(unboundColumnsToAdd)
        End If
        ' The currency manager for this source and table; its List is treated as a DataView
        ' further down.
        myCM = CType(Me.BindingContext(source, table), CurrencyManager)

        If lineNumCol IsNot Nothing Then
            hasLineNumCol = True
            lineNumColCaption = CStr(lineNumCol)
        Else
            hasLineNumCol = False
        End If
        Me.preferredColIndex = preferredCol

        If allowFixedCols Then
            DisplayLayout.UseFixedHeaders = True
        End If

        If multiSelection Then
            ' -1 lifts the limit on selected rows; otherwise only one row can be selected.
            Me.DisplayLayout.Override.MaxSelectedRows = -1
        Else
            Me.DisplayLayout.Override.MaxSelectedRows = 1
        End If

        If showGroupByBox Then
            Me.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
            DisplayLayout.GroupByBox.Style = GroupByBoxStyle.Compact
        End If

        Me.curIdField = currencyIdField

        ' The table is taken from the source component's DataSet under the same name that becomes
        ' the DataMember.
        Me.myTable = Me.mySource.DS.Tables(table)

        ' DataSource is cleared before DataMember changes, so the new member is never applied
        ' against the previous source.
        Me.DataSource = Nothing
        Me.DataMember = table
        Me.DataSource = source

        ' In this overload the view always accepts new and deleted rows; allowNew only chooses the
        ' tab navigation below.
        With CType(myCM.List, DataView)
            .AllowNew = True
            .AllowDelete = True

        End With

        ' Deleting rows through the grid's UI stays off, even though the view allows deletes.
        DisplayLayout.Override.AllowDelete = DefaultableBoolean.False

        If allowNew Then
            ' When new rows are allowed, Tab moves cell by cell through the grid.
            DisplayLayout.TabNavigation = TabNavigation.NextCell
        End If

        DisplayLayout.Override.AllowDelete = DefaultableBoolean.False
        DisplayLayout.ViewStyle = ViewStyle.SingleBand

        ' Every call builds a new Cut/Copy/Paste menu, with its captions taken from rmLocal.
        cellEditContextMenu = New Infragistics.Win.IGControls.IGContextMenu
        CType(Me.cellEditContextMenu, Infragistics.Win.IGControls.IGContextMenu).Style = Infragistics.Win.IGControls.MenuStyle.Default

        mnuCut = New MenuItem(rmLocal.GetString("contextMenuItem.cut"))
        mnuCut.Shortcut = Shortcut.CtrlX
        cellEditContextMenu.MenuItems.Add(mnuCut)

        mnuCopy = New MenuItem(rmLocal.GetString("contextMenuItem.copy"))
        mnuCopy.Shortcut = Shortcut.CtrlC
        cellEditContextMenu.MenuItems.Add(mnuCopy)

        mnuPaste = New MenuItem(rmLocal.GetString("contextMenuItem.paste"))
        mnuPaste.Shortcut = Shortcut.CtrlV
        cellEditContextMenu.MenuItems.Add(mnuPaste)

        ' Columns are hidden only after binding, once the grid has built its columns from the
        ' table.
        HideNoAccessColumns()

        ' Rendering is flagged as finished before RefreshGrid, so the refresh runs as a normal
        ' one.
        _rendering = False

        Me.RefreshGrid()
    End Sub

    ''' <summary>
    ''' Same setup as the other overload, but it binds directly to a DataSet. It has no
    ''' multi-selection option, sets the view's AllowNew from allowNew and leaves the view's
    ''' AllowDelete as it is.
    ''' </summary>
    Public Sub SetContext(ByRef ds As DataSet, table As String, ByRef colDefs() As DataGridCtl, Optional allowNew As Boolean = True,
                          Optional lineNumCol As Object = Nothing, Optional preferredCol As Integer = -1, Optional unboundColumnsToAdd As Array = Nothing,
                          Optional showGroupByBox As Boolean = False, Optional allowFixedCols As Boolean = True, Optional currencyIdField As String = Nothing,
                          Optional myTag As String = "", Optional showCustomCols As Boolean = True, Optional customColsEdittable As Boolean = False,
                          Optional allowDeleteByKey As Boolean = False, Optional allowShowHide As Boolean = True, Optional defaultParent As String = "")

        _defaultParent = defaultParent

        Me.Tag = myTag
        _rendering = True
        Me.table_col = colDefs
        Me.defaultTable_col = colDefs
        canEditCustCols = customColsEdittable
        showCustCols = showCustomCols
        myAllowDeleteByKey = allowDeleteByKey

        DisplayLayout.Override.AllowMultiCellOperations = AllowMultiCellOperation.Copy
        If allowShowHide Then
            'This is the only way to make work the column chooser vb 2005 2007
            DisplayLayout.Override.RowSelectorHeaderStyle = RowSelectorHeaderStyle.ColumnChooserButton
            DisplayLayout.Override.RowSelectors = DefaultableBoolean.True
            Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("ColumnChooserButtonToolTip", "Click here to show Field Chooser")
        End If

        AddCustomCols(table)

        ThisSession = MISession.getCurrentSession

        ' No source component here; the table comes from ds.
        mySource = Nothing

        If unboundColumnsToAdd Is Nothing Then
            addedUnboundColumns = Nothing
        Else
            addedUnboundColumns = New ArrayList
            addedUnboundColumns.AddRange(unboundColumnsToAdd)
        End If
        myCM = CType(Me.BindingContext(ds, table), CurrencyManager)

        If lineNumCol IsNot Nothing Then
            hasLineNumCol = True
            lineNumColCaption = CStr(lineNumCol)
        Else
            hasLineNumCol = False
        End If
        ' This overload always limits selection to a single row.
        DisplayLayout.Override.MaxSelectedRows = 1
        Me.preferredColIndex = preferredCol

        If allowFixedCols Then
            DisplayLayout.UseFixedHeaders = True
        End If

        If showGroupByBox Then
            Me.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
            DisplayLayout.GroupByBox.Style = GroupByBoxStyle.Compact
        End If

        Me.curIdField = currencyIdField

        Me.myTable = ds.Tables(table)

        Me.DataSource = Nothing
        Me.DataMember = table
        Me.DataSource = ds

        ' Unlike the source overload, the view accepts new rows only when allowNew is True.
        CType(myCM.List, DataView).AllowNew = allowNew

        If allowNew Then
            DisplayLayout.TabNavigation = TabNavigation.NextCell
        End If

        DisplayLayout.Override.AllowDelete = DefaultableBoolean.False
        DisplayLayout.ViewStyle = ViewStyle.SingleBand

        cellEditContextMenu = New Infragistics.Win.IGControls.IGContextMenu
        CType(Me.cellEditContextMenu, Infragistics.Win.IGControls.IGContextMenu).Style = Infragistics.Win.IGControls.MenuStyle.Default

        mnuCut = New MenuItem(rmLocal.GetString("contextMenuItem.cut"))
        mnuCut.Shortcut = Shortcut.CtrlX
        cellEditContextMenu.MenuItems.Add(mnuCut)

        mnuCopy = New MenuItem(rmLocal.GetString("contextMenuItem.copy"))
        mnuCopy.Shortcut = Shortcut.CtrlC
        cellEditContextMenu.MenuItems.Add(mnuCopy)

        mnuPaste = New MenuItem(rmLocal.GetString("contextMenuItem.paste"))
        mnuPaste.Shortcut = Shortcut.CtrlV
        cellEditContextMenu.MenuItems.Add(mnuPaste)

        HideNoAccessColumns()

        _rendering = False

        Me.RefreshGrid()
    End Sub

    ''' <summary>
    ''' Ensures the grid's context menu has a Copy item. If a menu already exists, the item is
    ''' appended unless an item with the same caption is present, so repeated calls add it only
    ''' once. Without a menu, a new one holding only Copy becomes the ContextMenu.
    ''' </summary>
    Private Sub AddCopyContextMenu()
        mnuItemCopy.Text = ResENG.contextMenuItem_copy

        If Not ContextMenu Is Nothing Then

            For Each m As MenuItem In ContextMenu.MenuItems
                ' Items are matched by caption, so any item already captioned like Copy, even a
                ' different object, stops the add.
                If m.Text = mnuItemCopy.Text Then
                    Return
                End If
            Next

            ContextMenu.MenuItems.AddRange(New MenuItem() {mnuItemCopy})
        Else
            baseContextMenu = New ContextMenu

            baseContextMenu.MenuItems.AddRange(New MenuItem() {mnuItemCopy})

            ContextMenu = baseContextMenu
        End If

    End Sub

    Private Sub mnuCopyLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemCopy.Click
        ' Runs the grid's own Copy action on the current selection, with neither Shift nor Ctrl
        ' treated as pressed.
        PerformAction(UltraGridAction.Copy, False, False)
    End Sub

    Private Sub UltraGrid_Error(sender As Object, e As ErrorEventArgs) Handles Me.Error
        ' Data errors raised while pasting over several cells are cancelled. If e or its
        ' multi-cell info is Nothing, the comparison yields Nothing and the event is left
        ' untouched.
        If e?.ErrorType = ErrorType.Data AndAlso e?.MultiCellOperationErrorInfo?.Operation = MultiCellOperation.Paste Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Holding Shift turns the wheel into horizontal scrolling by one column line. For example,
    ''' Delta -120 (wheel toward the user) scrolls right, and Delta 120 or 0 scrolls left. Without
    ''' Shift the default vertical scrolling applies.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        If ModifierKeys And Keys.Shift Then
            If e.Delta < 0 Then
                ActiveColScrollRegion.Scroll(ColScrollAction.LineRight)
            Else
                ActiveColScrollRegion.Scroll(ColScrollAction.LineLeft)
            End If
        Else
            MyBase.OnMouseWheel(e)
        End If
    End Sub


    ''' <summary>
    ''' True when the saved layout node for this grid carries a non-empty "pinning" attribute. The
    ''' node is keyed by the host name, the grid's Name, its DataMember and its Tag. A missing node
    ''' or attribute gives False.
    ''' </summary>
    Private Function HasSavedPinning() As Boolean
        'We need to know first if our grid does not contains any custom col since we do not want persist it...
        If TopLevelControl Is Nothing And String.IsNullOrEmpty(_defaultParent) Then
            'this is good for win form desinger... no more null ref
            Return False
        End If
        ' The Tag is part of the lookup key, so two grids with the same name and member can keep
        ' separate layouts.
        Dim tag As String = CStr(Me.Tag)
        'Possibility to save the layout into user form instead its parent
        'this allow to user save more one level deeper and predefined layout
        Dim topLevelControlName = If(TopLevelControl Is Nothing, _defaultParent, TopLevelControl.Name)

        ' A missing attribute makes GetAttribute return an empty string, which gives False.
        Dim gridNode As XmlElement = MIConfigManager.LayoutInfo.FindGridNode(topLevelControlName, Name, Me.DataMember, tag, False)

        If gridNode Is Nothing Then Return False

        Dim pinning = gridNode.GetAttribute("pinning")

        Return Not String.IsNullOrEmpty(pinning)
    End Function

    ''' <summary>
    ''' Same lookup as HasSavedPinning; True when the saved node carries a non-empty "grouping"
    ''' attribute.
    ''' </summary>
    Private Function HasSavedGrouping() As Boolean
        'We need to know first if our grid does not contains any custom col since we do not want persist it...
        If TopLevelControl Is Nothing And String.IsNullOrEmpty(_defaultParent) Then
            'this is good for win form desinger... no more null ref
            Return False
        End If
        Dim tag As String = CStr(Me.Tag)
        'Possibility to save the layout into user form instead its parent
        'this allow to user save more one level deeper and predefined layout
        Dim topLevelControlName = If(TopLevelControl Is Nothing, _defaultParent, TopLevelControl.Name)

        ' The same key as for pinning, so both checks read the same node.
        Dim gridNode As XmlElement = MIConfigManager.LayoutInfo.FindGridNode(topLevelControlName, Name, Me.DataMember, tag, False)

        If gridNode Is Nothing Then Return False

        Dim grouping = gridNode.GetAttribute("grouping")

        Return Not String.IsNullOrEmpty(grouping)
    End Function

    ''' <summary>
    ''' Searches a copy of table_col plus the unbound columns for tableName. It returns the first
    ''' definition whose TableName equals this grid's DataMember and whose ColumnName matches, or
    ''' Nothing. table_col itself is never changed.
    ''' </summary>
    Public Function GetColControlForCol(tableName As String, columnname As String) As DataGridCtl
        Dim addedUnboundTableColumns = table_col.ToList()
        'also add the unbound column to a copy list
        AddUnboundTableColumns(tableName, addedUnboundTableColumns)

        For Each colC In addedUnboundTableColumns
            ' The table is matched against DataMember, not against the tableName argument, and
            ' Equals compares case-sensitively.
            If colC.TableName.Equals(Me.DataMember) AndAlso colC.ColumnName = columnname Then
                Return colC
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds table_col as the default definitions followed by one definition for each custom
    ''' field not already among them. It exits with table_col unchanged when custom columns are
    ''' hidden or the table has no field rows.
    ''' </summary>
    Public Sub AddCustomCols(table As String, Optional fldsRows() As DataRow = Nothing)
        If Not showCustCols Then Exit Sub
        If fldsRows Is Nothing Then fldsRows = TblDefManager.MITblDefManager.GetFLDSRowsForTable(table, False)
        If fldsRows Is Nothing Then Exit Sub

        ' ReDim gives table_col a new array, so the copy below leaves defaultTable_col and the
        ' caller's array unchanged.
        ReDim table_col(defaultTable_col.Length - 1)

        Array.Copy(defaultTable_col, table_col, defaultTable_col.Length)

        Dim lstColsToRemove = New List(Of Integer)

        For i As Integer = 0 To fldsRows.Length - 1
            ' Custom column keys are "custFld" followed by the field id, so field id 7 gives
            ' "custFld7".
            Dim colKey As String = String.Format("custFld{0}", fldsRows(i)!fldId)

            ' A field whose key is already among the default definitions is recorded for skipping,
            ' so it never appears twice.
            If table_col.SingleOrDefault(Function(e) e.ColumnName = colKey) IsNot Nothing Then 'Should happens only during a sync
                lstColsToRemove.Add(fldsRows(i)!fldId)

            End If
        Next

        ' The array grows only when at least one field is new.
        If lstColsToRemove.Count < fldsRows.Length Then

            Try

                ' New length is defaults plus new fields. For example, 5 defaults and 3 fields,
                ' one already present, give length 7, with the new entries at indices 5 and 6.
                ReDim Preserve table_col(defaultTable_col.Length - 1 + (fldsRows.Length - lstColsToRemove.Count))
                ' c counts the appended definitions, so they follow the defaults in the order of
                ' the field rows.
                Dim c As Integer = 0
                For i As Integer = 0 To fldsRows.Length - 1
                    If Not lstColsToRemove.Contains(CInt(fldsRows(i)!fldId)) Then
                        Dim colKey As String = String.Format("custFld{0}", fldsRows(i)!fldId)
                        ' A custom column is editable only when custom columns are editable and
                        ' the field is an unlimited memo or a job documents field.
                        Dim canEdit As Boolean = canEditCustCols AndAlso {gCustomFieldTypes.TYPE_MEMO_UNLIMITED, gCustomFieldTypes.TYPE_JOBDOCS}.Contains(CType(fldsRows(i)!type, gCustomFieldTypes))

                        ' The edit mask follows the field type: memo, job documents, or normal for
                        ' every other type.
                        Dim editMask As Integer = Nothing

                        Select Case fldsRows(i)!type
                            Case gCustomFieldTypes.TYPE_MEMO_UNLIMITED
                                editMask = MaskMode.Memo
                            Case gCustomFieldTypes.TYPE_JOBDOCS
                                editMask = MaskMode.Jobdocs
                            Case Else
                                editMask = MaskMode.Normal
                        End Select

                        ' The number format comes from the table definitions for this field, and
                        ' the field's label is passed as well.
                        table_col(defaultTable_col.Length + c) = New DataGridCtl(table, colKey, TblDefManager.MITblDefManager.CustomFieldNumFormat(table, colKey, fldsRows(i)), False, Nothing, Nothing, Nothing, Nothing, Nothing, "", Not canEditCustCols, -1, canEdit, fldsRows(i)!label, Nothing, False, editMask, False, Nothing, False, False, False, False)
                        c += 1
                    End If
                Next

            Catch ex As Exception
                table_col = table_col.Where(Function(colC) colC IsNot Nothing).ToArray()




            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reapplies custom columns for the current DataMember and syncs the saved layout. Each custFld
    ''' column still defined gets its visible position and width stored; each one no longer defined
    ''' has its node deleted. FireInitializeLayout always runs at the end.
    ''' </summary>
    Public Sub ResetColDefs()
        Dim dataMember As String = Me.DataMember
        If Me.showCustCols Then
            Dim myFLDSRows() As DataRow = TblDefManager.MITblDefManager.GetFLDSRowsForTable(dataMember, False)
            If myFLDSRows IsNot Nothing Then
                AddCustomCols(dataMember, myFLDSRows)
                Dim layoutInfo As UILayoutInfo = MIConfigManager.LayoutInfo
                ' The layout node here is found through _topControlName, while HasSavedPinning and
                ' HasSavedGrouping use the top-level control or _defaultParent.
                Dim rootNode As XmlElement = layoutInfo.FindGridNode(Me._topControlName, Name, dataMember, CStr(Tag), False)
                'new code 12/08/10
                If rootNode?.SelectSingleNode("columns") IsNot Nothing Then
                    'perform remove all elements from LayoutInfo as they were removed from table
                    For Each delCustCol As UltraGridColumn In Me.DisplayLayout.Bands(0).Columns.Cast(Of UltraGridColumn)().Where(Function(col) col.Key.StartsWith("custFld"))
                        ' table_col has just been rebuilt, so this tells whether the field still
                        ' exists for the table.
                        If table_col.Any(Function(colC) colC.ColumnName = delCustCol.Key) Then
                            Dim colNode As XmlElement = layoutInfo.FindColumnNode(Me._topControlName, Name, dataMember, CStr(Tag), delCustCol.Key, True)
                            If colNode IsNot Nothing Then
                                colNode.SetAttribute("position", delCustCol.Header.VisiblePosition.ToString())
                                colNode.SetAttribute("width", delCustCol.Width.ToString())
                            End If
                        Else
                            ' The grid column is a custom field that has since been removed, so
                            ' its saved column settings are dropped.
                            layoutInfo.DeleteColumnNode(Me._topControlName, Name, dataMember, CStr(Tag), delCustCol.Key)
                        End If
                    Next
                End If
            End If
        End If
        ' The layout is re-initialised even when custom columns are hidden or nothing changed.
        FireInitializeLayout(Nothing)
    End Sub
End Class
End Namespace
