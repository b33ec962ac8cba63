Imports System.Xml
Imports IxviLor.ClientGlobals.MIConfigManager
Imports System.Collections.Generic
Imports System.ComponentModel
Imports IxviLor.ClientGlobals


Namespace IxviLor.NetControlLibrary
Public Class MIDualDataGrid

#Region " Member Variables "

    ''' <summary>
    ''' Holds the table name that doubles as the data member for the upper grid, its toolbar and the
    ''' record-count query; lowerTable plays the same role for the lower side.
    ''' </summary>
    Private upperTable As String
    Private lowerTable As String
    ''' <summary>
    ''' Created anew by each SetContext call and shared by both grids, both toolbars and the count
    ''' queries; the designer's Dispose also disposes it.
    ''' </summary>
    Public gridSource As IxviLor.Client.MISourceComponent.MISourceComponent
    Public defaultLowerFilter As String
    Public defaultUpperFilter As String
    ''' <summary>
    ''' Filter the lower side is loaded with whenever no upper row is selected; SetContext also uses
    ''' it as the lower table's starting filter.
    ''' </summary>
    Private emptyLowerFilter As String
    ''' <summary>
    ''' Lower column whose input mask follows the upper row's tracking value; it and upperTrackCol
    ''' must both be non-Nothing for the mask switch to run.
    ''' </summary>
    Private lowerSLcol As String
    Private upperTrackCol As String
    ''' <summary>
    ''' Maps an upper-grid column name (key) to the matching lower-table column name (value); used
    ''' to build the lower filter and to prefill new lower records.
    ''' </summary>
    Private controlKeys As Hashtable
    ''' <summary>
    ''' Becomes True only in the SplitterMoving handler, so positions set by code are not written
    ''' back until the user drags the divider; SetContext resets it.
    ''' </summary>
    Private splitterSaveAllowed As Boolean = False
    Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
    Private resName As String = "Res"
    Private sLang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
    ''' <summary>
    ''' The resource base name joins "Res" with the upper-cased three-letter language code, e.g. an
    ''' English culture gives "eng", hence "ResENG"; it supplies the status-line text.
    ''' </summary>
    Protected rmLocal As System.Resources.ResourceManager = New System.Resources.ResourceManager(resName + sLang, asm)
    ''' <summary>
    ''' Captured in the constructor right after InitializeComponent, so it holds the designer
    ''' distance (233) and is what ResetSplitterLayout restores.
    ''' </summary>
    Protected defaultSplitterDist As Integer


