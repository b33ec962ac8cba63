<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MIAccountingLocFinder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIAccountingLocFinder))
        Me.btnGetMore = New Infragistics.Win.Misc.UltraButton()
        Me.companyName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.btnSelect = New Infragistics.Win.Misc.UltraButton()
        Me.locsGrid = New IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.locsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnGetMore
        '
        Me.btnGetMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGetMore.Location = New System.Drawing.Point(16, 376)
        Me.btnGetMore.Name = "btnGetMore"
        Me.btnGetMore.Size = New System.Drawing.Size(64, 23)
        Me.btnGetMore.TabIndex = 30
        Me.btnGetMore.Text = "Get More"
        '
        'companyName
        '
        Me.companyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.companyName.Location = New System.Drawing.Point(136, 16)
        Me.companyName.Name = "companyName"
        Me.companyName.ReadOnly = True
        Me.companyName.Size = New System.Drawing.Size(568, 21)
        Me.companyName.TabIndex = 28
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 23)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Accounting Company"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(616, 408)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 32
        Me.btnCancel.Text = "Cancel"
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.Location = New System.Drawing.Point(528, 408)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnSelect.TabIndex = 31
        Me.btnSelect.Text = "Select"
        '
        'locsGrid
        '
        Me.locsGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.locsGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.locsGrid.Location = New System.Drawing.Point(16, 80)
        Me.locsGrid.Name = "locsGrid"
        Me.locsGrid.Size = New System.Drawing.Size(688, 288)
        Me.locsGrid.TabIndex = 29
        Me.locsGrid.Text = "Accounting Inventory Locations"
        '
        'MIAccountingLocFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(720, 446)
        Me.Controls.Add(Me.btnGetMore)
        Me.Controls.Add(Me.companyName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.locsGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MIAccountingLocFinder"
        Me.Text = "MIAccountingLocFinder"
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.locsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected Friend WithEvents btnGetMore As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents companyName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Protected Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnSelect As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents locsGrid As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
End Class
