Imports System
Imports System.Data
Imports IxviLor.NetControlLibrary
Imports IxviLor.Client.MIUltraDataGrid
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.Misc
Imports Infragistics.Shared
Imports Infragistics.Win.UltraWinToolbars
Imports IxviLor.ClientGlobals
Namespace IxviLor
''' <summary>
''' Which constructor runs decides the mode. The list-string constructor loads the already chosen
''' keys into a private copy of a data set. The data-set constructor works on the caller's own data
''' set in place. Load then fills FindGrid from the finder table and binds SelectedGrid to
''' myContextDS. The arrow buttons copy rows into that table or delete them from it, and OK accepts
''' those pending changes while Cancel rejects them.
''' </summary>
Public Class SelectList
    ''' <summary>
    ''' Holds the finder settings copied from the Info object. Load fills any of its field arrays
    ''' that are still Nothing with defaults.
    ''' </summary>
    Private InfoFinder As New ClassInfoFinder
    ''' <summary>
    ''' Source behind FindGrid, created in Load. It holds the searchable list of the finder table.
    ''' </summary>
    Private FinderSource As Client.MISourceComponent.MISourceComponent
    ''' <summary>
    ''' Replaced in Load by the DataView from the form's BindingContext when OrderFields is set, so
    ''' the sort lands on that view.
    ''' </summary>
    Private DDV As New System.Data.DataView
    ''' <summary>
    ''' Its table named after the finder table holds the chosen rows. SelectedGrid is bound to it,
    ''' and the add and remove buttons edit it.
    ''' </summary>
    Private myContextDS As System.Data.DataSet = Nothing
    ''' <summary>
    ''' Primary key column names of the finder table, read in Load. They build the key arrays for
    ''' Rows.Find and fill new rows, so the chosen table needs the same key columns in the same
    ''' order.
    ''' </summary>
    Private KeyList(0) As String
    Private myTableName As String
    Private mylist As String = Nothing
    ''' <summary>
    ''' True only after the list-string constructor. It tells btnSelect_Click to rebuild mylist.
    ''' </summary>
    Private asListString As Boolean = False
    ''' <summary>
    ''' Set only by the list-string constructor. Only its first entry is used, both in the filter
    ''' and in the rebuilt list, so a composite key contributes just its first column.
    ''' </summary>
    Private pkCols() As String
    ''' <summary>
    ''' Column names copied from FindGrid cells into each added row. Each name must exist both as a
    ''' grid column and as a column of the chosen table.
    ''' </summary>
    Private _extraColumns() As String = Nothing

    ''' <summary>
    ''' Holds the list passed in until OK rebuilds it. After Cancel, or in data-set mode, it is
    ''' returned unchanged.
    ''' </summary>
    Public ReadOnly Property selectedList() As String
        Get
            Return mylist
        End Get
    End Property
    ''' <summary>
    ''' list is a comma-separated run of quoted values ready for an IN clause, in the form
    ''' btnSelect_Click produces, e.g. "'A1', 'B2'". Info is late-bound, so its members are looked
    ''' up by name at run time.
    ''' </summary>
    Public Sub New(ByRef list As String, ByVal Info As Object)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mylist = list
        asListString = True
        InfoFinder.FinderDataTable = Info.FinderDataTable
        InfoFinder.DisplayFields = Info.DisplayFields
        InfoFinder.FinderFilter = Info.FinderFilter
        InfoFinder.OrderFields = Info.OrderFields
        InfoFinder.ReturnFields = Info.ReturnFields
        InfoFinder.SearchFields = Info.SearchFields
        InfoFinder.LookupFields = Info.LookupFields
        InfoFinder.FinderAllowNew = Info.FinderAllowNew
        myTableName = Info.finderdatatable

        ' A temporary source loads only the rows whose first key column is in list. Its data set
        ' is copied so the result outlives the disposal at the end of the Using block.
        Using FS As Client.MISourceComponent.MISourceComponent = New Client.MISourceComponent.MISourceComponent
            Dim SingleTable As New Client.MISourceComponent.MyStructureClass
            SingleTable.TableName = Info.FinderDataTable
            SingleTable.IsReadOnly = True
            SingleTable.PageSize = 1
            SingleTable.ImplicitList = ""
            FS.ListCollection.Add(SingleTable)
            pkCols = IxviLor.TblDefManager.MITblDefManager.GetTableColumnNames(Info.FinderDataTable, Nothing, "K")
            FS.CreateDataSet(False, False)

            ' The page size is changed from the 1 used while creating the data set before the
            ' keyed search runs.
            FS.SetPageSize(Info.FinderDataTable, -1)
            Dim FilterString As String
            ' An empty or blank list gives an IS NULL test on the first key column instead of an
            ' empty IN (), which SQL does not accept. With key CODE and list "'A', 'B'", the
            ' filter becomes "CODE IN ('A', 'B')".
            If list Is Nothing OrElse list.Trim.Length = 0 Then
                FilterString = String.Format("{0} IS NULL", pkCols(0))
            Else
                ' The list is pasted into the filter text as is, so its values must already be
                ' quoted, with embedded quotes doubled.
                FilterString = String.Format("{0} IN ({1})", pkCols(0), list)
            End If

            FS.FindByRecSearch(Info.FinderDataTable, FilterString, 0, Nothing, Nothing, False, 5.0, True, False)

            myContextDS = FS.DS.Copy
        End Using
    End Sub

    ''' <summary>
    ''' The chosen rows live in the caller's ds and are edited in place. The add buttons call
    ''' Rows.Find, so an existing table must have a primary key on the KeyList columns.
    ''' </summary>
    Public Sub New(ByRef ds As System.Data.DataSet, ByVal Info As Object, Optional ByVal extraColumns() As String = Nothing)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.StartPosition = FormStartPosition.CenterScreen

        myContextDS = ds
        ' Add any initialization after the InitializeComponent() call.
        asListString = False
        InfoFinder.FinderDataTable = Info.FinderDataTable
        InfoFinder.DisplayFields = Info.DisplayFields
        InfoFinder.FinderFilter = Info.FinderFilter
        InfoFinder.OrderFields = Info.OrderFields
        InfoFinder.ReturnFields = Info.ReturnFields
        InfoFinder.SearchFields = Info.SearchFields
        InfoFinder.LookupFields = Info.LookupFields
        InfoFinder.FinderAllowNew = Info.FinderAllowNew
        myTableName = Info.finderdatatable

        _extraColumns = extraColumns

        ' When ds has no table of that name, one is built from the key columns of the table
        ' definition plus the extra columns. Its primary key is set so Rows.Find works.
        If ds.Tables(Info.FinderDataTable) Is Nothing Then
            Dim extraTable As New DataTable(Info.FinderDataTable)
            Dim pkcolNames() As String = TblDefManager.MITblDefManager.GetTableColumnNames(Info.FinderDataTable, Nothing, "K")
            Dim dc As DataColumn
            Dim cols(pkcolNames.Length - 1) As DataColumn
            Dim ii As Integer = 0
            For Each pk As String In pkcolNames
                dc = TblDefManager.MITblDefManager.GetDataColumn(Info.FinderDataTable, pk)
                extraTable.Columns.Add(dc)
                cols(ii) = dc
                ii += 1
            Next

            If extraColumns IsNot Nothing Then
                For Each extra As String In extraColumns
                    ' A DataColumn made from a name alone has the String type, so extra values are
                    ' stored as strings.
                    dc = New DataColumn(extra)
                    extraTable.Columns.Add(dc)
                Next
            End If


            ' cols holds the same DataColumn objects just added, which the PrimaryKey setter
            ' requires.
            extraTable.PrimaryKey = cols

            ' The table stays in the caller's ds even after Cancel, because RejectChanges only
            ' undoes row changes.
            ds.Tables.Add(extraTable)

        End If


    End Sub

    ''' <summary>
    ''' F1 opens the same topic as the Help button. Setting Handled stops the request from going on
    ''' to parent controls.
    ''' </summary>
    Private Sub SelectList_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.SelectList_base)
        hlpevent.Handled = True
    End Sub
    ''' <summary>
    ''' The order here matters. KeyList must be read before the ReturnFields and OrderFields
    ''' defaults use it, and both grids are bound only after the field lists are resolved.
    ''' </summary>
    Private Sub SelectList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        FinderSource = New Client.MISourceComponent.MISourceComponent
        Dim i As Integer
        Dim FinderLink As String

        'Build a dataset of all necessary tables 
        Dim TableList As New Client.MISourceComponent.MyStructureClass

        TableList.TableName = InfoFinder.FinderDataTable
        TableList.IsReadOnly = True

        If InfoFinder.FinderFilter <> String.Empty Then    ' If there is a filter, reduce CPU/memory impact by setting pagesize to 1.
            TableList.PageSize = 1
        Else
            TableList.PageSize = MIConfigManager.GetPageSize(True)
        End If

        ' For this table the lookup list always gains "itemId@MIITEM>track", appended after a ";"
        ' when other lookups exist. If LookupFields already contains it, ImplicitList takes
        ' LookupFields as is.
        If InfoFinder.FinderDataTable = "MISLNH" Then
            If InfoFinder.LookupFields Is Nothing OrElse InfoFinder.LookupFields.Trim.Length = 0 Then
                TableList.ImplicitList = "itemId@MIITEM>track"
            ElseIf Not InfoFinder.LookupFields.Contains("itemId@MIITEM>track") Then
                TableList.ImplicitList = InfoFinder.LookupFields & ";itemId@MIITEM>track"
            Else
                TableList.ImplicitList = InfoFinder.LookupFields
            End If
        Else
            TableList.ImplicitList = InfoFinder.LookupFields
        End If

        Dim TempCollection As New Client.MISourceComponent.MyColClass
        TempCollection.Add(TableList)
        FinderSource.ListCollection = TempCollection

        FinderSource.CreateDataSet(False, False)

        ' Just to be sure, always set PageSize on the main table that is bound to the Grid
        FinderSource.SetPageSize(InfoFinder.FinderDataTable, MIConfigManager.GetPageSize(True))

        Dim FFilter As String = Nothing
        If (InfoFinder.FinderFilter <> String.Empty) Then
            FFilter = InfoFinder.FinderFilter
        End If
        ' With no finder filter no search runs here. Any errors from the search are reported
        ' through MIShowErrors before continuing.
        If FFilter IsNot Nothing Then
            FinderSource.FindByRecSearch(InfoFinder.FinderDataTable, FFilter, MIConfigManager.GetPageSize(True), Nothing, Nothing, False, 5.0, True, False)
            MIShowErrors.CheckForErrors(FinderSource.ErrorTable, Text, True, False, "")

        End If
        Dim TableDefDT As DataTable = TblDefManager.MITblDefManager.GetTableDef(InfoFinder.FinderDataTable, True)
        Dim NumFields As Integer = TableDefDT.Rows.Count

        'Get Key List
        Dim PCol() As DataColumn = FinderSource.DS.Tables(InfoFinder.FinderDataTable).PrimaryKey
        ' One entry per primary key column. A two-column key gives two entries, and every key
        ' array built later has two values in that order.
        ReDim KeyList(PCol.Length - 1)
        For i = 0 To PCol.Length - 1
            KeyList(i) = PCol(i).ColumnName
        Next

        ' The default display fields come from MIUtils for the table. Failing that, every field of
        ' the table definition is used, with column 0 of each definition row taken as the name.
        If InfoFinder.DisplayFields Is Nothing Then
            Dim DispFields() As String = MIUtils.FinderDispFields(InfoFinder.FinderDataTable, 0)
            If DispFields Is Nothing Then
                ReDim InfoFinder.DisplayFields(NumFields - 1)
                For i = 0 To NumFields - 1
                    InfoFinder.DisplayFields(i) = TableDefDT.Rows(i).Item(0)
                Next
            Else
                InfoFinder.DisplayFields = DispFields
            End If
        End If

        ' The default search fields are the display fields without "@", counted first to size the
        ' array. For example, {"CODE", "DESC", "CUST@X"} yields {"CODE", "DESC"}.
        If InfoFinder.SearchFields Is Nothing Then
            Dim SaveFieldsNum As Integer = 0
            For i = 0 To InfoFinder.DisplayFields.Length - 1
                If InfoFinder.DisplayFields(i).IndexOf("@") < 0 Then
                    SaveFieldsNum += 1
                End If
            Next
            ReDim InfoFinder.SearchFields(SaveFieldsNum - 1)
            Dim SearchIndex As Integer = 0

            For i = 0 To InfoFinder.DisplayFields.Length - 1
                If InfoFinder.DisplayFields(i).IndexOf("@") < 0 Then
                    InfoFinder.SearchFields(SearchIndex) = InfoFinder.DisplayFields(i)
                    SearchIndex += 1
                End If
            Next
        End If

        ' The assignment makes ReturnFields refer to KeyList's own array, and OrderFields below
        ' does the same.
        If InfoFinder.ReturnFields Is Nothing Then
            ReDim InfoFinder.ReturnFields(KeyList.Length - 1)
            InfoFinder.ReturnFields = KeyList
        End If

        If InfoFinder.OrderFields Is Nothing Then
            ReDim InfoFinder.OrderFields(KeyList.Length - 1)
            InfoFinder.OrderFields = KeyList
        End If

        Dim Titles(InfoFinder.SearchFields.Length - 1) As String
        For i = 0 To Titles.Length - 1
            Dim ThisCol As System.Data.DataColumn
            ' A search field missing from the first table of FinderSource leaves ThisCol as
            ' Nothing, and the next line then throws.
            ThisCol = FinderSource.DS.Tables(0).Columns.Item(InfoFinder.SearchFields(i))
            Titles(i) = CStr(TblDefManager.MITblDefManager.GetFieldDef(InfoFinder.FinderDataTable, ThisCol.ColumnName, True).Item("IXVILOR_NAME"))
        Next i
        Dim ColList() As IxviLor.ClientGlobals.DataGridCtl

        If InfoFinder.DisplayFields Is Nothing Then
            MessageBox.Show("Please, select Fields to display")
            Exit Sub
        End If
        If InfoFinder.OrderFields IsNot Nothing Then

            'Development indicates that this is to be sorted in Ascending DB Key Order.

            Dim SortString As String = ""

            ' The order fields are joined with ", " and the trailing separator is trimmed. For
            ' example, {"CODE", "REV"} gives "CODE, REV".
            If InfoFinder.OrderFields.Length > 0 Then
                For i = 0 To InfoFinder.OrderFields.Length - 1
                    FinderLink = InfoFinder.OrderFields(i)
                    SortString = SortString & FinderLink & ", "
                Next i

                SortString = SortString.TrimEnd(" ")

                SortString = SortString.TrimEnd(",")
            End If
            Dim cm As CurrencyManager = CType(BindingContext(FinderSource, InfoFinder.FinderDataTable), CurrencyManager)
            DDV = CType(cm.List, DataView)
            DDV.Sort = SortString
        End If
        ReDim ColList(InfoFinder.DisplayFields.Length - 1)
        Dim format As String
        ' One grid column per display field, each with its display format from MIUtils.
        For i = 0 To InfoFinder.DisplayFields.Length - 1
            format = MIUtils.FieldDispFormat(InfoFinder.FinderDataTable, InfoFinder.DisplayFields(i))



            Dim element As IxviLor.ClientGlobals.DataGridCtl
            element = New IxviLor.ClientGlobals.DataGridCtl(InfoFinder.FinderDataTable, _
                                                          InfoFinder.DisplayFields(i), _
                                                          format, False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)

            ColList(i) = element
        Next i

        FindGrid.SetContext(FinderSource, _
                            InfoFinder.FinderDataTable,
                             ColList, False, Nothing, -1, Nothing, False, True, Nothing, "", True, False, False, True, "", False)
        ' Extended row selection of up to 100 rows, with cell and column selection off, so
        ' btnAdd_Click always sees whole rows.
        FindGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
        FindGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 100
        FindGrid.DisplayLayout.Bands(0).Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        FindGrid.DisplayLayout.Bands(0).Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        ' With fewer than 5 display fields, the columns are stretched to fill the grid.
        If InfoFinder.DisplayFields.Length < 5 Then
            FindGrid.DisplayLayout.AutoFitColumns = True
        End If


        If InfoFinder.FinderFilter.Length > 0 Then
            FindToolbar1.SetContext(FindGrid, InfoFinder.FinderFilter, True, False, True, False, True, False, True, True, False, Nothing)
        Else
            FindToolbar1.SetContext(FindGrid, Nothing, True, False, True, False, True, False, True, True, False, Nothing)
        End If

        ' SelectedGrid shows only the key columns, even when extra columns are stored in the
        ' table.
        Dim Klist(KeyList.Length - 1) As IxviLor.ClientGlobals.DataGridCtl
        For i = 0 To KeyList.Length - 1
            Dim EColF As IxviLor.ClientGlobals.DataGridCtl
            EColF = New IxviLor.ClientGlobals.DataGridCtl(InfoFinder.FinderDataTable, _
                                                          KeyList(i), "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False)


            Klist(i) = EColF
        Next


        ' Bound to the chosen table of myContextDS, so rows added or deleted by the buttons show
        ' up at once.
        SelectedGrid.SetContext(myContextDS, _
                               InfoFinder.FinderDataTable, _
                                Klist, False, Nothing, -1, Nothing, False, True, Nothing, "", True, False, False, False, "")


        SelectedGrid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        SelectedGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
        SelectedGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 100
        SelectedGrid.DisplayLayout.Bands(0).Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        SelectedGrid.DisplayLayout.Bands(0).Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        ' The caption gains the table description, e.g. "Select " becomes "Select  - Items".
        Text = Text & " - " & TblDefManager.MITblDefManager.GetTableDesc(InfoFinder.FinderDataTable, False)
    End Sub

    ''' <summary>
    ''' AcceptChanges runs first, so added rows become unchanged and deleted rows are dropped. In
    ''' list mode mylist is then rebuilt from the first key of each remaining row, with quotes
    ''' doubled: keys A1 and O'K give "'A1', 'O''K'", and an empty table gives "". In data-set mode
    ''' this also accepts changes made to the table before the dialog opened.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        myContextDS.Tables(InfoFinder.FinderDataTable).AcceptChanges()
        If asListString Then
            mylist = ""
            If myContextDS.Tables(InfoFinder.FinderDataTable).Rows.Count > 0 Then

                For Each dr As DataRow In myContextDS.Tables(InfoFinder.FinderDataTable).Rows
                    If mylist.Length > 0 Then
                        mylist &= ", "
                    End If
                    mylist &= "'" & dr(pkCols(0)).ToString().Replace("'", "''") & "'"
                Next
            End If
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' RejectChanges undoes every pending change in the table since its last AcceptChanges, not
    ''' only those made in this dialog.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        myContextDS.Tables(InfoFinder.FinderDataTable).RejectChanges()
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each selected FindGrid row is copied only if its key is not found, so adding the same row
    ''' twice does nothing. Key values are read from the grid cells by KeyList name.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In FindGrid.Selected.Rows
            Dim kValue(KeyList.Length - 1) As Object
            For k As Integer = 0 To KeyList.Length - 1
                kValue(k) = row.Cells(KeyList(k)).Value
            Next
            If myContextDS.Tables(myTableName).Rows.Find(kValue) Is Nothing Then
                Dim dr As DataRow = myContextDS.Tables(myTableName).NewRow
                For k As Integer = 0 To kValue.Length - 1
                    dr(KeyList(k)) = row.Cells(KeyList(k)).Value
                Next
                If _extraColumns IsNot Nothing Then
                    For Each extra As String In _extraColumns
                        dr(extra) = row.Cells(extra).Value
                    Next
                End If
                myContextDS.Tables(myTableName).Rows.Add(dr)
            End If
        Next

    End Sub


    ''' <summary>
    ''' The indexes are sorted and rows are deleted from the highest down. A deleted row can leave
    ''' the grid and shift later indexes, and going downward keeps the remaining lower indexes
    ''' valid. Rows added since the last AcceptChanges vanish at once, while older rows are only
    ''' marked deleted until OK or Cancel.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        Dim selectedIndexes As New ArrayList
        For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In SelectedGrid.Selected.Rows
            selectedIndexes.Add(row.Index)

        Next
        selectedIndexes.Sort()
        For i As Integer = selectedIndexes.Count - 1 To 0 Step -1
            Dim drv As DataRowView = CType(SelectedGrid.Rows(CType(selectedIndexes(i), Integer)).ListObject, DataRowView)
            drv.BeginEdit()
            drv.Delete()
            drv.EndEdit()
        Next
    End Sub

    ''' <summary>
    ''' This works like btnAdd_Click but walks every row FindGrid currently holds rather than only
    ''' the selected ones.
    ''' </summary>
    Private Sub btnAddAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In FindGrid.Rows
            Dim kValue(KeyList.Length - 1) As Object
            For k As Integer = 0 To KeyList.Length - 1
                kValue(k) = row.Cells(KeyList(k)).Value
            Next
            If myContextDS.Tables(myTableName).Rows.Find(kValue) Is Nothing Then
                Dim dr As DataRow = myContextDS.Tables(myTableName).NewRow
                For k As Integer = 0 To kValue.Length - 1
                    dr(KeyList(k)) = row.Cells(KeyList(k)).Value
                Next
                If _extraColumns IsNot Nothing Then
                    For Each extra As String In _extraColumns
                        dr(extra) = row.Cells(extra).Value
                    Next
                End If
                myContextDS.Tables(myTableName).Rows.Add(dr)
            End If
        Next

    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        ' The loop runs backwards for the same index-shift reason as in btnRemove_Click.
        For i As Integer = Me.SelectedGrid.Rows.Count - 1 To 0 Step -1
            Dim drv As DataRowView = CType(SelectedGrid.Rows(i).ListObject, DataRowView)
            drv.BeginEdit()
            drv.Delete()
            drv.EndEdit()
        Next
    End Sub

    ''' <summary>
    ''' Opens the same topic as the F1 handler.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.SelectList_base)
    End Sub

End Class
End Namespace
