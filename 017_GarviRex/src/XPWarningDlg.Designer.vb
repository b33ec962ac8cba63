<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XPWarningDlg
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
   Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XPWarningDlg))
   Me.PictureBox1 = New System.Windows.Forms.PictureBox()
   Me.Label1 = New System.Windows.Forms.Label()
   Me._noXPVerificationCtrl = New System.Windows.Forms.CheckBox()
   Me._okButton = New System.Windows.Forms.Button()
   Me._cancelButton = New System.Windows.Forms.Button()
   Me.Label2 = New System.Windows.Forms.Label()
   CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
   Me.SuspendLayout()
   '
   'PictureBox1
   '
   Me.PictureBox1.Image = My.Resources.Resources.warning_icon_png_2771
   Me.PictureBox1.Location = New System.Drawing.Point(13, 13)
   Me.PictureBox1.Name = "PictureBox1"
   Me.PictureBox1.Size = New System.Drawing.Size(70, 74)
   Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
   Me.PictureBox1.TabIndex = 0
   Me.PictureBox1.TabStop = False
   '
   'Label1
   '
   Me.Label1.AutoSize = True
   Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
   Me.Label1.Location = New System.Drawing.Point(99, 13)
   Me.Label1.Name = "Label1"
   Me.Label1.Size = New System.Drawing.Size(94, 24)
   Me.Label1.TabIndex = 2
   Me.Label1.Text = "Warning:"
   '
   '_noXPVerificationCtrl
   '
   Me._noXPVerificationCtrl.AutoSize = True
   Me._noXPVerificationCtrl.Location = New System.Drawing.Point(13, 104)
   Me._noXPVerificationCtrl.Name = "_noXPVerificationCtrl"
   Me._noXPVerificationCtrl.Size = New System.Drawing.Size(474, 17)
   Me._noXPVerificationCtrl.TabIndex = 3
   Me._noXPVerificationCtrl.Text = "Check this to verify that you have ensured no client machines are running Windows" & _
    " XP or Vista"
   Me._noXPVerificationCtrl.UseVisualStyleBackColor = True
   '
   '_okButton
   '
   Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
   Me._okButton.Enabled = False
   Me._okButton.Location = New System.Drawing.Point(322, 137)
   Me._okButton.Name = "_okButton"
   Me._okButton.Size = New System.Drawing.Size(75, 25)
   Me._okButton.TabIndex = 4
   Me._okButton.Text = "OK"
   Me._okButton.UseVisualStyleBackColor = True
   '
   '_cancelButton
   '
   Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
   Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
   Me._cancelButton.Location = New System.Drawing.Point(411, 137)
   Me._cancelButton.Name = "_cancelButton"
   Me._cancelButton.Size = New System.Drawing.Size(75, 25)
   Me._cancelButton.TabIndex = 5
   Me._cancelButton.Text = "Cancel"
   Me._cancelButton.UseVisualStyleBackColor = True
   '
   'Label2
   '
   Me.Label2.Location = New System.Drawing.Point(100, 43)
   Me.Label2.Name = "Label2"
   Me.Label2.Size = New System.Drawing.Size(349, 40)
   Me.Label2.TabIndex = 6
   Me.Label2.Text = "Do not install this update if any of your IxviLor clients are running on " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Windows XP or Vista. Newer versio" & _
    "ns of IxviLor Manufacturing are not compatible with Windows XP or Vista."
   '
   'XPWarningDlg
   '
   Me.AcceptButton = Me._okButton
   Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
   Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
   Me.CancelButton = Me._cancelButton
   Me.ClientSize = New System.Drawing.Size(498, 173)
   Me.Controls.Add(Me.Label2)
   Me.Controls.Add(Me._cancelButton)
   Me.Controls.Add(Me._okButton)
   Me.Controls.Add(Me._noXPVerificationCtrl)
   Me.Controls.Add(Me.Label1)
   Me.Controls.Add(Me.PictureBox1)
   Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
   Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
   Me.MaximizeBox = False
   Me.MinimizeBox = False
   Me.Name = "XPWarningDlg"
   Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
   Me.Text = "IxviLor Auto Updater"
   CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
   Me.ResumeLayout(False)
   Me.PerformLayout()

  End Sub

  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents _noXPVerificationCtrl As System.Windows.Forms.CheckBox
  Friend WithEvents _okButton As System.Windows.Forms.Button
  Friend WithEvents _cancelButton As System.Windows.Forms.Button
  Friend WithEvents Label2 As System.Windows.Forms.Label

 End Class
