#Region "Imports"
#End Region


Namespace IxviLor.Client.MISourceComponent
''' <summary>
''' Holds the dialog's working state in several VB Collections, all keyed by table name. Each
''' selected table has one entry in ListTables and one each for its read-write flag, page size,
''' filter, explicit-name array, explicit-checked array and explicit read-write array. The caller
''' reads ComposeInfo and DLateRead after OK. A Collection item cannot be replaced by key, so
''' updates remove and re-add the entry, and every per-table entry must be removed together when a
''' table leaves the selection.
''' </summary>
Public Class AutoCompose
    Inherits System.Windows.Forms.Form

    '2.5.0.0 5/27/2009
    Private ExplicitCollection As New Collection
    '2.5.0.0 5/28/2009
    Private CheckedExplicitCollection As New Collection
    '2.5.0.0 7/6/2009
    Private ReadWriteExplicitCollection As New Collection
    ''' <summary>
    ''' True means the table is read-write. ComposeInfo.IsReadOnly is stored inverted, so a table
    ''' with IsReadOnly False loads here as True.
    ''' </summary>
    Private ReadWriteTableCollection As New Collection    '3.0.8.0
    ''' <summary>
    ''' Page size per table. New tables start at 1, and txtPage validation keeps the value a nonzero
    ''' Integer.
    ''' </summary>
    Private PageSizeTableCollection As New Collection    '4.4.1.0
    '5.1.0.0     
    Private ListTables As New Collection
    ''' <summary>
    ''' Explicit names per table, exactly as given to the constructor and in the same order as
    ''' RemExpImp, so btnOK can find the implicit name paired with an explicit name by their shared
    ''' index.
    ''' </summary>
    Private RemExp As New Hashtable
    Private RemExpImp As New Hashtable
    ''' <summary>
    ''' Filter text per table. An empty string here becomes a Nothing TableFilter on OK.
    ''' </summary>
    Private FilterTableCollection As New Collection    '5.6.0.0
    ''' <summary>
    ''' Set from the constructor argument, shown in chkLate, and overwritten from chkLate only when
    ''' OK is clicked.
    ''' </summary>
    Public DLateRead As Boolean
    ''' <summary>
    ''' Replaced by the constructor argument and rebuilt from the working collections in btnOK,
    ''' which is how the edited settings reach the caller.
    ''' </summary>
    Public ComposeInfo As New MyColClass '4665
    '5.8.2.0
    Public SaveComposeInfo As New MyColClass '4665

