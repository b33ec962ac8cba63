Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.ComponentModel
Imports Infragistics.Shared
Imports System.Windows.Forms
Imports IxviLor.ClientGlobals
Imports Microsoft.VisualBasic.Constants
Imports System.Xml
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports Infragistics.Win.UltraWinToolbars
Imports IxviLor.Client.MISourceComponent
Imports System.Data
Imports IxviLor.TblDefManager


Namespace IxviLor.Client.MIUltraDataGrid
    Partial Public Class MIUltraDataGrid
        Inherits UltraGrid

#Region "Member Variables"

#End Region

#Region "Class Methods"

        ''' <summary>
        ''' Runs after a cell's drop-down closes.
        ''' </summary>
        Private Sub MIUltraDataGrid_AfterCellListCloseUp(ByVal sender As Object, ByVal e As CellEventArgs) Handles Me.AfterCellListCloseUp

            'The date time editor throws an error when the value is nothing in the cell.
            'We need to make sure that the value isn't nothing when this error occurs.
            If TypeOf e.Cell.EditorResolved Is Infragistics.Win.DateTimeEditor AndAlso IsDBNull(CType(e.Cell.EditorResolved, Infragistics.Win.DateTimeEditor).Value) Then
                ' Only a date editor holding DBNull is changed, and today's date is what it gets;
                ' other editors keep their value.
                e.Cell.Value = DateTime.Today
            End If

        End Sub

        Private Sub MIUltraDataGrid_AfterColPosChanged(ByVal sender As Object, ByVal e As AfterColPosChangedEventArgs) Handles Me.AfterColPosChanged
            ' Runs before the guard below, so it happens even when nothing is saved.
            SetGridLayoutInfo()

            'Check for nullity to correct issue with no Tag specified for ultramessagebox
            If ((Me.TopLevelControl Is Nothing And String.IsNullOrEmpty(_defaultParent)) Or _rendering) Then
                ' Without a form name to key the settings, or while rendering, the pinning and
                ' hidden-column updates below are skipped.
                Exit Sub
            End If

            Dim table As String
            Dim parent As String
            Dim layout_info As UILayoutInfo
            Dim grid_node As XmlElement
            Dim pinning As String

            'Get the name of the table displayed by the grid and the name of its parent form.
            table = CType(Me.Tag, String)
            ' The parent form's name is part of the key in the layout settings, so each form keeps
            ' its own layout for this grid.
            If Me.TopLevelControl Is Nothing Then
                parent = _defaultParent
            Else
                parent = Me.TopLevelControl.Name
            End If

            'Store the pinning info in the config file.
            layout_info = MIConfigManager.LayoutInfo
            ' The node is found by form, grid name, data member and the table name kept in Tag.
            grid_node = layout_info.FindGridNode(parent, Me.Name, Me.DataMember, table, True)

            ' Rebuilt from scratch on every column move, so the stored attribute lists exactly the
            ' columns pinned now in band 0.
            pinning = ""

            'LINQ version of the previous approach.
            For Each pinnedCol As Infragistics.Win.UltraWinGrid.UltraGridColumn In (From col As UltraGridColumn In Me.DisplayLayout.Bands(0).Columns Where col.Header.Fixed)
                ' Keys are joined with a pipe, so pinning ColA and then ColB stores "ColA|ColB";
                ' no pinned columns stores an empty string.
                If pinning.Length > 0 Then
                    pinning = pinning & "|"
                End If
                pinning = pinning & pinnedCol.Key
            Next pinnedCol

            grid_node.SetAttribute("pinning", pinning)

            'If the hidden state of columns has just changed, then cycle
            'through the column headers collection to set column widths.
            If e.PosChanged = PosChanged.HiddenStateChanged Then

                ' Only the headers whose hidden state changed are visited.
                For Each objCol As Infragistics.Win.UltraWinGrid.ColumnHeader In e.ColumnHeaders
                    'If column is hidden then we need to remove its width node
                    If objCol.Column.Hidden = False Then
                        ' A column made visible gets its style applied again.
                        ApplyColumnStyle(objCol.Column)
                    Else
                        ' A hidden column loses its stored column node, so no width is kept for
                        ' it.
                        layout_info.DeleteColumnNode(parent, Me.Name, Me.DataMember, table, objCol.Column.Key)
                    End If

                Next objCol
            End If

        End Sub

        ''' <summary>
        ''' Records the single sorted column before the grid changes it, so the after-sort handler
        ''' can compare the old and new sort direction.
        ''' </summary>
        Private Sub MIUltraDataGrid_BeforeSortChange(ByVal sender As Object, ByVal e As BeforeSortChangeEventArgs) Handles Me.BeforeSortChange

            ' Only a lone sort column that is not a group-by column is recorded; any other layout
            ' clears the tuple, which turns the correction off.
            If e.Band.SortedColumns.Count = 1 Then
                For Each col As UltraGridColumn In e.Band.SortedColumns
                    If Not col.IsGroupByColumn Then
                        colSort.Item1 = col.Key
                        colSort.Item2 = col.SortIndicator
                    Else
                        ' A lone group-by column is not tracked.
                        colSort = New ValueTuple(Of Object, Integer, Boolean)(Nothing, 0, False)
                    End If
                Next
            Else
                colSort = New ValueTuple(Of Object, Integer, Boolean)(Nothing, 0, False)
            End If

        End Sub

        ''' <summary>
        ''' Corrects the sort cycle and then saves the band's sort and grouping layout.
        ''' </summary>
        Private Sub MIUltraDataGrid_AfterSortChange(ByVal sender As Object, ByVal e As BandEventArgs) Handles Me.AfterSortChange
            Dim doRefresh As Boolean

            'Check if in the case Grouped by column
            If e.Band.SortedColumns.Count = 1 AndAlso colSort.Item1 IsNot Nothing AndAlso
               colSort.Item2 = SortIndicator.Descending AndAlso
               e.Band.SortedColumns.Exists(colSort.Item1) Then

                ' The correction applies when the one column was descending before the change and
                ' is ascending now, and no refresh has been done yet.
                If e.Band.SortedColumns(colSort.Item1).SortIndicator = SortIndicator.Ascending Then
                    doRefresh = Not colSort.Item3
                End If
            End If

            'Refresh only if the front end crappy UltraGrid decides to jump SortIndicator.None
            If doRefresh Then
                ' Marked done before the column is removed, so any pass that reads the tuple
                ' before the reset below does not repeat the refresh.
                colSort.Item3 = True
                ' Taking the column out of the sorted columns and reloading the rows leaves the
                ' band unsorted, which puts a None step between descending and ascending.
                e.Band.SortedColumns.Remove(colSort.Item1)
                Me.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
                colSort = New ValueTuple(Of Object, Integer, Boolean)(Nothing, 0, False) 'Reset
            End If

            ' Like the column-move handler, this runs before the save guard.
            SetGridLayoutInfo()
            'Check for nullity to correct issue with no Tag specified for ultramessagebox
            If ((Me.TopLevelControl Is Nothing And String.IsNullOrEmpty(_defaultParent)) Or _rendering) Then
                Exit Sub
            End If

            Dim table As String
            Dim parent As String
            Dim gridNode As XmlElement
            Dim Grouping As String

            ' The table name comes from Tag and the form name from the top-level control or the
            ' default parent, the same key the pinning uses.
            table = CType(Me.Tag, String)
            If Me.TopLevelControl Is Nothing Then
                parent = _defaultParent
            Else
                parent = Me.TopLevelControl.Name
            End If

            gridNode = MIConfigManager.LayoutInfo.FindGridNode(parent, Me.Name, Me.DataMember, table, True)

            Grouping = ""

            ' Sorting on IsGroupByColumn puts False before True, so plain sort columns come before
            ' group-by columns in the saved string.
            For Each sortedCol As UltraGridColumn In (From col In e.Band.SortedColumns.Cast(Of UltraGridColumn)() Order By col.IsGroupByColumn)
                If Grouping.Length > 0 Then
                    Grouping = Grouping & "|"
                End If
                ' Each entry is key, direction and group flag joined by colons; sorting Qty
                ' descending and grouping by Dept ascending stores
                ' "Qty:Descending:False|Dept:Ascending:True".
                Grouping = Grouping & sortedCol.Key & ":" & sortedCol.SortIndicator.ToString() & ":" & sortedCol.IsGroupByColumn.ToString()
            Next sortedCol

            gridNode.SetAttribute("grouping", Grouping)
        End Sub

        Private Sub MIUltraDataGrid_AfterSelectChange(ByVal sender As Object, ByVal e As AfterSelectChangeEventArgs) Handles Me.AfterSelectChange
            ' The selection event is only passed on to the form while the grid is bound to a data
            ' source.
            If Me.DataSource IsNot Nothing Then
                RaiseEvent MIAfterSelectChange(sender, e)
            End If
        End Sub

        ''' <summary>
        ''' Writes a value returned by a lookup into the cell and then, if the cell is editable,
        ''' leaves it in edit mode with its text selected.
        ''' </summary>
        Public Overloads Sub UpdateCellValueAfterFind(ByRef gridCell As UltraGridCell, value As Object)
            Try

                gridCell.Value = value

                'Sometimes the grid cell cannot allow edit e.g. cell type primary key and editor type is dropdown
                If gridCell.CanEnterEditMode Then
                    ' The cell must be made active before EnterEditMode, which acts on the active
                    ' cell.
                    Me.ActiveCell = gridCell
                    Me.PerformAction(UltraGridAction.EnterEditMode)
                    If gridCell.IsInEditMode Then
                        ' The selection runs from the start over the trimmed text length, so for
                        ' "AB12  " the first four characters are selected.
                        gridCell.SelStart = 0
                        gridCell.SelLength = gridCell.Text.Trim().Length
                    End If
                End If

            Catch ex As ObjectDisposedException
                'The new Infragistics control may already be disposed ... swallow the error here.
            End Try
        End Sub
