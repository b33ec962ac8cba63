Namespace IxviLor.Client.MIEditControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoCustom
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSource As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbField As System.Windows.Forms.ComboBox
    Friend WithEvents Check6 As System.Windows.Forms.CheckBox
    Friend WithEvents Check5 As System.Windows.Forms.CheckBox
    Friend WithEvents Check4 As System.Windows.Forms.CheckBox
    Friend WithEvents Check3 As System.Windows.Forms.CheckBox
    Friend WithEvents Check2 As System.Windows.Forms.CheckBox
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents cmbTable As System.Windows.Forms.ComboBox
    Friend WithEvents lbSel As System.Windows.Forms.ListBox
    Friend WithEvents lbUnSel As System.Windows.Forms.ListBox
    Friend WithEvents cmbVTable As System.Windows.Forms.ComboBox
    Friend WithEvents cmbVSource As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSelect As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents chkBind As System.Windows.Forms.CheckBox
    Friend WithEvents chkLabel As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoCustom))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.chkLabel = New System.Windows.Forms.CheckBox
        Me.chkBind = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmbField = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Check6 = New System.Windows.Forms.CheckBox
        Me.Check5 = New System.Windows.Forms.CheckBox
        Me.Check4 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Check3 = New System.Windows.Forms.CheckBox
        Me.Check2 = New System.Windows.Forms.CheckBox
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbTable = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbType = New System.Windows.Forms.ComboBox
        Me.cmbSource = New System.Windows.Forms.ComboBox
        Me.lblType = New System.Windows.Forms.Label
        Me.lblSource = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.lbSel = New System.Windows.Forms.ListBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lbUnSel = New System.Windows.Forms.ListBox
        Me.cmbVTable = New System.Windows.Forms.ComboBox
        Me.cmbVSource = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbSelect = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage3})
        Me.TabControl1.ItemSize = New System.Drawing.Size(49, 18)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(476, 272)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkLabel, Me.chkBind, Me.Label7, Me.cmbField, Me.GroupBox2, Me.GroupBox1, Me.NumericUpDown1, Me.Label2, Me.cmbTable, Me.Label1, Me.cmbType, Me.cmbSource, Me.lblType, Me.lblSource})
        Me.TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(468, 246)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        '
        'chkLabel
        '
        Me.chkLabel.Location = New System.Drawing.Point(12, 100)
        Me.chkLabel.Name = "chkLabel"
        Me.chkLabel.Size = New System.Drawing.Size(228, 16)
        Me.chkLabel.TabIndex = 21
        Me.chkLabel.Text = "Use LabelText (otherwise column name)"
        '
        'chkBind
        '
        Me.chkBind.Location = New System.Drawing.Point(12, 76)
        Me.chkBind.Name = "chkBind"
        Me.chkBind.Size = New System.Drawing.Size(200, 16)
        Me.chkBind.TabIndex = 20
        Me.chkBind.Text = "Set Late Binding"
        '
        'Label7
        '
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(256, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(76, 16)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Table Name"
        '
        'cmbField
        '
        Me.cmbField.ItemHeight = 13
        Me.cmbField.Location = New System.Drawing.Point(332, 72)
        Me.cmbField.Name = "cmbField"
        Me.cmbField.Size = New System.Drawing.Size(132, 21)
        Me.cmbField.Sorted = True
        Me.cmbField.TabIndex = 18
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Check6, Me.Check5, Me.Check4})
        Me.GroupBox2.Location = New System.Drawing.Point(256, 120)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(208, 96)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        '
        'Check6
        '
        Me.Check6.Checked = True
        Me.Check6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check6.Enabled = False
        Me.Check6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Check6.Location = New System.Drawing.Point(4, 68)
        Me.Check6.Name = "Check6"
        Me.Check6.Size = New System.Drawing.Size(168, 16)
        Me.Check6.TabIndex = 16
        Me.Check6.Text = "Allow Null"
        '
        'Check5
        '
        Me.Check5.Enabled = False
        Me.Check5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Check5.Location = New System.Drawing.Point(4, 44)
        Me.Check5.Name = "Check5"
        Me.Check5.Size = New System.Drawing.Size(168, 16)
        Me.Check5.TabIndex = 15
        Me.Check5.Text = "Force Read-only"
        '
        'Check4
        '
        Me.Check4.Checked = True
        Me.Check4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Check4.Location = New System.Drawing.Point(4, 20)
        Me.Check4.Name = "Check4"
        Me.Check4.Size = New System.Drawing.Size(168, 16)
        Me.Check4.TabIndex = 14
        Me.Check4.Text = "Force ""EndEdit"""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Check3, Me.Check2, Me.Check1})
        Me.GroupBox1.Location = New System.Drawing.Point(8, 120)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(208, 96)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        '
        'Check3
        '
        Me.Check3.Checked = True
        Me.Check3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check3.Enabled = False
        Me.Check3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Check3.Location = New System.Drawing.Point(12, 68)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(156, 16)
        Me.Check3.TabIndex = 11
        Me.Check3.Text = "ShowNew"
        '
        'Check2
        '
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Check2.Location = New System.Drawing.Point(10, 44)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(158, 16)
        Me.Check2.TabIndex = 10
        Me.Check2.Text = "Show View Finder button"
        '
        'Check1
        '
        Me.Check1.Checked = True
        Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check1.Enabled = False
        Me.Check1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Check1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Check1.Location = New System.Drawing.Point(10, 20)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(158, 16)
        Me.Check1.TabIndex = 9
        Me.Check1.Text = "Show Navigation buttons"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(172, 44)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown1.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 20)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Label Length:"
        '
        'cmbTable
        '
        Me.cmbTable.ItemHeight = 13
        Me.cmbTable.Location = New System.Drawing.Point(332, 44)
        Me.cmbTable.Name = "cmbTable"
        Me.cmbTable.Size = New System.Drawing.Size(132, 21)
        Me.cmbTable.Sorted = True
        Me.cmbTable.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(256, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Field Name:"
        '
        'cmbType
        '
        Me.cmbType.ItemHeight = 13
        Me.cmbType.Location = New System.Drawing.Point(88, 16)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(128, 21)
        Me.cmbType.TabIndex = 3
        '
        'cmbSource
        '
        Me.cmbSource.ItemHeight = 13
        Me.cmbSource.Location = New System.Drawing.Point(332, 16)
        Me.cmbSource.Name = "cmbSource"
        Me.cmbSource.Size = New System.Drawing.Size(132, 21)
        Me.cmbSource.Sorted = True
        Me.cmbSource.TabIndex = 2
        '
        'lblType
        '
        Me.lblType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblType.Location = New System.Drawing.Point(8, 20)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(80, 16)
        Me.lblType.TabIndex = 1
        Me.lblType.Text = "Control Type"
        '
        'lblSource
        '
        Me.lblSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblSource.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSource.Location = New System.Drawing.Point(256, 20)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(76, 16)
        Me.lblSource.TabIndex = 0
        Me.lblSource.Text = "Data Source:"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnDown, Me.btnUp, Me.Label6, Me.Button8, Me.Button7, Me.Button6, Me.Button5, Me.GroupBox4, Me.GroupBox3, Me.cmbVTable, Me.cmbVSource, Me.Label4, Me.cmbSelect, Me.Label3})
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(468, 246)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "ViewFinder"
        '
        'btnDown
        '
        Me.btnDown.Location = New System.Drawing.Point(376, 68)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(44, 18)
        Me.btnDown.TabIndex = 15
        Me.btnDown.Text = "Down"
        '
        'btnUp
        '
        Me.btnUp.Location = New System.Drawing.Point(304, 68)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(44, 18)
        Me.btnUp.TabIndex = 14
        Me.btnUp.Text = "Up"
        '
        'Label6
        '
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(256, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "View Table"
        '
        'Button8
        '
        Me.Button8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button8.Location = New System.Drawing.Point(216, 176)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(40, 16)
        Me.Button8.TabIndex = 11
        Me.Button8.Text = "<<"
        '
        'Button7
        '
        Me.Button7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button7.Location = New System.Drawing.Point(216, 156)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(40, 16)
        Me.Button7.TabIndex = 10
        Me.Button7.Text = ">>"
        '
        'Button6
        '
        Me.Button6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button6.Location = New System.Drawing.Point(216, 136)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(40, 16)
        Me.Button6.TabIndex = 9
        Me.Button6.Text = "<"
        '
        'Button5
        '
        Me.Button5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button5.Location = New System.Drawing.Point(216, 116)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(40, 16)
        Me.Button5.TabIndex = 8
        Me.Button5.Text = ">"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbSel})
        Me.GroupBox4.Location = New System.Drawing.Point(256, 88)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(204, 152)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Selected"
        '
        'lbSel
        '
        Me.lbSel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lbSel.Location = New System.Drawing.Point(3, 15)
        Me.lbSel.Name = "lbSel"
        Me.lbSel.Size = New System.Drawing.Size(198, 134)
        Me.lbSel.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbUnSel})
        Me.GroupBox3.Location = New System.Drawing.Point(12, 88)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(204, 152)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Unselected"
        '
        'lbUnSel
        '
        Me.lbUnSel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lbUnSel.Location = New System.Drawing.Point(3, 15)
        Me.lbUnSel.Name = "lbUnSel"
        Me.lbUnSel.Size = New System.Drawing.Size(198, 134)
        Me.lbUnSel.Sorted = True
        Me.lbUnSel.TabIndex = 0
        '
        'cmbVTable
        '
        Me.cmbVTable.ItemHeight = 13
        Me.cmbVTable.Location = New System.Drawing.Point(328, 36)
        Me.cmbVTable.Name = "cmbVTable"
        Me.cmbVTable.Size = New System.Drawing.Size(132, 21)
        Me.cmbVTable.Sorted = True
        Me.cmbVTable.TabIndex = 5
        '
        'cmbVSource
        '
        Me.cmbVSource.ItemHeight = 13
        Me.cmbVSource.Location = New System.Drawing.Point(328, 8)
        Me.cmbVSource.Name = "cmbVSource"
        Me.cmbVSource.Size = New System.Drawing.Size(132, 21)
        Me.cmbVSource.Sorted = True
        Me.cmbVSource.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(256, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "View Source:"
        '
        'cmbSelect
        '
        Me.cmbSelect.ItemHeight = 13
        Me.cmbSelect.Location = New System.Drawing.Point(84, 12)
        Me.cmbSelect.Name = "cmbSelect"
        Me.cmbSelect.Size = New System.Drawing.Size(132, 21)
        Me.cmbSelect.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(16, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Select:"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.Location = New System.Drawing.Point(160, 292)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(68, 20)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(244, 292)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(68, 20)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Enabled = False
        Me.btnApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnApply.Location = New System.Drawing.Point(332, 292)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(68, 20)
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "Apply"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnHelp.Location = New System.Drawing.Point(416, 292)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(68, 20)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "Help"
        '
        'AutoCustom
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(488, 325)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(504, 504)
        Me.MinimumSize = New System.Drawing.Size(504, 352)
        Me.Name = "AutoCustom"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Property Pages"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
