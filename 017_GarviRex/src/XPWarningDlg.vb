''' <summary>
''' OK stays disabled until the verification box is ticked, so only an explicit tick can return
''' DialogResult.OK. Cancel and the Escape key, which is wired to Cancel, return
''' DialogResult.Cancel.
''' </summary>
Public Class XPWarningDlg

 Private Sub XPWarningDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

  _okButton.Enabled = False

 End Sub

 Private Sub _noXPVerificationCtrl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _noXPVerificationCtrl.CheckedChanged

  _okButton.Enabled = _noXPVerificationCtrl.Checked

 End Sub

 Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click

  DialogResult = System.Windows.Forms.DialogResult.OK

  Close()

 End Sub

 Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click

  DialogResult = System.Windows.Forms.DialogResult.Cancel

  Close()

 End Sub

End Class
