Namespace IxviLor.NetControlLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileBrowseTextBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdBrowse As Infragistics.Win.Misc.UltraButton
    Friend WithEvents panelBorder As System.Windows.Forms.Panel
    Friend WithEvents panelInner As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdBrowse = New Infragistics.Win.Misc.UltraButton
        Me.panelBorder = New System.Windows.Forms.Panel
        Me.panelInner = New System.Windows.Forms.Panel
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.cmdOpenDoc = New Infragistics.Win.Misc.UltraButton
        Me.SuspendLayout()
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(216, 0)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(24, 20)
        Me.cmdBrowse.TabIndex = 6
        Me.cmdBrowse.TabStop = False
        Me.cmdBrowse.Text = "..."
        '
        'panelBorder
        '
        Me.panelBorder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelBorder.BackColor = System.Drawing.Color.LightGray
        Me.panelBorder.Location = New System.Drawing.Point(96, 0)
        Me.panelBorder.Name = "panelBorder"
        Me.panelBorder.Size = New System.Drawing.Size(120, 20)
        Me.panelBorder.TabIndex = 7
        '
        'panelInner
        '
        Me.panelInner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelInner.BackColor = System.Drawing.Color.White
        Me.panelInner.Location = New System.Drawing.Point(97, 1)
        Me.panelInner.Name = "panelInner"
        Me.panelInner.Size = New System.Drawing.Size(118, 18)
        Me.panelInner.TabIndex = 8
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(97, 4)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(118, 13)
        Me.TextBox1.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdOpenDoc
        '
        Me.cmdOpenDoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpenDoc.Location = New System.Drawing.Point(248, 0)
        Me.cmdOpenDoc.Name = "cmdOpenDoc"
        Me.cmdOpenDoc.Size = New System.Drawing.Size(48, 20)
        Me.cmdOpenDoc.TabIndex = 10
        Me.cmdOpenDoc.TabStop = False
        Me.cmdOpenDoc.Text = "Open"
        '
        'FileBrowseTextBox
        '
        Me.Controls.Add(Me.cmdOpenDoc)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.panelInner)
        Me.Controls.Add(Me.panelBorder)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FileBrowseTextBox"
        Me.Size = New System.Drawing.Size(296, 24)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOpenDoc As Infragistics.Win.Misc.UltraButton

End Class
End Namespace
