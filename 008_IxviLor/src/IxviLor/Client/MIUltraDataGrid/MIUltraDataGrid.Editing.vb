Imports System.Data.SqlClient
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinToolbars
Imports System.Reflection

Namespace IxviLor.Client.MIUltraDataGrid
    Partial Public Class MIUltraDataGrid
        Inherits Infragistics.Win.UltraWinGrid.UltraGrid


#Region "Class variables"

#End Region

#Region "Class Variables"

        'for keeping focus on current row if desired

#End Region


        ''' <summary>
        ''' Builds or reconfigures one column in band 0. The steps run in order: find or create,
        ''' position, size, activation, styling by data type, then find or drill buttons. Each later
        ''' step can overwrite Style or Width set by an earlier one, so a drill-down column always
        ''' ends up with the EditButton style whatever its type.
        ''' </summary>
        Private Sub AddUnboundColumn(ByVal colName As String, ByVal colCaption As String, _
                                        ByVal insertAfterCol As String, ByVal dataType As Type, _
                                        Optional ByVal colWidth As Integer = -1, Optional ByVal formatInfo As String = Nothing, _
                                        Optional ByVal isReadOnly As Boolean = True, Optional ByVal hasFindButton As Boolean = False, _
                                        Optional ByVal drillDown As Boolean = False, _
                                        Optional ByVal drillDownIcon As Integer = 0)


            Dim g As System.Drawing.Graphics
            Dim w As Integer
            Dim thisCol As UltraGridColumn
            Dim insPos As Integer

            ' The graphics object is used only to measure the caption text when no explicit width
            ' is given.
            g = CreateGraphics()


            ' Nothing places the column first. Otherwise it goes one past the named column's
            ' visible position, so that column must already exist in band 0 or the indexer fails.
            If insertAfterCol Is Nothing Then
                insPos = 0
            Else
                insPos = Me.DisplayLayout.Bands(0).Columns(insertAfterCol).Header.VisiblePosition + 1
            End If


            ' An existing key is reused rather than duplicated, so calling this again just
            ' restyles the column. New columns are appended at the end of the collection and then
            ' moved through VisiblePosition.
            If Me.DisplayLayout.Bands(0).Columns.Exists(colName) Then
                thisCol = Me.DisplayLayout.Bands(0).Columns(colName)
            Else
                thisCol = Me.DisplayLayout.Bands(0).Columns.Insert(Me.DisplayLayout.Bands(0).Columns.Count, colName)
            End If
            Me.DisplayLayout.Bands(0).Columns(colName).Header.VisiblePosition = insPos
            thisCol.Header.Caption = colCaption
            ' The default of -1 means auto-size. Zero counts as an explicit width. Worked example:
            ' a caption measuring 60 px gives Max(60,100)+6 = 106, or 68 with fixed headers, still
            ' 106. A 120 px caption gives 126, or 134 with fixed headers.
            If colWidth >= 0 Then
                thisCol.Width = colWidth
            Else
                w = System.Math.Round(g.MeasureString(thisCol.Header.Caption, Me.Font).Width, 0)
                If Me.DisplayLayout.UseFixedHeaders Then
                    '4/21/04 to fix sort needs break: for some reason, the width wasn't wide enough for the caption when
                    ' there was a sort needed break. This may cause a problem if sort image is not always present for fixed header.
                    w += 8
                End If 'If Me.DisplayLayout.UseFixedHeaders Then
                thisCol.Width = System.Math.Max(w, 100) + 6 '100 is a reasonable width for significantly formatted info.
            End If
            ' Read-only columns are Disabled and left out of the Tab order. Editable ones can
            ' still be locked further down by the aDP numeric rule.
            If isReadOnly Then
                thisCol.CellActivation = Activation.Disabled
                thisCol.TabStop = False
            Else
                thisCol.CellActivation = Activation.AllowEdit
            End If

            ' Passing Nothing keeps whatever DataType the column already has, so the type checks
            ' below act on that existing type.
            If dataType IsNot Nothing Then thisCol.DataType = dataType

            ' For a String column, formatInfo is an input mask. Raw data mode stores the value
            ' without literals, while display and clipboard include them. An empty entry becomes
            ' an empty string rather than DBNull, which lets BeforeExitEditMode compare text
            ' safely.
            If thisCol.DataType Is GetType(String) Then
                If formatInfo IsNot Nothing Then
                    thisCol.Style = ColumnStyle.Default
                    thisCol.MaskInput = formatInfo
                    thisCol.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw
                    thisCol.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
                    thisCol.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
                    thisCol.PromptChar = "_"c
                    thisCol.Nullable = Infragistics.Win.UltraWinGrid.Nullable.EmptyString
                End If
            ElseIf thisCol.DataType Is GetType(DateTime) Then
                ' Keywords are matched case-insensitively: "date", "datetime" or "time". Any other
                ' text leaves a DateTime column unstyled. "d", "g" and "t" are the standard .NET
                ' short date, general short date/time and short time patterns.
                If formatInfo IsNot Nothing Then
                    If formatInfo.ToLower() = "date" Then
                        thisCol.Style = ColumnStyle.Date
                        thisCol.Format = "d"
                        thisCol.MinValue = New Date(1900, 1, 1)
                        thisCol.CellAppearance.TextHAlign = HAlign.Center
                    ElseIf formatInfo.ToLower() = "datetime" Then
                        thisCol.Style = ColumnStyle.Edit
                        thisCol.Format = "g"
                        thisCol.MinValue = New Date(1900, 1, 1)
                        thisCol.CellAppearance.TextHAlign = HAlign.Center
                    ElseIf formatInfo.ToLower() = "time" Then
                        thisCol.Style = ColumnStyle.TimeWithSpin
                        thisCol.Format = "t"
                        thisCol.CellAppearance.TextHAlign = HAlign.Center
                    End If
                End If
            ElseIf thisCol.DataType Is GetType(Boolean) Then
                ' Boolean columns always become checkboxes, and any formatInfo is ignored.
                thisCol.Style = ColumnStyle.CheckBox
            ElseIf formatInfo IsNot Nothing Then
                Dim format As String = Nothing
                Dim mask As String = Nothing, aDP As Boolean = False, cSymb As Globalization.CultureInfo = Nothing
                Dim dp As Integer = Nothing
                Dim hp As Boolean = False

                ' Any other type with formatInfo is treated as numeric. Only the format, mask and
                ' aDP values left by this call are used below; cSymb and dp are not read again in
                ' this method.
                IxviLor.ClientGlobals.MIUtils.GetNumericFormats(formatInfo, format, mask, aDP, cSymb, dp)
                '4/13/06 allow readonly column to edit?
                If Me.ThisSession IsNot Nothing AndAlso Me.ThisSession.PermList IsNot Nothing Then
                    ' PermList(26) is read only when both the session and its list exist, so a
                    ' missing session simply leaves hp False.
                    hp = Me.ThisSession IsNot Nothing AndAlso Me.ThisSession.PermList(26)
                End If


                ' A column whose format reports aDP is locked unless hp is set, even if the caller
                ' passed isReadOnly False.
                If aDP And Not hp Then
                    thisCol.CellActivation = Activation.Disabled
                    thisCol.TabStop = False
                End If
                '4/14/06 mask edit rebuild
                thisCol.Style = ColumnStyle.Default
                thisCol.Format = format
                thisCol.MaskInput = mask
                thisCol.CellAppearance.TextHAlign = HAlign.Right
                ' A space prompt makes unfilled numeric mask positions look blank instead of
                ' showing placeholder characters.
                thisCol.PromptChar = " "c
            End If

            ' This runs after the formatting branch, so every Double and Integer column refuses
            ' nulls whether or not formatInfo was given. OnAfterExitEditMode also turns a DBNull
            ' in a Double column back into 0.
            If thisCol.DataType Is GetType(Double) Then thisCol.Nullable = Infragistics.Win.UltraWinGrid.Nullable.Disallow
            If thisCol.DataType Is GetType(Integer) Then
                thisCol.Nullable = Infragistics.Win.UltraWinGrid.Nullable.Disallow
                thisCol.CellAppearance.TextHAlign = HAlign.Right
            End If

            ' The images load from the application's startup folder. Image.FromFile throws if the
            ' file is missing there. The extra 20 px keeps room for the button beside the measured
            ' width.
            If hasFindButton = True Then
                thisCol.Style = ColumnStyle.EditButton
                thisCol.CellButtonAppearance.Image = System.Drawing.Image.FromFile(Application.StartupPath & "\find_20.gif")
                thisCol.Header.Appearance.Image = System.Drawing.Image.FromFile(Application.StartupPath & "\find_20.gif")
                thisCol.Width += 20
            End If
            ' Checked after the find button, so when both flags are set the drill-down image
            ' replaces the find image. Icon 2 uses money16, 1 or 4 use edit16, and anything else
            ' uses drill20.
            If drillDown = True Then
                thisCol.Style = ColumnStyle.EditButton

                '11/4/04 added second drillDownIcon to add edit icon
                '4/7/05 added third drillDownIcon to add metered pricing icon
                Dim drillDownImage As System.Drawing.Image
                If drillDownIcon = 2 Then
                    drillDownImage = System.Drawing.Image.FromFile(Application.StartupPath & "\money16.gif")
                ElseIf drillDownIcon = 1 _
                    OrElse drillDownIcon = 4 Then
                    drillDownImage = System.Drawing.Image.FromFile(Application.StartupPath & "\edit16.gif")
                Else
                    drillDownImage = System.Drawing.Image.FromFile(Application.StartupPath & "\drill20.gif")
                End If
                thisCol.CellButtonAppearance.Image = drillDownImage
                thisCol.Header.Appearance.Image = drillDownImage
                thisCol.Width += 20
            End If 'If drillDown = True Then
            g.Dispose()

        End Sub

        ''' <summary>
        ''' A double-click on a cell that is being edited is left to the editor, for example to
        ''' select a word. The row event fires only for the row that is already active, which the
        ''' first click of the double-click normally makes so.
        ''' </summary>
        Private Sub MIUltraDataGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
            Dim row As UltraGridRow
            Dim aCell As UltraGridCell

            If Me.mouseUpUIElement IsNot Nothing Then
                aCell = CType(Me.mouseUpUIElement.GetContext(GetType(UltraGridCell)), UltraGridCell)
                If aCell Is Nothing OrElse Not aCell.IsInEditMode Then
                    row = CType(Me.mouseUpUIElement.GetContext(GetType(UltraGridRow)), UltraGridRow)
                    If row IsNot Nothing AndAlso row.Activated Then
                        RaiseEvent DoubleClickOnRow(sender, e, row)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Keeps the editor's selection inside the typed part of a masked value in left-aligned
        ''' columns. Example: if the last non-empty display char is at index 4, maxSelLength is 5. A
        ''' selection at start 7 becomes start 5 with length 0, and start 2 with length 6 becomes
        ''' length 3. Non-mask editors get their selection back unchanged. Any exception is
        ''' swallowed, so a failure leaves whatever selection the editor had at that point.
        ''' </summary>
        Private Sub BoundSelection()
            Dim selStart As Integer
            Dim selLength As Integer
            Dim maxSelLength As Integer
            Dim aMask As EditorWithMask

            If Me.ActiveCell IsNot Nothing AndAlso Me.ActiveCell.IsInEditMode _
                    AndAlso Me.ActiveCell.Column.Editor.SupportsSelectableText Then
                Try
                    '12/4/07 fix selection code
                    If Me.ActiveCell.Column.CellAppearance.TextHAlign = HAlign.Default _
                        Or Me.ActiveCell.Column.CellAppearance.TextHAlign = HAlign.Left Then
                        selStart = Me.ActiveCell.Column.Editor.SelectionStart
                        selLength = Me.ActiveCell.Column.Editor.SelectionLength
                        ' The new instance exists only to compare runtime types. The match is
                        ' exact, so an editor derived from EditorWithMask is not clamped.
                        aMask = New EditorWithMask
                        Me.ActiveCell.Column.Editor.SelectionStart = 0
                        Me.ActiveCell.Column.Editor.SelectionLength = 0
                        If Me.ActiveCell.Column.Editor.GetType Is aMask.GetType() Then
                            aMask = CType(Me.ActiveCell.Column.Editor, Infragistics.Win.EditorWithMask)
                            '12/09/05 handle null returned from maskinput scale
                            For posDim As Integer = aMask.DisplayChars.Count - 1 To 0 Step -1
                                If (aMask.DisplayChars.Item(posDim).Char <> Nothing) Then
                                    maxSelLength = posDim + 1
                                    Exit For
                                End If 'If (aMask.DisplayChars.Item(posDim).Char <> Nothing) Then
                            Next posDim
                            If selStart > maxSelLength Then
                                selStart = maxSelLength
                                selLength = 0
                            Else
                                If selStart + selLength > maxSelLength Then
                                    selLength = maxSelLength - selStart
                                End If
                            End If

                        End If
                        Me.ActiveCell.Column.Editor.SelectionStart = selStart
                        Me.ActiveCell.Column.Editor.SelectionLength = selLength
                    End If
                Catch


                End Try

            End If
        End Sub
        ''' <summary>
        ''' Clamps the initial selection as soon as editing starts. OnMouseUp does the same after
        ''' clicks inside an editing cell.
        ''' </summary>
        Private Sub MIUltraDataGrid_AfterEnterEditMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AfterEnterEditMode
            BoundSelection()
        End Sub

        ''' <summary>
        ''' Runs before the edit is committed, and only for real exits, not cancellations. It either
        ''' mirrors an unbound date into its bound string column or strips mask prompt characters
        ''' and trailing spaces from a masked string cell. Checkbox, unmasked and non-string columns
        ''' pass through untouched.
        ''' </summary>
        Private Sub MIUltraDataGrid_BeforeExitEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeExitEditModeEventArgs) Handles Me.BeforeExitEditMode
            If Me.ActiveCell IsNot Nothing Then
                If Not e.CancellingEditOperation Then
                    '6/6/07 account for null masked input
                    '2/7/08 handle unbound ISO date cell upkeep
                    If Me.ActiveCell.Column.Key.EndsWith(ISODateUnboundPostfix) Then
                        'we need to make sure that the actual data column stays up to date
                        'assume the data column's name is the same as this column's name minus the postfix
                        Dim colName As String = Me.ActiveCell.Column.Key.Substring(0, Me.ActiveCell.Column.Key.Length - ISODateUnboundPostfix.Length)
                        ' The grid is bound to a data set table, so the row's ListObject is a
                        ' DataRowView and its Row is the data row.
                        Dim dr As DataRow = CType(Me.ActiveRow.ListObject, DataRowView).Row

                        ' The cell's Value still holds the old date here; the editor holds the one
                        ' being kept, and text the editor refuses leaves the row alone.
                        If Not Me.ActiveCell.EditorResolved.IsValid Then Exit Sub
                        ' ConvertToISODateString turns the edited date into the string stored in
                        ' the bound column, and a cleared date stores DBNull. That column is written
                        ' only when it holds something else, so an unchanged date leaves the row alone.
                        Dim edited As Object = Me.ActiveCell.EditorResolved.Value
                        Dim newVal As Object = If(IsDate(edited), IxviLor.Globals.MIGlobalUtils.ConvertToISODateString(CDate(edited), True), DBNull.Value)

                        If Not dr(colName).Equals(newVal) Then
                            'store the underlying data as is if something changed
                            dr(colName) = newVal
                        End If
                    ElseIf Me.ActiveCell.Column.Style <> ColumnStyle.CheckBox _
                            AndAlso Me.ActiveCell.Column.MaskInput IsNot Nothing _
                            AndAlso Me.ActiveCell.Column.MaskInput.Length > 0 _
                            AndAlso Me.ActiveCell.Column.DataType.FullName = "System.String" Then
                        ' Rebuilds the cell text without any prompt characters. Example with
                        ' prompt '_': Text "AB _ " becomes "AB  ", which differs from its trimmed
                        ' form, so "AB" is stored. Text "AB__" becomes "AB", which is already
                        ' trimmed, so the else branch runs.
                        Dim newstring As String = ""
                        For chid As Integer = 0 To Me.ActiveCell.Text.Length - 1
                            'skip prompt characters
                            If Me.ActiveCell.Text.Chars(chid) <> Me.ActiveCell.Column.PromptChar Then
                                newstring &= Me.ActiveCell.Text.Chars(chid)
                            End If
                        Next chid
                        If newstring <> newstring.TrimEnd Then
                            Me.ActiveCell.Value = newstring.TrimEnd
                        Else
                            'handle empty strings
                            Dim hasText As Boolean? = If(newstring.Length >= 1, False, Me.ActiveCell?.Value?.ToString()?.Length > 0)
                            If hasText AndAlso Me.ActiveCell?.Value?.ToString() <> Me.ActiveCell?.Value?.ToString()?.TrimEnd() Then
                                Me.ActiveCell.Value = Me.ActiveCell.Value.ToString.TrimEnd
                            End If
                        End If

                    End If
                End If

            End If
        End Sub

        ''' <summary>
        ''' Makes the "-Preferred-" checkbox column behave like a radio group across the top-level
        ''' rows. The handler detaches itself while it changes other cells so those changes cannot
        ''' re-enter this logic, then reattaches and raises PreferredChanged with the clicked cell's
        ''' new value.
        ''' </summary>
        Private Sub MIUltraDataGrid_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles Me.CellChange
            Dim newPrefVal As Boolean
            Dim row As Integer
            Dim i As Integer

            If e.Cell.Column.Style = ColumnStyle.CheckBox AndAlso e.Cell.Column.Key = prefColName Then
                'they are using the preferred checkbox function. Turn all others off
                RemoveHandler CellChange, AddressOf MIUltraDataGrid_CellChange

                'get the new (preferred) row
                row = e.Cell.Row.Index

                'get the new value of the preferred check box
                If e.Cell.IsInEditMode Then
                    ' While the checkbox is still in edit mode, the new state lives only in the
                    ' editor. It is read there before edit mode is left and the row is committed.
                    newPrefVal = e.Cell.EditorResolved.Value
                    'turn off edit mode so underlying value is set
                    Me.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    'set the underlying value
                    e.Cell.Row.Update()
                Else
                    newPrefVal = e.Cell.Value
                End If

                'set the new preferred value
                e.Cell.Row.Update()

                'now make the rest false
                For i = 0 To Me.Rows.Count - 1
                    ' Every other row is cleared and committed regardless of newPrefVal. Checking
                    ' a box therefore leaves exactly one preferred row, while unchecking it leaves
                    ' none.
                    If e.Cell.Row.Index <> i Then
                        Me.Rows(i).Cells(prefColName).Value = False
                        Me.Rows(i).Update()
                    End If 'If e.Cell.Row.Index <> i Then
                Next i

                'set focus back to newly preferred row 
                Me.ActiveCell = Me.Rows(row).Cells(prefColName)

                'and subscribe to the cell change event again 
                AddHandler CellChange, AddressOf MIUltraDataGrid_CellChange
                RaiseEvent PreferredChanged(sender, e, newPrefVal)
            End If
        End Sub

        ''' <summary>
        ''' Sets cell-level overrides on top of the column settings. Enabling resets Style to
        ''' Default, so the cell falls back to its column's style. Disabled Boolean cells keep the
        ''' checkbox look and ActivateOnly, so they can be focused but not changed. Other disabled
        ''' cells show as plain Edit and are Disabled. Either disabled form drops out of the Tab
        ''' order.
        ''' </summary>
        Public Sub SetRowFieldEnable(ByRef cell As UltraGridCell, ByVal allowEdit As Boolean)
            'change cell's CellActivation property and the cell style
            If allowEdit = True Then
                cell.Activation = Activation.AllowEdit
                cell.Style = ColumnStyle.Default
                cell.TabStop = DefaultableBoolean.True
            Else
                If cell.Column.DataType Is GetType(Boolean) Then
                    cell.Style = ColumnStyle.CheckBox
                    cell.Activation = Activation.ActivateOnly
                Else
                    cell.Activation = Activation.Disabled
                    cell.Style = ColumnStyle.Edit
                End If

                cell.TabStop = DefaultableBoolean.False
            End If
        End Sub


        ''' <summary>
        ''' Each name must be a column key in the row's band, because row.Cells(field) is indexed
        ''' directly.
        ''' </summary>
        Public Sub SetRowFieldsEnable(ByVal fields() As String, ByRef row As UltraGridRow, ByVal allowEdit As Boolean)
            For Each field As String In fields
                SetRowFieldEnable(row.Cells(field), allowEdit)
            Next
        End Sub

        ''' <summary>
        ''' Does nothing when no row is active. Unlike SetRowFieldEnable it has no Boolean branch,
        ''' so a disabled Boolean cell here gets the Edit style and Disabled activation like any
        ''' other cell.
        ''' </summary>
        Public Sub SetActiveRowFieldEnable(ByVal field As String, ByVal allowEdit As Boolean)
            If Me.ActiveRow IsNot Nothing Then
                If allowEdit = True Then
                    Me.ActiveRow.Cells(field).Activation = Activation.AllowEdit
                    Me.ActiveRow.Cells(field).Style = ColumnStyle.Default
                    Me.ActiveRow.Cells(field).TabStop = DefaultableBoolean.True
                Else
                    Me.ActiveRow.Cells(field).Activation = Activation.Disabled
                    Me.ActiveRow.Cells(field).Style = ColumnStyle.Edit
                    Me.ActiveRow.Cells(field).TabStop = DefaultableBoolean.False
                End If
            End If
        End Sub

        ''' <summary>
        ''' Applies SetActiveRowFieldEnable to each name in turn. The whole call is a no-op when no
        ''' row is active.
        ''' </summary>
        Public Sub SetActiveRowFieldsEnable(ByVal fields() As String, ByVal allowEdit As Boolean)
            For Each field As String In fields
                SetActiveRowFieldEnable(field, allowEdit)
            Next
        End Sub

        ''' <summary>
        ''' Intercepts Tab on the last row, vertical arrows, Delete, End and Home. Every other key
        ''' falls through to the base grid at the end.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            If DisplayLayout Is Nothing Then
                MyBase.OnKeyDown(e) 'we've had an error here
                Exit Sub
            End If

            Select Case e.KeyCode
                Case Keys.Tab
                    ' The check for later tab stops runs only on the last row with an active cell.
                    ' Columns and cells share the same index, so idim refers to the same column in
                    ' both collections. Example: with visible positions 0 to 3, active at 2 and
                    ' column 3 hidden or not a tab stop, no later stop is found and the add-line
                    ' logic runs.
                    If Me.ActiveRow IsNot Nothing _
                        AndAlso Me.ActiveCell IsNot Nothing _
                        AndAlso Me.ActiveRow.Index = Me.Rows.Count - 1 Then
                        'this is the last row. Verify all cells are inactive from current cell to the end
                        For idim As Integer = 0 To Me.ActiveRow.Band.Columns.Count - 1
                            If Not Me.ActiveRow.Band.Columns.Item(idim).Hidden And Me.ActiveRow.Cells.Item(idim).IsTabStop And Me.ActiveRow.Band.Columns.Item(idim).Header.VisiblePosition > Me.ActiveCell.Column.Header.VisiblePosition Then
                                'use base behavior, exiting loop after base function
                                MyBase.OnKeyDown(e)
                                Exit Sub
                            End If
                        Next idim

                        'okay, we have a valid new row. give the user the option to add a new line item

                        '7/18/07 dropdown fix - exit edit mode here
                        If Me.ActiveCell.EditorResolved IsNot Nothing Then Me.ActiveCell.EditorResolved.ExitEditMode(True, True)

                        'pop a "add new line" prompt the first time the user gets here
                        '0 = not asked yet, 1 = no, 2 = yes
                        If Me.AllowNewRow Then
                            ' Once the user has answered Yes, every Tab past the last stop raises
                            ' AddNewLine without asking again. After No, Tab goes back to base
                            ' behaviour. When AllowNewRow is false the key is swallowed after edit
                            ' mode has been left.
                            If Me.lastTabNewRow = 2 Then
                                'add a new line and keep adding until "No" is hit
                                RaiseEvent AddNewLine(Me)

                            ElseIf Me.lastTabNewRow = 0 Then
                                'ask user if they want a new row
                                If MessageBox.Show(rmLocal.GetString("askTabNewRow"), "", _
                                            MessageBoxButtons.YesNo, _
                                            MessageBoxIcon.Question) = DialogResult.Yes Then
                                    Me.lastTabNewRow = 2
                                    RaiseEvent AddNewLine(Me)
                                Else
                                    Me.lastTabNewRow = 1
                                End If
                            Else
                                MyBase.OnKeyDown(e) 'calls the Tab behavior when the user declined adding new rows
                            End If
                        End If
                        ' Ends here so the base Tab handling does not also run after a new line
                        ' was added or the prompt was shown.
                        Exit Sub
                    End If 'If Me.ActiveRow.Index = Me.Rows.Count - 1 Then
                ' Leaves edit mode, lets the base grid move to the adjacent row, then re-enters
                ' edit mode, so the user keeps typing while moving vertically.
                Case Keys.Up, Keys.Down

                    If Me.ActiveRow IsNot Nothing _
                        AndAlso Me.ActiveCell IsNot Nothing Then
                        MyBase.PerformAction(UltraGridAction.ExitEditMode)
                        MyBase.OnKeyDown(e)
                        MyBase.PerformAction(UltraGridAction.EnterEditMode)
                        Exit Sub
                    End If

                Case Keys.Delete
                    '4/23/09 put in property in case we need to use for spec
                    If Not Me.myAllowDeleteByKey AndAlso Me.Selected.Rows.Count = 1 _
                        AndAlso Me.ActiveCell Is Nothing Then
                        ' The key is dropped so a single selected row cannot be deleted from the
                        ' keyboard unless myAllowDeleteByKey is set.
                        Exit Sub
                    End If
                    If Me.myAllowDeleteByKey AndAlso Me.Selected.Rows.Count = 1 _
                        AndAlso Me.ActiveCell Is Nothing Then
                        DeleteSelectedGridRow()
                        Exit Sub
                    End If
                ' Left and Right fall through unchanged to the base call at the end. End and Home
                ' are swallowed entirely.
                Case Keys.Right, Keys.Left
                Case Keys.End '7/29/08 disable end/home keys
                    Exit Sub
                Case Keys.Home
                    Exit Sub
            End Select


            MyBase.OnKeyDown(e)


        End Sub

        ''' <summary>
        ''' The base runs first so the element is read from the layout after the click. DoubleClick
        ''' fires after MouseUp, so it always sees the element from the second release.
        ''' </summary>
        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Me.DisplayLayout IsNot Nothing Then _
                Me.mouseUpUIElement = Me.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y))
            '1/28/05 added mouse up cell dropdown fix
            '5/12/06 fix where all of selection not selected in a dropdown cell
            BoundSelection()
        End Sub

        ''' <summary>
        ''' The copy context menu is set up on every mouse down, before the right-click check reads
        ''' ContextMenu.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

            '7/27/09 add copy/paste context menu     
            AddCopyContextMenu()

            ' On right-click, a row is activated and selected unless the click hit a cell that is
            ' already selected or editing. Clicking off any cell, such as on a row selector,
            ' selects that row, so the menu acts on the row under the pointer.
            If e.Button = MouseButtons.Right And ContextMenu IsNot Nothing Then

                Dim elreturn As UIElement = Me.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y))
                If elreturn IsNot Nothing Then
                    Dim aCell As UltraGridCell = CType(elreturn.GetContext(GetType(UltraGridCell)), UltraGridCell)
                    Dim row As UltraGridRow
                    'account for a missing cell before trying to get the row
                    If (Not aCell?.Selected AndAlso Not aCell?.IsInEditMode) _
                        OrElse aCell Is Nothing Then
                        row = CType(elreturn.GetContext((GetType(UltraGridRow))), UltraGridRow)

                        If row IsNot Nothing Then
                            Me.ActiveRow = row
                            row.Selected = True
                        End If
                    End If
                End If
            End If


            MyBase.OnMouseDown(e)


        End Sub

        '6/24/10 copy/paste support for editable cells

        ''' <summary>
        ''' Copy just the cell's data in focus.
        ''' </summary>
        Public Sub CopyCellData()
            ' Copies only the selected text of the active cell, not its whole value.
            If ActiveCell IsNot Nothing Then
                Clipboard.SetDataObject(ActiveCell.SelText)
            End If
        End Sub

        ''' <summary>
        ''' Cut just the cell's data in focus.
        ''' </summary>
        Public Sub CutCellData()
            ' Copies the selection, then clears it in the cell.
            If ActiveCell IsNot Nothing Then
                Clipboard.SetDataObject(ActiveCell.SelText)
                ActiveCell.SelText = ""
            End If
        End Sub

        ''' <summary>
        ''' Paste just the cell's data in focus.
        ''' </summary>
        Public Sub PasteCellData()
            ' Pasted text has its trailing whitespace trimmed unless it is all whitespace. String
            ' columns are reformatted through the column mask. Decimal and Integer columns are
            ' converted, and the old selection is restored with a message if conversion fails. Any
            ' other type, including nullable numerics whose type name differs, just shows the
            ' message. With no selection the whole value is replaced; otherwise only the selection
            ' is.
            If ActiveCell IsNot Nothing Then
                Dim dataObj As DataObject = Clipboard.GetDataObject()
                Dim theData As String
                Dim prev As String

                If dataObj.GetDataPresent(DataFormats.StringFormat, True) Then
                    theData = CStr(dataObj.GetData(DataFormats.StringFormat, True))
                    If Not String.IsNullOrWhiteSpace(theData) Then
                        theData = theData.TrimEnd
                    End If
                    If theData.Length > 0 Then
                        'see if cell can take paste on its own. Otherwise, paste failed
                        Dim colType As String = ActiveCell.Column.DataType.ToString
                        If colType = GetType(String).ToString Then
                            If ActiveCell.Column.MaskInput IsNot Nothing _
                                AndAlso ActiveCell.Column.MaskInput.Trim().Length > 0 Then
                                ' FormatString fits the clipboard text to the column's mask before
                                ' it is stored, so a masked column gets text shaped like its
                                ' display.
                                theData = IxviLor.ClientGlobals.MIUtils.FormatString(ActiveCell.Column.MaskInput, theData)
                            End If

                            If ActiveCell.SelLength = 0 Then
                                'Replace the whole cells value with the clipboard contents
                                Try
                                    ' A rejected value is ignored silently here, unlike the
                                    ' numeric branches, so the cell keeps its old value.
                                    ActiveCell.Value = theData
                                Catch

                                End Try
                            Else
                                'Replace only what's highligted in the cell with the contents of the clipboard.
                                ActiveCell.SelText = theData
                            End If
                        ElseIf colType = GetType(Decimal).ToString Then
                            Try
                                prev = ActiveCell.SelText
                                If ActiveCell.SelLength = 0 Then
                                    ' CDec and CInt follow the current culture. CInt rounds
                                    ' fractional text, so "3.7" pastes as 4 where '.' is the
                                    ' decimal separator.
                                    ActiveCell.Value = CDec(theData)
                                Else
                                    ActiveCell.SelText = theData
                                End If
                            Catch ex As Exception
                                'may throw a vb conversion error while trying to convert cell value to decimal
                                'so tell the user that paste into this cell is incorrect
                                ActiveCell.SelText = prev
                                MsgBox(rmLocal.GetString("invalidCellPaste"), MsgBoxStyle.Exclamation)
                            End Try
                        ElseIf colType = GetType(Integer).ToString Then
                            Try
                                prev = ActiveCell.SelText
                                If ActiveCell.SelLength = 0 Then
                                    ActiveCell.Value = CInt(theData)
                                Else
                                    ActiveCell.SelText = theData
                                End If
                            Catch ex As Exception
                                'may throw a vb conversion error while trying to convert cell value to integer
                                'so tell the user that paste into this cell is incorrect
                                ActiveCell.SelText = prev
                                MsgBox(rmLocal.GetString("invalidCellPaste"), MsgBoxStyle.Exclamation)
                            End Try
                        Else
                            MsgBox(rmLocal.GetString("invalidCellPaste"), MsgBoxStyle.Exclamation)
                        End If
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' The base call raises AfterEnterEditMode, so BoundSelection runs first. The cell-edit
        ''' menu then replaces the grid's menu for as long as editing lasts.
        ''' </summary>
        Protected Overrides Sub OnAfterEnterEditMode()
            MyBase.OnAfterEnterEditMode()

            savedContextMenu = ContextMenu
            ContextMenu = cellEditContextMenu
        End Sub

        ''' <summary>
        ''' Restores the menu saved on entry. A Double column, or one whose type text passes the
        ''' "Int" test, that is left as DBNull after editing gets 0, which matches the
        ''' Nullable.Disallow set in AddUnboundColumn.
        ''' </summary>
        Protected Overrides Sub OnAfterExitEditMode()
            MyBase.OnAfterExitEditMode()

            ContextMenu = savedContextMenu

            If ActiveCell IsNot Nothing Then
                '11/23/11 fired when going from nonnull to null data in numeric columns
                If IsDBNull(ActiveCell.Value) _
                AndAlso (ActiveCell.Column.DataType Is GetType(Double) _
                 Or ActiveCell.Column.DataType.ToString.StartsWith("Int")) _
                Then
                    ActiveCell.Value = 0
                End If
            End If
        End Sub

        ''' <summary>
        ''' Menu clicks go through the public methods, so menu and code callers behave the same.
        ''' </summary>
        Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
            CopyCellData()
        End Sub

        ''' <summary>
        ''' Runs the same type checks and messages as a direct call to PasteCellData.
        ''' </summary>
        Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
            PasteCellData()
        End Sub

        ''' <summary>
        ''' Clears the selection after copying it, as CutCellData does.
        ''' </summary>
        Private Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click
            CutCellData()
        End Sub

        ''' <summary>
        ''' Re-fires InitializeRow for each top-level row so any row-initialization handlers reapply
        ''' their formatting to current data.
        ''' </summary>
        Public Sub RefreshGrid()
            If Rows IsNot Nothing Then
                With Rows.GetEnumerator
                    Do While .MoveNext
                        .Current.Refresh(RefreshRow.FireInitializeRow)
                    Loop
                End With
                ' With no rows, nothing is activated. Otherwise the first row is activated unless
                ' myKeepFocusOnCurrentRow is set, which leaves focus where it was.
                If Rows.Any AndAlso Not myKeepFocusOnCurrentRow Then Rows(0).Activate()
            End If
        End Sub
    End Class
End Namespace
