Namespace IxviLor.Client.MISourceComponent
''' <summary>
''' Dialog that lets the user choose one sort column and an ascending or descending order per table,
''' editing the collection passed in. Entries are read with SetColl(1) and by table name, so the
''' collection must be a 1-based VB Collection keyed by table name. GroupBox1.Text names the table
''' on screen, and switching tables or pressing OK first writes the controls back to that entry.
''' </summary>
Public Class DVSettings
    ''' <summary>
    ''' Replaced by the caller's collection in the constructor, so edits go into the collection the
    ''' caller holds.
    ''' </summary>
    Public SetColl As New Collection
    Private ItemColl As SettingsClass

    Public Sub New(ByVal ValueSetColl As Collection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        SetColl = ValueSetColl
    End Sub

    ''' <summary>
    ''' The controls are filled from the first entry before SetSelected(0) fires
    ''' SelectedIndexChanged, so that handler's save step writes the first table's own values back
    ''' unchanged.
    ''' </summary>
    Private Sub DVSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GroupBox1.Enabled = False
        GroupBox1.Enabled = True
        GroupBox1.Text = SetColl(1).TableName
        ListBox1.Items.Clear()
        For Each ItemColl In SetColl
            ListBox1.Items.Add(ItemColl.Tablename)
        Next
        ComboBox1.Items.Clear()
        ComboBox1.Items.AddRange(SetColl(1).Sort)
        ComboBox1.SelectedItem = SetColl(1).Sort(SetColl(1).SelIndex)
        CheckBox1.Checked = SetColl(1).SelAcs
        TextBox2.Text = SetColl(1).RowFilter
        ListBox1.SetSelected(0, True)
        ' With the filter controls hidden, RowFilter is only written back with the text the entry
        ' already had.
        TextBox2.Hide()
        Label3.Hide()
    End Sub
#Region "event listbox"
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim TmpStr As String = CStr(ListBox1.SelectedItem)
        Dim str As String
        Dim arrStr As String()
        Dim itemval As String
        Dim isfirst As Boolean

        If Not ListBox1.SelectedItem Is Nothing Then
            'set last selected SortString
            SetColl(GroupBox1.Text).selstring = ComboBox1.SelectedItem
            SetColl(GroupBox1.Text).SelIndex = ComboBox1.SelectedIndex
            SetColl(GroupBox1.Text).SelAcs = CheckBox1.Checked
            ' Unchecked means descending, so each comma-separated column gets DESC. For example,
            ' "Name,Date" becomes "Name DESC, Date DESC". Pieces are not trimmed, so "Name, Date"
            ' gives "Name DESC,  Date DESC".
            If Not CheckBox1.Checked Then
                str = ""
                arrStr = Split(SetColl(GroupBox1.Text).selstring, ",")
                isfirst = True
                For Each itemval In arrStr
                    If isfirst Then
                        isfirst = False
                    Else
                        str = str & ", "
                    End If
                    str = str & itemval & " DESC"
                Next
                SetColl(GroupBox1.Text).selstring = str
            End If

            'setlastrowfilter
            SetColl(GroupBox1.Text).RowFilter = TextBox2.Text

            'setSelected ColString
            GroupBox1.Text = SetColl(TmpStr).TableName
            ' The controls are then refilled from the newly selected entry, whose name now sits in
            ' GroupBox1.Text for the next save.
            ComboBox1.Items.Clear()
            ComboBox1.Items.AddRange(SetColl(TmpStr).Sort)
            ComboBox1.SelectedItem = SetColl(TmpStr).Sort(SetColl(TmpStr).SelIndex)
            CheckBox1.Checked = SetColl(TmpStr).SelAcs
            TextBox2.Text = SetColl(TmpStr).RowFilter
        End If
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        SetColl(GroupBox1.Text).RowFilter = TextBox2.Text

    End Sub

    ''' <summary>
    ''' Repeats the list handler's save step for the table on screen, because a table is only saved
    ''' when the selection moves away from it.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim str As String
        Dim arrStr As String()
        Dim itemval As String
        Dim isfirst As Boolean


        SetColl(GroupBox1.Text).SelString = ComboBox1.SelectedItem
        SetColl(GroupBox1.Text).SelIndex = ComboBox1.SelectedIndex
        SetColl(GroupBox1.Text).SelAcs = CheckBox1.Checked

        If Not CheckBox1.Checked Then
            str = ""
            arrStr = Split(SetColl(GroupBox1.Text).selstring, ",")
            isfirst = True
            For Each itemval In arrStr
                If isfirst Then
                    isfirst = False
                Else
                    str = str & ", "
                End If
                str = str & itemval & " DESC"
            Next
            SetColl(GroupBox1.Text).selstring = str
        End If

        'setlastrowfilter
        SetColl(GroupBox1.Text).RowFilter = TextBox2.Text
    End Sub
#End Region

    
End Class
End Namespace
