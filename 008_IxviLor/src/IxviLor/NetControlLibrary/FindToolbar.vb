' FindToolbar: the find bar that Finder, SelectList and MIDualDataGrid put above an
' MIUltraDataGrid (written from its callers). The text in FindComboBox is searched in the table's
' key fields; the rows are read a page at a time from the grid's MISourceComponent.
Imports IxviLor.Client.MISourceComponent
Imports Infragistics.Win.UltraWinToolbars

Namespace IxviLor.NetControlLibrary
Public Class FindToolbar
    Inherits System.Windows.Forms.UserControl

    ''' <summary>Raised after each read that may change Count or the current page.</summary>
    Public Event RecCountChanged()

    Friend WithEvents UltraToolbarsManager1 As UltraToolbarsManager
    Private _grid As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
    Private _baseFilter As String
    Private _zoomFilter As String
    Private _findText As String
    Private _page As Integer = 1

    ''' <summary>Mask shown for overrideMaskCol instead of the column's own.</summary>
    Public overrideMask As String
    Public overrideMaskCol As String

    Public Property Count As Integer
    Public Property DataSource As Object
    Public Property Stacked As Boolean
    Public Property TableName As String

    Public Sub New()
        UltraToolbarsManager1 = New UltraToolbarsManager()
        Dim bar As New UltraToolbar("FindToolBar")
        Dim keys As String() = {"FindButton", "PreviousButton", "NextButton", "ResetButton"}
        Dim captions As String() = {"Find", "<", ">", "Reset"}
        Dim tools As New List(Of ToolBase) From {New ComboBoxTool("FindComboBox")}
        For i As Integer = 0 To keys.Length - 1
            Dim b As New ButtonTool(keys(i))
            b.SharedPropsInternal.Caption = captions(i)
            tools.Add(b)
        Next
        UltraToolbarsManager1.Tools.AddRange(tools.ToArray())
        bar.Tools.AddRange(tools.ToArray())
        UltraToolbarsManager1.Toolbars.AddRange(New UltraToolbar() {bar})
        UltraToolbarsManager1.DockWithinContainer = Me
    End Sub

    Public Property Grid As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
        Get
            Return _grid
        End Get
        Set(ByVal value As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid)
            _grid = value
        End Set
    End Property

    ''' <summary>
    ''' Ties the bar to the grid and its source and reads the first page. The flags choose which
    ''' buttons show (find, paging, reset); zoomfilter narrows the rows as the base filter does.
    ''' </summary>
    Public Sub SetContext(ByVal grid As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid, ByVal filter As String,
                          ByVal showFind As Boolean, ByVal showAdvanced As Boolean, ByVal showPaging As Boolean,
                          ByVal showSaved As Boolean, ByVal showReset As Boolean, ByVal readFirst As Boolean,
                          ByVal enableTogglingClosedOrders As Boolean, ByVal showCount As Boolean,
                          ByVal alwaysHideInactiveRecords As Boolean, ByVal zoomfilter As String)
        _grid = grid
        DataSource = grid.DataSource
        TableName = grid.DataMember
        _baseFilter = filter
        _zoomFilter = zoomfilter
        UltraToolbarsManager1.Tools("FindComboBox").SharedPropsInternal.Visible = showFind
        UltraToolbarsManager1.Tools("FindButton").SharedPropsInternal.Visible = showFind
        UltraToolbarsManager1.Tools("PreviousButton").SharedPropsInternal.Visible = showPaging
        UltraToolbarsManager1.Tools("NextButton").SharedPropsInternal.Visible = showPaging
        UltraToolbarsManager1.Tools("ResetButton").SharedPropsInternal.Visible = showReset
        If readFirst Then DoReset(False, Nothing)
    End Sub

    Public Sub SetBaseFilter(ByVal filter As String)
        _baseFilter = filter
    End Sub

    Private ReadOnly Property Source As MISourceComponent
        Get
            Return TryCast(DataSource, MISourceComponent)
        End Get
    End Property

    ''' <summary>The base filter, the zoom filter and the find text, joined with AND; Nothing when all are empty.</summary>
    Public Function GetFilter(ByVal table As String) As String
        Dim parts As New List(Of String)
        If Not String.IsNullOrEmpty(_baseFilter) Then parts.Add("(" & _baseFilter & ")")
        If Not String.IsNullOrEmpty(_zoomFilter) Then parts.Add("(" & _zoomFilter & ")")
        If Not String.IsNullOrEmpty(_findText) Then
            Dim text As String = _findText.Replace("'", "''").Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]")
            Dim ors As New List(Of String)
            For Each key As String In KeyFields(table)
                ors.Add("[" & key & "] LIKE '" & text & "%'")
            Next
            If ors.Count > 0 Then parts.Add("(" & String.Join(" OR ", ors) & ")")
        End If
        If parts.Count = 0 Then Return Nothing
        Return String.Join(" AND ", parts)
    End Function

    ''' <summary>The fields the find text is searched in: the source's key, or the primary key of the bound DataSet's table.</summary>
    Private Function KeyFields(ByVal table As String) As String()
        If Source IsNot Nothing Then Return Source.GetKeyIndexFields(table)
        Dim ds As DataSet = TryCast(DataSource, DataSet)
        If ds Is Nothing OrElse Not ds.Tables.Contains(table) Then Return New String() {}
        Return ds.Tables(table).PrimaryKey.Select(Function(c) c.ColumnName).ToArray()
    End Function

    Public Function GetCurrentPage() As Integer
        Return _page
    End Function

    Public Function GetPageCount(ByVal maxRows As Integer) As Integer
        If maxRows <= 0 Then Return 1
        Return Math.Max(1, CInt(Math.Ceiling(Count / maxRows)))
    End Function

    ''' <summary>Reads the first page again; clearFind also drops the find text.</summary>
    Public Sub DoReset(ByVal clearFind As Boolean, ByVal sender As Object)
        If clearFind Then _findText = Nothing
        ReadFirst()
    End Sub

    ''' <summary>Reads the first page for the find text last entered.</summary>
    Public Sub DoSavedFind(ByVal clearFind As Boolean, ByVal findText As String, ByVal sender As Object)
        If findText IsNot Nothing Then _findText = findText
        ReadFirst()
    End Sub

    Private Sub ReadFirst()
        If String.IsNullOrEmpty(TableName) Then Exit Sub
        Dim filter As String = GetFilter(TableName)
        If Source Is Nothing Then
            ' A grid bound straight to a DataSet: the grid's own view of the table takes the filter.
            Dim view As DataView = TryCast(DirectCast(_grid.BindingContext(DataSource, TableName), CurrencyManager).List, DataView)
            If view Is Nothing Then Exit Sub
            view.RowFilter = filter
            Count = view.Count
        Else
            Source.GetFirst(TableName, Source.GetPageSize(TableName), filter)
            Count = Source.GetRowCount(TableName, filter)
        End If
        _page = 1
        RaiseEvent RecCountChanged()
    End Sub

    Private Function EdgeKey(ByVal last As Boolean) As Object()
        Dim table As DataTable = Source.DS.Tables(TableName)
        If table.Rows.Count = 0 Then Return Nothing
        Dim row As DataRow = table.Rows(If(last, table.Rows.Count - 1, 0))
        Return Source.GetKeyIndexFields(TableName).Select(Function(k) row(k)).ToArray()
    End Function

    Public Sub GetNext(ByVal sender As Object)
        If Source Is Nothing OrElse String.IsNullOrEmpty(TableName) Then Exit Sub
        Dim key As Object() = EdgeKey(True)
        If key Is Nothing OrElse _page >= GetPageCount(Source.GetPageSize(TableName)) Then Exit Sub
        Source.GetNext(TableName, key, Source.GetPageSize(TableName), GetFilter(TableName))
        _page += 1
        RaiseEvent RecCountChanged()
    End Sub

    Public Sub GetPrevious()
        If Source Is Nothing OrElse String.IsNullOrEmpty(TableName) OrElse _page <= 1 Then Exit Sub
        Dim key As Object() = EdgeKey(False)
        If key Is Nothing Then Exit Sub
        Source.GetPrevious(TableName, key, Source.GetPageSize(TableName), GetFilter(TableName))
        _page -= 1
        RaiseEvent RecCountChanged()
    End Sub

    Private Function FindBox() As System.Windows.Forms.ToolStripComboBox
        For Each c As System.Windows.Forms.Control In Controls
            Dim strip As System.Windows.Forms.ToolStrip = TryCast(c, System.Windows.Forms.ToolStrip)
            If strip IsNot Nothing AndAlso strip.Items.ContainsKey("FindComboBox") Then Return TryCast(strip.Items("FindComboBox"), System.Windows.Forms.ToolStripComboBox)
        Next
        Return Nothing
    End Function

    ''' <summary>Reads the first page for the text in the find box.</summary>
    Public Sub DoFind()
        Dim box As System.Windows.Forms.ToolStripComboBox = FindBox()
        DoSavedFind(False, If(box Is Nothing, Nothing, box.Text), Me)
    End Sub

    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Select Case e.Tool.Key
            Case "FindButton" : DoFind()
            Case "NextButton" : GetNext(Me)
            Case "PreviousButton" : GetPrevious()
            Case "ResetButton" : DoReset(True, Me)
        End Select
    End Sub
End Class
End Namespace
