<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileBrowseOrOpen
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
        Me.FileBrowseTextBox1 = New IxviLor.NetControlLibrary.FileBrowseTextBox
        Me.btnSave = New Infragistics.Win.Misc.UltraButton
        Me.SuspendLayout()
        '
        'FileBrowseTextBox1
        '
        Me.FileBrowseTextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileBrowseTextBox1.BackColor = System.Drawing.Color.Transparent
        Me.FileBrowseTextBox1.DefaultDirectory = ""
        Me.FileBrowseTextBox1.FieldLength = 32767
        Me.FileBrowseTextBox1.FileFilter = ""
        Me.FileBrowseTextBox1.LblSz = 140
        Me.FileBrowseTextBox1.LblTxt = "Label1"
        Me.FileBrowseTextBox1.Location = New System.Drawing.Point(12, 23)
        Me.FileBrowseTextBox1.Name = "FileBrowseTextBox1"
        Me.FileBrowseTextBox1.Size = New System.Drawing.Size(453, 24)
        Me.FileBrowseTextBox1.sPath = Nothing
        Me.FileBrowseTextBox1.TabIndex = 0
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(471, 23)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(57, 20)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save"
        '
        'FileBrowseOrOpen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(540, 76)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.FileBrowseTextBox1)
        Me.Name = "FileBrowseOrOpen"
        Me.Text = "File"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FileBrowseTextBox1 As IxviLor.NetControlLibrary.FileBrowseTextBox
    Friend WithEvents btnSave As Infragistics.Win.Misc.UltraButton
End Class