#End Region

    ''' <summary>
    ''' True for the whole of SetContext; callers can read or override it through the two methods
    ''' below.
    ''' </summary>
    Private initializingLayout As Boolean = True
    ''' <summary>
    ''' When True, refreshes and editor launches try to return to the page (and upper row) the user
    ''' was on instead of starting again at the first page.
    ''' </summary>
    Private _persistPageAfterRefresh As Boolean = False

    ''' <summary>
    ''' Chooses which side RefreshGrids reloads; both is the default.
    ''' </summary>
    Public Enum refreshType
        both = 0
        upper = 1
        lower = 2
    End Enum

    Public Sub SetInitializing(ByVal value As Boolean)
        initializingLayout = value
    End Sub
    Public Function GetInitializing() As Boolean
        Return initializingLayout
    End Function
    Public Function GetUpperDataGrid() As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
        Return UpperDataGrid
    End Function
    Public Function GetLowerDataGrid() As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
        Return LowerDataGrid
    End Function
    Public Function GetUpperFindToolbar() As IxviLor.NetControlLibrary.FindToolbar
        Return UpperFindToolbar
    End Function
    ''' <summary>
    ''' The splitter distance must be read after InitializeComponent, otherwise defaultSplitterDist
    ''' would stay zero.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        defaultSplitterDist = SplitContainer1.SplitterDistance
    End Sub

    Public Sub SetContext(ByVal upperTableName As String, ByVal upperTitle As String, ByRef upperColDefs() As IxviLor.ClientGlobals.DataGridCtl, ByVal upperFilter As String, _
                          ByRef upperControlKeys As Hashtable, ByVal upperTrackColName As String, ByVal lowerTableName As String, ByVal lowerTitle As String, _
                          ByRef lowerColDefs() As IxviLor.ClientGlobals.DataGridCtl, ByVal lowerFilter As String, ByVal lowerFilterEmpty As String, ByVal lowerSLColName As String, Optional ByVal gridTag As String = "", Optional ByVal persistPageAfterRefresh As Boolean = True)
        ' Saving is disabled first so that applying the stored splitter position at the end of
        ' this method is not written straight back.
        splitterSaveAllowed = False
        initializingLayout = True
        upperTable = upperTableName
        lowerTable = lowerTableName
        defaultLowerFilter = lowerFilter
        emptyLowerFilter = lowerFilterEmpty
        defaultUpperFilter = upperFilter
        lowerSLcol = lowerSLColName
        upperTrackCol = upperTrackColName
        UpperDataGrid.Text = upperTitle
        LowerDataGrid.Text = lowerTitle
        _persistPageAfterRefresh = persistPageAfterRefresh

        gridSource = New IxviLor.Client.MISourceComponent.MISourceComponent
        controlKeys = upperControlKeys

        'Create the resources needed to ivke the find toolbar
        Dim list As IxviLor.Client.MISourceComponent.MyColClass
        ' One structure per table, upper first, both read-only and paged with the configured page
        ' size; the lower one starts with the empty filter so no related rows load before a
        ' selection.
        Dim struct As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass
        struct.TableName = upperTable
        struct.IsReadOnly = True
        struct.PageSize = IxviLor.ClientGlobals.MIConfigManager.GetPageSize(True)
        struct.TableFilter = upperFilter
        list = New IxviLor.Client.MISourceComponent.MyColClass
        list.Add(struct)

        struct = New IxviLor.Client.MISourceComponent.MyStructureClass
        struct.TableName = lowerTable
        struct.IsReadOnly = True
        struct.PageSize = IxviLor.ClientGlobals.MIConfigManager.GetPageSize(True)
        struct.TableFilter = emptyLowerFilter
        list.Add(struct)
        gridSource.ListCollection = list
        ' The data set must exist before the grids below bind to gridSource and their table names.
        gridSource.CreateDataSet(False, False)

        'Create the grids
        UpperDataGrid.SetContext(gridSource, upperTable, upperColDefs, False, Nothing, -1, Nothing, False, True, Nothing, gridTag, True, False, False, True, "", False)
        ' Each toolbar is bound after its grid has been given context, with the upper one starting
        ' from upperFilter and the lower one from the empty filter.
        UpperFindToolbar.SetContext(UpperDataGrid, upperFilter, True, False, False, False, True, False, True, True, False, Nothing)
        LowerDataGrid.SetContext(gridSource, lowerTable, lowerColDefs, False, Nothing, -1, Nothing, False, True, Nothing, gridTag, True, False, False, True, "", False)
        LowerFindToolbar.SetContext(LowerDataGrid, emptyLowerFilter, True, False, False, False, True, False, True, True, False, Nothing)

        ' set those selections
        Me.UpperDataGrid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.UpperDataGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        ' Only whole single rows can be selected, which the selection handler relies on when it
        ' reads Selected.Rows(0).
        Me.UpperDataGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.LowerDataGrid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.LowerDataGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.LowerDataGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single

        ' Runs a count query per table so both status lines show totals as soon as the grids are
        ' loaded.
        UpdateRowCounts()

        ' Has no effect if the control is not yet on a form; ApplySplitterPositionFromLayout can
        ' be called once it is.
        GetSplitterLayoutInfo()
        initializingLayout = False
    End Sub

    ' this method deletes the currently selected row from the grid and updates the datasource
    ' this is provided to account for when certain updates do not occur on the lower tables
    ' and the grid is never notified of such changes
    Public Sub DeleteLowerSelectedRow()
        Dim senderCM As CurrencyManager
        Dim pos As Integer

        ' Taking the CurrencyManager for the same source and data member as the lower grid makes
        ' its Position the grid's current row.
        senderCM = DirectCast(BindingContext(gridSource, Me.lowerTable), CurrencyManager)
        pos = senderCM.Position

        ' first lets remove the row from the datasource
        senderCM.RemoveAt(pos)
        ' The removal is committed to the data set before Update sends it to the data source.
        senderCM.EndCurrentEdit()

        ' lets update the datasource
        gridSource.Update()

        ' now check for errors
        If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(gridSource.ErrorTable, Me.Text) = False Then
            ' On success the deletion is accepted locally; on error RejectChanges brings the
            ' removed row back, so the count below reflects the outcome.
            gridSource.DS.AcceptChanges()
        Else
            gridSource.DS.RejectChanges()
        End If

        ' this below code reposition the currency manager
        If senderCM.Count > 0 Then
            'reposition the one to be selected
            If pos > senderCM.Count - 1 Then
                ' Keeps the position in range, e.g. deleting the last of 5 rows (position 4)
                ' leaves 4 rows, so position 3 is selected.
                pos = senderCM.Count - 1
            End If

            ' set the position
            senderCM.Position = pos

            ' select the row
            LowerDataGrid.Rows(pos).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Raised True when an upper row is selected and False when the selection is cleared, before
    ''' the lower grid is reloaded for a selection.
    ''' </summary>
    Public Event UpperRowSelectionChanged(ByVal rowSelected As Boolean)
    Private Sub UpperDataGrid_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles UpperDataGrid.MIAfterSelectChange
        Dim actualFilter As String

        ' gridSource is Nothing until SetContext has run, so selection events raised before then
        ' are ignored.
        If Not gridSource Is Nothing AndAlso Not gridSource.ErrorTable Is Nothing Then
            'A selecteion has been made in the upper grid.  The lower grid should refresh with
            'data where its parent key is equal to the upper primary key(s)
            If UpperDataGrid.Selected.Rows.Count = 0 Then
                ' nothing has been selected for the upper grid so the lower grid should be 
                ' put into an empty state
                gridSource.FindByRecSearch(Me.lowerTable, emptyLowerFilter, 0, Nothing, Nothing, False, 5.0, True, False)
                ' With no parent row, the lower side is reloaded with the empty filter and its
                ' toolbar's base filter is set to match, so later toolbar searches stay empty too.
                LowerFindToolbar.SetBaseFilter(emptyLowerFilter)
                LowerDataGrid.RefreshGrid()
                RaiseEvent UpperRowSelectionChanged(False)
                Exit Sub
            Else
                RaiseEvent UpperRowSelectionChanged(True)
                'Load the lower grid as expected
                If (Me.upperTrackCol IsNot Nothing AndAlso Me.lowerSLcol IsNot Nothing) Then
                    Dim colLowerSLCol As Infragistics.Win.UltraWinGrid.UltraGridColumn
                    Dim maskStr As String

                    colLowerSLCol = LowerDataGrid.DisplayLayout.Bands(0).Columns(Me.lowerSLcol)
                    ' A tracking value equal to gItemTrack.Lot selects the lot format option; any
                    ' other value selects the serial format.
                    If UpperDataGrid.Selected.Rows(0).Cells(Me.upperTrackCol).Value = gItemTrack.Lot Then
                        maskStr = MIConfigManager.Options("lotFmt")
                    Else
                        maskStr = MIConfigManager.Options("srlFmt")
                    End If
                    colLowerSLCol.MaskInput = maskStr
                    ' The toolbar is given the same column and mask so searches on that column use
                    ' the format shown in the grid.
                    Me.LowerFindToolbar.overrideMaskCol = Me.lowerSLcol
                    Me.LowerFindToolbar.overrideMask = maskStr
                Else
                    Me.LowerFindToolbar.overrideMaskCol = Nothing
                End If

                actualFilter = ""

                If defaultLowerFilter IsNot Nothing Then
                    actualFilter = defaultLowerFilter
                End If
                ' Each mapped key adds an equality clause joined by AND. Example: default "Active
                ' = 1", key "Code" (string) mapped to "ParentCode", selected value O'Brien gives
                ' "Active = 1 AND lowerTable.ParentCode = 'O''Brien'".
                For Each key As String In controlKeys.Keys
                    If actualFilter.Length > 0 Then
                        actualFilter += " AND "
                    End If
                    ' Upper columns of type String or DateTime get their value wrapped in single
                    ' quotes; other types are inserted bare.
                    Dim foundString As Boolean = (gridSource.DS.Tables(Me.upperTable).Columns(key).DataType Is GetType(String) OrElse gridSource.DS.Tables(Me.upperTable).Columns(key).DataType Is GetType(DateTime))
                    actualFilter &= Me.lowerTable & "." & controlKeys(key) & " = "
                    If foundString Then
                        actualFilter += "'"
                    End If
                    Dim cellValue As Object = UpperDataGrid.Selected.Rows(0).Cells(key).Value
                    If TypeOf cellValue Is String Then
                        ' Doubling single quotes keeps a quote inside a string value from ending
                        ' the literal early.
                        cellValue = CStr(cellValue).Replace("'", "''")
                    End If
                    actualFilter &= cellValue
                    If foundString Then
                        actualFilter += "'"
                    End If
                Next
                ' The new parent filter becomes the toolbar's base filter, then the toolbar is
                ' reset, the grid redrawn and DoSavedFind called, the same reset-then-DoSavedFind
                ' order used by RefreshGrids.
                LowerFindToolbar.SetBaseFilter(actualFilter)
                LowerFindToolbar.DoReset(False, Nothing)
                LowerDataGrid.RefreshGrid()
                LowerFindToolbar.DoSavedFind(False, Nothing, Nothing)
            End If
        End If

    End Sub

    Public Sub RefreshGrids(Optional ByVal type As refreshType = refreshType.both)
        Dim lowerPage As Integer

        ' Read before any DoReset call, so the lower branch below can step forward to the page
        ' that was showing.
        lowerPage = LowerFindToolbar.GetCurrentPage
        If type = refreshType.upper OrElse type = refreshType.both Then
            UpperFindToolbar.SetBaseFilter(defaultUpperFilter)
            If _persistPageAfterRefresh Then
                ' The active upper row's primary-key values are captured before the reload so the
                ' same record can be reselected afterwards.
                Dim uppermostKey As DataColumn() = Me.gridSource.DS.Tables(Me.upperTable).PrimaryKey
                Dim uppermostKeyVal(uppermostKey.Length - 1) As Object
                Dim hadActiveRow As Boolean = UpperDataGrid.ActiveRow IsNot Nothing
                If hadActiveRow Then
                    For i As Integer = 0 To uppermostKey.Length - 1
                        uppermostKeyVal(i) = UpperDataGrid.ActiveRow.Cells(uppermostKey(i).ColumnName).Value
                    Next
                End If
                Dim currentPage As Integer = UpperFindToolbar.GetCurrentPage()
                UpperFindToolbar.DoReset(False, Nothing)
                UpperFindToolbar.DoSavedFind(False, Nothing, Nothing)
                ' Calls GetNext once per page beyond the first, e.g. page 3 gives Range(1, 2), two
                ' calls; page 1 gives none.
                System.Linq.Enumerable.ToList(Enumerable.Range(1, currentPage - 1)).ForEach(Sub() UpperFindToolbar.GetNext(Nothing))
                ' Only the first primary-key column is compared; if no loaded row matches, nothing
                ' is selected.
                For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In UpperDataGrid.Rows
                    If hadActiveRow AndAlso row.Cells(uppermostKey(0).ColumnName).Value = uppermostKeyVal(0) Then
                        UpperDataGrid.ActiveRow = row
                        UpperDataGrid.Selected.Rows.Add(row)
                        Exit For
                    End If
                Next
            Else
                UpperFindToolbar.DoReset(False, Nothing)
                ' Without page persistence the lower base filter returns to the empty filter, so
                ' the lower side reloads empty until an upper row is selected again.
                LowerFindToolbar.SetBaseFilter(emptyLowerFilter)
            End If
        End If
        If type = refreshType.lower OrElse type = refreshType.both Then

            ' The lower side is reset and DoSavedFind rerun, then advanced lowerPage - 1 pages
            ' when persistence is on and it was past page 1.
            LowerFindToolbar.DoReset(False, Nothing)
            LowerFindToolbar.DoSavedFind(False, Nothing, Nothing)
            If _persistPageAfterRefresh Then
                If lowerPage > 1 Then
                    System.Linq.Enumerable.ToList(Enumerable.Range(1, lowerPage - 1)).ForEach(Sub() LowerFindToolbar.GetNext(Nothing))
                End If
            End If
        End If

    End Sub

    Public Sub DoLaunchLowerEditor()
        ' Needs both an upper selection and an active lower row; otherwise nothing is raised.
        If UpperDataGrid.Selected.Rows.Count <> 0 AndAlso Not LowerDataGrid.ActiveRow Is Nothing Then
            ' Key values are collected in the lower table's primary-key order, which is the order
            ' handlers receive.
            Dim selKeys As DataColumn() = gridSource.DS.Tables(Me.lowerTable).PrimaryKey
            Dim uppermostKeyVal(selKeys.Length - 1) As Object
            For i As Integer = 0 To selKeys.Length - 1
                uppermostKeyVal(i) = Me.LowerDataGrid.ActiveRow.Cells(selKeys(i).ColumnName).Value
            Next
            ' RaiseEvent runs the handlers before the next line, so the reload below happens after
            ' they return; False marks an existing record.
            RaiseEvent LaunchLowerEditor(uppermostKeyVal, False)
            If (_persistPageAfterRefresh AndAlso LowerFindToolbar.GetCurrentPage() > 1) Then
                ' Stepping back one page and forward again reloads the current page instead of
                ' going back to page 1.
                LowerFindToolbar.GetPrevious()
                LowerFindToolbar.GetNext(Nothing)
            Else
                LowerFindToolbar.DoReset(False, Nothing)
                LowerFindToolbar.DoSavedFind(False, Nothing, Nothing)
            End If
        End If
    End Sub


    Public Event LaunchLowerEditor(ByVal keys() As Object, ByVal restrictToUpperSelect As Boolean)
    ''' <summary>
    ''' Builds a key array shaped like the lower primary key, filling only the slots whose column is
    ''' mapped in controlKeys. Example: lower key (ParentID, LineNo) with ParentID mapped from upper
    ''' ID 42 gives {42, Nothing}.
    ''' </summary>
    Public Sub LaunchLowerNewEditor()
        If UpperDataGrid.Selected.Rows.Count <> 0 Then
            Dim selKeys As DataColumn() = gridSource.DS.Tables(Me.lowerTable).PrimaryKey
            Dim selKeyValues(gridSource.DS.Tables(Me.lowerTable).PrimaryKey.Length - 1) As Object
            For Each kvp As String In controlKeys.Keys
                For i As Integer = 0 To selKeys.Length - 1
                    If selKeys(i).ColumnName = controlKeys(kvp) Then
                        selKeyValues(i) = UpperDataGrid.ActiveRow.Cells(kvp).Value
                        Exit For
                    End If
                Next
            Next
            ' True tells handlers the new record belongs to the selected upper row.
            RaiseEvent LaunchLowerEditor(selKeyValues, True)
            LowerFindToolbar.DoReset(True, Nothing)
        End If
    End Sub

    Public Event LowerRowSelectionChanged(ByVal rowSelected As Boolean)
    Private Sub LowerDataGrid_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles LowerDataGrid.MIAfterSelectChange
        ' Reports whether any lower row remains selected after each selection change.
        RaiseEvent LowerRowSelectionChanged(LowerDataGrid.Selected.Rows.Count > 0)
    End Sub

    Private Sub LowerDataGrid_DoubleClickOnRow(ByVal sender As Client.MIUltraDataGrid.MIUltraDataGrid, ByVal e As System.EventArgs, ByRef row As Infragistics.Win.UltraWinGrid.UltraGridRow) Handles LowerDataGrid.DoubleClickOnRow
        DoLaunchLowerEditor()
    End Sub

    ''' <summary>
    ''' Fills four placeholders for the status text: rows shown, total matching records, current
    ''' page and page count.
    ''' </summary>
    Private Sub UpdateLowerRowCount()
        Dim statusPanels(3) As String

        statusPanels(0) = LowerDataGrid.Rows.Count.ToString
        Dim maxRows As Integer = -1
        Dim rawCount As DataSet
        ' With no lower filter (no parent selected) the total is "0" and no count query is made.
        If LowerFindToolbar.GetFilter(LowerFindToolbar.Grid.DataMember) Is Nothing Then
            statusPanels(1) = "0"
        Else
            rawCount = gridSource.FindByCountSearch(lowerTable, LowerFindToolbar.GetFilter(LowerFindToolbar.Grid.DataMember), -1, Nothing, False, 5.0)
            ' The page size is set back to the configured value right after each count query.
            gridSource.SetPageSize(lowerTable, MIConfigManager.GetPageSize(True))
            If rawCount.Tables.Count > 0 Then
                For Each row As DataRow In rawCount.Tables(0).Rows
                    ' The count result holds one row per table, matched by tblName; if none
                    ' matches, the total placeholder stays Nothing and maxRows stays -1 for
                    ' GetPageCount.
                    If row("tblName") = lowerTable Then
                        maxRows = CInt(row("recCount"))
                        statusPanels(1) = row("recCount")
                        Exit For
                    End If
                Next
            Else
                statusPanels(1) = "0"
            End If
        End If

        statusPanels(2) = LowerFindToolbar.GetCurrentPage
        statusPanels(3) = LowerFindToolbar.GetPageCount(maxRows)


        LowerStatusBar.Text = IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmLocal, "MIDualDataGrid.status", statusPanels)
    End Sub

    ''' <summary>
    ''' Same layout as the lower count, but the upper table is always queried, whatever its filter.
    ''' </summary>
    Private Sub UpdateUpperRowCount()
        Dim statusPanels(3) As String
        Dim rawCount As DataSet

        statusPanels(0) = UpperDataGrid.Rows.Count.ToString

        rawCount = gridSource.FindByCountSearch(upperTable, UpperFindToolbar.GetFilter(UpperFindToolbar.Grid.DataMember), -1, Nothing, False, 5.0)
        gridSource.SetPageSize(upperTable, MIConfigManager.GetPageSize(True))

        Dim maxRows As Integer = -1

        If rawCount.Tables.Count > 0 Then
            For Each row As DataRow In rawCount.Tables(0).Rows
                If row("tblName") = upperTable Then
                    maxRows = CInt(row("recCount"))
                    statusPanels(1) = row("recCount")
                    Exit For
                End If
            Next
        Else
            statusPanels(1) = "0"
        End If

        statusPanels(2) = UpperFindToolbar.GetCurrentPage
        statusPanels(3) = UpperFindToolbar.GetPageCount(maxRows)


        UpperStatusBar.Text = IxviLor.ClientGlobals.MIUtils.MessageReplace(Me.rmLocal, "MIDualDataGrid.status", statusPanels)
    End Sub

    Private Sub UpdateRowCounts()
        UpdateUpperRowCount()
        UpdateLowerRowCount()
    End Sub

    ''' <summary>
    ''' Each toolbar's RecCountChanged refreshes only its own status line.
    ''' </summary>
    Private Sub UpperFindToolbar_RecCountChanged() Handles UpperFindToolbar.RecCountChanged
        UpdateUpperRowCount()
    End Sub

    Private Sub LowerFindToolbar_RecCountChanged() Handles LowerFindToolbar.RecCountChanged
        UpdateLowerRowCount()
    End Sub

    Public Event LowerDrillDown(ByVal sender As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid, ByVal keySets As System.Collections.Hashtable, ByRef handled As Boolean)
    Private Sub LowerDataGrid_DrillDown(ByVal sender As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid, ByVal keySets As System.Collections.Hashtable, ByRef handled As Boolean) Handles LowerDataGrid.DrillDown
        ' handled is passed by reference, so a subscriber setting it True is seen by the lower
        ' grid after the event returns.
        RaiseEvent LowerDrillDown(sender, keySets, handled)
    End Sub

    Public Event UpperDoubleClickOnRow(ByVal sender As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid, ByVal keys() As Object)
    Private Sub UpperDataGrid_DoubleClickOnRow(ByVal sender As Client.MIUltraDataGrid.MIUltraDataGrid, ByVal e As System.EventArgs, ByRef row As Infragistics.Win.UltraWinGrid.UltraGridRow) Handles UpperDataGrid.DoubleClickOnRow

        ' Key values are read from the upper grid's active row in primary-key order, not from the
        ' row argument.
        Dim keys As DataColumn() = gridSource.DS.Tables(Me.upperTable).PrimaryKey
        Dim keyValues(keys.Length - 1) As Object
        For i As Integer = 0 To keys.Length - 1
            keyValues(i) = UpperDataGrid.ActiveRow.Cells(keys(i).ColumnName).Value
        Next
        RaiseEvent UpperDoubleClickOnRow(sender, keyValues)

    End Sub

    Public Sub ApplySplitterPositionFromLayout()
        GetSplitterLayoutInfo()
    End Sub

    ' Load splitter positions
    Protected Overridable Sub GetSplitterLayoutInfo()
        ' A control not yet placed on a form has no top-level form name to look the layout up by,
        ' so nothing is loaded.
        If Me.TopLevelControl Is Nothing Then
            Return
        End If

        Dim formName As String = Me.TopLevelControl.Name
        Dim node As Xml.XmlElement

        If MIConfigManager.LayoutInfo Is Nothing Then
            Exit Sub
        End If

        Try
            ' The layout entry is keyed by form name plus "Parent.Name.Name", so the same control
            ' on different screens keeps separate positions.
            node = MIConfigManager.LayoutInfo.FindSplitterNode(formName, Me.Parent.Name + "." + Me.Name, False)

            If Not node Is Nothing Then
                Dim s As String

                s = node.GetAttribute("splitterpos")
                If s.Length > 0 Then
                    ' Any failure here, such as a non-numeric attribute or a distance the
                    ' container rejects, is swallowed and the current position stays.
                    Me.SplitContainer1.SplitterDistance = CInt(s)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Protected Overridable Sub SetSplitterLayoutInfo()
        If Me.TopLevelControl Is Nothing Then
            Return
        End If

        Dim formName As String = Me.TopLevelControl.Name

        If MIConfigManager.LayoutInfo Is Nothing Then
            Exit Sub
        End If


        Dim node As Xml.XmlElement
        ' Looked up with True where the load passes False; the current distance is stored as text
        ' in the splitterpos attribute.
        node = MIConfigManager.LayoutInfo.FindSplitterNode(formName, Me.Parent.Name + "." + Me.Name, True)
        If Not node Is Nothing Then
            node.SetAttribute("splitterpos", Me.SplitContainer1.SplitterDistance.ToString)
        End If
    End Sub


    Public Overridable Sub ResetSplitterLayout()
        ' Setting the distance raises SplitterMoved, so the default is also saved if the user has
        ' already dragged the divider.
        Me.SplitContainer1.SplitterDistance = Me.defaultSplitterDist
    End Sub


    Private Sub SplitContainer1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        ' SplitterMoved also fires when code sets SplitterDistance; the flag limits saving to
        ' after a user drag.
        If splitterSaveAllowed Then
            SetSplitterLayoutInfo()
        End If
    End Sub

    Private Sub SplitContainer1_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterCancelEventArgs) Handles SplitContainer1.SplitterMoving
        ' SplitterMoving is raised only while the user drags the divider, which is what enables
        ' saving.
        splitterSaveAllowed = True
    End Sub
End Class
End Namespace
