Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports System.Resources
Imports System.Globalization
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports IxviLor.ClientGlobals.ResENG
Imports IxviLor.ClientGlobals

Namespace IxviLor.Client.MICustomFieldsDataGrid
Public Class MICustomFieldsDataGrid
    Inherits UltraGrid
    ''' <summary>
    ''' Names of the source columns shown as rows. The list is cleared and refilled on each
    ''' SetContext call.
    ''' </summary>
    Dim custColNames As New ArrayList
    ''' <summary>
    ''' Record whose custom fields are shown. Edits in the grid are written back into it by
    ''' UpdateFieldVal.
    ''' </summary>
    Dim sourceDR As DataRow
    ''' <summary>
    ''' True while SetContext is building the layout, so column changes made during setup are not
    ''' saved as user layout.
    ''' </summary>
    Dim initializingLayout As Boolean = True
    ''' <summary>
    ''' Three-column table (fldId, label, value) that the grid is bound to. It is a copy, so changes
    ''' reach sourceDR only through UpdateFieldVal.
    ''' </summary>
    Dim tempTable As DataTable
    ''' <summary>
    ''' Image for the value column's edit button, loaded once and reused by every SetContext call.
    ''' </summary>
    Dim editButtonImage As Image
    Friend WithEvents mnuItemCopy As New System.Windows.Forms.MenuItem
    Friend WithEvents baseContextMenu As System.Windows.Forms.ContextMenu


#Region " Initialization and arrangement "

    ''' <summary>
    ''' Rebuilds the grid from scratch for the record dr: every column of dr's table whose name
    ''' starts with "custFld" becomes one row, in table column order. A record with no such columns
    ''' gives an empty grid. Call this before any editing, since the other handlers read sourceDR
    ''' and tempTable.
    ''' </summary>
    Public Sub SetContext(ByRef dr As DataRow)

        'Sets up a basic, custom spreadsheet with columns corresponding to those in the table.
        initializingLayout = True
        Me.custColNames.Clear()
        Dim oldEditors As New ArrayList
        For Each r As UltraGridRow In Me.Rows
            If Not r.Cells("value").EditorControl Is Nothing Then oldEditors.Add(r.Cells("value").EditorControl)
        Next
        Me.DataSource = Nothing
        For Each ctl As Control In oldEditors
            ctl.Dispose()
        Next
        Me.sourceDR = dr
        Dim col As DataColumn
        For Each col In dr.Table.Columns
            If col.ColumnName.StartsWith("custFld") Then Me.custColNames.Add(col.ColumnName)
        Next
        Me.tempTable = New DataTable("CustomFields")
        col = New DataColumn("fldId", GetType(String))
        Me.tempTable.Columns.Add(col)
        col = New DataColumn("label", GetType(String))
        col.Caption = "Custom Field"
        Me.tempTable.Columns.Add(col)
        col = New DataColumn("value", GetType(String))
        col.Caption = "Value"
        Me.tempTable.Columns.Add(col)
        For Each str As String In Me.custColNames
            'fill up table
            Dim newDR As DataRow = Me.tempTable.NewRow
            ' fldId keeps the source column name so that later edits and field-definition lookups
            ' can find the original column.
            newDR("fldId") = str
            newDR("label") = Me.sourceDR.Table.Columns.Item(str).Caption
            newDR("value") = Me.sourceDR(str)
            Me.tempTable.Rows.Add(newDR)
        Next
        With Me.DisplayLayout.Override
            .AllowMultiCellOperations = _
               AllowMultiCellOperation.Copy
        End With
        With Me.DisplayLayout.GroupByBox
            .Hidden = True
        End With
        Me.DataSource = Me.tempTable

        'Hide fldId column, set widths
        Me.DisplayLayout.Bands(0).Columns("fldId").Hidden = True
        Me.DisplayLayout.Bands(0).Columns("label").Width = 100
        Me.DisplayLayout.Bands(0).Columns("label").CellActivation = _
            Activation.Disabled
        Me.DisplayLayout.Bands(0).Columns("label").TabStop = False
        Me.DisplayLayout.Bands(0).Columns("value").Style = _
                                            Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton
        Me.DisplayLayout.Bands(0).Columns("value").CellMultiLine = _
                                                DefaultableBoolean.True
        If Me.editButtonImage Is Nothing Then
            Using img As Image = Image.FromFile(Application.StartupPath & "\edit16.gif")
                Me.editButtonImage = New Bitmap(img)
            End Using
        End If
        Me.DisplayLayout.Bands(0).Columns("value").CellButtonAppearance.Image = Me.editButtonImage
        Me.DisplayLayout.Bands(0).Columns("label").Width = 250

        ' The handler is attached only after the rows are filled, so loading the values does not
        ' write them back into sourceDR. Each call binds a new tempTable, and the handler goes on
        ' that new table.
        AddHandler Me.tempTable.ColumnChanged, AddressOf UpdateFieldVal

        Call Me.AddCopyContextMenu()

        'Apply grid layout
        GetGridLayoutInfo()
        ' Cleared only after the saved widths have been applied, so restoring them does not
        ' trigger a save.
        Me.initializingLayout = False
    End Sub

    ''' <summary>
    ''' The copy item is matched by its text. Repeated SetContext calls therefore add it only once,
    ''' whether it was appended to an existing menu or placed in a new one.
    ''' </summary>
    Private Sub AddCopyContextMenu()

        'Adds a copy option to the grid's context menu.
        mnuItemCopy.Text = ResENG.contextMenuItem_copy

        If Not Me.ContextMenu Is Nothing Then
            For Each oMnuItem As MenuItem In Me.ContextMenu.MenuItems
                If oMnuItem.Text = Me.mnuItemCopy.Text Then Exit Sub
            Next
            Me.ContextMenu.MenuItems.AddRange(New MenuItem() {mnuItemCopy})
        Else
            baseContextMenu = New ContextMenu
            baseContextMenu.MenuItems.AddRange(New MenuItem() {mnuItemCopy})
            Me.ContextMenu = baseContextMenu
        End If

    End Sub

    ''' <summary>
    ''' Copies the selected cells to the clipboard. This depends on AllowMultiCellOperations
    ''' including Copy, as set in SetContext.
    ''' </summary>
    Private Sub mnuCopyLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuItemCopy.Click
        Me.PerformAction(UltraGridAction.CopyCellsToClipboard, False, False)
    End Sub

    Private Sub UltraGrid_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) _
        Handles Me.Error


        ' Only multi-cell operation errors whose Operation equals 0 are cancelled. All other grid
        ' errors keep their default handling.
        If e?.ErrorType = Infragistics.Win.UltraWinGrid.ErrorType.MultiCellOperation Then
            If e?.MultiCellOperationErrorInfo?.Operation = 0 Then
                e.Cancel = True
            End If
        End If

    End Sub
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Shift plus wheel scrolls sideways. A negative Delta (wheel toward the user) moves one
        ' line right, and a positive Delta moves one line left. Without Shift the normal vertical
        ' scrolling applies.
        If (Keys.Shift And ModifierKeys) <> 0 Then
            If e.Delta < 0 Then
                Me.ActiveColScrollRegion.Scroll(ColScrollAction.LineRight)
            Else
                Me.ActiveColScrollRegion.Scroll(ColScrollAction.LineLeft)
            End If
        Else
            MyBase.OnMouseWheel(e)
        End If

    End Sub

#End Region 'Initialization and arrangement

#Region " Editing "

    Private Sub MICustomFieldsDataGrid_ClickCellButton(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) _
        Handles Me.ClickCellButton

        ' The dialog is seeded with the row's label and current value. If inputText comes back
        ' Nothing, the cell stays unchanged. Setting the cell feeds tempTable, which raises
        ' ColumnChanged and so reaches UpdateFieldVal.
        Using inputDialog As New MITextInput((MITextInput.textInputMode.multiLine), CStr(e.Cell.Row.Cells("label").Value), Convert.ToString(e.Cell.Row.Cells("value").Value), "Text")
            inputDialog.ShowDialog()
            If Not inputDialog.inputText Is Nothing Then
                e.Cell.Row.Cells("value").Value = CStr(inputDialog.inputText)
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Runs for every row the grid initializes. It looks up the field definition by source table
    ''' name and fldId and chooses an editor from its type. Text-like and unknown types keep the
    ''' column's default edit-button style. Every other type gets a new editor control for that one
    ''' cell.
    ''' </summary>
    Private Sub MICustomFieldsDataGrid_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) _
            Handles Me.InitializeRow
        'Determine value type and set the cell as appropriate.
        Dim cell As UltraGridCell = e.Row.Cells("value")
        Dim numFormat, maskInput As String
        Dim userCanEditCurrency As Boolean = False
        Dim curUICulture As CultureInfo = CultureInfo.CurrentCulture

        Dim fDR As DataRow = IxviLor.TblDefManager.MITblDefManager.GetFLDSRow( _
            Me.sourceDR.Table.TableName, CStr(e.Row.Cells("fldId").Value))
        Dim fldType As Object = fDR("type")
        ' A refreshed row keeps the editor control it was given on its first initialization.
        If e.ReInitialize AndAlso Not cell.EditorControl Is Nothing Then Exit Sub
        If fldType = IxviLor.ClientGlobals.gCustomFieldTypes.TextT OrElse _
            fldType = IxviLor.ClientGlobals.gCustomFieldTypes.HyperLinkT OrElse _
            fldType = IxviLor.ClientGlobals.gCustomFieldTypes.IsLink OrElse _
            fldType = IxviLor.ClientGlobals.gCustomFieldTypes.Memo OrElse _
            fldType = IxviLor.ClientGlobals.gCustomFieldTypes.UnknownT Then

            'do nothing
            Exit Sub

        ElseIf fldType = IxviLor.ClientGlobals.gCustomFieldTypes.CurrencyT Then

            ' The number format comes from the field definition for this table and field.
            Dim format As String = IxviLor.TblDefManager.MITblDefManager.CustomFieldNumFormat(Me.sourceDR.Table.TableName, CStr(e.Row.Cells("fldId").Value), fDR)
            ' numFormat, maskInput and userCanEditCurrency have no other assignment in this
            ' method, so their values come from this call.
            IxviLor.ClientGlobals.MIUtils.GetNumericFormats(format, numFormat, maskInput, _
                userCanEditCurrency, curUICulture)
            Dim cp26 As Boolean = MIPermissions.CheckPermission(IDs.id.canPreventUserEditCurrency)
            ' The cell is disabled and skipped by Tab only when userCanEditCurrency is True and
            ' the canPreventUserEditCurrency check returns False.
            If userCanEditCurrency And Not cp26 Then
                cell.Activation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                cell.TabStop = DefaultableBoolean.False
            End If
            Dim numEditor As New UltraNumericEditor
            numEditor.NumericType = NumericType.Currency
            numEditor.FormatProvider = curUICulture
            numEditor.FormatString = numFormat
            numEditor.MaskInput = maskInput
            cell.EditorControl = numEditor
            ' Clears any column-level format and mask so that the cell's own editor controls how
            ' the value is shown. This reset applies to the whole column.
            cell.Column.Format = Nothing
            cell.Column.MaskInput = Nothing
            cell.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
            cell.Appearance.TextHAlign = HAlign.Right

        ElseIf fldType = IxviLor.ClientGlobals.gCustomFieldTypes.NumberT Then

            Dim numEditor As New UltraNumericEditor
            numEditor.NumericType = NumericType.Integer
            cell.EditorControl = numEditor
            cell.Column.Format = Nothing
            cell.Column.MaskInput = Nothing
            cell.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
            cell.Appearance.TextHAlign = HAlign.Right

        ElseIf fldType = IxviLor.ClientGlobals.gCustomFieldTypes.BooleanT Then

            Dim chkEditor As New UltraCheckEditor
            cell.EditorControl = chkEditor
            cell.Column.Format = Nothing
            cell.Column.MaskInput = Nothing
            cell.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
            cell.Appearance.TextHAlign = HAlign.Right

        ElseIf fldType = IxviLor.ClientGlobals.gCustomFieldTypes.DateT Then

            Dim dateEditor As New UltraDateTimeEditor
            cell.EditorControl = dateEditor
            cell.Column.Format = Nothing
            cell.Column.MaskInput = Nothing
            cell.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
            cell.Appearance.TextHAlign = HAlign.Right

        ElseIf fldType = IxviLor.ClientGlobals.gCustomFieldTypes.PicklistT Then

            Dim combo As New UltraComboEditor
            combo.DropDownStyle = DropDownStyle.DropDownList
            ' pList is a comma-separated list. For example, a,"b" gives items with data value 0
            ' and text a, and data value 1 and text b. Entries are trimmed of spaces and then
            ' quotes, and the data value is the zero-based position.
            Dim pList() As String = fDR("pList").split(",")
            Dim idx As Integer = 0
            For Each t As String In pList
                combo.Items.Add(New ValueListItem(idx, t.Trim.Trim(""""c))) 'strip off quote characters
                idx += 1
            Next
            cell.EditorControl = combo
            cell.Column.Format = Nothing
            cell.Column.MaskInput = Nothing
            cell.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
            cell.Appearance.TextHAlign = HAlign.Right

        End If


    End Sub
    ''' <summary>
    ''' Fires for every column change in tempTable, but only changes to "value" are copied. They go
    ''' into the sourceDR column named by the row's fldId, using the proposed value.
    ''' </summary>
    Private Sub UpdateFieldVal(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)

        If e.Column.ColumnName = "value" Then
            Me.sourceDR(e.Row("fldId")) = e.ProposedValue
        End If

    End Sub


#End Region 'Editing

#Region " Layout "

    ''' <summary>
    ''' Saves the width of each visible column under a node keyed by form name, grid name,
    ''' "CustomFields", Tag and column key. Hidden columns such as fldId are never saved. Nothing is
    ''' saved until the grid sits on a form and has a data source.
    ''' </summary>
    Private Sub SetGridLayoutInfo()

        'Stores grid layout info for the current grid

        If Me.TopLevelControl Is Nothing Then Exit Sub

        Dim formName As String = Me.TopLevelControl.Name

        If Me.DataSource Is Nothing Then Exit Sub

        Dim cfg As UILayoutInfo = MIConfigManager.LayoutInfo
        Dim Col As UltraGridColumn
        For Each Col In Me.DisplayLayout.Bands(0).Columns
            If Col.Hidden = False Then
                Dim nd As System.Xml.XmlElement = cfg.FindColumnNode(formName, Me.Name, "CustomFields", CStr(Me.Tag), Col.Key, True)
                If Not nd Is Nothing Then
                    nd.SetAttribute("width", Col.Width.ToString)
                    ' The result of this call is not used.
                    Me.DisplayLayout.Bands(0).SortedColumns.Contains(Col)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Restores saved widths by walking the form node, then its "grids" child, then the "grid"
    ''' whose name, table and tag match, then its "columns" child. For example, a column node with
    ''' name="label" and width="180" sets the label column to 180. The search stops at the first
    ''' "grids" child and the first matching grid, whether or not it has columns.
    ''' </summary>
    Private Sub GetGridLayoutInfo()

        'Applies grid layout info for the current grid
        If Me.TopLevelControl Is Nothing Then Exit Sub

        Dim formName As String = Me.TopLevelControl.Name
        Dim gridName As String = Me.Name

        'Set column and row layouts
        Dim nd As System.Xml.XmlElement = _
                MIConfigManager.LayoutInfo.FindFormNode(formName, False)
        If Not nd Is Nothing Then
            For Each grdNode As System.Xml.XmlElement In nd.ChildNodes
                If grdNode.Name = "grids" Then
                    For Each tempNode As System.Xml.XmlElement In grdNode.ChildNodes
                        Dim nodeTag As String = tempNode.GetAttribute("tag")

                        ' Ensures the tag comparison below always works on a string.
                        If nodeTag Is Nothing Then nodeTag = ""
                        If tempNode.Name = "grid" AndAlso _
                            tempNode.GetAttribute("name") = gridName AndAlso _
                            tempNode.GetAttribute("table") = "CustomFields" AndAlso _
                            nodeTag = Me.Tag Then

                            For Each c As System.Xml.XmlElement In tempNode.ChildNodes
                                If c.Name = "columns" Then
                                    For Each colNd As System.Xml.XmlElement In c.ChildNodes
                                        ' A width that is not a number, or a column name the band
                                        ' does not have, skips only that entry.
                                        Try
                                            Me.DisplayLayout.Bands(0).Columns. _
                                            Item(colNd.GetAttribute("name")).Width = _
                                            CInt(colNd.GetAttribute("width"))
                                        Catch ex As Exception
                                            'do nothing: same error caught in datagrid function
                                        End Try
                                    Next
                                    Exit Sub
                                End If
                            Next
                            Exit Sub
                        End If
                    Next
                    Exit Sub
                End If
            Next
        End If

    End Sub
    Private Sub MIUltraDataGrid_AfterColPosChanged(ByVal sender As Object, _
        ByVal e As Infragistics.Win.UltraWinGrid.AfterColPosChangedEventArgs) _
        Handles Me.AfterColPosChanged
        ' Column moves and resizes are saved only after SetContext has finished, so the
        ' programmatic widths set during setup never overwrite the stored layout.
        If Me.initializingLayout = False Then
            SetGridLayoutInfo()
        End If
    End Sub

#End Region ' Layout


End Class

End Namespace
