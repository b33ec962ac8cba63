Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Text
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinMaskedEdit
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIUtils
Imports IxviLor.TblDefManager
Imports IxviLor.TblDefManager.MITblDefManager
Imports IxviLor.Client.MISourceComponent

Namespace IxviLor.Client.MIUltraDataGrid
Partial Public Class MIUltraDataGrid
    Inherits Infragistics.Win.UltraWinGrid.UltraGrid

    ''' <summary>
    ''' Styles one band-0 column from its DataGridCtl and its field definition row. It sets
    ''' visibility, any replacement column, caption, editor style, formats, masks, width,
    ''' nullability, pick list, finder or drill-down button, and fixed header. When a replacement
    ''' column (unbound or date) is inserted, it becomes col, so all later styling lands on it and
    ''' not on the hidden bound column. Nothing is styled when the data table has no column of that
    ''' name.
    ''' </summary>
    Private Sub SetDatagridColumnStyle(ByVal ctl As DataGridCtl)
        Dim row As DataRow
        Dim g As Graphics
        Dim captionWidth As Integer
        ' Graphics used only to measure caption text for column widths.
        g = CreateGraphics()
        ' Looked up before the table check, so the grid must already have a column with this key.
        Dim col As UltraGridColumn = DisplayLayout.Bands(0).Columns(ctl.ColumnName)

        Dim c As DataColumn = myTable.Columns(ctl.ColumnName)
        If Not c Is Nothing Then
            If ctl.ColumnReadOnly Then
                col.CellActivation = Activation.NoEdit
                col.TabStop = False
            End If
            'get it from field definitions, too
            row = GetFieldDef(DataMember, c.ColumnName, True)
            ' Attribute "D" marks a date held as a string; it matters only for string columns
            ' without a pick list.
            Dim isDateString As Boolean = HasAttribute(DataMember, c.ColumnName, "D")

            ' An unbound column replaces the bound one on screen: the bound column is hidden and a
            ' "<name>_unbound" column is inserted at its index and moved to its visual position.
            If ctl.Unbound Then
                col.Hidden = False
                ' The position is read while the bound column is shown, then given to the
                ' replacement so it takes the bound column's place.
                Dim index As Integer = DisplayLayout.Bands(0).Columns(ctl.ColumnName).Header.VisiblePosition
                Dim unBoundColKey As String = ctl.ColumnName & "_unbound"
                col.Hidden = True
                ' Created once; later calls reuse the existing replacement column.
                If Not DisplayLayout.Bands(0).Columns.Exists(unBoundColKey) Then
                    col = DisplayLayout.Bands(0).Columns.Insert(DisplayLayout.Bands(0).Columns(ctl.ColumnName).Index, unBoundColKey)
                Else
                    col = DisplayLayout.Bands(0).Columns(unBoundColKey)
                End If
                ' The replacement column is always read-only, whatever the bound column's
                ' activation.
                col.CellActivation = Activation.NoEdit
                DisplayLayout.Bands(0).Columns(unBoundColKey).Header.VisiblePosition = index
            Else
                col.Hidden = False
            End If

            ' An override caption wins over the field definition's IXVILOR_NAME; with neither,
            ' the header keeps its current caption.
            If Not String.IsNullOrEmpty(ctl.OverrideColHeaderName) Then
                col.Header.Caption = ctl.OverrideColHeaderName
            ElseIf Not row Is Nothing Then
                col.Header.Caption = row("IXVILOR_NAME")
            End If
            ' Only an empty data column caption is filled, so captions already set on the table
            ' are kept.
            If c.Caption = "" Then
                c.Caption = col.Header.Caption
            End If
            ' Boolean columns become check boxes and skip all mask, format, pick-list and button
            ' handling below.
            If c.DataType.Name.Equals("Boolean") Then
                col.Style = ColumnStyle.CheckBox
                'figure col width
                captionWidth = Math.Round(g.MeasureString(col.Header.Caption, Font).Width, 0)
                If DisplayLayout.UseFixedHeaders Then captionWidth += 8
                col.Width = Math.Max(captionWidth, 100) + 6
                If col.Width < 40 Then col.Width = 40
                ' A PreferredColumnWidth of -1 means no preference; any other value replaces the
                ' computed width.
                If ctl.PreferredColumnWidth > -1 Then
                    col.Width = ctl.PreferredColumnWidth
                End If
            Else
                'set to space instead of underscore
                col.PromptChar = " "
                If Not row Is Nothing Then
                    'get default values
                    If (row Is Nothing OrElse row.IsNull("PRESENTS_LIST")) Then
                        ' A string date column without a pick list is shown through an unbound
                        ' column that edits real dates with a calendar drop-down, while the bound
                        ' string column is hidden.
                        If isDateString AndAlso c.DataType.Name.Equals("String") Then
                            'if not use default picklist provided by Framework
                            'add an unbound column to hold the date value
                            Dim uCol As UltraGridColumn = col
                            uCol.Hidden = False
                            Dim index As Integer = DisplayLayout.Bands(0).Columns(ctl.ColumnName).Header.VisiblePosition
                            Dim unBoundColKey As String = ctl.ColumnName & ISODateUnboundPostfix

                            If Not DisplayLayout.Bands(0).Columns.Exists(unBoundColKey) Then
                                calcDates.Add(unBoundColKey)
                                col = DisplayLayout.Bands(0).Columns.Insert(DisplayLayout.Bands(0).Columns(ctl.ColumnName).Index, unBoundColKey)
                            Else
                                col = DisplayLayout.Bands(0).Columns(unBoundColKey)
                            End If

                            uCol.Hidden = True
                            ' The date column is editable only when the bound column is, so an
                            ' earlier read-only setting carries over.
                            col.CellActivation = uCol.CellActivation
                            col.Style = ColumnStyle.DropDownCalendar
                            col.Format = "d"

                            ' Dates before 1 January 1900 are refused by the editor.
                            col.MinValue = New Date(1900, 1, 1)

                            DisplayLayout.Bands(0).Columns(unBoundColKey).Header.VisiblePosition = index
                        ElseIf row("TYPE_NAME") = "datetime" Then
                            If ctl.DecimalPrecisionFld.ToLower() = "date" Then
                                col.Style = ColumnStyle.DropDownCalendar
                                col.Format = "d"
                                col.MinValue = New Date(1900, 1, 1)
                            ElseIf ctl.DecimalPrecisionFld.ToLower() = "datetime" Then
                                col.Style = ColumnStyle.Edit
                                col.Format = "g"
                                col.MinValue = New Date(1900, 1, 1)
                            ElseIf ctl.DecimalPrecisionFld.ToLower() = "time" Then
                                col.Style = ColumnStyle.Time
                                col.Format = "t"
                                col.CellAppearance.TextHAlign = HAlign.Center

                            Else
                                If ctl.ColumnReadOnly Then
                                    col.Style = ColumnStyle.Date
                                Else
                                    col.Style = ColumnStyle.DropDownCalendar
                                End If

                            End If
                        Else
                            ' A non-empty DecimalPrecisionFld keeps the default style so the
                            ' numeric format and mask set later apply; otherwise the field's MASK
                            ' or LENGTH decides.
                            If Len(ctl.DecimalPrecisionFld) > 0 Then
                                col.Style = ColumnStyle.Default
                            ElseIf Not row.IsNull("MASK") Then
                                Dim mask As String = row("MASK")
                                ' A mask made only of asterisks marks a password field, so the
                                ' text editor shows every character as '*'.
                                If Len(mask.Trim("*"c)) = 0 Then
                                    col.Style = ColumnStyle.Edit
                                    DirectCast(DirectCast(col.Editor, EditorWithText).TextBox, System.Windows.Forms.TextBox).PasswordChar = "*"c
                                Else
                                    ' Raw data mode stores the value without the mask's literal
                                    ' characters, while display and clipboard keep them; the
                                    ' prompt character becomes an underscore for masked input.
                                    col.Style = ColumnStyle.Default
                                    col.MaskInput = mask
                                    col.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw
                                    col.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
                                    col.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
                                    col.PromptChar = "_"c
                                End If
                                ' Long masked or password text is cut with an ellipsis.
                                col.CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
                            Else
                                ' Without a mask, input is limited to the field's defined LENGTH.
                                col.Style = ColumnStyle.Default
                                col.MaxLength = row("LENGTH")
                            End If
                        End If

                        ' Non-nullable fields get EmptyString, so clearing a cell stores an empty
                        ' string rather than a null.
                        If row("NULLABLE") Then
                            col.Nullable = Infragistics.Win.UltraWinGrid.Nullable.Automatic
                        Else
                            col.Nullable = Infragistics.Win.UltraWinGrid.Nullable.EmptyString
                        End If
                    Else
                        'it has a presents list associated with it, so make sure you truncate the displayed string
                        col.Style = ColumnStyle.DropDownList
                        ' The items themselves are attached after the finder step, and only if the
                        ' column is still in DropDownList style.
                        col.CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
                    End If
                Else
                    ' Without a field definition, only an override pick list can make the column a
                    ' drop-down; otherwise it is a plain editor with no format or mask from this
                    ' method.
                    Dim overridePresentsList As String = ctl.OverridePresents
                    If overridePresentsList IsNot Nothing Then
                        col.Style = ColumnStyle.DropDownList
                        col.CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
                    Else
                        col.Style = ColumnStyle.Default

                    End If

                End If
                'figure col width
                captionWidth = Math.Round(g.MeasureString(col.Header.Caption, Font).Width, 0)
                ' Same width rule as for Boolean columns; finder and drill-down buttons may widen
                ' it further.
                If DisplayLayout.UseFixedHeaders Then captionWidth += 8
                col.Width = Math.Max(captionWidth, 100) + 6
                If ctl.PreferredColumnWidth > -1 Then
                    col.Width = ctl.PreferredColumnWidth
                End If
                col.CellMultiLine = DefaultableBoolean.Default
                If Not row Is Nothing Then
                    ' Numeric formats come from the field's type name, so a column without a field
                    ' definition gets none.
                    If row("TYPE_NAME") = "numeric" Then
                        Dim ro As Boolean = False
                        Dim format As String
                        Dim mask As String
                        ' GetNumericFormats fills format, mask and ro from DecimalPrecisionFld; ro
                        ' starts False, so the column stays editable unless the helper marks it
                        ' read-only.
                        GetNumericFormats(ctl.DecimalPrecisionFld, format, mask, ro, Nothing, Nothing)
                        Dim allowUpdate As Boolean = False
                        ' Entry 26 of the session's permission list lets the user edit numeric
                        ' columns whose format is read-only; with no session or list, such a
                        ' column stays locked.
                        If Not ThisSession Is Nothing AndAlso Not ThisSession.PermList Is Nothing Then
                            allowUpdate = Not ThisSession Is Nothing AndAlso ThisSession.PermList(26)
                        End If

                        ' Read-only numeric columns are also skipped by Tab.
                        If ro And (Not allowUpdate) Then
                            col.CellActivation = Activation.NoEdit
                            col.TabStop = False
                        End If
                        ' The format governs display and the mask governs typing; numbers are
                        ' right aligned.
                        col.Format = format
                        col.MaskInput = mask
                        col.CellAppearance.TextHAlign = HAlign.Right

                    ElseIf row("TYPE_NAME") = "smallint" And row.IsNull("PRESENTS_LIST") Then
                        ' smallint without pick list allows up to five digits, right aligned with
                        ' no grouping. A DecimalPrecisionFld starting with "-" puts a sign
                        ' position at the front of the mask so negatives can be typed.
                        col.Format = "####0"
                        col.MaskInput = "nnnnn"
                        If ctl.DecimalPrecisionFld.Length > 0 Then
                            If ctl.DecimalPrecisionFld(0) = "-" Then
                                col.MaskInput = "-" & col.MaskInput
                            End If
                        End If
                        col.CellAppearance.TextHAlign = HAlign.Right
                        ' MaxLength matches the five digit positions of the mask.
                        col.MaxLength = 5
                    ElseIf row("TYPE_NAME") = "int" And row.IsNull("PRESENTS_LIST") Then
                        ' int allows up to nine digits with thousands grouping, so 1234567 shows
                        ' as "1,234,567"; a leading "-" in DecimalPrecisionFld allows a sign, as
                        ' for smallint.
                        col.Format = "###,###,##0"
                        col.MaskInput = "nnnnnnnnn"

                        If ctl.DecimalPrecisionFld.Length > 0 Then
                            If ctl.DecimalPrecisionFld(0) = "-" Then
                                col.MaskInput = "-" & col.MaskInput
                            End If
                        End If
                        col.CellAppearance.TextHAlign = HAlign.Right
                        col.MaxLength = 9
                    End If

                End If
                Dim icon As Image = Nothing
                ' A finder column gets an edit button whose icon, chosen by DrillDownIcon, is
                ' loaded from the application's startup folder; Image.FromFile throws if the file
                ' is missing.
                If ctl.FinderSw Then
                    If ctl.DrillDownIcon = DrillDownIconType.search Then
                        icon = Image.FromFile(System.Windows.Forms.Application.StartupPath & "\findx20.gif")
                    Else
                        icon = Image.FromFile(System.Windows.Forms.Application.StartupPath & "\find_20.gif")
                    End If

                    ' Because the style becomes EditButton here, a finder column never reaches the
                    ' value-list step below, even when it has a pick list.
                    col.Style = ColumnStyle.EditButton
                    col.CellButtonAppearance.Image = icon
                    col.Header.Appearance.Image = icon

                    ' The extra 20 pixels make room for the button unless UpdatedFromXML is set.
                    If Not ctl.UpdatedFromXML Then
                        col.Width += 20
                    End If
                End If

                ' Only columns still in DropDownList style get items, from the override list or
                ' from the field's pick list.
                If col.Style = ColumnStyle.DropDownList Then
                    col.ValueList = AddPresentsList(ctl.OverridePresents, ctl.ColumnName)
                End If

                ' Drill-down runs after the value list is attached, so a drop-down column keeps
                ' its items while showing an edit button. Its icon replaces any finder icon, and
                ' with both switches on the column widens by 40.
                If ctl.DrillDownSw Then
                    col.Style = ColumnStyle.EditButton
                    If ctl.DrillDownIcon = DrillDownIconType.search Then
                        icon = Image.FromFile(System.Windows.Forms.Application.StartupPath & "\findx20.gif")
                    ElseIf ctl.DrillDownIcon = DrillDownIconType.colCalc Then
                        icon = Image.FromFile(System.Windows.Forms.Application.StartupPath & "\money16.gif")
                    ElseIf ctl.DrillDownIcon = DrillDownIconType.edit Or ctl.DrillDownIcon = DrillDownIconType.datetimePicker Then
                        icon = Image.FromFile(System.Windows.Forms.Application.StartupPath & "\edit16.gif")
                    Else
                        icon = Image.FromFile(System.Windows.Forms.Application.StartupPath & "\drill20.gif")
                    End If
                    col.CellButtonAppearance.Image = icon
                    col.Header.Appearance.Image = icon
                    If Not ctl.UpdatedFromXML Then
                        col.Width += 20
                    End If
                End If
            End If

            ' Fixes the header of col, which is the replacement column when one was inserted.
            If ctl.ColumnFixed Then
                col.Header.Fixed = True
            End If
        End If
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Applies currency formatting to a whole column. GetNumericFormats derives the format and mask
    ''' from decimalPrecision and culture, and the column is locked when the format is read-only and
    ''' the user lacks permission entry 26.
    ''' </summary>
    Public Sub SetCurrencyColumnStyle(ByVal gridColKey As String, ByVal decimalPrecision As String, ByRef culture As Globalization.CultureInfo)
        Dim uGridCol As UltraGridColumn = DisplayLayout.Bands(0).Columns(gridColKey)

        'call utility function to get format string and mask formats.
        Dim fmt As String
        Dim maskstr As String
        ' ro starts True here, unlike in numeric column styling, so the column is read-only unless
        ' GetNumericFormats clears it.
        Dim ro As Boolean = True
        GetNumericFormats(decimalPrecision, fmt, maskstr, ro, culture, Nothing)
        Dim allowUpdate As Boolean = False
        If Not ThisSession Is Nothing AndAlso Not ThisSession.PermList Is Nothing Then
            allowUpdate = Not ThisSession Is Nothing AndAlso ThisSession.PermList(26)
        End If

        If ro And (Not allowUpdate) Then
            uGridCol.CellActivation = Activation.NoEdit
            uGridCol.TabStop = False
        End If
        ' culture drives how the format renders, such as symbol and separators;
        ' ResetCurrencyStyleToFunctional passes Nothing.
        uGridCol.FormatInfo = culture
        uGridCol.Format = fmt
        uGridCol.MaskInput = maskstr
        uGridCol.CellAppearance.TextHAlign = HAlign.Right
    End Sub

    'ability to set mask for columns that are not part of display grid columns,
    'but only in the grid itself. This was done for importing views, where
    'grid fields did not support decimals on screen, but Grid that is contained
    'in a grid.
    Public Sub SetCurrencyColumnStyle(ByRef gridRow As UltraGridRow, ByVal gridColKey As String, ByVal decimalPrecision As String, ByRef culture As Globalization.CultureInfo)
        ' Same formatting as the column version but for one cell: a numeric editor owned by this
        ' cell carries format, mask and culture, so rows of one column can show different
        ' currencies.
        Dim uGridCell As UltraGridCell = gridRow.Cells(gridColKey)

        'call utility function to get format string and mask formats.
        Dim fmt As String
        Dim maskstr As String
        Dim ro As Boolean = True
        GetNumericFormats(decimalPrecision, fmt, maskstr, ro, culture, Nothing)
        Dim allowUpdate As Boolean = False
        If Not ThisSession Is Nothing AndAlso Not ThisSession.PermList Is Nothing Then
            allowUpdate = Not ThisSession Is Nothing AndAlso ThisSession.PermList(26)
        End If

        If ro And (Not allowUpdate) Then
            uGridCell.Activation = Activation.NoEdit
            uGridCell.TabStop = DefaultableBoolean.False
        End If

        ' Values are edited as Double; the editor is kept in addedComponents so it stays
        ' referenced alongside the grid.
        Dim editor As New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        editor.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double
        editor.FormatProvider = culture
        editor.FormatString = fmt
        editor.MaskInput = maskstr
        uGridCell.EditorControl = editor
        addedComponents.Add(editor)

        ' Clearing the column's format and mask affects every row of this column, leaving the
        ' per-cell editor to decide what this cell shows.
        uGridCell.Column.Format = Nothing
        uGridCell.Column.MaskInput = Nothing

        ' Full editor display draws the cell through its editor even outside edit mode, so the
        ' format shows at once.
        uGridCell.CellDisplayStyle = CellDisplayStyle.FullEditorDisplay
        uGridCell.Appearance.TextHAlign = HAlign.Right

    End Sub

    'Set row specific mask using Ultra grid cell.  This situation applies when column is not 
    'in a UItra grid but a row in a UltraGrid contains a Table field
    'with another UltraGrid embedded in it.  This situation is a rare case
    'and is only used for the ViewImportForm
    Public Sub SetRowSpecificColumnMask(ByRef gridRow As UltraGridRow, ByVal gridColKey As String, ByVal maskstr As String)
        ' Gives one cell its own masked editor while the rest of the column keeps its settings.
        Dim uGridCell As UltraGridCell = gridRow.Cells(gridColKey)
        Dim DrillDown As Boolean = False

        ' The first DataGridCtl with this name decides whether the cell keeps a drill-down edit
        ' button; an unknown name gives none.
        For Each ctl As DataGridCtl In table_col
            If ctl.ColumnName = gridColKey Then
                DrillDown = ctl.DrillDownSw
                Exit For
            End If
        Next

        If DrillDown Then
            uGridCell.Style = ColumnStyle.EditButton
        End If

        ' Raw data mode stores the typed characters without mask literals, while the cell shows
        ' them.
        Dim editor As New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
        editor.DataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw
        editor.DisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
        editor.InputMask = maskstr

        uGridCell.EditorControl = editor
        addedComponents.Add(editor)

        uGridCell.Column.Format = Nothing
        uGridCell.Column.MaskInput = Nothing

        uGridCell.CellDisplayStyle = CellDisplayStyle.FullEditorDisplay

    End Sub

    'returns true if the column is a currency value
    Private Function IsCurrencyColumn(ByVal colName As String, ByRef defaultPrecision As String, ByRef srcCurCol As Boolean) As Boolean
        ' Returns True when colName's precision is "tdec", "mdec" or starts with "$" (such as
        ' "$2"), passing that precision back in defaultPrecision. srcCurCol is True when the
        ' field's ATTRIBUTES contain "X". table_col is searched first, and its first match
        ' decides; only otherwise are addedUnboundColumns searched, where a Nothing columnFormat
        ' means not currency.
        Dim col As DataGridCtl
        For Each col In table_col
            If col.ColumnName = colName Then
                If col.DecimalPrecisionFld = "tdec" OrElse _
                    col.DecimalPrecisionFld = "mdec" OrElse _
                    col.DecimalPrecisionFld.StartsWith("$") Then
                    defaultPrecision = col.DecimalPrecisionFld
                    ' For currency columns found in table_col, the field definition must exist and
                    ' have ATTRIBUTES.
                    srcCurCol = CStr(GetFieldDef(DataMember, colName, True)("ATTRIBUTES")).LastIndexOf("X") > -1
                    Return True
                Else
                    Return False
                End If
            End If
        Next

        If Not addedUnboundColumns Is Nothing Then
            For Each unboundCol As UnboundColumn In addedUnboundColumns
                If unboundCol.columnName = colName Then
                    If Not unboundCol.columnFormat Is Nothing Then
                        If unboundCol.columnFormat = "tdec" OrElse _
                            unboundCol.columnFormat = "mdec" OrElse _
                            unboundCol.columnFormat.StartsWith("$") Then
                            defaultPrecision = unboundCol.columnFormat
                            srcCurCol = unboundCol.srcCurCol
                            Return True
                        Else
                            Return False
                        End If
                    End If
                    Return False
                End If
            Next
        End If

        Return False

    End Function

    ''' <summary>
    ''' Reformats every visible currency column whose srcCurCol flag is set with the given precision
    ''' and culture, then refreshes the grid; other columns keep their own formatting. Nothing
    ''' happens while curIdField is set.
    ''' </summary>
    Public Sub SetCurrencyStyle(ByVal decimalPrecision As String, ByRef culture As Globalization.CultureInfo)
        If curIdField Is Nothing Then
            Dim enumerator As ColumnEnumerator = DisplayLayout.Bands(0).Columns.GetEnumerator()
            Dim col As UltraGridColumn
            Dim defaultPrecision As String
            Dim srcCurCol As Boolean

            Do While enumerator.MoveNext()
                col = enumerator.Current
                If Not col.Hidden Then
                    defaultPrecision = Nothing
                    If IsCurrencyColumn(col.Key, defaultPrecision, srcCurCol) Then
                        If srcCurCol Then
                            SetCurrencyColumnStyle(col.Key, decimalPrecision, culture)
                        End If
                    End If
                End If
            Loop
            RefreshGrid()
        End If

    End Sub

    'This is required to reset the style of a unbound column that is 
    'part of the grid containing the unbound column.  This was needed
    'for the ViewImportForm so each row's unbound column cell can be
    'changed to the associated mask.  Resetting other non-mask cells 
    'screws up things.

    Private Sub SetCurrencyStyle(ByRef gridRow As UltraGridRow, ByVal decimalPrecision As String, ByRef culture As Globalization.CultureInfo)
        ' Row-level counterpart used inside this class: the same flagged columns are restyled cell
        ' by cell in gridRow, with no curIdField check.
        Dim enumerator As ColumnEnumerator = DisplayLayout.Bands(0).Columns.GetEnumerator()
        Dim col As UltraGridColumn
        Dim defaultPrecision As String
        Dim srcCurCol As Boolean

        Do While enumerator.MoveNext()
            col = enumerator.Current
            If Not col.Hidden Then
                defaultPrecision = Nothing
                If IsCurrencyColumn(col.Key, defaultPrecision, srcCurCol) Then
                    If srcCurCol Then
                        SetCurrencyColumnStyle(gridRow, col.Key, decimalPrecision, culture)
                    End If
                End If
            End If
        Loop
        ' Only this row is redrawn rather than the whole grid.
        gridRow.Refresh(RefreshRow.RefreshDisplay)
    End Sub

    ''' <summary>
    ''' Restores each flagged currency column to its own precision from IsCurrencyColumn with no
    ''' culture, reversing SetCurrencyStyle; like it, does nothing while curIdField is set.
    ''' </summary>
    Public Sub ResetCurrencyStyleToFunctional()
        If curIdField Is Nothing Then
            Dim enumerator As ColumnEnumerator = DisplayLayout.Bands(0).Columns.GetEnumerator()
            Dim col As UltraGridColumn
            Dim defaultPrecision As String
            Dim srcCurCol As Boolean

            Do While enumerator.MoveNext()
                col = enumerator.Current
                If Not col.Hidden Then
                    defaultPrecision = Nothing
                    If IsCurrencyColumn(col.Key, defaultPrecision, srcCurCol) Then
                        If srcCurCol Then
                            SetCurrencyColumnStyle(col.Key, defaultPrecision, Nothing)
                        End If
                    End If
                End If
            Loop
            RefreshGrid()
        End If

    End Sub

    ''' <summary>
    ''' Builds a value list for a column and adds it to the layout's ValueLists. An override list
    ''' "Low, Medium, High" maps indexes 0, 1, 2 to the trimmed labels. Otherwise labels come from
    ''' PRESENTS_LIST and stored values from PRESENTS_VALUES. It returns Nothing without a field
    ''' definition, and an empty list when either field is null.
    ''' </summary>
    Private Function AddPresentsList(ByVal overridePresentsList As String, ByVal field As String) As Infragistics.Win.ValueList
        Dim vl As ValueList
        If Not overridePresentsList Is Nothing Then
            'don't pull from table definitions, but use override
            vl = DisplayLayout.ValueLists.Add()
            Dim pl() As String = overridePresentsList.Split(",")
            Dim j As Integer
            For j = 0 To pl.Length - 1
                vl.ValueListItems.Add(j, pl(j).Trim)
            Next
            Return vl
        End If

        Dim row As DataRow
        Dim i As Integer
        Dim presentsvalues As String

        row = GetFieldDef(DataMember, field, True)
        If row Is Nothing Then
            Return Nothing
        End If
        Dim chrDoubleQuote As Char = Chr(34).ToString()

        vl = DisplayLayout.ValueLists.Add()
        ' Both lists must be present; labels are trimmed of spaces and then of double quotes.
        If (Not row.IsNull("PRESENTS_LIST")) And (Not row.IsNull("PRESENTS_VALUES")) Then
            Dim presentslist As String = row("PRESENTS_LIST")
            presentsvalues = row("PRESENTS_VALUES")
            Dim pl() As String = presentslist.Split(",")
            For i = 0 To pl.Length - 1
                pl(i) = pl(i).Trim()
                pl(i) = pl(i).Trim(chrDoubleQuote)
            Next
            ' Any type name containing "int" is stored as integers. Values pair with labels by
            ' position, so PRESENTS_VALUES needs at least as many entries as PRESENTS_LIST; extras
            ' are ignored, and each entry must parse as Int32. For example, labels "Open,Closed"
            ' with values "1, 2" give 1 for Open and 2 for Closed.
            If InStr(row("TYPE_NAME"), "int") > 0 Then 'we are dealing with an array of integers
                Dim intvalues() As String = presentsvalues.Split(",")
                Dim vl2() As Integer = New Integer(pl.Length - 1) {}
                For i = 0 To pl.Length - 1
                    intvalues(i) = intvalues(i).Trim()
                    intvalues(i) = intvalues(i).Trim(chrDoubleQuote)
                    vl2(i) = Convert.ToInt32(intvalues(i))
                    vl.ValueListItems.Add(vl2(i), pl(i))
                Next
            Else 'string arrays
                Dim vl2() As String = New String(pl.Length - 1) {}
                ' Outer quotes go first, so a value string "A","B","C" becomes A","B","C.
                presentsvalues = presentsvalues.Trim(chrDoubleQuote)
                presentsvalues = presentsvalues.TrimStart(chrDoubleQuote)
                presentsvalues = presentsvalues.TrimEnd(chrDoubleQuote)
                ' Each pass copies characters up to the next double quote, trimming them off
                ' presentsvalues, then drops the closing quote, comma and opening quote. Tracing
                ' A","B","C, pass one yields A and leaves B","C, pass two yields B and leaves C,
                ' and pass three yields C at the string's end.
                For i = 0 To pl.Length - 1 'each string separated by commas
                    Dim sb As New StringBuilder()
                    Dim presentsvaluesbuilder As New StringBuilder(presentsvalues)
                    For j As Integer = 0 To presentsvaluesbuilder.Length() - 1
                        If presentsvaluesbuilder.Chars(j) <> chrDoubleQuote Then
                            ' Positions in sb match j because characters are copied in order from
                            ' index 0.
                            sb.Insert(j, presentsvaluesbuilder.Chars(j))
                            presentsvalues = presentsvalues.TrimStart(presentsvaluesbuilder.Chars(j))
                        Else
                            presentsvalues = presentsvalues.TrimStart(chrDoubleQuote)
                            presentsvalues = presentsvalues.TrimStart(",")
                            presentsvalues = presentsvalues.TrimStart(chrDoubleQuote)
                            Exit For
                        End If
                    Next
                    vl2(i) = sb.ToString()
                Next
                For i = 0 To pl.Length - 1 'trim quotes and spaces
                    vl2(i) = vl2(i).Trim()
                Next
                ' Stored values pair with labels by position.
                For i = 0 To pl.Length - 1
                    vl.ValueListItems.Add(vl2(i), pl(i))
                Next
            End If
        End If
        Return vl
    End Function

    ''' <summary>
    ''' Shared version for any grid: it reads the definition of field in tableName, parses both
    ''' lists with the same rules as the instance AddPresentsList, and adds the list to grid's
    ''' ValueLists. The field definition must exist, since row is read without a check.
    ''' </summary>
    Public Shared Function AddPresentsList(ByRef source As MISourceComponent.MISourceComponent, ByRef grid As UltraGrid, ByVal tableName As String, ByVal field As String) As Infragistics.Win.ValueList
        Dim vl As Infragistics.Win.ValueList
        Dim row As DataRow
        Dim i As Integer
        Dim presentsvalues As String

        row = GetFieldDef(tableName, field, True)
        Dim chrDoubleQuote As Char = Chr(34).ToString()

        vl = grid.DisplayLayout.ValueLists.Add()
        If (Not row.IsNull("PRESENTS_LIST")) And (Not row.IsNull("PRESENTS_VALUES")) Then
            Dim presentslist As String = row("PRESENTS_LIST")
            presentsvalues = row("PRESENTS_VALUES")
            Dim pl() As String = presentslist.Split(",")
            For i = 0 To pl.Length - 1
                pl(i) = pl(i).Trim()
                pl(i) = pl(i).Trim(chrDoubleQuote)
            Next
            If InStr(row("TYPE_NAME"), "int") > 0 Then 'we are dealing with an array of integers
                Dim intvalues() As String = presentsvalues.Split(",")
                Dim vl2() As Integer = New Integer(pl.Length - 1) {}
                For i = 0 To pl.Length - 1
                    intvalues(i) = intvalues(i).Trim()
                    intvalues(i) = intvalues(i).Trim(chrDoubleQuote)
                    vl2(i) = Convert.ToInt32(intvalues(i))
                    vl.ValueListItems.Add(vl2(i), pl(i))
                Next
            Else 'string arrays
                Dim vl2() As String = New String(pl.Length - 1) {}
                presentsvalues = presentsvalues.Trim(chrDoubleQuote)
                presentsvalues = presentsvalues.TrimStart(chrDoubleQuote)
                presentsvalues = presentsvalues.TrimEnd(chrDoubleQuote)
                For i = 0 To pl.Length - 1 'each string separated by commas
                    Dim sb As New StringBuilder()
                    Dim presentsvaluesbuilder As New StringBuilder(presentsvalues)
                    For j As Integer = 0 To presentsvaluesbuilder.Length() - 1
                        If presentsvaluesbuilder.Chars(j) <> chrDoubleQuote Then
                            sb.Insert(j, presentsvaluesbuilder.Chars(j))
                            presentsvalues = presentsvalues.TrimStart(presentsvaluesbuilder.Chars(j))
                        Else
                            presentsvalues = presentsvalues.TrimStart(chrDoubleQuote)
                            presentsvalues = presentsvalues.TrimStart(",")
                            presentsvalues = presentsvalues.TrimStart(chrDoubleQuote)
                            Exit For
                        End If
                    Next
                    vl2(i) = sb.ToString()
                Next
                For i = 0 To pl.Length - 1 'trim quotes and spaces
                    vl2(i) = vl2(i).Trim()
                Next
                For i = 0 To pl.Length - 1
                    vl.ValueListItems.Add(vl2(i), pl(i))
                Next
            End If
        End If
        Return vl
    End Function

    ''' <summary>
    ''' A method for ending any change to the current cell.  Since the 
    ''' ultraDataGrid is inherently unbound, we need to force a commit, which
    ''' will cause the ValueChanged event of the cell's editor to be raised.
    ''' </summary>
    Public Sub EndCurrentEdit()

        ' Nothing happens unless a cell is active and its value has changed; leaving edit mode
        ' then commits it, and the two False arguments mean neither Shift nor Ctrl is held.
        If MyBase.ActiveCell IsNot Nothing Then
            If MyBase.ActiveCell.DataChanged = True Then
                Me.PerformAction(UltraGridAction.ExitEditMode, False, False)
            End If
        End If

    End Sub

End Class
End Namespace
