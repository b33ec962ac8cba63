Imports Infragistics.Win.UltraWinGrid
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIConfigManager
Imports System.Linq
Imports System.Xml

Namespace IxviLor.Client.MIUltraDataGrid
Partial Public Class MIUltraDataGrid
    Inherits Infragistics.Win.UltraWinGrid.UltraGrid

    ' Holds the typical DataGridCtl definition for the table
    ' that the Grid is showing.  But, when table names are in the
    ' datagrid layout string, a DataGridCtl will be written into this
    ' array for each table that has columns in the grid.

    ' Holds the datamember name that is used to find the ID field
    ' for the bound table.

    ''' <summary>
    ''' Runs once per row and does nothing until both a data source and a data member are set; in
    ''' order it numbers the row, resets the preferred cell, lets an optional assembly format cells,
    ''' applies currency formatting, locks keys on saved rows and derives purchase order values.
    ''' </summary>
    Private Sub MIUltraDataGrid_InitializeRow(ByVal sender As Object, ByVal bt As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles Me.InitializeRow
        If MyBase.DataSource Is Nothing Then
            Return
        End If
        If MyBase.DataMember = "" Then
            Return
        End If

        ' Numbers are one-based from the row index, so the first row shows 1.
        If bt.Row.Cells.Contains("-LineNum-") Then
            bt.Row.Cells("-LineNum-").Value = bt.Row.Index + 1
        End If

        ' Every initialized row starts with the noFieldStr resource text; SetPreferred later
        ' writes True or False into this cell.
        If bt.Row.Cells.Contains(prefColName) Then
            bt.Row.Cells(prefColName).Value = rmLocal.GetString("noFieldStr")
        End If

        'If the Accounting Integration DLL is present in the folder
        'provide it the opportunity to implement graying based on
        'unbound cells
        Try
            ' The assembly is looked for beside the executing assembly and loaded only if that
            ' file exists; FormatUnboundGridCells is invoked with no target, so it is called as a
            ' static method, receiving the grid and the row. Any failure is swallowed, so row
            ' initialization goes on without it.
            Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
            Dim myInfoObj As FileInfo = New FileInfo(asm.Location)
            Dim s As String = myInfoObj.DirectoryName + "\calmeria.dll"
            Dim newFile As FileInfo = New FileInfo(s)
            If newFile.Exists Then
                asm = System.Reflection.Assembly.Load("calmeria")
                With asm.GetType("CalmeRia.MIAccountingInterface")
                    .InvokeMember("FormatUnboundGridCells", System.Reflection.BindingFlags.InvokeMethod, _
                       Nothing, Nothing, New Object() {Me, bt.Row})
                End With
            End If
        Catch ex As Exception
            ' Ignore errors
        End Try

        'IS THERE A CURRENCY FIELD IN THIS GRID
        'CALCULATE DECS AND SET IT AS THE CELL STYLE OVERRIDE
        If Not curIdField Is Nothing Then
            Dim decimals As String
            Dim cSymbol As String
            Dim tSep As String
            Dim dSep As String
            Dim theDrSET As DataRow


            Dim culture As System.Globalization.CultureInfo
            ' The row's own currency is used only when its code is non-null, non-blank and differs
            ' from the homeCur option; for example "EUR" with home "USD" formats with the EUR row,
            ' while a blank code falls to the home currency.
            If Not IsDBNull(bt.Row.Cells.Item(curIdField).Value) AndAlso _
               CType(bt.Row.Cells.Item(curIdField).Value, String).Trim.Length > 0 AndAlso _
               bt.Row.Cells.Item(curIdField).Value <> IxviLor.ClientGlobals.MIConfigManager.Options("homeCur") Then
                ' With MICCD loaded, the currency row is found by its primary key; otherwise the
                ' values come from joined row columns named curIdField followed by
                ' "@MICCD>decimals", "@MICCD>symbol" and so on, which must then exist in the band.
                If mySource.DS.Tables.Contains("MICCD") Then
                    'BRING IN THE CURRENCY LAYOUT INFO FROM MICCD
                    theDrSET = mySource.DS.Tables("MICCD").Rows.Find(bt.Row.Cells.Item(curIdField).Value)
                    decimals = theDrSET.Item("decimals").ToString
                    cSymbol = theDrSET.Item("symbol")
                    tSep = theDrSET.Item("thousSep")
                    dSep = theDrSET.Item("decSep")
                    culture = New System.Globalization.CultureInfo(CStr(theDrSET.Item("cultureId")))
                Else
                    decimals = CType(bt.Row.Cells.Item(curIdField & "@MICCD>decimals").Value, Object).ToString
                    cSymbol = bt.Row.Cells.Item(curIdField & "@MICCD>symbol").Value
                    tSep = bt.Row.Cells.Item(curIdField & "@MICCD>thousSep").Value
                    dSep = bt.Row.Cells.Item(curIdField & "@MICCD>decSep").Value
                    culture = New System.Globalization.CultureInfo(CStr(bt.Row.Cells.Item(curIdField & "@MICCD>cultureId").Value))
                End If
            Else
                ' Home currency path; the fallback when MICCD is not loaded still reads the row's
                ' own joined MICCD columns.
                If mySource.DS.Tables.Contains("MICCD") Then
                    theDrSET = mySource.DS.Tables("MICCD").Rows.Find(IxviLor.ClientGlobals.MIConfigManager.Options("homeCur"))
                    decimals = theDrSET.Item("decimals").ToString
                    cSymbol = theDrSET.Item("symbol")
                    tSep = theDrSET.Item("thousSep")
                    dSep = theDrSET.Item("decSep")
                    culture = New System.Globalization.CultureInfo(CStr(theDrSET.Item("cultureId")))
                Else
                    decimals = CType(bt.Row.Cells.Item(curIdField & "@MICCD>decimals").Value, Object).ToString
                    cSymbol = bt.Row.Cells.Item(curIdField & "@MICCD>symbol").Value
                    tSep = bt.Row.Cells.Item(curIdField & "@MICCD>thousSep").Value
                    dSep = bt.Row.Cells.Item(curIdField & "@MICCD>decSep").Value
                    culture = New System.Globalization.CultureInfo(CStr(bt.Row.Cells.Item(curIdField & "@MICCD>cultureId").Value))
                End If
            End If

            ' A blank decimal separator falls back to ".", so amounts always keep a visible
            ' decimal point.
            If dSep.Trim.Length = 0 Then dSep = "."

            ' A CultureInfo built from a culture name is writable, so its currency and number
            ' formats can be overridden with the currency row's values.
            culture.NumberFormat.CurrencySymbol = cSymbol
            culture.NumberFormat.CurrencyGroupSeparator = tSep
            culture.NumberFormat.CurrencyDecimalSeparator = dSep
            ' decimals holds text such as "2", which CInt turns into 2 digits.
            culture.NumberFormat.CurrencyDecimalDigits = CInt(decimals)

            ' Also do the same for the NumberFormat.
            culture.NumberFormat.NumberGroupSeparator = tSep
            culture.NumberFormat.NumberDecimalSeparator = dSep
            culture.NumberFormat.NumberDecimalDigits = CInt(decimals)

            SetCurrencyStyle(bt.Row, decimals, culture)

        End If

        ' The bound list is read as a DataView so that each grid row's ListIndex can reach its
        ' DataRow and RowState.
        Dim dv As DataView = CType(myCM.List, DataView)
        Dim PK As DataColumn
        For Each PK In myTable.PrimaryKey
            Dim pkCell As UltraGridCell = bt.Row.Cells(PK.ColumnName)
            If pkCell Is Nothing Then Continue For
            ' Rows with a negative ListIndex are skipped. New rows, whether the add row or in the
            ' Added or Detached state, keep the column's activation. Saved rows get NoEdit so
            ' their key cannot change.
            If pkCell.Row.ListIndex >= 0 Then
                If pkCell.Row.IsAddRow OrElse _
                   New System.Data.DataRowState() {DataRowState.Added, DataRowState.Detached}.Contains(dv(pkCell.Row.ListIndex).Row.RowState) Then
                    pkCell.Activation = pkCell.Column.CellActivation
                    ' New rows get the edit button style back, since an earlier saved-row pass may
                    ' have replaced it on this cell.
                    If pkCell.Column.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton Then
                        pkCell.Style = pkCell.Column.Style
                    End If
                Else
                    pkCell.Activation = Activation.NoEdit
                    If pkCell.Column.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton Then
                        ' On saved rows, edit-button keys become plain Edit unless the first
                        ' matching definition for this table and column has DrillDownSw set, in
                        ' which case the button stays for drill-down.
                        For Each dg As DataGridCtl In table_col
                            If dg.TableName.Equals(MyBase.DataMember) And dg.ColumnName.Equals(pkCell.Column.Key) Then
                                If Not dg.DrillDownSw Then
                                    pkCell.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Next
        ' Purchase order detail values are computed only when every cell named in each list
        ' exists, so layouts lacking one of them skip that value.
        Select Case MyBase.DataMember
            Case "MIPOD" 'PURCHASE ORDER DETAIL TABLE
                ' Invoiced amount times rate; for example 100 × 1.25 gives 125.
                If Not New String() {"uInvoicedAmt", "cInvoiced", "rate"}.Any(Function(colKey) Not bt.Row.Cells.Exists(colKey)) Then
                    bt.Row.Cells("uInvoicedAmt").Value = _
                        bt.Row.Cells("cInvoiced").Value * bt.Row.Cells("rate").Value
                End If
                ' A zero poXStk counts as 1. The cost is used when the line is ReceivedCosted with
                ' a positive cost, otherwise the price; for example price 4, poXStk 12 and rate
                ' 1.1 give 4 × 12 × 1.1 = 52.8.
                If Not New String() {"uPOUnitPrice", "poXStk", "dStatus", "cost", "price", "rate"}.Any(Function(colKey) Not bt.Row.Cells.Exists(colKey)) Then
                    Dim poXStk As Double = bt.Row.Cells("poXStk").Value
                    If poXStk = 0 Then poXStk = 1
                    Dim _uPOUnitPrice As Double
                    If bt.Row.Cells.Item("dStatus").Value = gMIPODStatus.ReceivedCosted AndAlso bt.Row.Cells.Item("cost").Value > 0D Then
                        _uPOUnitPrice = bt.Row.Cells("cost").Value * poXStk
                    Else
                        _uPOUnitPrice = bt.Row.Cells("price").Value * poXStk
                    End If
                    bt.Row.Cells("uPOUnitPrice").Value = _uPOUnitPrice * bt.Row.Cells("rate").Value
                End If
                ' Ordered and received are both divided by poXStk, with zero treated as 1 to avoid
                ' dividing by zero; for example 120 ordered, 48 received and poXStk 12 give 10 − 4
                ' = 6.
                If Not New String() {"uBalance", "poXStk", "ordered", "received"}.Any(Function(colKey) Not bt.Row.Cells.Exists(colKey)) Then
                    Dim poXStk As Double = bt.Row.Cells("poXStk").Value
                    If poXStk = 0 Then poXStk = 1
                    Dim _q_o As Double = bt.Row.Cells("ordered").Value / poXStk
                    Dim _q_r As Double = bt.Row.Cells("received").Value / poXStk
                    bt.Row.Cells("uBalance").Value = _q_o - _q_r
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Acts only once DataMember is set. The order matters: it hides every column, adds the line
    ''' number column, places the defined columns, adds the preferred and unbound columns, numbers
    ''' the rows, loads the saved layout, and only then applies visibility, pinning and grouping.
    ''' </summary>
    Private Sub MIUltraDataGrid_InitializeLayout(ByVal sender As Object, ByVal bt As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles Me.InitializeLayout
        initializingLayout = True
        Dim tbIndex, i As Integer
        Dim tmpCol As DataGridCtl

        ' Used only to measure caption widths for the inserted columns.
        Dim g As Graphics = Me.CreateGraphics()
        Dim colWidth As Integer
        Dim aug_colHander As UltraGridColumn
        ' We are not drawing the grid until after the user selects the 
        ' desired layout, which we infer from the existence of a table name.
        ' Until that happens, DataMember is an empty string and we do nothing.

        ' When the user clicks a layout, the code becomes:
        If Not CBool((MyBase.DataMember Is Nothing) Or (MyBase.DataMember = "")) Then

            ' First, hide the existing ones.

            For i = 0 To MyBase.DisplayLayout.Bands(0).Columns.Count - 1
                ' Hiding everything first means only the columns placed below, or re-shown from
                ' the layout, end up visible.
                MyBase.DisplayLayout.Bands(0).Columns.Item(i).Hidden = True
            Next i
            If Me.hasLineNumCol Then
                aug_colHander = MyBase.DisplayLayout.Bands(0).Columns.Insert(0, "-LineNum-")
                aug_colHander.Header.Caption = lineNumColCaption
                ' Width is the caption's measured width, plus 8 with fixed headers, with a minimum
                ' of 40, plus 6; a 25-pixel caption gives 46 either way.
                colWidth = Math.Round(g.MeasureString(aug_colHander.Header.Caption, Me.Font).Width, 0)
                If MyBase.DisplayLayout.UseFixedHeaders Then
                    colWidth += 8
                End If
                aug_colHander.Width = Math.Max(colWidth, 40) + 6
                aug_colHander.CellActivation = Activation.NoEdit
            End If

            MyBase.DisplayLayout.Bands(0).Override.RowAlternateAppearance.BackColor = _
                Color.FromKnownColor(KnownColor.ControlLight)

            ' Defined columns are positioned after the line number column when there is one, in
            ' table_col order.
            tbIndex = 0
            If Me.hasLineNumCol Then tbIndex = 1
            For Each tmpCol In table_col
                If tmpCol.TableName.Equals(MyBase.DataMember) Then
                    ' Definitions naming a column missing from the bound table are skipped and do
                    ' not take up a position.
                    If myTable.Columns(tmpCol.ColumnName) Is Nothing Then Continue For

                    ' set the column visibility and style
                    SetDatagridColumnStyle(tmpCol)
                    MyBase.DisplayLayout.Bands(0).Columns(tmpCol.ColumnName).Header.VisiblePosition = tbIndex

                    tbIndex += 1
                End If
            Next
            If preferredColIndex > -1 Then
                Dim prefCol As UltraGridColumn
                ' The preferred column is appended only once and reused on later layout passes.
                If Not (MyBase.DisplayLayout.Bands(0).Columns.Exists(prefColName)) Then
                    prefCol = MyBase.DisplayLayout.Bands(0).Columns.Insert(MyBase.DisplayLayout.Bands(0).Columns.Count, prefColName)
                Else
                    prefCol = MyBase.DisplayLayout.Bands(0).Columns(prefColName)
                End If
                prefCol.Header.VisiblePosition = preferredColIndex
                prefCol.Header.Caption = rmLocal.GetString("preferredCaption")
                prefCol.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox
                prefCol.DataType = GetType(Boolean)
                ' Width is the caption width plus 6, plus 16 in total with fixed headers, with no
                ' minimum; a 50-pixel caption gives 56, or 72 with fixed headers.
                colWidth = Math.Round(g.MeasureString(prefCol.Header.Caption, Me.Font).Width, 0)
                If MyBase.DisplayLayout.UseFixedHeaders Then
                    colWidth += 8
                End If
                prefCol.Width = colWidth + 6
                If MyBase.DisplayLayout.UseFixedHeaders Then prefCol.Width += 8
                prefCol.CellActivation = Activation.AllowEdit
            End If



            If Not Me.addedUnboundColumns Is Nothing Then
                For Each unboundcolumn As UnboundColumn In Me.addedUnboundColumns
                    Me.AddUnboundColumn(unboundcolumn.columnName, _
                        unboundcolumn.columnCaption, _
                        unboundcolumn.addAfterColumn, _
                        unboundcolumn.dataType, _
                        unboundcolumn.columnWidth, _
                        unboundcolumn.columnFormat, _
                        unboundcolumn.isReadOnly, _
                        unboundcolumn.hasFindButton, _
                        unboundcolumn.DrillDownSw, _
                        unboundcolumn.DrillDownIcon)
                Next
            End If	'Not Me.addedUnboundColumns Is Nothing Then

            If Me.hasLineNumCol Then ShowLineNumbers()

            MyBase.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle
            MyBase.DisplayLayout.TabNavigation = TabNavigation.NextControlOnLastCell
            initializingLayout = True
            ' Defaults are set first so that the saved layout loaded next can override them;
            ' visibility and chooser restrictions then act on the merged result.
            SetDefaultLayoutInfo()
            GetGridLayoutInfo(False)
            ApplyVisibilityFromLayout()
            RemoveRestrictedFieldsFromChooser()
            initializingLayout = False
            ' Pinning and grouping run after the flag is lowered.
            ApplySavedPinning()
            ApplySavedGrouping()
        End If
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Column definitions are refreshed from the layout, and a saved grid node is looked up by top
    ''' control name, Name, DataMember and Tag. A column is styled and shown when it has a
    ''' definition, or when its key ends in "_unbound" and no saved node exists; every other column
    ''' is hidden. HiddenByDefault applies only when the column has a definition and no node exists.
    ''' Two definitions with the same ColumnName make SingleOrDefault throw.
    ''' </summary>
    Private Sub ApplyVisibilityFromLayout()
        Dim _cols As DataGridCtl() = UpdateColDefsFromLayout(table_col.ToList())

        Dim _lay As XmlElement = MIConfigManager.LayoutInfo.FindGridNode(Me._topControlName, Me.Name, Me.DataMember, Me.Tag, False)
        For Each _col As UltraGridColumn In DisplayLayout.Bands(0).Columns
            Dim _dgCol As DataGridCtl = _cols.SingleOrDefault(Function(x) x.ColumnName = _col.Key)
            If Not _dgCol Is Nothing OrElse _col.Key.EndsWith("_unbound") AndAlso _lay Is Nothing Then
                Me.ApplyColumnStyle(_col)

                If Not _dgCol Is Nothing AndAlso _lay Is Nothing Then
                    _col.Hidden = _dgCol.HiddenByDefault
                Else
                    _col.Hidden = False
                End If
            Else
                _col.Hidden = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reloads the default and saved layout information without reapplying visibility, pinning or
    ''' grouping.
    ''' </summary>
    Public Sub GetLayoutInfo()
        initializingLayout = True
        SetDefaultLayoutInfo()
        GetGridLayoutInfo(False)
        initializingLayout = False
    End Sub

    ''' <summary>
    ''' Rewrites and commits only the cells whose number is wrong; after deleting the second of four
    ''' rows, the last two rows change from 3 and 4 to 2 and 3.
    ''' </summary>
    Public Sub ShowLineNumbers()
        If Not Me.hasLineNumCol Then Exit Sub
        Dim i As Integer

        For i = 1 To Rows.Count
            If MyBase.Rows.Item(i - 1).Cells.Item("-LineNum-").Value <> i Then
                MyBase.Rows.Item(i - 1).Cells.Item("-LineNum-").Value = i
                Me.Rows(i - 1).Update()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets True on every row whose fieldName cell equals fieldValue, so several matches are all
    ''' marked, and clears rows that were True. Does nothing when the preferred column is disabled.
    ''' </summary>
    Public Sub SetPreferred(ByVal fieldName As String, ByVal fieldValue As String)
        If preferredColIndex <= -1 Then Return
        Dim i As Integer
        For i = 0 To Rows.Count - 1
            If Me.Rows(i).Cells.Item(fieldName).Value = fieldValue Then
                Me.Rows(i).Cells.Item(prefColName).Value = True
                Me.Rows(i).Update()
            ElseIf Me.Rows(i).Cells.Item(prefColName).Value = True Then
                MyBase.Rows.Item(i).Cells.Item(prefColName).Value = False
                MyBase.Rows(i).Update()
            End If

        Next
    End Sub


    Private Sub myCM_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles myCM.CurrentChanged
        If Me.hasLineNumCol AndAlso myCM.Count > 0 Then
            ShowLineNumbers()
        End If
    End Sub

    ''' <summary>
    ''' Only data errors are handled. Custom field columns get an invalid-value message with the
    ''' column caption, plus an integer hint when the error text mentions Int32. Calendar columns
    ''' get an invalid-date message. Every data error is cancelled, including ones with no message
    ''' shown.
    ''' </summary>
    Private Sub MIUltraDataGrid_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles Me.[Error]
        If e.ErrorType = ErrorType.Data Then
            If Not e.DataErrorInfo.Cell Is Nothing AndAlso _
                    e.DataErrorInfo.Cell.Column.Key.StartsWith("custFld") Then
                Dim args(0) As String
                args(0) = e.DataErrorInfo.Cell.Column.Header.Caption
                Dim errorMessage As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "MIUltraDataGrid.invalidValue", args)
                If e.DataErrorInfo.ErrorText.Contains("Int32") Then
                    errorMessage += rmLocal.GetString("MIUltraDataGrid.invalidInteger")
                End If
                MessageBox.Show(errorMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf Not e.DataErrorInfo.Cell Is Nothing AndAlso _
                    e.DataErrorInfo.Cell.Column.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownCalendar Then
                Dim args(0) As String
                args(0) = e.DataErrorInfo.Cell.Column.Header.Caption
                MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "MIUltraDataGrid.invalidDate", args), "", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Updates the first definition whose ColumnName matches, whatever its table, and does nothing
    ''' when none matches; the next two setters follow the same rule.
    ''' </summary>
    Public Sub SetFindFilter(ByVal colName As String, ByVal filter As String)
        Dim i As DataGridCtl
        For Each i In table_col
            If i.ColumnName = colName Then
                i.FinderFilter = filter
                Exit Sub
            End If
        Next
    End Sub

    Public Sub SetFindLookups(ByVal colName As String, ByVal lookups As String)
        Dim i As DataGridCtl
        For Each i In table_col
            If i.ColumnName = colName Then
                i.FinderLookups = lookups
                Exit Sub
            End If
        Next
    End Sub

    Public Sub SetFinderEnableTogglingClosedOrders(ByVal colName As String, enableTogglingClosedOrders As Boolean)
        Dim i As DataGridCtl
        For Each i In table_col
            If i.ColumnName = colName Then
                i.FinderEnableTogglingClosedOrders = enableTogglingClosedOrders
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same first-match rule through FirstOrDefault; an unknown column name changes nothing.
    ''' </summary>
    Public Sub SetFinderAlwaysHideInactiveRecords(ByVal colName As String, alwaysHideInactiveRecords As Boolean)
        Dim currentGridCtl As DataGridCtl = table_col.FirstOrDefault(Function(x) x.ColumnName = colName)
        If currentGridCtl IsNot Nothing Then
            currentGridCtl.FinderAlwaysHideInactiveRecords = alwaysHideInactiveRecords
        End If
    End Sub

    ''' <summary>
    ''' A state of True shows the column and False hides it.
    ''' </summary>
    Public Sub SetColumnVisible(ByVal colName As String, ByVal state As Boolean)
        If Not MyBase.DisplayLayout.Bands(0).Columns(colName) Is Nothing Then
            MyBase.DisplayLayout.Bands(0).Columns.Item(colName).Hidden = Not state
        End If
    End Sub

End Class
End Namespace
