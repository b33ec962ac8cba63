Imports IxviLor.ClientGlobals.MIUtils
Imports System.Resources
Imports Infragistics.Win.UltraWinGrid

Public Class MIAccountingAccountFinder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by DoSelect from the active grid row so the caller can read the chosen account
    ''' once the dialog returns OK; they stay Nothing if the dialog is cancelled.
    ''' </summary>
    Public selectedAccountName As String
    Public selectedAccountNumber As String
    Public selectedAccountType As String
    ''' <summary>
    ''' Set from the constructor: 1 gives the multi-select import layout, and every other value
    ''' gives the single-row pick layout.
    ''' </summary>
    Protected fMode As Integer
    Protected rmLocal As ResourceManager
    Protected acctXfc As MIAccountingInterface
    Protected table As DataTable
    ''' <summary>
    ''' Reset to zero at the start of each import, and counted only for rows whose Update
    ''' reported no errors.
    ''' </summary>
    Protected importedAccounts As Integer
    ''' <summary>
    ''' Element under the pointer at the last MouseUp, so DoubleClick can tell whether the click
    ''' landed on a cell or row rather than a header or scrollbar.
    ''' </summary>
    Private mouseUpUIElement As Infragistics.Win.UIElement

    Public Sub New(ByVal mode As Integer)
        MyBase.New()
        ' When no interface is created, rmLocal and the company name stay unset and Load
        ' closes the form before anything else runs.
        acctXfc = MIAccountingInterface.CreateAccountingInterface
        If Not (acctXfc Is Nothing) Then
            rmLocal = acctXfc.rmLocal
        End If
        InitializeComponent()
        If Not (acctXfc Is Nothing) Then
            companyName.Text = acctXfc.companyFileName
        End If

        fMode = mode
        ' Import mode hides Select; otherwise Import and Select All are hidden and the grid
        ' allows only one selected row.
        If mode = 1 Then
            btnSelect.Hide()
        Else
            btnImport.Hide()
            btnSelectAll.Hide()
            accountsGrid.DisplayLayout.Bands(0).Override.SelectTypeRow = SelectType.Single
            accountsGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1
        End If

    End Sub

    ''' <summary>
    ''' This constructor never sets acctXfc, so at run time Load closes the form at once; fMode
    ''' stays 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub MIAccountingAccountFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The designer also raises Load, and acctXfc is Nothing there, so all run-time setup
        ' is skipped in that case.
        If Not Me.DesignMode Then
            If acctXfc Is Nothing Then
                Me.Close()
                Exit Sub
            End If

            ' The column names here are the keys that DoSelect and ImportSelectedAccounts read
            ' from grid cells.
            table = New DataTable("Accounts")
            table.Columns.Add("Name", GetType(String))
            table.Columns.Add("FullName", GetType(String))
            table.Columns.Add("AcctNum", GetType(String))
            table.Columns.Add("Type", GetType(String))
            table.Columns.Add("Active", GetType(Boolean))
            Me.accountsGrid.DataSource = table
            accountsGrid.DisplayLayout.AutoFitColumns = True
            accountsGrid.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns
            For Each gridCol As UltraGridColumn In accountsGrid.DisplayLayout.Bands(0).Columns
                ' Cells are read-only and skipped by Tab, so clicks only select rows.
                gridCol.CellActivation = Activation.NoEdit
                gridCol.TabStop = False
            Next
            accountsGrid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti

            ' Called once, after the empty Accounts table is bound; the base does nothing, so
            ' rows appear only if a derived class fills table here.
            UpdateAccounts()
        End If

    End Sub

    Protected Overridable Sub UpdateAccounts()

    End Sub

    Protected Overridable Sub DoSelect()
        ' With no active row nothing happens and the dialog stays open.
        If Not (accountsGrid.ActiveRow Is Nothing) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            selectedAccountName = CType(accountsGrid.ActiveRow.Cells("FullName").Value, String)
            ' The account number comes from AcctNum when it has a value; otherwise it is built
            ' from FullName through CleanPKString.
            If Not IsDBNull(accountsGrid.ActiveRow.Cells("AcctNum").Value) Then
                selectedAccountNumber = (CType(accountsGrid.ActiveRow.Cells("AcctNum").Value, String))
            ElseIf Not IsDBNull(accountsGrid.ActiveRow.Cells("Name").Value) Then
                selectedAccountNumber = CleanPKString(CType(accountsGrid.ActiveRow.Cells("FullName").Value, String), True, False, True)
            End If
            selectedAccountType = CType(accountsGrid.ActiveRow.Cells("Type").Value, String)
            Me.Close()
        End If
    End Sub


    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        DoSelect()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ' Adds every grid row to the selection, which ImportSelectedAccounts then walks.
        accountsGrid.Selected.Rows.AddRange(CType(accountsGrid.Rows.All, UltraGridRow()))
    End Sub

    Private Sub accountsGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles accountsGrid.DoubleClick
        If Not (mouseUpUIElement Is Nothing) Then
            If Not (mouseUpUIElement.GetContext(GetType(UltraGridCell))) Is Nothing OrElse _
                Not (mouseUpUIElement.GetContext(GetType(UltraGridRow))) Is Nothing Then
                ' Only mode 0 selects on double-click, even though any mode other than 1 shows
                ' the Select button.
                If fMode = 0 Then
                    DoSelect()
                End If
            End If
        End If
    End Sub


    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ImportSelectedAccounts()
        ' OK is returned whether the import ran, was refused by the permission check, or
        ' stopped early.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Protected Overridable Sub ImportSelectedAccounts()
        ' Without the AddEditAccounting permission, nothing is read or written and no message
        ' is shown from here.
        If Not IxviLor.ClientGlobals.MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.MaintainGLAccounts, True) Then
            Exit Sub
        End If

        Using MyComp As New IxviLor.Client.MISourceComponent.MISourceComponent
            Dim ColF As New IxviLor.Client.MISourceComponent.MyStructureClass
            ColF.TableName = "MIGLACCT"
            ColF.IsReadOnly = True
            ColF.PageSize = -1
            ColF.ImplicitList = ""
            Dim MyCol As New IxviLor.Client.MISourceComponent.MyColClass
            MyCol.Add(ColF)
            MyComp.ListCollection = MyCol

            'blank the recordset, get only the accounts we need to import.
            MyComp.CreateDataSet(False, False)

            ' sbmTable is the same MIGLACCT table that ReadOne fills below, so new rows and
            ' lookup results share one table.
            Dim sbmTable As DataTable = MyComp.DS.Tables("MIGLACCT")
            Dim foundAccount As Boolean

            importedAccounts = 0
            For Each currAcct As UltraGridRow In accountsGrid.Selected.Rows
                foundAccount = False
                'check to see if it already exists
                MyComp.ReadOne("MIGLACCT", New Object() {Convert.ToString(currAcct.Cells("AcctNum").Value)}, False, 5)
                ' Any row in MIGLACCT after ReadOne is treated as an existing account with
                ' that number.
                If MyComp.DS.Tables("MIGLACCT").Rows.Count > 0 Then
                    ' No is the default button; answering No closes the dialog and skips the
                    ' success message, while Yes skips only this account and goes on with the
                    ' next.
                    If MessageBox.Show(MessageReplace(acctXfc.rmCommon, "accountAlreadyExists", New Object() {CType(currAcct.Cells("FullName").Value, String)}), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        Me.Close()
                        Exit Sub
                    End If
                    foundAccount = True
                End If
                If foundAccount = False Then
                    Dim dtbRow As DataRow = sbmTable.NewRow
                    dtbRow.Item("acctId") = currAcct.Cells("AcctNum").Value
                    dtbRow.Item("name") = currAcct.Cells("FullName").Value
                    dtbRow.Item("type") = acctXfc.GetSBMAccountType(CType(currAcct.Cells("Type").Value, String))
                    If Not (currAcct.Cells("Active") Is Nothing) Then
                        ' An active account is stored with status 0 and an inactive one with
                        ' status 1, so Active = True gives 0.
                        dtbRow.Item("status") = If(CType(currAcct.Cells("Active").Value, Boolean), 0, 1)
                    End If
                    sbmTable.Rows.Add(dtbRow)
                    ' Each account is saved on its own, so accounts saved before a later
                    ' failure stay saved.
                    MyComp.Update()
                    If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(MyComp.ErrorTable, Me.Text, True, False, "") Then
                        ' Answering No stops the loop, but the success message still reports
                        ' the accounts imported before the failure.
                        If MessageBox.Show(rmLocal.GetString("askContinue"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            Exit For
                        End If
                        ' The failed row is deleted and accepted so the next account's Update
                        ' does not send it again.
                        dtbRow.Delete()
                        dtbRow.AcceptChanges()
                    Else
                        importedAccounts += 1
                        ' Accepting changes marks the saved row as unchanged so later Updates
                        ' do not write it again.
                        MyComp.DS.AcceptChanges()
                    End If
                End If
            Next
        End Using
        ' With three rows saved, the message receives "3"; when nothing was saved, no message
        ' is shown.
        If importedAccounts > 0 Then
            MessageBox.Show(MessageReplace(acctXfc.rmCommon, "accountImportSuccess", New Object() {importedAccounts.ToString}), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub


    Private Sub accountsGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles accountsGrid.MouseUp
        ' Grid coordinates from the event are mapped to the Infragistics UI element at that
        ' point.
        mouseUpUIElement = sender.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y))
    End Sub

End Class
