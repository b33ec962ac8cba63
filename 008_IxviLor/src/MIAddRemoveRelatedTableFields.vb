Imports IxviLor.ClientGlobals
Imports IxviLor.TblDefManager

Public Class MIAddRemoveRelatedTableFields

    ''' <summary>
    ''' Internal name of the main table; the form load uses it to list foreign-key links, and the
    ''' constructor uses it to add the table description to the window title.
    ''' </summary>
    Private _tableName As String
    ''' <summary>
    ''' Related fields the main table already had, keyed as "path@table&gt;field". Only keys
    ''' containing "@" count as related fields, and these keys cannot be removed in this dialog.
    ''' </summary>
    Private _originalFieldsList As Dictionary(Of String, String)
    ''' <summary>
    ''' Starts empty so that adding works even when the caller passes no selection.
    ''' </summary>
    Private _SelectedFieldsList As New Dictionary(Of String, String)

    Public Property SelectedFieldsList As Dictionary(Of String, String)
        Get
            Return _SelectedFieldsList
        End Get
        Set(value As Dictionary(Of String, String))
            _SelectedFieldsList = value
        End Set
    End Property

    Sub New(tableName As String, originalFieldsList As Dictionary(Of String, String), Optional selectedFields As Dictionary(Of String, String) = Nothing)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _tableName = tableName
        _originalFieldsList = originalFieldsList
        If selectedFields IsNot Nothing Then
            ' The caller's dictionary is stored by reference, so later adds and removes change the
            ' caller's own dictionary.
            Me.SelectedFieldsList = selectedFields 'Keep track of selected fields
        End If

        Text += String.Format(" - {0}", MITblDefManager.GetTableDesc(_tableName, False))
    End Sub

    ''' <summary>
    ''' Recovers the internal name from a display string by taking the text after the last "(" and
    ''' trimming ")". For example, "Customer Name (CustName)" gives "CustName", and a string without
    ''' "(" comes back unchanged.
    ''' </summary>
    Private Function parseInternalName(fullName As String) As String
        Dim idx As Int32 = fullName.LastIndexOf("(")
        If idx < 0 Then
            Return fullName
        Else
            Return fullName.Substring(idx + 1).TrimEnd(")"c)
        End If
    End Function

    ''' <summary>
    ''' Rebuilds both field lists for the selected related table. Fields already in use are found
    ''' first, so the available list can leave them out.
    ''' </summary>
    Private Sub refreshJoinTableLookups()
        ' refresh join table listings
        JoinFieldsListBox.Items.Clear()
        UsedJoinFieldsListBox.Items.Clear()

        If JoinTablesListBox.SelectedItem IsNot Nothing Then
            ' The table item has the form "Desc (path@table)", so this gives "path@table"; args(0)
            ' is the foreign-key path and args(1) is the related table.
            Dim s As String = parseInternalName(JoinTablesListBox.SelectedItem)
            Dim args() As String = s.Split("@"c)
            Dim RelatedTable As String = args(1)
            Dim RelatedTableFk As String = args(0)
            Dim names As List(Of String) = MITblDefManager.GetTableColumnNames(RelatedTable, "DHK", Nothing).ToList

            ' Walks the original related fields together with the current selection. Each key is
            ' split on ">" and then on "@", and only keys whose path and table both match the
            ' chosen link are shown.
            For Each kvp As KeyValuePair(Of String, String) In _originalFieldsList.Where(Function(field) field.Key.Contains("@")).Union(SelectedFieldsList)
                Dim ffield() As String = kvp.Key.Split(">"c)
                Dim FkField As String = ffield(1)
                Dim tableAndFk As String = ffield(0)
                Dim ffieldargs() As String = tableAndFk.Split("@"c)
                Dim fieldtablePath = ffieldargs(0)
                Dim fieldTableName = ffieldargs(1)
                If RelatedTableFk = fieldtablePath AndAlso RelatedTable = fieldTableName Then
                    Dim ffriendly As String = String.Format("{0} ({1})", MITblDefManager.GetFieldFriendlyName(fieldTableName, FkField), FkField)
                    UsedJoinFieldsListBox.Items.Add(ffriendly)
                End If
            Next

            For Each col As String In names
                Dim friendly As String = String.Format("{0} ({1})", MITblDefManager.GetFieldFriendlyName(args(1), col), col)
                ' The match is on the formatted "Friendly (column)" text, so this format must stay
                ' the same as the one used for the selected list.
                If UsedJoinFieldsListBox.Items.Contains(friendly) = False Then
                    JoinFieldsListBox.Items.Add(friendly)
                End If
            Next

            ' Sorting is turned on after both lists are filled, and it reorders every item.
            JoinFieldsListBox.Sorted = True
            UsedJoinFieldsListBox.Sorted = True
        End If
    End Sub

    Private Function addJoinField(ref As String) As Boolean
        Dim field As String = parseInternalName(ref)
        Dim join As String = parseInternalName(JoinTablesListBox.SelectedItem)
        Dim result As String = join + ">" + field
        Dim OKToAdd As Boolean = True
        ' The count is taken before this add, so with 100 related fields already present, each
        ' further add asks for confirmation.
        If _originalFieldsList.Where(Function(flds) flds.Key.Contains("@")).Union(SelectedFieldsList).ToList.Count >= 100 Then

            If MessageBox.Show("Number of related table fields for this table may be too large to read and may cause database query errors depending on installed memory and SQL Server configuration!  Add anyway?", "", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) <> Windows.Forms.DialogResult.OK Then
                OKToAdd = False
            End If
        End If
        If OKToAdd = False Then
            ' Returning False makes the add handler stop its loop, so later selected fields are
            ' skipped.
            Return False
        Else
            SelectedFieldsList.Add(result, MITblDefManager.GetFieldFriendlyName(join.Split("@"c)(1), field))
            Return True
        End If

    End Function

    Private Function removeJoinField(ref As String) As Boolean
        Dim field As String = parseInternalName(ref)
        Dim join As String = parseInternalName(JoinTablesListBox.SelectedItem)
        Dim result As String = join + ">" + field

        ' Fields that came with the original list are kept. Only fields added through this dialog
        ' can be removed.
        If _originalFieldsList.Any(Function(fld) fld.Key = result) = False Then
            SelectedFieldsList.Remove(result)
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub MIAddRelatedTableFields_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load all of the joined tables
        Dim FKs As String = MITblDefManager.GetTableFKList(_tableName)
        ' With no foreign keys the table list stays empty, so no fields can ever be shown.
        If FKs Is Nothing OrElse FKs.Length = 0 Then
            Return
        End If
        ' Links are ";"-separated "path@table" entries. Each one is shown as "Desc (path@table)"
        ' so that parseInternalName can recover it.
        For Each lnk As String In FKs.Split(";"c)
            Dim args() As String = lnk.Split("@"c)
            JoinTablesListBox.Items.Add(String.Format("{0} ({1})", MITblDefManager.GetTableDesc(args(1), False), lnk))
        Next
    End Sub

    Private Sub JoinTablesListBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles JoinTablesListBox.SelectedIndexChanged
        refreshJoinTableLookups()
    End Sub

    Private Sub btnAddJoinField_Click(sender As System.Object, e As System.EventArgs) Handles btnAddJoinField.Click
        If JoinFieldsListBox.SelectedItems.Count = 0 Then Return
        Dim itemsWereAdded = False
        For Each itm In JoinFieldsListBox.SelectedItems
            ' Fields added before a declined warning stay in the selection.
            If addJoinField(itm) Then
                itemsWereAdded = True
            Else
                Exit For
            End If
        Next
        ' The lists are refreshed and OK is enabled only if the selection actually changed.
        If itemsWereAdded Then
            refreshJoinTableLookups()
            Me.btnOK.Enabled = True
        End If
    End Sub

    Private Sub btnRemoveJoinField_Click(sender As System.Object, e As System.EventArgs) Handles btnRemoveJoinField.Click
        Dim items = UsedJoinFieldsListBox.SelectedItems
        If items.Count = 0 Then Return
        Dim itemsWereRemoved = False
        ' Unlike adding, every selected item is tried, and protected original fields are skipped.
        For Each itm In items
            If removeJoinField(itm) Then
                itemsWereRemoved = True
            End If
        Next
        If itemsWereRemoved Then
            refreshJoinTableLookups()
            Me.btnOK.Enabled = True
        End If
    End Sub

    Private Sub MIAddRemoveRelatedTableFields_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, HelpIndex.HelpFileName, HelpNavigator.TopicId, HelpIndex.MIAddRemoveRelatedTableFields_base)
        ' Marking the event handled stops it from being passed on to parent controls.
        hlpevent.Handled = True
    End Sub
End Class
