<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIAccountingCustomerFinder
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
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIAccountingCustomerFinder))
        Me.btnSelect = New Infragistics.Win.Misc.UltraButton()
        Me.btnGetMore = New Infragistics.Win.Misc.UltraButton()
        Me.btnFind = New Infragistics.Win.Misc.UltraButton()
        Me.findText = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.findType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.companyName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnClose = New Infragistics.Win.Misc.UltraButton()
        Me.customersGrid = New Infragistics.Win.UltraWinGrid.UltraGrid()
        CType(Me.findText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.findType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.customersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.Location = New System.Drawing.Point(365, 408)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnSelect.TabIndex = 60
        Me.btnSelect.Text = "Select"
        '
        'btnGetMore
        '
        Me.btnGetMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGetMore.Location = New System.Drawing.Point(16, 376)
        Me.btnGetMore.Name = "btnGetMore"
        Me.btnGetMore.Size = New System.Drawing.Size(64, 23)
        Me.btnGetMore.TabIndex = 54
        Me.btnGetMore.Text = "Get More"
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(501, 48)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(48, 23)
        Me.btnFind.TabIndex = 58
        Me.btnFind.Text = "Find"
        '
        'findText
        '
        Me.findText.Location = New System.Drawing.Point(277, 48)
        Me.findText.Name = "findText"
        Me.findText.Size = New System.Drawing.Size(216, 21)
        Me.findText.TabIndex = 57
        '
        'findType
        '
        Me.findType.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem1.DataValue = "All"
        ValueListItem1.DisplayText = "All"
        ValueListItem2.DataValue = "StartsWith"
        ValueListItem2.DisplayText = "Starting With"
        ValueListItem3.DataValue = "Contains"
        ValueListItem3.DisplayText = "Containing"
        ValueListItem4.DataValue = "EndsWith"
        ValueListItem4.DisplayText = "Ending With"
        Me.findType.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2, ValueListItem3, ValueListItem4})
        Me.findType.Location = New System.Drawing.Point(117, 48)
        Me.findType.Name = "findType"
        Me.findType.Size = New System.Drawing.Size(144, 21)
        Me.findType.TabIndex = 56
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 24)
        Me.Label2.TabIndex = 55
        Me.Label2.Text = "Find Customer(s)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'companyName
        '
        Me.companyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.companyName.Location = New System.Drawing.Point(136, 16)
        Me.companyName.Name = "companyName"
        Me.companyName.ReadOnly = True
        Me.companyName.Size = New System.Drawing.Size(568, 21)
        Me.companyName.TabIndex = 53
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 23)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "Company"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(616, 408)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 51
        Me.btnClose.Text = "Done"
        '
        'customersGrid
        '
        Me.customersGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.customersGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.customersGrid.Location = New System.Drawing.Point(16, 80)
        Me.customersGrid.Name = "customersGrid"
        Me.customersGrid.Size = New System.Drawing.Size(688, 288)
        Me.customersGrid.TabIndex = 50
        Me.customersGrid.Text = "Accounting Customers"
        '
        'MIAccountingCustomerFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(720, 446)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.btnGetMore)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.findText)
        Me.Controls.Add(Me.findType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.companyName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.customersGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MIAccountingCustomerFinder"
        Me.Text = "MIAccountingCustomerFinder"
        CType(Me.findText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.findType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.customersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents btnSelect As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnGetMore As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnFind As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents findText As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Protected Friend WithEvents findType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Protected Friend WithEvents Label2 As System.Windows.Forms.Label
    Protected Friend WithEvents companyName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Protected Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents btnClose As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents customersGrid As Infragistics.Win.UltraWinGrid.UltraGrid
End Class
