<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIAddRemoveRelatedTableFields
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIAddRemoveRelatedTableFields))
        Me.btnRemoveJoinField = New System.Windows.Forms.Button()
        Me.btnAddJoinField = New System.Windows.Forms.Button()
        Me.UsedJoinFieldsListLabel = New System.Windows.Forms.Label()
        Me.UsedJoinFieldsListBox = New System.Windows.Forms.ListBox()
        Me.JoinFieldsListLabel = New System.Windows.Forms.Label()
        Me.JoinFieldsListBox = New System.Windows.Forms.ListBox()
        Me.JoinTablesListLabel = New System.Windows.Forms.Label()
        Me.JoinTablesListBox = New System.Windows.Forms.ListBox()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.btnOK = New Infragistics.Win.Misc.UltraButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnRemoveJoinField
        '
        Me.btnRemoveJoinField.Location = New System.Drawing.Point(10, 48)
        Me.btnRemoveJoinField.Name = "btnRemoveJoinField"
        Me.btnRemoveJoinField.Size = New System.Drawing.Size(24, 23)
        Me.btnRemoveJoinField.TabIndex = 18
        Me.btnRemoveJoinField.Text = "<"
        Me.btnRemoveJoinField.UseVisualStyleBackColor = True
        '
        'btnAddJoinField
        '
        Me.btnAddJoinField.Location = New System.Drawing.Point(10, 77)
        Me.btnAddJoinField.Name = "btnAddJoinField"
        Me.btnAddJoinField.Size = New System.Drawing.Size(24, 23)
        Me.btnAddJoinField.TabIndex = 17
        Me.btnAddJoinField.Text = ">"
        Me.btnAddJoinField.UseVisualStyleBackColor = True
        '
        'UsedJoinFieldsListLabel
        '
        Me.UsedJoinFieldsListLabel.AutoSize = True
        Me.UsedJoinFieldsListLabel.Location = New System.Drawing.Point(455, 0)
        Me.UsedJoinFieldsListLabel.Name = "UsedJoinFieldsListLabel"
        Me.UsedJoinFieldsListLabel.Size = New System.Drawing.Size(149, 13)
        Me.UsedJoinFieldsListLabel.TabIndex = 13
        Me.UsedJoinFieldsListLabel.Text = "Selected Related Table Fields"
        '
        'UsedJoinFieldsListBox
        '
        Me.UsedJoinFieldsListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UsedJoinFieldsListBox.FormattingEnabled = True
        Me.UsedJoinFieldsListBox.Location = New System.Drawing.Point(455, 23)
        Me.UsedJoinFieldsListBox.Name = "UsedJoinFieldsListBox"
        Me.UsedJoinFieldsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.UsedJoinFieldsListBox.Size = New System.Drawing.Size(197, 323)
        Me.UsedJoinFieldsListBox.TabIndex = 19
        '
        'JoinFieldsListLabel
        '
        Me.JoinFieldsListLabel.AutoSize = True
        Me.JoinFieldsListLabel.Location = New System.Drawing.Point(204, 0)
        Me.JoinFieldsListLabel.Name = "JoinFieldsListLabel"
        Me.JoinFieldsListLabel.Size = New System.Drawing.Size(150, 13)
        Me.JoinFieldsListLabel.TabIndex = 12
        Me.JoinFieldsListLabel.Text = "Available Related Table Fields"
        '
        'JoinFieldsListBox
        '
        Me.JoinFieldsListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.JoinFieldsListBox.FormattingEnabled = True
        Me.JoinFieldsListBox.Location = New System.Drawing.Point(204, 23)
        Me.JoinFieldsListBox.Name = "JoinFieldsListBox"
        Me.JoinFieldsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.JoinFieldsListBox.Size = New System.Drawing.Size(195, 323)
        Me.JoinFieldsListBox.TabIndex = 16
        '
        'JoinTablesListLabel
        '
        Me.JoinTablesListLabel.AutoSize = True
        Me.JoinTablesListLabel.Location = New System.Drawing.Point(3, 0)
        Me.JoinTablesListLabel.Name = "JoinTablesListLabel"
        Me.JoinTablesListLabel.Size = New System.Drawing.Size(125, 13)
        Me.JoinTablesListLabel.TabIndex = 11
        Me.JoinTablesListLabel.Text = "Available Related Tables"
        '
        'JoinTablesListBox
        '
        Me.JoinTablesListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.JoinTablesListBox.FormattingEnabled = True
        Me.JoinTablesListBox.Location = New System.Drawing.Point(3, 23)
        Me.JoinTablesListBox.Name = "JoinTablesListBox"
        Me.JoinTablesListBox.Size = New System.Drawing.Size(195, 323)
        Me.JoinTablesListBox.TabIndex = 15
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(593, 372)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 21
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(489, 372)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 20
        Me.btnOK.Text = "OK"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.JoinTablesListBox, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.JoinFieldsListBox, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.JoinFieldsListLabel, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.JoinTablesListLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.UsedJoinFieldsListLabel, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.UsedJoinFieldsListBox, 3, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(655, 349)
        Me.TableLayoutPanel1.TabIndex = 22
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnRemoveJoinField)
        Me.Panel1.Controls.Add(Me.btnAddJoinField)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(405, 23)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(44, 323)
        Me.Panel1.TabIndex = 23
        '
        'MIAddRemoveRelatedTableFields
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(680, 407)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "MIAddRemoveRelatedTableFields"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add/Remove Related Table Fields"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnRemoveJoinField As System.Windows.Forms.Button
    Friend WithEvents btnAddJoinField As System.Windows.Forms.Button
    Friend WithEvents UsedJoinFieldsListLabel As System.Windows.Forms.Label
    Friend WithEvents UsedJoinFieldsListBox As System.Windows.Forms.ListBox
    Friend WithEvents JoinFieldsListLabel As System.Windows.Forms.Label
    Friend WithEvents JoinFieldsListBox As System.Windows.Forms.ListBox
    Friend WithEvents JoinTablesListLabel As System.Windows.Forms.Label
    Friend WithEvents JoinTablesListBox As System.Windows.Forms.ListBox
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
