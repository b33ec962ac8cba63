Public Class SelectCloseToAccount
    ''' <summary>
    ''' Holds the AccountNumber of the entry the combo box currently shows. The SelectedIndexChanged
    ''' handler keeps it in step, so it stays empty only until the Load handler makes its first
    ''' selection.
    ''' </summary>
    Public SelectedAccount As String = ""

    Public ApplyToAll As Boolean = False
    Private accounts As List(Of IntacctAPI.GLAccountList.GLAccount)
    Private ixvilorAccountName As String = ""
    Public Sub New(ByVal ixvilorAccountName As String, ByVal accounts As List(Of IntacctAPI.GLAccountList.GLAccount))
        InitializeComponent()
        Me.accounts = accounts
        Me.ixvilorAccountName = ixvilorAccountName
    End Sub

    ''' <summary>
    ''' Only this button sets OK. Closing the window any other way still leaves SelectedAccount and
    ''' ApplyToAll holding the last choice, so callers must check the returned DialogResult before
    ''' reading them.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub SelectCloseToAccount_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblTitle.Text = lblTitle.Text.Replace("%1", ixvilorAccountName)
        intacctAccounts.Items.Clear()
        intacctAccounts.ValueMember = "AccountNumber"
        intacctAccounts.DisplayMember = "DisplayName"
        intacctAccounts.DataSource = accounts
        ' Defaults to the first entry, and the loop moves the selection to the account numbered
        ' "3100" when the list has one; for numbers 1000, 3100, 4000 it picks index 1.
        Dim selIndex As Integer = 0
        Dim i As Integer = 0
        For Each acct As IntacctAPI.GLAccountList.GLAccount In accounts
            If acct.AccountNumber = "3100" Then
                selIndex = i
                Exit For
            End If
            i += 1
        Next
        intacctAccounts.SelectedIndex = selIndex
    End Sub

    Private Sub intacctAccounts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles intacctAccounts.SelectedIndexChanged
        SelectedAccount = CStr(intacctAccounts.SelectedValue)
    End Sub

    Private Sub chkApplyToAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkApplyToAll.CheckedChanged
        ApplyToAll = chkApplyToAll.Checked
    End Sub
End Class
