<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalroTia
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TokenValuesPanel = New System.Windows.Forms.Panel()
        Me.RefreshTokenTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AccessTokenTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RealmIDTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.ConnectButton = New System.Windows.Forms.Button()
        Me.TokenValuesPanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TokenValuesPanel
        '
        Me.TokenValuesPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TokenValuesPanel.Controls.Add(Me.RefreshTokenTextBox)
        Me.TokenValuesPanel.Controls.Add(Me.Label3)
        Me.TokenValuesPanel.Controls.Add(Me.AccessTokenTextBox)
        Me.TokenValuesPanel.Controls.Add(Me.Label2)
        Me.TokenValuesPanel.Controls.Add(Me.RealmIDTextBox)
        Me.TokenValuesPanel.Controls.Add(Me.Label1)
        Me.TokenValuesPanel.Location = New System.Drawing.Point(12, 12)
        Me.TokenValuesPanel.Name = "TokenValuesPanel"
        Me.TokenValuesPanel.Size = New System.Drawing.Size(556, 100)
        Me.TokenValuesPanel.TabIndex = 2
        '
        'RefreshTokenTextBox
        '
        Me.RefreshTokenTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RefreshTokenTextBox.Location = New System.Drawing.Point(98, 63)
        Me.RefreshTokenTextBox.Name = "RefreshTokenTextBox"
        Me.RefreshTokenTextBox.Size = New System.Drawing.Size(446, 20)
        Me.RefreshTokenTextBox.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Refresh Token:"
        '
        'AccessTokenTextBox
        '
        Me.AccessTokenTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AccessTokenTextBox.Location = New System.Drawing.Point(98, 37)
        Me.AccessTokenTextBox.Name = "AccessTokenTextBox"
        Me.AccessTokenTextBox.Size = New System.Drawing.Size(446, 20)
        Me.AccessTokenTextBox.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Access Token:"
        '
        'RealmIDTextBox
        '
        Me.RealmIDTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RealmIDTextBox.Location = New System.Drawing.Point(98, 11)
        Me.RealmIDTextBox.Name = "RealmIDTextBox"
        Me.RealmIDTextBox.Size = New System.Drawing.Size(446, 20)
        Me.RealmIDTextBox.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Company ID:"
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButtonsPanel.Controls.Add(Me.CancelButton)
        Me.ButtonsPanel.Controls.Add(Me.ConnectButton)
        Me.ButtonsPanel.Location = New System.Drawing.Point(191, 117)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Size = New System.Drawing.Size(200, 45)
        Me.ButtonsPanel.TabIndex = 3
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(107, 12)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'ConnectButton
        '
        Me.ConnectButton.Location = New System.Drawing.Point(15, 12)
        Me.ConnectButton.Name = "ConnectButton"
        Me.ConnectButton.Size = New System.Drawing.Size(75, 23)
        Me.ConnectButton.TabIndex = 4
        Me.ConnectButton.Text = "Connect"
        Me.ConnectButton.UseVisualStyleBackColor = True
        '
        'JalroTia
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 164)
        Me.Controls.Add(Me.ButtonsPanel)
        Me.Controls.Add(Me.TokenValuesPanel)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(2048, 203)
        Me.MinimizeBox = False
        Me.Name = "JalroTia"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "QuickBooks Online - Manual Token Entry"
        Me.TokenValuesPanel.ResumeLayout(False)
        Me.TokenValuesPanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TokenValuesPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents ConnectButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents RefreshTokenTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AccessTokenTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RealmIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