#Region "Sub New"

    ''' <summary>
    ''' Without existing settings only the available-table list is filled; RefreshProperty is not
    ''' called, so no table starts selected.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        FormListBox()

        'Add any initialization after the InitializeComponent() call

    End Sub

    '4666
    Public Sub New(ByVal Value As MyColClass, ByVal bLateRead As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        FormListBox()

        DLateRead = bLateRead

        ' The loop keeps each incoming entry in SaveComposeInfo so that key data can be copied
        ' back after btnOK clears and rebuilds ComposeInfo.
        ComposeInfo = Value
        '6.4.6.0
        Dim I As Integer
        For Each MSC As MyStructureClass In Value
            Dim MSC1 As New MyStructureClass
            MSC1 = MSC
            SaveComposeInfo.Add(MSC1)
            Dim Cnt As Integer = MSC.ExplicitList.Count
            If Cnt > 0 Then
                Dim achName(Cnt - 1) As String
                Dim achNameImp(Cnt - 1) As String
                For I = 0 To Cnt - 1
                    achName(I) = MSC.ExplicitList(I).MyName
                    achNameImp(I) = MSC.ExpImplicitList(I).MyName
                Next I
                ' Hashtable.Add throws on a repeated key, so a table name appearing twice in Value
                ' stops construction here.
                RemExp.Add(MSC.TableName, achName)
                RemExpImp.Add(MSC.TableName, achNameImp)
            End If
        Next

        ' RefreshProperty must run after FormListBox, because it removes already-selected tables
        ' from the filled available list.
        RefreshProperty()
    End Sub
#End Region

#Region "Form ListBox"

    Private Sub FormListBox()
        Dim Key As String
        ' Available tables are the names of the gTables enum. lbxList is sorted, so they appear
        ' alphabetically whatever the enum order.
        For Each Key In System.Enum.GetNames(GetType(IxviLor.Globals.gTables))
            lbxList.Items.Add(Key)
        Next Key
    End Sub

#End Region

#Region "RefreshProperty"

    '4666
    Private Sub RefreshProperty()
        Dim I, K, Index, Cnt As Integer
        Dim Tbl As String
        Dim ExplicitName As String
        'refresh explicit and implicit box and dictionary
        For V As Integer = 0 To ComposeInfo.Count - 1  '5.8.3.0
            Tbl = ComposeInfo.Item(V).TableName
            '5.0.1.0
            Me.ListTables.Add(Tbl, Tbl, Nothing, Nothing)

            Me.ReadWriteTableCollection.Add(Not ComposeInfo.Item(V).IsReadOnly, Tbl, Nothing, Nothing)    '4.4.1.4
            '4.4.1.0
            Me.PageSizeTableCollection.Add(ComposeInfo.Item(V).PageSize, Tbl, Nothing, Nothing)    '5.6.0.0
            '5.6.0.0
            Me.FilterTableCollection.Add(ComposeInfo.Item(V).TableFilter, Tbl, Nothing, Nothing)    '4.4.1.4

            ' The table definition gives a comma-separated list of explicit sub-table names. The
            ' split order fixes the index used in all three explicit arrays and in
            ' CheckedListBox1.
            Dim ExplicitArray() As String = IxviLor.TblDefManager.MITblDefManager.GetTableExplicitList(Tbl).Split(","c)
            Dim CheckedExplicitCB() As Boolean
            Dim ExplicitIsReadOnly() As Boolean
            If Not (ExplicitArray Is Nothing) Then
                ReDim CheckedExplicitCB(ExplicitArray.Length - 1)
                ReDim ExplicitIsReadOnly(ExplicitArray.Length - 1)    '4.4.1.4
                ' Every explicit sub-table starts unchecked and read-only before the saved state
                ' is applied.
                For I = 0 To ExplicitArray.Length - 1 : CheckedExplicitCB(I) = False : ExplicitIsReadOnly(I) = False : Next I    '4.4.1.4
            Else
                CheckedExplicitCB = Nothing
                ExplicitIsReadOnly = Nothing    '4.4.1.4
            End If
            Me.ExplicitCollection.Add(ExplicitArray, Tbl, Nothing, Nothing)
            Me.CheckedExplicitCollection.Add(CheckedExplicitCB, Tbl, Nothing, Nothing)
            Me.ReadWriteExplicitCollection.Add(ExplicitIsReadOnly, Tbl, Nothing, Nothing)    '4.4.1.4
            '3.0.0.0 use explicit list to save it status
            Cnt = ComposeInfo.Item(V).ExplicitList.Count
            If Cnt > 0 Then
                For I = 0 To Cnt - 1
                    ExplicitName = ComposeInfo.Item(V).ExplicitList.Item(I).MyName
                    ' Maps a saved explicit name to its position in the current definition list
                    ' and marks that slot checked with its read-write flag; for example, saved C
                    ' in the list A,B,C gives 2.
                    Index = Array.IndexOf(CType(Me.ExplicitCollection.Item(Tbl), Array), ExplicitName)
                    If Index < 0 Then Continue For
                    Me.CheckedExplicitCollection.Item(Tbl)(Index) = True
                    ' ReadOnlyList is stored inverted, so ReadOnlyList False marks the slot
                    ' read-write.
                    Me.ReadWriteExplicitCollection.Item(Tbl)(Index) = Not ComposeInfo.Item(V).ExplicitIsReadOnly.Item(I).ReadOnlyList    '4.4.1.4
                Next I
            End If
        Next V    '4665

        ' ListTables is indexed from one and keeps insertion order. Each loaded table moves from
        ' lbxList to lbxSelect, and any checked explicit sub-table is also dropped from lbxList so
        ' it cannot be picked as a separate top-level table.
        Dim Limit As Integer = Me.ListTables.Count
        For I = 1 To Limit
            Tbl = Me.ListTables.Item(I)
            Me.lbxSelect.Items.Add(Tbl)
            Me.lbxList.Items.Remove(Tbl)

            If Me.ExplicitCollection.Item(Tbl) IsNot Nothing Then '4.4.1.5
                '4.4.2.0
                Cnt = Me.CheckedExplicitCollection.Item(Tbl).length
                For K = 0 To Cnt - 1
                    If CType(Me.CheckedExplicitCollection.Item(Tbl)(K), Boolean) Then
                        ExplicitName = CType(Me.ExplicitCollection.Item(Tbl)(K), String)
                        Index = Me.lbxList.FindStringExact(ExplicitName)
                        If Index <> -1 Then
                            Me.lbxList.Items.RemoveAt(Index)
                        End If
                    End If
                Next K
            End If
        Next I

        'set Scroll and Read value for default value
        Me.chkLate.Checked = DLateRead    '4666
        ' Property controls stay disabled until a table is chosen in lbxSelect.
        Me.ChBox1.Enabled = False
        Me.txtPage.Enabled = False
        Me.Label5.Enabled = False
        Me.txtFilter.Enabled = False    '5.6.0.0 
    End Sub

#End Region

#Region "Autocompose Resize"

    Private Sub ComposeControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Any size other than 492 by 408 is reset, so the dialog keeps a fixed size.
        If Me.Width < 492 Or Me.Width > 492 Then
            Me.Width = 492
        End If
        If Me.Height < 408 Or Me.Height > 408 Then
            Me.Height = 408
        End If

    End Sub

#End Region

#Region "Add Button on Click"

    '4.4.1.3 rewrote add procedure
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        '2.0.0.2 3/11/2009
        If Me.lbxList.SelectedItem IsNot Nothing Then

            'Add selected item from the unselected box to the selected box
            Dim curTbl As String = Me.lbxList.SelectedItem.ToString
            ' A new table gets default settings: not read-write, page size 1, an empty filter, and
            ' every explicit sub-table unchecked and read-only.
            Me.lbxSelect.Items.Add(curTbl)

            'Add checked item to global collection
            Me.ListTables.Add(curTbl, curTbl)

            'Add readonly item to global collection

            '4.4.2.3
            Dim ReadOnlyTableCB As Boolean = False
            Dim PageSizeTableCB As Integer = 1    '4.4.2.3
            Dim FilterTableCB As String = ""    '5.6.0.0
            Me.ReadWriteTableCollection.Add(ReadOnlyTableCB, curTbl)

            '4.4.1.0
            Me.PageSizeTableCollection.Add(PageSizeTableCB, curTbl)

            '5.6.0.0
            Me.FilterTableCollection.Add(FilterTableCB, curTbl)

            'now check all explicit check box

            'Add checked item to global collection
            'redeclare A variable name for saving explicit() 

            Dim ExplicitArray() As String = IxviLor.TblDefManager.MITblDefManager.GetTableExplicitList(curTbl).Split(","c)
            '4.4.2.0 init. variables
            Dim CheckedExplicitCB() As Boolean
            Dim CheckedReadOnlyCB() As Boolean    '4.4.1.4
            If ExplicitArray IsNot Nothing Then
                ReDim CheckedExplicitCB(ExplicitArray.Length - 1)
                ReDim CheckedReadOnlyCB(ExplicitArray.Length - 1)    '4.4.1.4
                For I As Integer = 0 To ExplicitArray.Length - 1
                    CheckedExplicitCB(I) = False
                    CheckedReadOnlyCB(I) = False    '4.4.1.4
                Next
            Else
                CheckedExplicitCB = Nothing
                CheckedReadOnlyCB = Nothing    '4.4.1.4
            End If

            ' These three arrays share the order of ExplicitArray, which
            ' lbxSelect_SelectedIndexChanged relies on when it maps list rows back to array slots.
            Me.ExplicitCollection.Add(ExplicitArray, curTbl)
            Me.CheckedExplicitCollection.Add(CheckedExplicitCB, curTbl)
            Me.ReadWriteExplicitCollection.Add(CheckedReadOnlyCB, curTbl)    '4.4.1.4

            'Remove added item from unselected box
            Dim SelIndex As Integer = Me.lbxList.SelectedIndex
            Me.lbxList.Items.RemoveAt(SelIndex)

        End If

        ' Adding does not change the lbxSelect selection, so the property panel is reset only when
        ' no selected table is current.
        If Me.lbxSelect.SelectedItem Is Nothing Then
            Me.ChBox1.Enabled = False
            Me.txtPage.Enabled = False
            Me.Label5.Enabled = False
            Me.CheckedListBox1.Enabled = False
            Me.CheckedListBox2.Enabled = False    '4469
            Me.GroupBox1.Text = "No Name"
            Me.txtFilter.Enabled = False    '5.6.0.0 
        End If

    End Sub

#End Region

#Region "Del Button on Click"

    '4.4.1.3 rewrote delete procedure, clean up variables
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        ' The selected table goes back to lbxList, and all of its per-table entries are dropped.
        If Me.lbxSelect.SelectedItem IsNot Nothing Then

            'Add selected item from the selected box to the unselected box
            Dim curTbl As String = Me.lbxSelect.SelectedItem.ToString
            Me.lbxList.Items.Add(curTbl)

            'Remove added item from selected box
            Dim SelIndex As Integer = Me.lbxSelect.SelectedIndex
            Me.lbxSelect.Items.RemoveAt(SelIndex)

            'Remove checked item from global collection
            Me.ListTables.Remove(curTbl)

            'gray the unselected property
            Me.ChBox1.Enabled = False
            Me.txtPage.Enabled = False
            Me.Label5.Enabled = False
            Me.CheckedListBox1.Enabled = False  '4.4.1.3
            Me.CheckedListBox2.Enabled = False
            Me.txtFilter.Enabled = False    '5.5.3.0

            'reset ExpCB
            Me.ReadWriteTableCollection.Remove(curTbl)    '4.4.1.3

            'reset Page Size
            Me.PageSizeTableCollection.Remove(curTbl)    '4.4.1.3

            ' Every keyed entry must be removed here, because btnAdd calls Collection.Add with the
            ' same key when the table is added again, and a leftover key would make that Add
            ' throw.
            Me.ExplicitCollection.Remove(curTbl)    '4.4.1.2
            Me.CheckedExplicitCollection.Remove(curTbl)    '4.4.1.2
            Me.ReadWriteExplicitCollection.Remove(curTbl)    '4.4.1.3

            Me.FilterTableCollection.Remove(curTbl)    '5.6.0.0

        End If

    End Sub

#End Region

#Region "lbxSelect Item Selection"

    '4.4.1.3
    Private Sub lbxSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxSelect.SelectedIndexChanged
        Dim CTableName As String

        'remove all explicit
        CheckedListBox1.Items.Clear()
        CheckedListBox2.Items.Clear()
        'clear filter text box
        txtFilter.Text = ""   '5.6.0.0 

        'if user click select items then reset all button status
        ChBox1.Checked = False
        ' Everything is reset first, so nothing from the previously shown table remains when no
        ' table is selected.
        ChBox1.Enabled = False
        txtPage.Enabled = False
        Label5.Enabled = False
        CheckedListBox1.Enabled = False  '4.4.1.3
        CheckedListBox2.Enabled = False
        GroupBox1.Text = "No Name"

        If Me.lbxSelect.SelectedItem IsNot Nothing Then
            CTableName = Me.lbxSelect.SelectedItem.ToString
            '5.5.3.0
            ChBox1.Enabled = True
            txtPage.Enabled = True
            Label5.Enabled = True
            '5.6.0.0
            txtFilter.Enabled = True
            Me.GroupBox1.Text = CTableName
            ' Stored values for the chosen table are loaded into the panel. GroupBox1.Text now
            ' holds the table name, which is the key the checked-list Validated handlers use.
            Me.ChBox1.Checked = CType(Me.ReadWriteTableCollection.Item(CTableName), Boolean)    '3.0.8.0
            Me.txtPage.Text = CStr(Me.PageSizeTableCollection.Item(CTableName))    '5.6.0.0
            Me.txtFilter.Text = CStr(Me.FilterTableCollection.Item(CTableName))    '5.6.0.0
            'rebuild selected item's properties
            If Me.ExplicitCollection.Item(CTableName) IsNot Nothing Then
                Me.CheckedListBox1.Enabled = True
                Me.CheckedListBox2.Enabled = True ' you can check all the implicit items
                '4.4.2.0
                CheckedListBox1.Items.AddRange(ExplicitCollection.Item(CTableName))
                Dim I As Integer
                For I = 0 To ExplicitCollection.Item(CTableName).length - 1
                    ' Each SetItemChecked call that checks a row raises CheckedListBox1_ItemCheck,
                    ' which adds the name to CheckedListBox2. That is how the right-hand list is
                    ' filled before the next step.
                    CheckedListBox1.SetItemChecked(I, CType(CheckedExplicitCollection.Item(CTableName)(I), Boolean))
                Next I

                'Add Implicit Item by auto compose status
                'set first item checked
                If CheckedListBox2.Items.Count <> 0 Then
                    Dim IName As String
                    Dim K As Integer
                    For I = 0 To CheckedListBox2.Items.Count - 1
                        IName = CType(CheckedListBox2.Items(I), String)
                        ' The row's position in CheckedListBox1 is its slot in the read-write
                        ' array; for example, implicit row 0 holding C, which is row 2 on the
                        ' left, reads slot 2.
                        K = CheckedListBox1.FindStringExact(IName)
                        CheckedListBox2.SetItemChecked(I, CType(Me.ReadWriteExplicitCollection.Item(CTableName)(K), Boolean))    '4.4.1.4
                    Next I
                End If
            End If

        End If

    End Sub

#End Region

#Region "Implicit checkboxlist validate"

    '4.4.1.4 rewrite to save selection into read/write explicit CBX
    Private Sub CheckedListBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox2.Validated
        Dim AText As String
        Dim A As String
        ' GroupBox1.Text holds the table shown in the panel and serves as the collection key.
        A = Me.GroupBox1.Text
        If Me.ReadWriteExplicitCollection.Item(A) IsNot Nothing Then
            ' A fresh all-False array, the length of the explicit list, is set only for names
            ' listed on the right, so unchecked explicit sub-tables lose any read-write flag.
            Dim AST(Me.ReadWriteExplicitCollection.Item(A).Length - 1) As Boolean
            Dim I As Integer
            Dim K As Integer
            For I = 0 To Me.CheckedListBox2.Items.Count - 1
                AText = CType(Me.CheckedListBox2.Items(I), String)
                K = Me.CheckedListBox1.FindStringExact(AText)
                ' An indeterminate row counts as checked.
                AST(K) = (Me.CheckedListBox2.GetItemCheckState(I) <> CheckState.Unchecked)
            Next I
            ' Collection items cannot be replaced by key, so the array is removed and re-added
            ' under the same key.
            Me.ReadWriteExplicitCollection.Remove(A)
            Me.ReadWriteExplicitCollection.Add(AST, A)
        End If

    End Sub

#End Region

#Region "Explicit checkboxlist validate"

    '4.4.2.0 rewrite to save checked items into SelectedExplicitCollection
    Private Sub CheckedListBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.Validated
        Dim A As String
        A = Me.GroupBox1.Text
        If Me.CheckedExplicitCollection.Item(A) IsNot Nothing Then
            ' Holds one flag per row of CheckedListBox1, which matches the explicit array in both
            ' order and length.
            Dim AST() As Boolean = New Boolean((Me.CheckedListBox1.Items.Count) - 1) {}
            Dim I As Integer
            For I = 0 To Me.CheckedListBox1.Items.Count - 1
                AST(I) = (Me.CheckedListBox1.GetItemCheckState(I) <> CheckState.Unchecked)
            Next I
            Me.CheckedExplicitCollection.Remove(A)
            Me.CheckedExplicitCollection.Add(AST, A)
        End If

    End Sub

#End Region

#Region "ReadWrite CheckBox Validate"

    ''' <summary>
    ''' Stores the read-write flag for the selected table when the check box loses focus after
    ''' validating.
    ''' </summary>
    Private Sub ChBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChBox1.Validated
        If Me.lbxSelect.SelectedItem IsNot Nothing Then
            Dim CText As String = Me.lbxSelect.SelectedItem.ToString
            Dim AST As Boolean = (Me.ChBox1.CheckState <> CheckState.Unchecked)
            Me.ReadWriteTableCollection.Remove(CText)
            Me.ReadWriteTableCollection.Add(AST, CText)
        Else
            ' With no selected table, the box is shown as indeterminate instead of a value being
            ' saved.
            Me.ChBox1.CheckState = CheckState.Indeterminate
        End If

    End Sub
#End Region

#Region "PageSize TextBox Validate"

    Private Sub txtPage_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPage.Validating
        Dim ErrorText As Integer
        ' Only text that parses as an Integer and is not 0 passes, and cancelling keeps focus in
        ' the box; for example, "abc" or "0" is refused and "25" is accepted.
        If Not Integer.TryParse(Me.txtPage.Text, ErrorText) Then
            e.Cancel = True
            Windows.Forms.MessageBox.Show("The value must be a number")
            Exit Sub
        End If
        '4.4.2.5
        If ErrorText = 0 Then
            e.Cancel = True
            Windows.Forms.MessageBox.Show("The value can not be '0'")
        End If

    End Sub

    Private Sub txtPage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPage.Validated
        '4.4.1.3
        If Me.lbxSelect.SelectedItem IsNot Nothing Then
            Dim CText As String = Me.lbxSelect.SelectedItem.ToString
            ' Validated runs only after Validating finished without Cancel, so TryParse has
            ' already succeeded on this text.
            Dim AST As Integer = Integer.Parse(Me.txtPage.Text)
            Me.PageSizeTableCollection.Remove(CText)
            Me.PageSizeTableCollection.Add(AST, CText)
        Else
            ' With nothing selected, the page box is disabled instead of a value being stored.
            Me.txtPage.Enabled = False
        End If


    End Sub

#End Region

#Region "CheckListBox1_ItemCheck"

    '4.4.1.3 rewrote explicit items add or delete selected items into exp list or selected list
    Private Sub CheckedListBox1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        'when checekd listboxitem checked add to implicit items

        Dim TableName As String = Me.CheckedListBox1.Items(e.Index).ToString

        ' ItemCheck fires before the state changes, so NewValue is the coming state. Checked and
        ' Indeterminate both convert to True.
        If CType(e.NewValue, Boolean) Then
            'Add CheckedListItem from the exp box to the imp box
            Me.CheckedListBox2.Items.Add(TableName, False)

            '4.4.1.3
            'check between selected box
            Dim SelectedIndex As Integer = Me.lbxSelect.FindStringExact(TableName)
            If SelectedIndex <> -1 Then
                Me.lbxSelect.Items.RemoveAt(SelectedIndex)
                Me.ListTables.Remove(TableName)
                Me.ReadWriteTableCollection.Remove(TableName)
                Me.PageSizeTableCollection.Remove(TableName)
                Me.ExplicitCollection.Remove(TableName)
                Me.CheckedExplicitCollection.Remove(TableName)
                Me.ReadWriteExplicitCollection.Remove(TableName)
                Me.FilterTableCollection.Remove(TableName)
            End If

            'check between tablesList position
            Dim TableListIndex As Integer = Me.lbxList.FindStringExact(TableName)
            If TableListIndex <> -1 Then
                Me.lbxList.Items.RemoveAt(TableListIndex)
            End If

        Else
            'if unchecked then remove it from CheckedListBox2 this secition is not necessary but to be safety
            Me.CheckedListBox2.Items.Remove(TableName)
            ' Unchecking makes the name available again; it is added only when lbxList does not
            ' already hold it, so it is not listed twice.
            Dim TableListIndex As Integer = Me.lbxList.FindStringExact(TableName)
            If TableListIndex = -1 Then Me.lbxList.Items.Add(TableName)

        End If

    End Sub

#End Region

#Region "Get Explicit Count"

    '4.4.2.0 use a sample function to replace user defined class
    Private Function GetExplicitCount(ByVal str As String) As Integer
        ' Counts the True slots in a table's checked-explicit array, so {True, False, True} gives
        ' 2; a table with no array gives -1.
        Dim I As Integer
        Dim ExpCnt As Integer = 0
        If Me.CheckedExplicitCollection.Item(str) IsNot Nothing Then
            For I = 0 To CType(Me.CheckedExplicitCollection.Item(str).length - 1, Integer)
                If CType(Me.CheckedExplicitCollection.Item(str)(I), Boolean) Then
                    ExpCnt += 1    '4.4.2.0
                End If
            Next I
        Else
            'not all explicit item content been checked
            ExpCnt = -1
        End If
        Return (ExpCnt)
    End Function

#End Region

#Region "btnOK_Click"

    'moved code to MIDic
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The late-read option is copied from chkLate. This handler runs before the dialog closes
        ' with DialogResult OK.
        If Me.chkLate.Checked = True Then
            '5.1.3.0
            DLateRead = True
        Else
            DLateRead = False
        End If

        ' ComposeInfo is rebuilt from scratch in ListTables order, with one new entry per selected
        ' table.
        ComposeInfo.Clear()
        Dim OrigTbl, NewTbl As String
        Dim TmpMSC As MyStructureClass      '5.8.3.0
        Dim LC1 As Integer = ListTables.Count
        For I As Integer = 1 To LC1
            OrigTbl = ListTables(I)
            TmpMSC = New MyStructureClass() '5.8.3.0
            TmpMSC.TableName = OrigTbl
            ' The read-write flags are inverted back into IsReadOnly.
            TmpMSC.IsReadOnly = Not ReadWriteTableCollection(OrigTbl)
            TmpMSC.PageSize = PageSizeTableCollection(OrigTbl)
            If FilterTableCollection(OrigTbl) = "" Then   '5.6.0.0 
                TmpMSC.TableFilter = Nothing
            Else
                TmpMSC.TableFilter = FilterTableCollection(OrigTbl)
            End If
            'Download also certain tables that were sent to the SourcePDA()
            If (GetExplicitCount(OrigTbl) - 1) >= 0 Then
                Dim LC2 As Integer = CheckedExplicitCollection(OrigTbl).length - 1  '5.8.2.1
                For J As Integer = 0 To LC2
                    If CType(Me.CheckedExplicitCollection(OrigTbl)(J), Boolean) Then    '5.8.2.0
                        Dim ExpName As New MyNameClass() '5.8.3.0
                        Dim ExpRead As New MyReadOnlyClass() '5.8.3.0
                        Dim ImpName As New MyNameClass() '5.8.3.0
                        ' ExplicitList, ExplicitIsReadOnly and ExpImplicitList each get one entry
                        ' per checked sub-table, so index J in one list matches the same sub-table
                        ' in the others.
                        ExpName.MyName = Me.ExplicitCollection(OrigTbl)(J)
                        TmpMSC.ExplicitList.Add(ExpName)
                        ExpRead.ReadOnlyList = Not Me.ReadWriteExplicitCollection(OrigTbl)(J)
                        TmpMSC.ExplicitIsReadOnly.Add(ExpRead)
                        ImpName.MyName = ""
                        ' The paired implicit name comes from the constructor-time arrays, found
                        ' by the explicit name's position there. For a table or name not given to
                        ' the constructor, it stays "".
                        If RemExp.ContainsKey(TmpMSC.TableName) Then
                            Dim I1 As Integer = Array.IndexOf(DirectCast(RemExp.Item(TmpMSC.TableName), Array), ExpName.MyName)
                            If I1 >= 0 Then
                                ' "ExpImplicit" for combining multiple impicits with an explicit, and gathering one implicit with multiple explicits
                                ImpName.MyName = CType(DirectCast(RemExpImp.Item(TmpMSC.TableName), Array)(I1), String)    '6.4.6.0
                            End If
                        End If
                        ' ImpName can be NOTHING
                        TmpMSC.ExpImplicitList.Add(ImpName)   '6.4.6.1
                    End If
                Next J
            End If
            ComposeInfo.Add(TmpMSC)
        Next I  '5.8.2.1
        '5.8.2.0
        For I As Integer = 0 To SaveComposeInfo.Count - 1
            OrigTbl = SaveComposeInfo(I).TableName
            For J As Integer = 0 To ComposeInfo.Count - 1
                NewTbl = ComposeInfo(J).TableName
                If OrigTbl = NewTbl Then    '5.8.2.2
                    ComposeInfo(J).KeyIndex = SaveComposeInfo(I).KeyIndex
                    ComposeInfo(J).KeyOrder = SaveComposeInfo(I).KeyOrder
                    ComposeInfo(J).ImplicitList = SaveComposeInfo(I).ImplicitList
                End If
            Next J
        Next I

    End Sub

#End Region

#Region "txtFilter Validated"

    '4.4.1.3
    Private Sub txtFilter_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter.Validated
        ' Filter text is stored as typed for the selected table, and btnOK turns an empty string
        ' into Nothing.
        If Me.lbxSelect.SelectedItem IsNot Nothing Then
            Dim CText As String = Me.lbxSelect.SelectedItem.ToString
            Dim AST As String = Me.txtFilter.Text
            Me.FilterTableCollection.Remove(CText)
            Me.FilterTableCollection.Add(AST, CText)
        Else
            ' With nothing selected, the filter box is disabled instead of a value being stored.
            Me.txtFilter.Enabled = False
        End If
    End Sub
#End Region

End Class
End Namespace