#End Region

        'Forms may set Cancel to False to bypass the default cell button handling.
        Public Event ClickCellButton As ClickCellButtonEventHandler
        ''' <summary>
        ''' Handles cell buttons: the form gets the first say, then column definitions, then unbound
        ''' columns.
        ''' </summary>
        Private Sub MIUltraDataGrid_ClickCellButton(ByVal sender As Object, ByVal e As CellEventArgs) Handles MyBase.ClickCellButton
            ' Starts as True; a handler that sets it to False stops all the default handling
            ' below.
            Dim cancel As Boolean = True
            RaiseEvent ClickCellButton(sender, e, cancel)
            If Not cancel Then
                Exit Sub
            End If

            Dim bHandledEventInForm As Boolean = False
            Dim colName As String = e.Cell.Column.Key
            ' Removes the eight-character suffix, so a click on "Price_unbound" is looked up as
            ' "Price".
            If colName.EndsWith("_unbound") Then colName = colName.Substring(0, colName.Length - 8)
            ' Only the first definition matching both the data member and the column name is used;
            ' every branch below leaves the loop.
            For Each col As DataGridCtl In table_col
                If (col.TableName.Equals(Me.DataMember) And col.ColumnName.Equals(colName)) Then
                    ' Once a definition matches, the unbound-column search after the loop is
                    ' skipped, even if the definition has neither a finder nor a drill-down.
                    bHandledEventInForm = True 'mark this regardless
                    If col.FinderSw Then
                        'Allow forms to override the default find behavior.
                        Dim findEventHandled As Boolean = False
                        ' A handler that sets the flag to True takes over the lookup and no finder
                        ' dialog opens.
                        RaiseEvent BeforeFind(e.Cell.Row.Cells, e.Cell.Column.Key, findEventHandled)
                        If findEventHandled = True Then
                            Exit For
                        End If

                        ' With no current row the finder gets this one empty parameter.
                        Dim params() As Object = {""}
                        If (Not Me.myCM Is Nothing) Then
                            Dim C As DataRowView = CType(myCM.Current, DataRowView)
                            If Not C Is Nothing Then
                                'added this check so we can have different parameters - after all it is for sp binding
                                '...got to do this since no way to display finder on SO customer jobs with ObjectId as parameter
                                If col.FinderTable <> Me.myTable.TableName Then
                                    'comes as comma delimited list
                                    Dim keyList() As String = MITblDefManager.GetTableFKList(Me.myTable.TableName).Split(";")
                                    ' Each entry is read as a comma-separated column list, an "@"
                                    ' and a table name, such as "CustId,JobNo@Jobs"; the first
                                    ' entry that names the finder table and contains the clicked
                                    ' column supplies the parameters.
                                    For Each key As String In keyList
                                        If key.EndsWith("@" & col.FinderTable, StringComparison.Ordinal) Then
                                            Dim prefixlessKeyList() As String = key.Split("@")(0).Split(",")
                                            If Array.IndexOf(prefixlessKeyList, colName) >= 0 Then
                                                ReDim params(prefixlessKeyList.Length - 1)
                                                For i As Integer = 0 To prefixlessKeyList.Length - 1
                                                    ' With "CustId,JobNo@Jobs" and a click on JobNo, the
                                                    ' parameters become the current row's CustId and the
                                                    ' text of the JobNo cell.
                                                    If prefixlessKeyList(i) = e.Cell.Column.Key Then
                                                        Dim cellValue As String = ""
                                                        ' While the cell is being edited, the editor's valid
                                                        ' value is used so that typed text not yet committed
                                                        ' reaches the finder; a DBNull value gives an empty
                                                        ' string.
                                                        If e.Cell.IsInEditMode And e.Cell.EditorResolved.IsValid AndAlso Not IsDBNull(e.Cell.EditorResolved.Value) Then
                                                            cellValue = CStr(e.Cell.EditorResolved.Value)
                                                        ElseIf Not IsDBNull(e.Cell.Value) Then
                                                            cellValue = CStr(e.Cell.Value)
                                                        End If
                                                        params(i) = cellValue
                                                    Else
                                                        params(i) = C(prefixlessKeyList(i))
                                                    End If
                                                Next
                                                Exit For 'Once found we are done
                                            End If
                                        End If
                                    Next
                                Else
                                    ' When the finder looks up this grid's own table, the
                                    ' parameters are the primary key values in key order, with the
                                    ' clicked key column taken from the cell.
                                    Dim pklist() As DataColumn = Me.myTable.PrimaryKey
                                    ReDim params(pklist.Length - 1)
                                    For i As Integer = 0 To pklist.Length - 1
                                        If pklist(i).ColumnName = e.Cell.Column.Key Then
                                            Dim cellValue As String = ""
                                            If e.Cell.IsInEditMode And e.Cell.EditorResolved.IsValid AndAlso Not IsDBNull(e.Cell.EditorResolved.Value) Then
                                                cellValue = CStr(e.Cell.EditorResolved.Value())
                                            ElseIf Not IsDBNull(e.Cell.Value) Then
                                                cellValue = CStr(e.Cell.Value)
                                            End If
                                            params(i) = cellValue
                                        Else
                                            params(i) = C(pklist(i).ColumnName)
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' Every finder setting is copied from the column definition.
                        Dim finderDialog As Finder
                        Dim CIFinder As New ClassInfoFinder
                        CIFinder.DisplayFields = col.FinderDisplayList
                        CIFinder.OrderFields = col.FinderOrderList
                        CIFinder.ReturnFields = col.FinderReturnList
                        CIFinder.SearchFields = col.FinderSearchList
                        CIFinder.FinderFilter = col.FinderFilter
                        CIFinder.EnableTogglingClosedOrders = col.FinderEnableTogglingClosedOrders
                        CIFinder.AlwaysHideInactiveRecords = col.FinderAlwaysHideInactiveRecords
                        CIFinder.FinderDataTable = col.FinderTable
                        CIFinder.LookupFields = col.FinderLookups
                        CIFinder.FinderAllowNew = col.FinderAllowNew

                        'The need to implement this particular if...else might not be valid anymore but
                        'in the interest of safety I will not disturb this.
                        If col.UseContextDSForFinder = True Then
                            finderDialog = New Finder(params, CIFinder, mySource.DS)
                        Else
                            finderDialog = New Finder(params, CIFinder)
                        End If
                        'This is required for a scenario where users launch finder but choose not to 
                        'update value from grid, instead they use other method 
                        'of searching customers e.g. UpdateCustInfo
                        If (finderDialog.ShowDialog(CType(Me.FindForm, IWin32Window)) = DialogResult.OK) Then
                            ' After OK, the pending cell edit is discarded and the current row's
                            ' edit is ended before the found value is written, so the typed text
                            ' does not replace the lookup result.
                            e.Cell.CancelUpdate()
                            Me.PerformAction(UltraGridAction.ExitEditMode)
                            If Me.myCM IsNot Nothing Then Me.myCM.EndCurrentEdit()
                            ' Only the first returned value goes into the cell.
                            UpdateCellValueAfterFind(e.Cell, finderDialog.FoundValue(0))
                        End If
                        ' Disposed whatever the dialog result.
                        finderDialog.Dispose()
                        Exit For
                    ElseIf col.DrillDownSw Then
                        ' Icon 1 opens a multi-line text editor and icon 4 a file picker, but only
                        ' for columns whose key starts with "custFld"; other icons and columns
                        ' fall through to the drill-down below.
                        Select Case col.DrillDownIcon
                            Case 1
                                'Text type
                                If e.Cell.Column.Key.StartsWith("custFld") Then
                                    Dim inputForm As New MITextInput(MITextInput.textInputMode.multiLine, e.Cell.Column.Header.Caption, If(IsDBNull(e.Cell.Value), "", CStr(e.Cell.Value)), "Text")
                                    ' The cell changes only when the dialog returns OK.
                                    If inputForm.ShowDialog() = DialogResult.OK Then e.Cell.Value = inputForm.inputText
                                    inputForm.Dispose()
                                    Exit Sub
                                End If
                            Case 4
                                If e.Cell.Column.Key.StartsWith("custFld") Then
                                    Dim bf As New FileBrowseOrOpen(If(IsDBNull(e.Cell.Value), "", CStr(e.Cell.Value)), e.Cell.Column.Header.Caption)
                                    If bf.ShowDialog() = DialogResult.OK Then e.Cell.Value = bf.filePath
                                    bf.Dispose()
                                    Exit Sub
                                End If
                        End Select

                        ' The drill-down key is the row's primary key values, keyed by column
                        ' name.
                        Dim primaryKeyFieldsAndValues As New Hashtable()
                        For Each key As DataColumn In Me.myTable.PrimaryKey
                            primaryKeyFieldsAndValues.Add(key.ColumnName, e.Cell.Row.Cells(key.ColumnName).Value)
                        Next
                        Dim handled As Boolean = False
                        RaiseEvent DrillDown(Me, primaryKeyFieldsAndValues, handled)
                        ' If no form handles the drill-down, the toolbar's default drill-down runs
                        ' on the list behind the grid's currency manager.
                        If Not handled Then
                            Dim dv As DataView = CType(CType(Me.BindingContext(Me.DataSource, Me.DataMember), CurrencyManager).List, DataView)
                            IxviLor.NetControlLibrary.GridListToolbar.DrillDown(Me, dv, 0)
                        End If
                        Exit For
                    End If
                    Exit For
                End If
            Next
            ' Unbound columns are checked only when no column definition matched.
            If Not bHandledEventInForm Then
                If addedUnboundColumns IsNot Nothing Then
                    For Each aUnboundCol As UnboundColumn In addedUnboundColumns
                        If aUnboundCol.columnName = e.Cell.Column.Key Then
                            ' A find button on an unbound column only raises BeforeFind; no finder
                            ' dialog opens here.
                            If aUnboundCol.hasFindButton Then
                                Dim bHandled As Boolean = False
                                RaiseEvent BeforeFind(e.Cell.Row.Cells, e.Cell.Column.Key, bHandled)
                            ElseIf aUnboundCol.DrillDownSw Then
                                Dim primaryKeyFieldsAndValues As New Hashtable()
                                For Each key As DataColumn In Me.myTable.PrimaryKey
                                    primaryKeyFieldsAndValues.Add(key.ColumnName, e.Cell.Row.Cells(key.ColumnName).Value)
                                Next
                                Dim handled As Boolean = False
                                ' Same drill-down as for bound columns, but the grid passed on is
                                ' the sender of the event.
                                RaiseEvent DrillDown(CType(sender, MIUltraDataGrid), primaryKeyFieldsAndValues, handled)
                                If Not handled Then
                                    Dim dv As DataView = CType(CType(Me.BindingContext(Me.DataSource, Me.DataMember), CurrencyManager).List, DataView)
                                    IxviLor.NetControlLibrary.GridListToolbar.DrillDown(Me, dv, 0)
                                End If
                            End If
                            ' Only the first unbound column whose name matches is acted on.
                            Exit For
                        End If
                    Next
                End If
            End If
        End Sub

    End Class
End Namespace
