Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports System.Drawing.Drawing2D
Imports IxviLor.ClientGlobals
Imports System.Reflection
Imports Infragistics.Win

Namespace IxviLor.Client.MIUltraDataGrid
Partial Public Class MIUltraDataGrid
    Inherits Infragistics.Win.UltraWinGrid.UltraGrid

    ''' <summary>
    ''' Clearing SortedColumns removes both the sort order and any group-by columns of the top band.
    ''' Only when preserveSaved is False and an owner name is available is the saved "grouping"
    ''' attribute also blanked, so later ApplySavedGrouping calls find nothing to restore.
    ''' </summary>
    Public Sub ClearGrouping(Optional ByVal preserveSaved As Boolean = True)
        Dim prevRendering As Boolean = _rendering
        _rendering = True
        Me.DisplayLayout.Bands(0).SortedColumns.Clear()
        If Not preserveSaved AndAlso _
           (Not Me.TopLevelControl Is Nothing OrElse _
            Not String.IsNullOrEmpty(_defaultParent)) Then
            Dim defaultQualifier As String = CStr(Me.Tag)
            Dim theControl As String
            If Me.TopLevelControl Is Nothing Then
                theControl = _defaultParent
            Else
                theControl = Me.TopLevelControl.Name
            End If
            ' This lookup passes True as the last argument, while the read paths in
            ' ApplySavedPinning and ApplySavedGrouping pass False.
            Dim gridElement As System.Xml.XmlElement = _
                MIConfigManager.LayoutInfo.FindGridNode(theControl, Me.Name, Me.DataMember, defaultQualifier, True)
            gridElement.SetAttribute("grouping", "")
        End If
        _rendering = prevRendering
    End Sub

    ''' <summary>
    ''' Saved pinning is a "|"-separated list of column keys in the top band. For example, "Id|Name"
    ''' fixes the headers of Id and Name after the current pinning is cleared. Keys that no longer
    ''' exist in the band are skipped silently.
    ''' </summary>
    Public Sub ApplySavedPinning()
        _rendering = True
        If HasSavedPinning() Then
            Dim defaultQualifier As String = CStr(Me.Tag)
            Dim theControl As String
            If Me.TopLevelControl Is Nothing Then
                theControl = _defaultParent
            Else
                theControl = Me.TopLevelControl.Name
            End If
            ' The node is keyed by owner name, grid name, DataMember and the Tag text, so the same
            ' grid on two forms or bound to two members keeps separate layouts.
            Dim gridElement As System.Xml.XmlElement = _
                MIConfigManager.LayoutInfo.FindGridNode(theControl, Me.Name, Me.DataMember, defaultQualifier, False)
            If Not gridElement Is Nothing Then
                Dim savedPinning As String = gridElement.GetAttribute("pinning")
                If Not String.IsNullOrEmpty(savedPinning) Then
                    ClearPinning(True)
                    Dim cols() As String = savedPinning.Split(New Char() {"|"c})
                    For Each col As String In cols
                        If Me.DisplayLayout.Bands(0).Columns.Exists(col) Then
                            Me.DisplayLayout.Bands(0).Columns(col).Header.Fixed = True
                        End If
                    Next
                End If
            End If
        End If
        _rendering = False
    End Sub

    ''' <summary>
    ''' Each "|"-separated entry has the form name:direction:flag. "Descending" sorts descending and
    ''' any other direction sorts ascending. A flag of "True" is passed as the group-by argument of
    ''' SortedColumns.Add. For example, "Status:Descending:True|Name:Ascending:False" groups by
    ''' Status descending and sorts by Name ascending.
    ''' </summary>
    Public Sub ApplySavedGrouping()
        _rendering = True
        If HasSavedGrouping() Then
            Dim defaultQualifier As String = CStr(Me.Tag)
            Dim theControl As String
            If Me.TopLevelControl Is Nothing Then
                theControl = _defaultParent
            Else
                theControl = Me.TopLevelControl.Name
            End If
            Dim gridElement As System.Xml.XmlElement = _
                MIConfigManager.LayoutInfo.FindGridNode(theControl, Me.Name, Me.DataMember, defaultQualifier, False)
            If Not gridElement Is Nothing Then
                Dim savedGrouping As String = gridElement.GetAttribute("grouping")
                If Not String.IsNullOrEmpty(savedGrouping) Then
                    ' Existing sorting is cleared before entries are added, so saved entries
                    ' replace the current order instead of adding to it; passing True keeps the
                    ' saved attribute that is being read.
                    ClearGrouping(True)
                    Dim cols() As String = savedGrouping.Split(New Char() {"|"c})
                    For Each col As String In cols
                        Dim cols2 As String() = col.Split(New Char() {":"c})
                        Dim columnName As String = cols2(0)
                        If Me.DisplayLayout.Bands(0).Columns.Exists(columnName) Then
                            Dim descending As Boolean = cols2(1).Equals("Descending")
                            Dim selected As Boolean = cols2(2).Equals("True")
                            Me.DisplayLayout.Bands(0).SortedColumns.Add(columnName, descending, selected)
                        End If
                    Next
                End If
            End If
        End If
        _rendering = False
    End Sub

    ''' <summary>
    ''' The owner name used as the layout key comes from the top-level control, so pinning and
    ''' grouping are read again each time the grid is reparented.
    ''' </summary>
    Private Sub MIUltraDataGrid_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        ApplySavedPinning()
        ApplySavedGrouping()
    End Sub

    ''' <summary>
    ''' Appends one definition for each unbound column whose name is not yet listed for this table,
    ''' so repeated calls add no duplicates. The rest of the definition takes fixed defaults, and
    ''' its read-only, width, caption and hidden settings come from the unbound column.
    ''' </summary>
    Private Sub AddUnboundTableColumns(ByVal tableName As String, ByRef colDefs As List(Of IxviLor.ClientGlobals.DataGridCtl))
        If Not addedUnboundColumns Is Nothing Then
            For Each unboundColumn As Object In addedUnboundColumns
                Dim ch As UnboundColumn = DirectCast(unboundColumn, UnboundColumn)

                If Not colDefs.Any(Function(ci) ci.ColumnName = ch.columnName AndAlso ci.TableName = tableName) Then
                    colDefs.Add(New IxviLor.ClientGlobals.DataGridCtl(tableName, ch.columnName, ch.columnFormat, _
                        False, Nothing, Nothing, Nothing, Nothing, Nothing, "", ch.isReadOnly, _
                        ch.columnWidth, False, ch.columnCaption, Nothing, False, 0, False, Nothing, False, False, _
                        ch.hiddenByDefault, False))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Takes the first definition of each table as its representative. If the table has no layout
    ''' node, its definitions stay as they are and unbound columns are added. If the node has a
    ''' "columns" element, the table's definitions are rebuilt in the element's order and any not
    ''' listed there are dropped. For example, with definitions A, B, C and a layout listing C
    ''' (width 80) then A, the result is C with width 80 and UpdatedFromXML True, then A with width
    ''' -1, and B is removed.
    ''' </summary>
    Private Function UpdateColDefsFromLayout(ByVal colDefs As List(Of IxviLor.ClientGlobals.DataGridCtl)) As IxviLor.ClientGlobals.DataGridCtl()
        For Each table As IxviLor.ClientGlobals.DataGridCtl In (From x In colDefs
                           Group x By x.TableName Into g = Group
                           Select g.First).ToList
            Dim node As System.Xml.XmlElement = Nothing

            ' If the node exists but has no "columns" child, the table's definitions are returned
            ' unchanged and no unbound columns are added.
            node = MIConfigManager.LayoutInfo.FindGridNode(_topControlName, Me.Name, table.TableName, CStr(Me.Tag), False)

            If node Is Nothing Then 'add all columns from coldef - there are no other then because nothing in layout file
                AddUnboundTableColumns(table.TableName, colDefs)
            Else 'only those in layout file and all unbound passed from module
                Dim colsFromLayout As System.Xml.XmlElement = DirectCast(node.SelectSingleNode("columns"), System.Xml.XmlElement)

                If Not colsFromLayout Is Nothing Then
                    Dim colNamesFromLayout As New List(Of String)
                    For Each ci4 As IxviLor.ClientGlobals.DataGridCtl In colDefs.Where(Function(ci3) ci3.TableName = table.TableName)
                        colNamesFromLayout.Add(ci4.ColumnName)
                    Next

                    ' The table's definitions are copied before RemoveAll so that existing objects
                    ' can be reused and re-added below in layout order.
                    Dim existingColsInDefs As List(Of IxviLor.ClientGlobals.DataGridCtl) = colDefs.Where(Function(ci3) ci3.TableName = table.TableName).ToList

                    colDefs.RemoveAll(Function(x) x.TableName = table.TableName)

                    For Each colFromLayout As System.Xml.XmlElement In colsFromLayout
                        Dim isBound As Boolean = Not colNamesFromLayout.Contains(colFromLayout.Name)
                        Dim columnName As String = colFromLayout.Attributes("name").Value
                        ' SingleOrDefault needs column names to be unique within a table; two
                        ' matching definitions would throw here.
                        Dim exisitingColDef As IxviLor.ClientGlobals.DataGridCtl = (From d In existingColsInDefs _
                                                                                  Where d.TableName = table.TableName _
                                                                                        AndAlso d.ColumnName = columnName).SingleOrDefault()
                        Dim isFromLayout As Object = colFromLayout.Attributes("width") IsNot Nothing
                        ' A missing width attribute becomes -1 and marks the column as not taken
                        ' from the layout file.
                        Dim newColWidth As Object = If(colFromLayout.Attributes("width") IsNot Nothing, colFromLayout.Attributes("width").Value, "-1")
                        If exisitingColDef Is Nothing Then
                            colDefs.Add(New IxviLor.ClientGlobals.DataGridCtl(table.TableName, columnName, "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", isBound, CInt(newColWidth), False, "", Nothing, False, 0, False, Nothing, False, False, False, CBool(isFromLayout)))
                        Else
                            exisitingColDef.PreferredColumnWidth = CInt(newColWidth)
                            exisitingColDef.UpdatedFromXML = CBool(isFromLayout)
                            colDefs.Add(exisitingColDef)
                        End If
                    Next
                End If
            End If
        Next

        Return colDefs.ToArray
    End Function

    ''' <summary>
    ''' Handles the event for when we click on a specific cell
    ''' </summary>
    ''' <param name="sender">The object.</param>
    ''' <param name="e">The underlying EventArgs</param>
    ''' <remarks>
    ''' If shift or control is currently pressed down, we want to pass this action down to
    ''' the underlying UltraDataGrid to ensure that cells are selected correctly. However, we
    ''' want to SELECT THE ROW, so we flip the 'Selected' flag.
    ''' </remarks>
    Private Sub MIUltraDataGrid_ClickCell(sender As Object, e As ClickCellEventArgs) Handles Me.ClickCell
        ' With Ctrl or Shift held, or while the cell is being edited, the click is left to the
        ' grid's own selection handling.
        If Not ModifierKeys.HasFlag(Keys.Control) And Not ModifierKeys.HasFlag(Keys.Shift) And Not e.Cell.IsInEditMode Then
            Dim FlexGrid As MIUltraDataGrid = DirectCast(sender, MIUltraDataGrid)
            If Not IsNothing(FlexGrid) Then
                FlexGrid.Selected.Rows.Clear()
            End If
            e.Cell.Row.Selected = Not e.Cell.Row.Selected
        End If
    End Sub

    ''' <summary>
    ''' Keys that are not in the top band are ignored instead of raising an error.
    ''' </summary>
    Private Sub ExcludeColFromChooser(ByVal colKey As String)
        If Me.DisplayLayout.Bands(0).Columns.Exists(colKey) Then
            Me.DisplayLayout.Bands(0).Columns(colKey).ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.True
        End If
    End Sub

    Private Sub MIUltraDataGrid_BeforeColumnChooserDisplayed(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventArgs) Handles Me.BeforeColumnChooserDisplayed
        ' remove sensitive fields from the picklist by setting ExcludeFromColumnChooser to True
        RemoveRestrictedFieldsFromChooser()

        e.Dialog.ColumnChooserControl.Style = Infragistics.Win.UltraWinGrid.ColumnChooserStyle.AllColumnsWithCheckBoxes

        ' make the new field chooser tall and narrow instead of short and wide.
        ' the default width is about 300 pixels, it would be nice if we could default to something smaller,
        ' but using column choosers reduces usability. We can't really support usability if the scroll bar
        ' covers the column names.
        e.Dialog.Size = New Size(300, 800)

        ' line up the dialog with the top line of the form.
        Dim form As System.Windows.Forms.Form = Me.FindForm
        ' Location is only honoured when the start position is Manual, so this must be set first;
        ' the dialog's corner is then placed at the form's top-left corner.
        e.Dialog.StartPosition = FormStartPosition.Manual
        e.Dialog.Location = form.Location
    End Sub

End Class
End Namespace
