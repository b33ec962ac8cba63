''' <summary>
''' Collects a company ID and two tokens for the caller to read afterwards. Connect sets
''' DialogResult to OK only once all three boxes are non-empty, which closes the form when shown as
''' a dialog; Cancel closes it through its designer-set DialogResult.
''' </summary>
Public Class JalroTia

    Public ReadOnly Property RealmID() As String
        Get
            ' Only ordinary spaces are removed, so " 12 34" yields "1234"; tabs and other
            ' whitespace stay.
            Return RealmIDTextBox.Text.Replace(" ", "")
        End Get
    End Property

    Public ReadOnly Property AccessToken() As String
        Get
            Return AccessTokenTextBox.Text
        End Get
    End Property

    Public ReadOnly Property RefreshToken() As String
        Get
            Return RefreshTokenTextBox.Text
        End Get
    End Property

    Private Sub ConnectButton_Click(sender As Object, e As EventArgs) Handles ConnectButton.Click
        ' Checks run in field order and stop at the first empty box. Only zero length fails, so
        ' text made only of spaces is accepted.
        If RealmIDTextBox.Text.Length = 0 Then
            MsgBox("Please enter a Company ID!", MsgBoxStyle.Exclamation, "Company ID missing")
            Exit Sub
        End If

        If AccessTokenTextBox.Text.Length = 0 Then
            MsgBox("Please enter an Access Token!", MsgBoxStyle.Exclamation, "Access Token missing")
            Exit Sub
        End If

        If RefreshTokenTextBox.Text.Length = 0 Then
            MsgBox("Please enter a Refresh Token!", MsgBoxStyle.Exclamation, "Refresh Token missing")
            Exit Sub
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
