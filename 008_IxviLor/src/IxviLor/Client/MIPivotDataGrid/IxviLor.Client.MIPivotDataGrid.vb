Imports IxviLor.ClientGlobals
Imports IxviLor.TblDefManager
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinMaskedEdit
Imports System.Text
Imports System.Xml
Imports System.Globalization


Namespace IxviLor.Client.MIPivotDataGrid

''' <summary>
''' Grid that turns the current row of one source table into a small table whose rows and columns
''' are laid out by a two-dimensional field-name array. Call SetContext first, then ShowGrid to
''' build and bind the table, and UpdateGrid whenever the source row changes. Cell edits reach the
''' source row through UpdateFieldX. The currency methods change how amounts are shown and
''' converted, and column positions, widths and sorts are saved to and read from the layout
''' configuration.
''' </summary>
Public Class MIPivotDataGrid
    Inherits Infragistics.Win.UltraWinGrid.UltraGrid

    ''' <summary>
    ''' Binding manager over the source component's table; its Current row is the single record this
    ''' grid shows, and its CurrentChanged event renumbers the line-number column.
    ''' </summary>
    Private WithEvents myCM As CurrencyManager
    ''' <summary>
    ''' Name of the table that ShowGrid builds in tempDS; it is also the DataMember the grid binds
    ''' to and the name UpdateFieldX checks to know an event came from the grid's own table.
    ''' </summary>
    Private myTableName As String = "pivotTable"
    ''' <summary>
    ''' fieldNames(r, c) is the source field shown at grid row r and grid column c; the first
    ''' dimension gives numRows and the second gives numColumns.
    ''' </summary>
    Private fieldNames(,) As String
    ''' <summary>
    ''' Header text for each grid column, filled in SetContext in colDefs order and used by index
    ''' when InitializeLayout styles the columns.
    ''' </summary>
    Private columnHeaders(0) As String
    ''' <summary>
    ''' Grid column keys, taken from each colDefs ColumnName; they name the columns of the built
    ''' table and are matched against cell keys in UpdateFieldX and the finder handler.
    ''' </summary>
    Private columnNames(0) As String
    Private mySourceComponent As MISourceComponent.MISourceComponent
    Private sourceTable As String
    ''' <summary>
    ''' Holds the pivoted table. ShowGrid replaces it on every call, so handlers attached to an
    ''' earlier table go away with it.
    ''' </summary>
    Private tempDS As New DataSet
    ''' <summary>
    ''' Binding manager over the pivoted table, set in InitializeLayout so that adding new rows can
    ''' be switched off on its view.
    ''' </summary>
    Private gridCM As CurrencyManager
    Private numRows As Integer
    Private numColumns As Integer
    ''' <summary>
    ''' One column definition per grid column, in the same order as columnNames; it supplies
    ''' styling, precision, finder settings and the currency test.
    ''' </summary>
    Private colDefs() As DataGridCtl
    Private hasLineNumCol As Boolean = False
    Private lineNumColCaption As String
    Private hasFirstColFieldNames As Boolean
    Private firstColFieldNamesCaption As String
    Private ThisSession As MISession

    ''' <summary>
    ''' Raised from the cell-button click before any finder opens; a handler that sets handled to
    ''' True stops the finder from showing.
    ''' </summary>
    Public Event BeforeFind(ByVal rowCells As CellsCollection, ByVal colIndex As Integer,
                            ByVal colName As String, ByRef handled As Boolean)
    ''' <summary>
    ''' Maps each source field name to the grid column that shows it. Hashtable.Add throws on a
    ''' repeated key, so a source field may appear only once in fieldNames.
    ''' </summary>
    Private sourceToGridMap As New Hashtable()
    ''' <summary>
    ''' Maps "column key|grid row index" to the source field. For example, "AMOUNT|1" gives
    ''' fieldNames(1, c) when columnNames(c) is "AMOUNT"; UpdateFieldX uses it to find where an edit
    ''' goes.
    ''' </summary>
    Private gridToSourceMap As New Hashtable()
    Protected mySourceTable As DataTable
    ''' <summary>
    ''' Extra UnboundColumn entries that InitializeLayout adds after the bound columns; Nothing when
    ''' SetContext got none.
    ''' </summary>
    Private addedUnboundColumns As ArrayList
    ''' <summary>
    ''' Exchange rate used to convert between source and functional amounts. It starts at 1, so
    ''' values pass unchanged until one of the currency methods sets a rate.
    ''' </summary>
    Private currencyRate As Double = 1
    ''' <summary>
    ''' True while InitializeLayout runs, so the column-move and sort events it causes are not saved
    ''' as the user's layout.
    ''' </summary>
    Private initializingLayout As Boolean = False
    ''' <summary>
    ''' True after SetCurrencyStyle and False after ResetCurrencyStyleToFunctional; it picks the
    ''' conversion branch in UpdateGrid and UpdateFieldX.
    ''' </summary>
    Private showingInSrcCur As Boolean = False
    Friend WithEvents mnuItemCopy As New System.Windows.Forms.MenuItem
    Friend WithEvents baseContextMenu As ContextMenu

    ' Dispose
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        ' Only managed cleanup happens here: the source table's ColumnChanged handler is removed
        ' before that table is disposed, so no edit event can reach UpdateFieldX afterwards.
        If disposing Then
            myCM = Nothing

            If Not mySourceTable Is Nothing Then
                RemoveHandler mySourceTable.ColumnChanged, New System.Data.DataColumnChangeEventHandler(AddressOf UpdateFieldX)
                mySourceTable.Dispose()
                mySourceTable = Nothing
            End If

        End If

        ' The source component is disposed whether or not disposing is True.
        If Not mySourceComponent Is Nothing Then
            mySourceComponent.Dispose()
            mySourceComponent = Nothing
        End If

        MyBase.Dispose(disposing)
    End Sub

    Protected Overloads Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean
        ' Only the key-code bits of WParam are tested. Keys.End to Keys.Left and Keys.Right return
        ' False, so they are left for the grid's own key handling (see OnKeyDown); all other keys
        ' go through the base preview.
        Select Case CType(m.WParam.ToInt32() And Keys.KeyCode, Keys)
            Case Keys.Tab
                ProcessKeyPreview = MyBase.ProcessKeyPreview(m)
            Case Keys.End To Keys.Left, Keys.Right
                ProcessKeyPreview = False   ' don't handle these keys
            Case Else
                ProcessKeyPreview = MyBase.ProcessKeyPreview(m)
        End Select
    End Function

    ''' <summary>
    ''' Stores everything ShowGrid and InitializeLayout need and builds the column headers. It must
    ''' run before ShowGrid. defs must hold one definition per column of fields, in column order, or
    ''' the header arrays sized from fields will be indexed past their end. Passing a lineNumCol or
    ''' firstColFieldNames caption turns on the extra "-LineNum-" or "-FieldNames-" column.
    ''' </summary>
    Public Sub SetContext(ByRef source As MISourceComponent.MISourceComponent, ByVal table As String, ByVal fields As Object,
                          ByVal defs As Object, Optional ByVal lineNumCol As Object = Nothing,
                          Optional ByVal firstColFieldNames As Object = Nothing,
                          Optional ByVal unboundColumnsToAdd As Array = Nothing,
                          Optional ByVal myTag As String = "")

        ThisSession = MISession.getCurrentSession()
        sourceTable = table
        mySourceComponent = source
        fieldNames = fields         ' fields are in the order in which they appear in the grid 
        colDefs = defs              ' array of DataGridCtl objects
        ' The binding context of this control decides which row of the source table is current,
        ' and that row is the one that gets pivoted.
        myCM = CType(Me.BindingContext(mySourceComponent, sourceTable), CurrencyManager)
        numRows = fieldNames.GetLength(0)    ' # of rows in pivot grid
        numColumns = fieldNames.GetLength(1)    ' # of columns in pivot grid
        If Not lineNumCol Is Nothing Then
            hasLineNumCol = True
            lineNumColCaption = CType(lineNumCol, String)
        Else
            hasLineNumCol = False
        End If

        ' is there a column to the left of each column that shows the value
        '   of that column's first, normally unbound, field ?
        If Not firstColFieldNames Is Nothing Then
            hasFirstColFieldNames = True
            firstColFieldNamesCaption = CType(firstColFieldNames, String)
        Else
            hasFirstColFieldNames = False
        End If


        If unboundColumnsToAdd Is Nothing Then
            addedUnboundColumns = Nothing
        Else
            addedUnboundColumns = New ArrayList
            addedUnboundColumns.AddRange(unboundColumnsToAdd)
        End If

        ' limit selected rows to 1 (disallow selecting multiple cells)
        Me.DisplayLayout.Override.MaxSelectedRows = 1

        ' The source view allows adding and deleting rows, but the grid itself never lets the user
        ' delete its fixed rows.
        mySourceTable = mySourceComponent.DS.Tables(table)
        Dim sourceDV As DataView = CType(myCM.List, DataView)
        sourceDV.AllowNew = True
        sourceDV.AllowDelete = True
        Me.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False

        Dim i As Integer = 0
        ReDim columnHeaders(numColumns - 1)
        ReDim columnNames(numColumns - 1)
        ' For each definition, the header is either its override text or the field's IXVILOR_NAME
        ' with one-character numeric words removed. For example, "Amount 2 Due" becomes "Amount
        ' Due " with a trailing space.
        For Each currentColDef As DataGridCtl In colDefs
            Dim fieldDef = MITblDefManager.GetFieldDef(mySourceTable.TableName, _
                            currentColDef.ColumnName, True)
            If currentColDef.OverrideColHeaderName.Length = 0 Then
                Dim s As String = CStr(fieldDef("IXVILOR_NAME"))
                Dim sArray As String() = s.Split(" ")
                s = ""
                For Each word As String In sArray
                    If Not (word.Length = 1 AndAlso Char.IsDigit(word, 0)) Then
                        s &= word & " "
                    End If
                Next
                columnHeaders(i) = s
            Else
                columnHeaders(i) = currentColDef.OverrideColHeaderName
            End If
            columnNames(i) = currentColDef.ColumnName
            i += 1
        Next
        ' The tag is part of the key under which the layout is saved and restored, so one screen
        ' can keep separate layouts for the same grid.
        Me.Tag = myTag

        ' by default, it is shown in source currency - this property holds that setting - showingInSrcCur
        showingInSrcCur = False

    End Sub

    ' right-click context menu item -->  Copy Line
    Private Sub AddCopyContextMenu()
        ' The copy item is added only once, matched by its text. ShowGrid calls this on every
        ' rebuild, and the check keeps the menu from getting duplicate Copy items.
        mnuItemCopy.Text = ResENG.contextMenuItem_copy
        If Not Me.ContextMenu Is Nothing Then
            ' are there any other copy line functions?
            Dim item As MenuItem
            For Each item In Me.ContextMenu.MenuItems
                If item.Text = mnuItemCopy.Text Then Exit Sub
            Next
            ' no, insert a menu item for copy
            Me.ContextMenu.MenuItems.AddRange(New MenuItem() {mnuItemCopy})
        Else

            ' With no existing context menu, a new one is created that holds only the copy item.
            baseContextMenu = New System.Windows.Forms.ContextMenu()
            baseContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {mnuItemCopy})
            Me.ContextMenu = baseContextMenu

        End If


    End Sub

    Private Sub mnuCopyLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemCopy.Click
        ' do copy
        PerformAction(UltraGridAction.Copy, False, False)
    End Sub

    ' error handler for grid - cancels the error raised by a failed multi-cell copy
    Private Sub UltraGrid_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles Me.Error
        ' The null-conditional checks make the test False when the event data or the error info is
        ' missing, so only copy failures are cancelled.
        If e?.ErrorType = ErrorType.MultiCellOperation Then
            If e?.MultiCellOperationErrorInfo?.Operation = MultiCellOperation.Copy Then e.Cancel = True
        End If
    End Sub

    Protected Overloads Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' With Shift held, the wheel scrolls the columns sideways by one line per notch: a
        ' negative delta (wheel toward the user) scrolls right. The base handler is skipped in
        ' that case.
        If Control.ModifierKeys And Keys.Shift Then
            If e.Delta < 0 Then
                Me.ActiveColScrollRegion.Scroll(ColScrollAction.LineRight)
            Else
                Me.ActiveColScrollRegion.Scroll(ColScrollAction.LineLeft)
            End If
            Return
        End If
        MyBase.OnMouseWheel(e)
    End Sub

    ''' <summary>
    ''' Builds a new DataTable with one column per grid column and one row per fieldNames row,
    ''' copying each value from the current source row. It then rebinds the grid, which raises
    ''' InitializeLayout, and restores the saved layout. The column type comes from row 0's field,
    ''' so every field in a grid column should share that data type.
    ''' </summary>
    Public Sub ShowGrid()
        ' this is a complicated, round about way of doing things, but it works!!
        Dim r, c As Integer
        Dim row As DataRow = CType(myCM.Current, DataRowView).Row
        Dim fieldName As String
        ' create new table
        Dim newTable As New DataTable(myTableName)
        ' create table columns
        '    fieldNames(r, c) where c represents the source fields column, so for each column get field names
        '       from fieldNames(0, x) where 0 is the first row, and x is the column number - all these should be the
        '       same for all rows since each column contains the same fields, so just use the first row, i=0
        For c = 0 To numColumns - 1
            fieldName = fieldNames(0, c)
            ' Each column's data type is copied from the source field in row 0, so values from
            ' other rows are stored as that same type.
            newTable.Columns.Add(New DataColumn(columnNames(c), row.Table.Columns(fieldName).DataType))
        Next
        ' The maps are rebuilt together with the table so they always describe the table now
        ' bound.
        tempDS = New DataSet
        sourceToGridMap = New Hashtable
        gridToSourceMap = New Hashtable
        tempDS.Tables.Add(newTable)
        ' create rows row = r in source is column = r in grid 
        '    fieldNames(r, c) - c is column in source representing a screenfield, r is row in grid
        Dim newRow As DataRow
        For r = 0 To numRows - 1
            ' Assume each screen row has the same number of fields
            newRow = newTable.NewRow
            For c = 0 To numColumns - 1
                fieldName = fieldNames(r, c)
                ' A field name with no matching source column leaves that cell empty and adds no
                ' map entry, so edits to that cell are never written back.
                If Not mySourceTable.Columns(fieldName) Is Nothing Then
                    newRow.Item(columnNames(c)) = row.Item(fieldName)
                    sourceToGridMap.Add(fieldName, columnNames(c))
                    gridToSourceMap.Add(columnNames(c) & "|" & r.ToString, fieldName)
                End If
            Next c
            newTable.Rows.Add(newRow)
        Next r
        ' AcceptChanges marks the loaded values as unchanged, so only later user edits count as
        ' changes.
        newTable.AcceptChanges()
        ' Clearing DataSource and DataMember first, then setting DataMember before DataSource,
        ' makes the grid rebind from scratch. InitializeLayout then finds a DataMember and styles
        ' the columns.
        Me.DataSource = Nothing
        Me.DataMember = Nothing
        Me.DataMember = myTableName
        Me.DataSource = tempDS
        ' The handler is attached only after the table is filled, so loading values does not write
        ' them back into the source row.
        AddHandler tempDS.Tables(myTableName).ColumnChanged, New System.Data.DataColumnChangeEventHandler(AddressOf UpdateFieldX)
        ' set context menu for copy line
        AddCopyContextMenu()
        ' Called without arguments, so saved widths and positions are restored but saved sorts are
        ' not.
        GetGridLayoutInfo()
    End Sub

    ''' <summary>
    ''' Styles grid column number col from its definition and the field's table definition:
    ''' read-only state, editor style, date or numeric formats, masks, width, finder button and
    ''' drop-down list. Boolean fields become check boxes at least 40 pixels wide, and other fields
    ''' at least 100 pixels wide. For example, a header that measures 72.4 pixels gives 72 + 6 = 78,
    ''' which is raised to 100. A PreferredColumnWidth of zero or more overrides this, and a finder
    ''' button adds 20 pixels after that.
    ''' </summary>
    Private Sub SetDatagridColumnStyle(ByVal headerText As String, ByVal col As Integer, ByVal ctl As DataGridCtl)
        Dim g As Graphics = Me.CreateGraphics
        Dim fieldDef As DataRow
        Dim Size As SizeF

        Dim column As UltraGridColumn = Me.DisplayLayout.Bands(0).Columns.Item(col)
        Dim dc As DataColumn = mySourceTable.Columns(ctl.ColumnName)
        ' Set Column style to ReadOnly
        If ctl.ColumnReadOnly Then
            column.CellActivation = Activation.NoEdit
            column.TabStop = False
        End If
        column.Hidden = False
        If dc.DataType.Name.Equals("Boolean") Then
            column.Style = ColumnStyle.CheckBox
            column.Header.Caption = headerText
            Size = g.MeasureString(headerText, Me.Font)
            column.Width = CInt(Math.Round(Size.Width, 0)) + 6
            If column.Width < 40 Then column.Width = 40
            If ctl.PreferredColumnWidth > -1 Then column.Width = ctl.PreferredColumnWidth
        Else
            column.PromptChar = " "

            fieldDef = MITblDefManager.GetFieldDef(mySourceTable.TableName, _
                            ctl.ColumnName, True)
            ' A field with a PRESENTS_LIST always becomes a drop-down list. The other branches
            ' choose between calendar, plain edit and masked edit.
            If fieldDef.IsNull("PRESENTS_LIST") Then
                If fieldDef("TYPE_NAME") = "datetime" Then


                    ' DecimalPrecisionFld "date" gives a calendar with the short date format "d".
                    ' "datetime" gives a plain editor with the general format "g". Otherwise
                    ' read-only columns use the Date style and editable ones a calendar.
                    If ctl.DecimalPrecisionFld = "date" Then
                        column.Style = ColumnStyle.DropDownCalendar
                        column.Format = "d"
                    ElseIf ctl.DecimalPrecisionFld = "datetime" Then
                        column.Style = ColumnStyle.Edit
                        column.Format = "g"
                    Else
                        If ctl.ColumnReadOnly Then
                            column.Style = ColumnStyle.Date
                        Else
                            column.Style = ColumnStyle.DropDownCalendar
                        End If

                    End If
                ElseIf Len(ctl.DecimalPrecisionFld) > 0 Then
                    column.Style = ColumnStyle.Default
                ElseIf Not fieldDef.IsNull("MASK") Then
                    Dim vMask As String = CStr(fieldDef("MASK"))
                    ' A mask made only of asterisks is shown as a password field, so the value is
                    ' hidden behind "*" characters instead of being masked.
                    If Len(vMask.Trim("*"c)) = 0 Then
                        column.Style = ColumnStyle.Edit
                        CType(CType(column.Editor, Infragistics.Win.EditorWithText).TextBox, TextBox).PasswordChar = "*"c
                    Else
                        column.Style = ColumnStyle.Default
                        column.MaskInput = vMask
                        ' Raw data mode stores the value without mask literals, while clipboard
                        ' and display keep them.
                        column.MaskDataMode = UltraWinMaskedEdit.MaskMode.Raw
                        column.MaskClipMode = UltraWinMaskedEdit.MaskMode.IncludeLiterals
                        column.MaskDisplayMode = UltraWinMaskedEdit.MaskMode.IncludeLiterals
                        column.PromptChar = "_"c
                    End If
                ElseIf fieldDef("TYPE_NAME") = "datetime" Then
                    column.Style = ColumnStyle.DropDownCalendar
                Else
                    column.Style = ColumnStyle.Default
                End If
            Else
                column.Style = ColumnStyle.DropDownList
            End If
            column.Header.Caption = headerText
            Size = g.MeasureString(headerText, Me.Font)
            column.Width = CInt(Math.Round(Size.Width, 0)) + 6
            If column.Width < 100 Then column.Width = 100
            If ctl.PreferredColumnWidth > -1 Then column.Width = ctl.PreferredColumnWidth
            column.CellMultiLine = DefaultableBoolean.Default
            If fieldDef("TYPE_NAME") = "numeric" Then
                Dim nDecChar As String = Nothing
                Dim nMaskChar As String = Nothing
                Dim bIsNegative As Boolean = False
                ' sets the format and edit style properties for numeric column
                Dim bNoSecBalance As Boolean
                ' GetNumericFormats turns the precision code into a display format, an input mask
                ' and a negative flag.
                Call MIUtils.GetNumericFormats(ctl.DecimalPrecisionFld, nDecChar, nMaskChar, bIsNegative)
                bNoSecBalance = ThisSession.PermList(PERM.NOSECBALANCE)
                If bIsNegative And Not bNoSecBalance Then
                    ' for these fields, we are making the column not accessible - NOSECBALANCE fields are not visible for readonly security
                    column.CellActivation = Activation.NoEdit
                    column.TabStop = False
                End If
                column.Format = nDecChar
                column.MaskInput = nMaskChar
                column.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

            End If

            'the currency format is now handled separately, based on User's current currency view selection
            '    as a result the "X" attribute need to be removed later when no other apps need it.
            '    replace code by making field readonly or non-visible
            '  changed monetary format to include permission - secure balance - for text masks will alway mask the field with '*' if no permission
            If ctl.FinderSw Then
                ' Finder columns get an edit button whose click opens the finder (see the
                ' ClickCellButton handler). The icon file is loaded from the application's
                ' start-up folder on each call.
                column.Style = ColumnStyle.EditButton
                column.CellButtonAppearance.Image = System.Drawing.Image.FromFile(Application.StartupPath & "\find_20.gif")
                column.Header.Appearance.Image = System.Drawing.Image.FromFile(Application.StartupPath & "\find_20.gif")
                column.Width += 20
            End If
            ' Tested after the finder check, because a finder column has already been switched to
            ' EditButton and so gets no value list.
            If column.Style = ColumnStyle.DropDownList Then
                column.ValueList = AddPresentsList(ctl.TableName, ctl.ColumnName)
            End If
        End If ' if it's not boolean
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a value list from the field's PRESENTS_LIST (display text) and PRESENTS_VALUES
    ''' (stored values), paired by position. A new empty list is still added to the layout when
    ''' either setting is null. For integer types, the values are split on commas and converted: a
    ''' list of "Open","Closed" with values 1,2 gives 1 for Open and 2 for Closed. There must be at
    ''' least as many values as display entries.
    ''' </summary>
    Private Function AddPresentsList(ByVal table As String, ByVal field As String) As ValueList
        'sets the present list of ComboBox based on field's Presents List  
        Dim i As Integer
        Dim sep As Char = ControlChars.Quote ' " - for designating strings in lists and values
        Dim sPresentsValueString As String
        Dim values(), lValues() As String
        Dim lValues2() As Integer
        Dim fDef As DataRow = MITblDefManager.GetFieldDef(table, field, True)
        Dim DDL As ValueList
        DDL = DisplayLayout.ValueLists.Add()
        If Not fDef.IsNull("PRESENTS_LIST") And Not fDef.IsNull("PRESENTS_VALUES") Then
            Dim sPresentsString As String = CType(fDef("PRESENTS_LIST"), String)
            sPresentsValueString = CStr(fDef("PRESENTS_VALUES"))
            ' Display entries are split on commas and then trimmed of spaces and surrounding
            ' quotes, so a display text cannot contain a comma.
            values = sPresentsString.Split(",")
            For i = 0 To values.Length - 1
                values(i) = values(i).Trim()
                values(i) = values(i).Trim(sep)
            Next
            If InStr(CStr(fDef("TYPE_NAME")), "int") > 0 Then
                lValues = sPresentsValueString.Split(",")
                ReDim lValues2(values.Length - 1)
                For i = 0 To values.Length - 1
                    lValues(i) = lValues(i).Trim()
                    lValues(i) = lValues(i).Trim(sep)
                    lValues2(i) = Convert.ToInt32(lValues(i))
                    DDL.ValueListItems.Add(lValues2(i), values(i))
                Next
            Else
                ' Non-integer values are read character by character. Each item ends at a quote,
                ' and then the quote, comma and quote that separate it from the next item are
                ' removed. For example, "A","B" becomes A","B after the outer trim and gives A,
                ' then B. Values must therefore be quoted; without a quote, the first item takes
                ' the whole remaining string.
                Dim x, y As Integer
                ReDim lValues(values.Length - 1)
                sPresentsValueString = sPresentsValueString.Trim(sep)
                sPresentsValueString = sPresentsValueString.TrimStart(sep)
                sPresentsValueString = sPresentsValueString.TrimEnd(sep)
                For x = 0 To values.Length - 1
                    Dim sSB As StringBuilder = New StringBuilder()
                    Dim valueSB As StringBuilder = New StringBuilder(sPresentsValueString)
                    For y = 0 To valueSB.Length - 1
                        If valueSB(y) <> sep Then
                            sSB.Insert(y, valueSB(y))
                            sPresentsValueString = sPresentsValueString.TrimStart(valueSB(y))
                        Else
                            sPresentsValueString = sPresentsValueString.TrimStart(sep)
                            sPresentsValueString = sPresentsValueString.TrimStart(",")
                            sPresentsValueString = sPresentsValueString.TrimStart(sep)
                            Exit For
                        End If
                    Next
                    lValues(x) = sSB.ToString()
                Next
                For i = 0 To values.Length - 1
                    lValues(i) = lValues(i).Trim()
                Next
                For i = 0 To values.Length - 1
                    DDL.ValueListItems.Add(lValues(i), values(i))
                Next
            End If
        End If
        Return DDL
    End Function

    ''' <summary>
    ''' Copies the current source row into the existing grid table and converts currency fields for
    ''' the chosen view. For example, a source-currency amount of 100 at a rate of 1.25 shows as 125
    ''' when the functional view is active. It does nothing until ShowGrid has built the table.
    ''' </summary>
    Public Sub UpdateGrid()
        ' update values in the grid from the dataset current row
        ' also IF data was bound to the field, rebind it to the grid
        ' due to this, re-definition of the grid has to be disabled
        '  and reactivated after update.
        ' update is called by Set_Mode, Update_Form, and Get_Form
        If tempDS.Tables.Item(myTableName) Is Nothing Then
            Exit Sub
        End If
        Dim r, c As Integer
        Dim sourceRow As DataRow = CType(myCM.Current, DataRowView).Row
        Dim fieldName As String
        Dim gridRow As DataRow
        'for each row
        RemoveHandler tempDS.Tables(myTableName).ColumnChanged, New System.Data.DataColumnChangeEventHandler(AddressOf UpdateFieldX)
        For r = 0 To numRows - 1
            gridRow = tempDS.Tables(myTableName).Rows(r)
            'for each column(field)(non-label column) in that row
            For c = 0 To numColumns - 1
                fieldName = fieldNames(r, c)
                If Not mySourceTable.Columns(fieldName) Is Nothing Then
                    Dim precision As String = Nothing
                    Dim bIsSrcCur As Boolean
                    ' Whether a value is currency is decided by the field name in row 0 of the
                    ' column, so a whole grid column is treated the same way.
                    If IsCurrencyColumn(fieldNames(0, c), precision, bIsSrcCur) AndAlso Not IsDBNull(sourceRow.Item(fieldName)) Then
                        If showingInSrcCur = bIsSrcCur Then
                            ' selected display currency option matches the field's currency so 
                            ' move source value to grid
                            gridRow.Item(sourceToGridMap(fieldName)) = sourceRow.Item(fieldName)
                        Else
                            If bIsSrcCur Then
                                ' to move source currency value to functional currency value
                                ' multiply source value by exchange rate
                                gridRow.Item(sourceToGridMap(fieldName)) = sourceRow.Item(fieldName) * currencyRate
                            Else
                                ' moving functional currency value to source currency value
                                ' divide functional value by exchange rate
                                gridRow.Item(sourceToGridMap(fieldName)) = sourceRow.Item(fieldName) / currencyRate
                            End If
                        End If
                    Else
                        gridRow.Item(sourceToGridMap(fieldName)) = sourceRow.Item(fieldName)
                    End If
                End If
            Next c
        Next r
        ' AcceptChanges keeps the reloaded values from looking like unsaved user edits.
        tempDS.Tables(myTableName).AcceptChanges()
        AddHandler tempDS.Tables(myTableName).ColumnChanged, New System.Data.DataColumnChangeEventHandler(AddressOf UpdateFieldX)
        ' repaint the rows of the grid (recalculate subtotals for pivot grid portfolio view)
        Dim gridRowEnumerator As Infragistics.Win.UltraWinGrid.RowEnumerator = Me.Rows.GetEnumerator()
        While (gridRowEnumerator.MoveNext())
            ' Refreshing each row with FireInitializeRow raises InitializeRow again, so handlers
            ' that compute from cell values run with the new data.
            gridRowEnumerator.Current.Refresh(RefreshRow.FireInitializeRow)
        End While

    End Sub

    ''' <summary>
    ''' Writes a grid edit back to the source row, undoing the display conversion. For example, 125
    ''' typed into a source-currency cell at a rate of 1.25 in the functional view is stored as 100.
    ''' The target is found from the active cell, not from the event's row, so a change made with no
    ''' active cell is not written back. It is also attached to the source table, but events from
    ''' any table other than the grid's are ignored.
    ''' </summary>
    Private Sub UpdateFieldX(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        Dim rowView As DataRowView
        Dim propertyName As String
        Dim gridRowIndex As Integer
        Dim key As String
        Dim precision As String
        Dim bIsSrcCur As Boolean
        If CType(sender, DataTable).TableName = myTableName Then
            If Not Me.ActiveCell Is Nothing Then
                ' Columns not built from the definitions (line numbers, field-name labels, added
                ' unbound columns) are not in columnNames and are never written back.
                If Array.IndexOf(columnNames, e.Column.ColumnName) >= 0 Then
                    gridRowIndex = Me.ActiveCell.Row.Index
                    key = Me.ActiveCell.Column.Key & "|" & gridRowIndex.ToString
                    propertyName = CType(gridToSourceMap(key), String)
                    ' A cell whose source field did not exist when the grid was built has no map
                    ' entry, so the edit stays in the grid only.
                    If propertyName Is Nothing Then Exit Sub
                    rowView = CType(myCM.Current, DataRowView)
                    If IsCurrencyColumn(Me.ActiveCell.Column.Key, precision, bIsSrcCur) AndAlso Not IsDBNull(e.ProposedValue) Then
                        If showingInSrcCur = bIsSrcCur Then
                            ' selected display currency option matches the field's currency so 
                            ' put grid value to source
                            rowView.Row.Item(propertyName) = e.ProposedValue
                        Else
                            If bIsSrcCur Then
                                ' the grid shows the functional value of a source currency field
                                ' divide grid value by exchange rate
                                rowView.Row.Item(propertyName) = e.ProposedValue / currencyRate
                            Else
                                ' the grid shows the source value of a functional currency field
                                ' multiply grid value by exchange rate
                                rowView.Row.Item(propertyName) = e.ProposedValue * currencyRate
                            End If
                        End If
                    Else
                        rowView.Row.Item(propertyName) = e.ProposedValue
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving edit mode commits the cell's text to the grid table. That raises ColumnChanged, so
    ''' UpdateFieldX then copies the value into the source row. Call it before reading or saving the
    ''' source record.
    ''' </summary>
    Public Sub EndCurrentEdit()
        'Forces current cell into non-edit mode - and updates the underlying table
        If Me.ActiveCell Is Nothing Then Exit Sub
        ' if the cell data has not changed then no updating is required
        If Not Me.ActiveCell.DataChanged Then Exit Sub
        PerformAction(UltraGridAction.ExitEditMode, False, False)
    End Sub

    Private Sub MIPivotDataGrid_AfterColPosChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterColPosChangedEventArgs) Handles Me.AfterColPosChanged
        ' may also need something to maintain created columns created by SetDatagridColumnStyle
        If initializingLayout Then Exit Sub
        ' Column moves made by the user are saved right away, so the order is restored when the
        ' screen opens again.
        SetGridLayoutInfo()
    End Sub


    Private Sub MIUltraDataGrid_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles Me.AfterSortChange
        ' Sort changes are saved the same way. They are only applied again when GetGridLayoutInfo
        ' is called with restoreSorts set to True.
        If initializingLayout Then Exit Sub
        SetGridLayoutInfo()
    End Sub

    ''' <summary>
    ''' Finds the definition whose column key matches the clicked cell and raises BeforeFind. The
    ''' event is raised even for columns without a finder. Unless a handler set handled or the
    ''' column has no finder, it opens the finder seeded with the cell's current text. On OK, the
    ''' pending edit is dropped and the cell gets the first returned value, which then flows to the
    ''' source row through UpdateFieldX.
    ''' </summary>
    Private Sub MIPivotDataGrid_ClickCellButton(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles Me.ClickCellButton
        ' show finder window
        Dim gdc As DataGridCtl
        Dim cfi As New ClassInfoFinder
        Dim strVal As String
        Dim i As Integer
        For i = 0 To columnNames.Length - 1
            If columnNames(i).Equals(e.Cell.Column.Key) Then
                gdc = colDefs(i)
                Dim handled As Boolean = False
                RaiseEvent BeforeFind(e.Cell.Row.Cells(), i, e.Cell.Column.Key, handled)
                If Not gdc.FinderSw Then Exit For
                If handled Then Exit For
                cfi.DisplayFields = gdc.FinderDisplayList
                cfi.OrderFields = gdc.FinderOrderList
                cfi.ReturnFields = gdc.FinderReturnList
                cfi.SearchFields = gdc.FinderSearchList
                cfi.FinderFilter = gdc.FinderFilter
                cfi.FinderDataTable = gdc.FinderTable
                cfi.FinderAllowNew = gdc.FinderAllowNew
                strVal = ""
                If Not IsDBNull(e.Cell.Value) Then
                    strVal = CStr(e.Cell.Value)
                End If
                Dim f As New Finder(strVal, cfi)
                If f.ShowDialog(Me.FindForm) = Windows.Forms.DialogResult.OK Then
                    e.Cell.CancelUpdate()
                    e.Cell.Value = f.FoundValue(0)
                End If
                f.Dispose()
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Changes the filter stored in the column definition, so it takes effect the next time that
    ''' column's finder opens. colIndex is the definition's position in colDefs.
    ''' </summary>
    Public Sub SetFindFilter(ByVal colIndex As Integer, ByVal filter As String)
        colDefs(colIndex).FinderFilter = filter
    End Sub

    ''' <summary>
    ''' Numbers the rows 1, 2, 3 and so on in the "-LineNum-" column. It only writes a cell whose
    ''' value differs, and commits each written row with Update. The column exists only after
    ''' InitializeLayout has added it.
    ''' </summary>
    Public Sub ShowLineNumbers()
        ' If there is a line numbers column in the grid, update its values
        Dim r As Integer
        If hasLineNumCol Then
            For r = 1 To Me.Rows.Count
                ' Set the value to the current row index.
                If Me.Rows(r - 1).Cells("-LineNum-").Value <> r Then
                    Me.Rows(r - 1).Cells("-LineNum-").Value = r
                    Me.Rows(r - 1).Update()
                End If
            Next
        End If
    End Sub

    Private Sub myCM_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles myCM.CurrentChanged
        If hasLineNumCol AndAlso myCM.Count > 0 Then ShowLineNumbers()
    End Sub

    ''' <summary>
    ''' Adds a column with no data source at the end of the band, then moves it to just after
    ''' insertAfterCol in visible order, or to the front when insertAfterCol is Nothing. Without a
    ''' given width, the width is the measured caption or 100, whichever is larger, plus 6. A
    ''' read-only column uses ActivateOnly, so its cells can still be selected and copied.
    ''' </summary>
    Private Sub AddUnboundColumn(ByVal colName As String, ByVal colCaption As String, ByVal insertAfterCol As String,
                                 ByVal dataType As Type, Optional ByVal colWidth As Integer = -1,
                                 Optional ByVal formatInfo As String = Nothing, Optional ByVal isReadOnly As Boolean = True)
        Dim newColumn As UltraGridColumn
        Dim TAB As Integer
        Dim size As SizeF
        If insertAfterCol Is Nothing Then
            ' insert at the beginning
            TAB = 0
        Else
            ' insert after named column
            TAB = DisplayLayout.Bands(0).Columns(insertAfterCol).Header.VisiblePosition + 1
        End If
        newColumn = DisplayLayout.Bands(0).Columns.Insert(DisplayLayout.Bands(0).Columns.Count, colName)
        DisplayLayout.Bands(0).Columns(colName).Header.VisiblePosition = TAB
        newColumn.Header.Caption = colCaption

        If colWidth >= 0 Then   'width was supplied
            newColumn.Width = colWidth
        Else
            ' calculate width
            Using g As Graphics = Me.CreateGraphics
                size = g.MeasureString(newColumn.Header.Caption, Me.Font)
            End Using
            newColumn.Width = CInt(Math.Max(Math.Round(size.Width, 0), 100)) + 6
        End If

        If isReadOnly Then
            newColumn.CellActivation = Activation.ActivateOnly
        Else
            newColumn.CellActivation = Activation.AllowEdit
        End If

        newColumn.DataType = dataType
        Dim nDecChar, nMaskChar As String
        ' formatInfo is read as an input mask for String columns and as a numeric precision code
        ' for all other types. With no formatInfo, the column keeps its default style.
        If newColumn.DataType Is GetType(String) Then
            If Not formatInfo Is Nothing Then   ' the unbound "field" is a String masked via formatInfo
                newColumn.Style = ColumnStyle.Default
                newColumn.MaskInput = formatInfo
                newColumn.MaskDataMode = UltraWinMaskedEdit.MaskMode.Raw
                newColumn.MaskClipMode = UltraWinMaskedEdit.MaskMode.IncludeLiterals
                newColumn.MaskDisplayMode = UltraWinMaskedEdit.MaskMode.IncludeLiterals
                newColumn.PromptChar = "_"c
            End If
        Else
            Dim bIsNegative As Boolean = False
            If Not formatInfo Is Nothing Then   ' the unbound "field" is a numeric field formatted via formatInfo
                Call MIUtils.GetNumericFormats(formatInfo, nDecChar, nMaskChar, bIsNegative)
                newColumn.Style = ColumnStyle.Default
                newColumn.Format = nDecChar
                newColumn.MaskInput = nMaskChar
                newColumn.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                newColumn.PromptChar = " "c
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs each time the grid is bound. It styles the bound columns, then inserts the field-name
    ''' column at the front, then the extra unbound columns, and last the line-number column at the
    ''' front. So line numbers end up leftmost, with field names beside them. With no DataMember
    ''' nothing is styled, which leaves a blank grid.
    ''' </summary>
    Private Sub MIPivotDataGrid_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles Me.InitializeLayout

        initializingLayout = True

        If Not (Me.DataMember Is Nothing Or Me.DataMember = "") Then
            ' only show doc preview grid if a table was passed in
            ' else leave it blank (good for control delete mode)
            Dim i As Integer
            Dim column As UltraGridColumn
            Dim datagridCtl As DataGridCtl
            Dim fld As DataColumn
            ' Cells can be copied as a block but not pasted or cut.
            Me.DisplayLayout.Override.AllowMultiCellOperations = AllowMultiCellOperation.Copy
            gridCM = CType(Me.BindingContext(tempDS, myTableName), CurrencyManager)
            Dim sourceDV As DataView = CType(gridCM.List, DataView)
            ' The grid's rows stand for fixed groups of fields, so no new rows can be added from
            ' the grid.
            sourceDV.AllowNew = False

            Me.DisplayLayout.Bands.Item(0).Override.RowAlternateAppearance.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.ControlLight)


            ' set header and styles for columns - use i to index into columnHeaders to retrieve the appropriate
            '   header text
            i = 0
            ' i moves on only for definitions whose field exists in the source table. Headers and
            ' band columns are then matched by position, in definition order.
            For Each datagridCtl In colDefs
                If datagridCtl.TableName.Equals(sourceTable) Then
                    fld = mySourceTable.Columns(datagridCtl.ColumnName)
                    If Not fld Is Nothing Then
                        ' set header and column style for field
                        SetDatagridColumnStyle(columnHeaders(i), i, datagridCtl)
                        i += 1
                    End If
                End If
            Next

            ' if the pivot grid has labels then make the first column the labels but only display the pivot grid
            ' field (header caption) for the first row, set the text to be right aligned
            If hasFirstColFieldNames Then
                ' Each row's label is the caption of that row's first-column field. The column is
                ' as wide as the widest caption or header (at least 40) plus 6, and cannot be
                ' edited.
                column = Me.DisplayLayout.Bands(0).Columns.Insert(0, "-FieldNames-")
                column.Header.Caption = firstColFieldNamesCaption
                Dim g As Graphics = Me.CreateGraphics
                Dim maxWidth As Integer
                Try
                    Dim size As SizeF = g.MeasureString(column.Header.Caption, Me.Font)
                    maxWidth = CInt(Math.Round(size.Width, 0))
                    maxWidth = Math.Max(maxWidth, 40)
                    column.CellActivation = Activation.NoEdit
                    ' Iterate through each row in the the pivot grid
                    For r As Integer = 0 To numRows - 1
                        Dim fieldName As String = fieldNames(r, 0)
                        Dim dataField As DataColumn = mySourceTable.Columns(fieldName)
                        If Not dataField Is Nothing Then
                            Me.Rows(r).Cells("-FieldNames-").Value = dataField.Caption
                            Me.Rows(r).Update()
                            size = g.MeasureString(dataField.Caption, Me.Font)
                            maxWidth = CInt(Math.Round(Math.Max(Math.Round(size.Width, 0), maxWidth)))
                        End If
                    Next
                Finally
                    If Not g Is Nothing Then
                        CType(g, IDisposable).Dispose()
                    End If
                End Try

                column.Width = maxWidth + 6
            End If

            If Not addedUnboundColumns Is Nothing Then
                For Each addedColumn As IxviLor.Client.MIUltraDataGrid.UnboundColumn In addedUnboundColumns
                    ' add the column after the insertAfterColumn
                    AddUnboundColumn(addedColumn.columnName, addedColumn.columnCaption, addedColumn.addAfterColumn,
                                        addedColumn.dataType, addedColumn.columnWidth, addedColumn.columnFormat, addedColumn.isReadOnly)
                Next
            End If

            If hasLineNumCol Then
                Dim g As UltraGridColumn
                g = Me.DisplayLayout.Bands(0).Columns.Insert(0, "-LineNum-")
                g.Header.Caption = lineNumColCaption
                g.Width = 40
                g.CellActivation = Activation.NoEdit
                ShowLineNumbers()
            End If

            ' Also hooks the source table's ColumnChanged event. UpdateFieldX ignores those events
            ' because their table name differs from the grid table's.
            RemoveHandler mySourceTable.ColumnChanged, New System.Data.DataColumnChangeEventHandler(AddressOf UpdateFieldX)
            AddHandler mySourceTable.ColumnChanged, New System.Data.DataColumnChangeEventHandler(AddressOf UpdateFieldX)
            initializingLayout = False

        End If
    End Sub

    ''' <summary>
    ''' Turns editing of one cell on or off. Disabling also switches it to a plain Edit style, so
    ''' drop-down or button editors on that cell are hidden, and takes it out of the Tab order.
    ''' </summary>
    Public Sub SetRowFieldEnable(ByRef cell As UltraGridCell, ByVal allowEdit As Boolean)

        If allowEdit Then
            cell.Activation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
            cell.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Default
            cell.TabStop = Infragistics.Win.DefaultableBoolean.True
        Else
            cell.Activation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
            cell.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit
            cell.TabStop = Infragistics.Win.DefaultableBoolean.False
        End If

    End Sub

    ''' <summary>
    ''' Each name must be a column key in the row; an unknown key raises an error from the cells
    ''' collection.
    ''' </summary>
    Public Sub SetRowFieldsEnable(ByVal fields() As String, ByRef row As UltraGridRow, ByVal allowEdit As Boolean)

        For Each fieldName As String In fields
            ' gets a cell from the row given a key
            Dim gridCell As UltraGridCell = row.Cells(fieldName)
            SetRowFieldEnable(gridCell, allowEdit)
        Next
    End Sub

    ''' <summary>
    ''' Same switch as SetRowFieldEnable, but for the active row's cell; it does nothing when there
    ''' is no active row.
    ''' </summary>
    Public Sub SetActiveRowFieldEnable(ByVal field As String, ByVal allowEdit As Boolean)

        If Not Me.ActiveRow Is Nothing Then
            If allowEdit Then
                Me.ActiveRow.Cells.Item(field).Activation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                Me.ActiveRow.Cells.Item(field).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Default
                Me.ActiveRow.Cells.Item(field).TabStop = DefaultableBoolean.True
            Else
                Me.ActiveRow.Cells.Item(field).Activation = Activation.NoEdit
                Me.ActiveRow.Cells.Item(field).Style = ColumnStyle.Edit
                Me.ActiveRow.Cells.Item(field).TabStop = DefaultableBoolean.False
            End If
        End If

    End Sub

    Public Sub SetActiveRowFieldsEnable(ByVal fields() As String, ByVal allowEdit As Boolean)

        For Each fieldName As String In fields
            SetActiveRowFieldEnable(fieldName, allowEdit)
        Next
    End Sub

    ''' <summary>
    ''' Only runs for a cell in edit mode whose editor allows text selection. For left or default
    ''' aligned text, it clears the selection and sets it again. In masked editors, it also limits
    ''' the selection to the entered text. Any error while doing this is ignored.
    ''' </summary>
    Private Sub BoundSelection()
        If Me.ActiveCell Is Nothing OrElse Not Me.ActiveCell.IsInEditMode OrElse Not Me.ActiveCell.Column.Editor.SupportsSelectableText Then
            Return
        End If

        Try

            ' If the text is left aligned (or has the default alignment) we must restrict the selection
            '   so there is no selected leading or trailing space created by the - PromptCharsVisible text mode
            '   - center aligned text requires the space selection 
            If Me.ActiveCell.Column.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Default Or _
                Me.ActiveCell.Column.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left Then

                Dim selStart As Integer = Me.ActiveCell.Column.Editor.SelectionStart
                Dim selLen As Integer = Me.ActiveCell.Column.Editor.SelectionLength
                Dim maskEditor As EditorWithMask = New EditorWithMask()
                Me.ActiveCell.Column.Editor.SelectionStart = 0
                Me.ActiveCell.Column.Editor.SelectionLength = 0

                ' if it is the masked edit control the leading/trailing
                '   selection occurs even if the text is aligned
                '   so we restrict the selection - other types of edit controls
                '   don't have this problem
                If Me.ActiveCell.Column.Editor.GetType() Is maskEditor.GetType() Then
                    ' we are dealing with the masked edit control - restrict selection
                    maskEditor = CType(Me.ActiveCell.Column.Editor, Infragistics.Win.EditorWithMask)

                    ' find the end of the current text
                    Dim maxSel As Integer
                    ' maxSel is one past the last non-null display character. For example, with
                    ' ten mask positions and text ending at index 3, maxSel is 4, so a selection
                    ' starting at 2 with length 8 becomes length 2.
                    For i As Integer = maskEditor.DisplayChars.Count - 1 To 0 Step -1
                        If maskEditor.DisplayChars(i).Char <> vbNullChar Then
                            maxSel = i + 1
                            Exit For
                        End If
                    Next

                    ' this is a redundant check as the only way (I could find) to have a space
                    '   as the left most char is for the character to have been entered through code
                    '   because the mask will not allow the space chararacter through user input
                    If selStart > maxSel Then
                        ' the leading edge or selection is past the end
                        '   of the text - reset both starting point and selection length
                        selStart = maxSel
                        selLen = 0
                    ElseIf selStart + selLen > maxSel Then
                        ' the selection is beyond the end of the text
                        '   restrict to the end of the text - reset selection length only
                        selLen = maxSel - selStart
                    End If

                End If

                ' select the text
                Me.ActiveCell.Column.Editor.SelectionStart = selStart
                Me.ActiveCell.Column.Editor.SelectionLength = selLen

            End If
        Catch
        End Try

    End Sub

    Private Sub MIPivotDataGrid_AfterEnterEditMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AfterEnterEditMode
        ' with the masked edit control we need to check that there is 
        '   no trailing/leading selection to the text - like above, correct it here
        BoundSelection()

    End Sub

    ' Overridden to prevent the default mouse click selection behavior in the masked edit control.  We want
    '   center aligned text to be entirely selected but we don't want leading positions or trailing positions
    '   to be highlighted when we click on them to set the caret position.  We want the control to behave the way
    '   it does by default if the text is left or right aligned
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        ' then if we are dealing with the masked edit control and it has 
        '   no trailing/leading selection to the text - correct it here
        BoundSelection()

    End Sub

    ' Overridden to prevent the tab key from continuously tabbing through the columns of the
    '   last data row after the user exits out of the last cell.  Pressing the tab key  
    '   from the last cell in a row will cause the tab key to go to the first cell of the
    '   next row of the grid if it exists - this implementation is modeled after the
    '   similar behavior in Excel
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Home and End are swallowed here and never reach the base handler.
        Select Case e.KeyCode
            Case Keys.Home, Keys.End
                Exit Sub
            Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
                ' Arrow keys leave edit mode, let the base handler move to the next cell, and then
                ' start editing there, so moving with the arrows keeps the user editing.
                If Not Me.ActiveRow Is Nothing AndAlso Not Me.ActiveCell Is Nothing Then
                    Me.PerformAction(UltraGridAction.ExitEditMode)
                    MyBase.OnKeyDown(e)
                    Me.PerformAction(UltraGridAction.EnterEditMode)
                    Exit Sub
                End If
            Case Keys.Tab
                ' only check for the last row
                If Not Me.ActiveRow Is Nothing AndAlso Not Me.ActiveCell Is Nothing AndAlso Me.ActiveRow.Index = Me.Rows.Count - 1 Then
                    If Me.ActiveCell.Column.Index = Me.ActiveRow.Band.Columns.Count - 1 Then
                        MyBase.OnKeyDown(e)
                        Exit Sub
                    End If
                    For i As Integer = 0 To Me.ActiveRow.Band.Columns.Count - 1
                        ' base.keyDown only to the end of the current row
                        If Not Me.ActiveRow.Band.Columns(i).Hidden And Me.ActiveRow.Cells(i).IsTabStop _
                                And Me.ActiveRow.Band.Columns(i).Header.VisiblePosition > Me.ActiveCell.Column.Header.VisiblePosition Then
                            MyBase.OnKeyDown(e)
                            Exit Sub
                        End If
                    Next
                    If Not Me.ActiveCell.EditorResolved Is Nothing Then Me.ActiveCell.EditorResolved.ExitEditMode(True, True)
                End If
        End Select
        MyBase.OnKeyDown(e)
    End Sub

    ' Determines whether the Field of the given column is of the Currency datatype - value of
    '   the DataGridCtl.DecimalPrecisionFld property is either tdec or mdec
    Private Function IsCurrencyColumn(ByVal colName As String, ByRef defaultPrecision As String, ByRef srcCurCol As Boolean) As Boolean
        For Each colDef As DataGridCtl In colDefs
            If colDef.ColumnName = colName Then
                If colDef.DecimalPrecisionFld = "tdec" OrElse colDef.DecimalPrecisionFld = "mdec" OrElse colDef.DecimalPrecisionFld.StartsWith("$") Then
                    defaultPrecision = colDef.DecimalPrecisionFld
                    srcCurCol = (CStr(MITblDefManager.GetFieldDef(sourceTable, colName, True).Item("ATTRIBUTES")).LastIndexOf("X") > -1)
                    Return True
                Else
                    Return False
                End If
            End If
        Next colDef
        If Not addedUnboundColumns Is Nothing Then
            Dim uDef As IxviLor.Client.MIUltraDataGrid.UnboundColumn
            For Each uDef In addedUnboundColumns
                If uDef.columnName = colName Then
                    If Not (uDef.columnFormat Is Nothing) Then
                        If uDef.columnFormat = "tdec" OrElse uDef.columnFormat = "mdec" OrElse uDef.columnFormat.StartsWith("$") Then
                            defaultPrecision = uDef.columnFormat
                            Return True
                        End If
                    End If
                    Return False
                End If
            Next
        End If
        Return False
    End Function


    ' Sets the style of the the column of a view grid whether flat or heavy - sets column precision settings
    Private Sub SetCurrencyColumnStyle(ByVal gridColKey As String, ByVal decimalPrecision As String, ByRef culture As CultureInfo)

        Dim nDecChar, nMaskChar As String
        Dim gridColumn As UltraGridColumn = Me.DisplayLayout.Bands(0).Columns(gridColKey)
        Dim bIsNegative As Boolean = True
        Call MIUtils.GetNumericFormats(decimalPrecision, nDecChar, nMaskChar, bIsNegative, culture)
        Dim bNoSecBalance As Boolean = ThisSession.PermList(PERM.NOSECBALANCE)
        If bIsNegative And Not bNoSecBalance Then
            ' for these fields, we are making the column not accessible - NOSECBALANCE fields are not visible for readonly security
            gridColumn.CellActivation = Activation.NoEdit
            gridColumn.TabStop = False
        End If
        gridColumn.FormatInfo = culture
        gridColumn.Format = nDecChar
        gridColumn.MaskInput = nMaskChar
        gridColumn.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

    End Sub


    ''' <summary>
    ''' Switches to the source-currency view. It stores the rate, restyles each visible
    ''' source-currency column with the given precision and culture, and then reloads the values.
    ''' The flag must be set before UpdateGrid, because UpdateGrid uses it to choose whether to pass
    ''' values through or convert them.
    ''' </summary>
    Public Sub SetCurrencyStyle(ByVal decimalPrecision As String, ByVal rate As Double, ByRef culture As CultureInfo)
        currencyRate = rate

        Dim gridColEnumerator As Infragistics.Win.UltraWinGrid.ColumnEnumerator = Me.DisplayLayout.Bands(0).Columns.GetEnumerator()
        Dim currGridCol As UltraGridColumn
        Dim precision As String
        Dim bIsSrcCur As Boolean

        While (gridColEnumerator.MoveNext())
            currGridCol = gridColEnumerator.Current
            If Not currGridCol.Hidden Then
                ' Setup the grid column to be editable as a source currency field
                '   if the user chose to see the data in source currency
                precision = Nothing
                bIsSrcCur = False
                If IsCurrencyColumn(currGridCol.Key, precision, bIsSrcCur) Then
                    If bIsSrcCur Then
                        SetCurrencyColumnStyle(currGridCol.Key, decimalPrecision, culture)
                    End If
                End If
            End If
        End While
        showingInSrcCur = True
        UpdateGrid()
    End Sub

    ''' <summary>
    ''' Switches back to the functional view. Each visible source-currency column is restyled with
    ''' its own precision and no culture, then the values are reloaded with the new rate.
    ''' </summary>
    Public Sub ResetCurrencyStyleToFunctional(ByVal rate As Double)
        currencyRate = rate
        Dim gridColEnumerator As Infragistics.Win.UltraWinGrid.ColumnEnumerator = Me.DisplayLayout.Bands(0).Columns.GetEnumerator()
        Dim currGridCol As UltraGridColumn
        Dim precision As String
        Dim bIsSrcCur As Boolean

        While (gridColEnumerator.MoveNext())
            currGridCol = gridColEnumerator.Current
            If Not currGridCol.Hidden Then
                ' Make sure all source currency fields are set back to the "heavy" font - reset them here
                '   as non-editable source fields
                precision = Nothing
                bIsSrcCur = False
                If IsCurrencyColumn(currGridCol.Key, precision, bIsSrcCur) Then
                    If bIsSrcCur Then
                        SetCurrencyColumnStyle(currGridCol.Key, precision, Nothing)
                    End If
                End If
            End If
        End While
        showingInSrcCur = False
        UpdateGrid()
    End Sub

    ''' <summary>
    ''' Saves the position and width of each visible column under the form name, grid name, bound
    ''' table and tag. It also saves the band's sorts as one string such as "AMOUNT ASC, DATE DEC".
    ''' Nothing is saved while the control has no top-level form.
    ''' </summary>
    Private Sub SetGridLayoutInfo()
        ' save sequence and width of columns in grid as user wants to be able to set it and have it restored on form reopen
        If TopLevelControl Is Nothing Then Exit Sub     ' control is being dropped onto form
        Dim mName As String = Me.TopLevelControl.Name
        Dim gridName As String = Me.Name
        Dim gridTable As String
        If Not Me.DataMember Is Nothing Then
            gridTable = Me.DataMember
            Dim layoutInfo As UILayoutInfo = MIConfigManager.LayoutInfo
            ' column  width and positions
            Dim ultraGridCol As UltraGridColumn
            Dim columnNode As XmlElement
            Dim gridColumnEnumerator As Infragistics.Win.UltraWinGrid.ColumnEnumerator = Me.DisplayLayout.Bands(0).Columns.GetEnumerator()
            While gridColumnEnumerator.MoveNext()
                ultraGridCol = gridColumnEnumerator.Current
                If ultraGridCol.Hidden = False Then
                    columnNode = layoutInfo.FindColumnNode(mName, gridName, gridTable, Me.Tag, ultraGridCol.Key, True)
                    If Not columnNode Is Nothing Then
                        columnNode.SetAttribute("position", ultraGridCol.Header.VisiblePosition.ToString())
                        columnNode.SetAttribute("width", ultraGridCol.Width.ToString())
                    End If
                End If
            End While
            ' column sort fields and directions
            Dim sortString As String = ""
            Dim bandCol As UltraGridColumn
            For Each bandCol In Me.DisplayLayout.Bands(0).SortedColumns
                If sortString.Length > 0 Then
                    sortString &= ", "
                End If
                sortString &= bandCol.Key
                ' Every sort that is not ascending is written as "DEC", which is the word
                ' GetGridLayoutInfo checks for a descending sort.
                If bandCol.SortIndicator = SortIndicator.Ascending Then
                    sortString &= " ASC"
                Else
                    sortString &= " DEC"
                End If
            Next
            If sortString.Length > 0 Then
                ' The sort string is stored on the grid node looked up with an empty tag, while
                ' column entries use this grid's Tag.
                Dim gridNode As XmlElement = layoutInfo.FindGridNode(mName, gridName, gridTable, "", True)
                If Not gridNode Is Nothing Then gridNode.SetAttribute("sort", sortString)
            End If
        End If  ' grid has a DataMember

    End Sub

    ''' <summary>
    ''' Finds this form's "grids" entry and the grid node whose name, table and tag match. It
    ''' applies the saved width and position of each listed column, and the saved sorts as well when
    ''' restoreSorts is True. A column that is missing, or has a bad number, is skipped without
    ''' error. Only the first "grids" container and the first matching grid are looked at.
    ''' </summary>
    Private Sub GetGridLayoutInfo(Optional ByVal restoreSorts As Boolean = False)
        ' Restore size of columns
        ' Also restore sequence of columns.
        If Me.TopLevelControl Is Nothing Then Exit Sub
        Dim mName As String = Me.TopLevelControl.Name
        Dim gridName As String = Me.Name
        Dim gridTable As String = Me.DataMember
        Dim formNode As XmlElement = MIConfigManager.LayoutInfo.FindFormNode(mName, False)
        If Not formNode Is Nothing Then
            Dim container As XmlElement
            For Each container In formNode.ChildNodes
                If container.Name = "grids" Then
                    Dim grid As XmlElement
                    For Each grid In container.ChildNodes
                        Dim grTag As String = grid.GetAttribute("tag")
                        ' A missing tag attribute is treated as an empty tag so that it matches a
                        ' grid whose Tag is "".
                        If grTag Is Nothing Then grTag = ""
                        If (grid.Name = "grid" AndAlso grid.GetAttribute("name") = gridName AndAlso
                            grid.GetAttribute("table") = gridTable AndAlso grTag = Me.Tag) Then
                            Dim ultraGridCol As UltraGridColumn
                            Dim children As XmlElement
                            For Each children In grid.ChildNodes
                                If children.Name = "columns" Then
                                    Dim Column As XmlElement
                                    For Each Column In children.ChildNodes
                                        Try
                                            ultraGridCol = Me.DisplayLayout.Bands(0).Columns(Column.GetAttribute("name"))
                                            ultraGridCol.Width = CInt(Column.GetAttribute("width"))
                                            ultraGridCol.Header.VisiblePosition = CInt(Column.GetAttribute("position"))
                                        Catch e As Exception
                                        End Try
                                    Next
                                    Exit For
                                End If
                            Next
                            Dim sortString As String = grid.GetAttribute("sort")
                            If restoreSorts AndAlso (Not sortString Is Nothing AndAlso sortString.Trim.Length > 0) Then
                                ' Existing sorts are cleared before the saved ones are added again
                                ' in order. Each entry is "KEY DIRECTION", and only "DEC" gives a
                                ' descending sort.
                                Me.DisplayLayout.Bands(0).SortedColumns.Clear()
                                For Each pair As String In sortString.Split(",")
                                    Dim fields As String() = pair.Trim.Split(" ")
                                    Try
                                        ultraGridCol = Me.DisplayLayout.Bands(0).Columns(fields(0))
                                        Me.DisplayLayout.Bands(0).SortedColumns.Add(ultraGridCol, (fields(1) = "DEC"), False)
                                    Catch e As Exception
                                    End Try
                                Next
                            End If
                            Exit Sub
                        End If
                    Next
                    Exit Sub
                End If
            Next
        End If

    End Sub


End Class
End Namespace
