Partial Class MIQBItemFinder
    Inherits MIAccountingItemFinder

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents findTo As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents ToLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents findType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents findText As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnFind As Infragistics.Win.Misc.UltraButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIQBItemFinder))
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem5 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Me.Label2 = New System.Windows.Forms.Label
        Me.findType = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.findText = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.btnFind = New Infragistics.Win.Misc.UltraButton
        Me.findTo = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.ToLabel = New System.Windows.Forms.Label
        DirectCast(Me.templateItemId, System.ComponentModel.ISupportInitialize).BeginInit()
        DirectCast(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        DirectCast(Me.inventoryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        DirectCast(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).BeginInit()
        DirectCast(Me.MiSourceComponent2, System.ComponentModel.ISupportInitialize).BeginInit()
        DirectCast(Me.findType, System.ComponentModel.ISupportInitialize).BeginInit()
        DirectCast(Me.findText, System.ComponentModel.ISupportInitialize).BeginInit()
        DirectCast(Me.findTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'templateItemId
        '
        Me.templateItemId.ControlInfo.ChildH = 20
        Me.templateItemId.ControlInfo.ChildW = 142
        Me.templateItemId.ControlInfo.controlType = CType(0, IxviLor.Client.MIEditControl.ControlType)
        Me.templateItemId.ControlInfo.DataSource = "MiSourceComponent1"
        Me.templateItemId.ControlInfo.FieldName = "itemId"
        Me.templateItemId.ControlInfo.LabelLength = 120
        Me.templateItemId.ControlInfo.ShowFinder = True
        Me.templateItemId.ControlInfo.ShowNav = True
        Me.templateItemId.ControlInfo.ShowNew = False
        Me.templateItemId.ControlInfo.TableName = "MIITEM"
        Me.templateItemId.ControlInfoFinder.DisplayFields = New String() {"itemId", "descr", "minLvl", "maxLvl", "ordQty"}
        Me.templateItemId.ControlInfoFinder.FinderAllowNew = False
        Me.templateItemId.ControlInfoFinder.FinderDataTable = "MIITEM"
        Me.templateItemId.ControlInfoFinder.FinderFilter = ""
        Me.templateItemId.ControlInfoFinder.LookupFields = ""
        Me.templateItemId.ControlInfoFinder.OrderFields = Nothing
        Me.templateItemId.ControlInfoFinder.ReturnFields = Nothing
        Me.templateItemId.ControlInfoFinder.SearchFields = Nothing
        Me.templateItemId.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'inventoryGrid
        '
        Me.inventoryGrid.DisplayLayout.ForceSerialization = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Find Item(s)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        ValueListItem5.DataValue = "Range"
        ValueListItem5.DisplayText = "Range From"
        Me.findType.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2, ValueListItem3, ValueListItem4, ValueListItem5})
        Me.findType.Location = New System.Drawing.Point(88, 48)
        Me.findType.Name = "findType"
        Me.findType.Size = New System.Drawing.Size(144, 21)
        Me.findType.TabIndex = 3
        '
        'findText
        '
        Me.findText.Location = New System.Drawing.Point(248, 48)
        Me.findText.Name = "findText"
        Me.findText.Size = New System.Drawing.Size(193, 21)
        Me.findText.TabIndex = 4
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(656, 48)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(48, 23)
        Me.btnFind.TabIndex = 7
        Me.btnFind.Text = "Find"
        '
        'findTo
        '
        Me.findTo.Location = New System.Drawing.Point(470, 48)
        Me.findTo.Name = "findTo"
        Me.findTo.Size = New System.Drawing.Size(180, 21)
        Me.findTo.TabIndex = 6
        '
        'ToLabel
        '
        Me.ToLabel.Location = New System.Drawing.Point(445, 48)
        Me.ToLabel.Name = "ToLabel"
        Me.ToLabel.Size = New System.Drawing.Size(25, 19)
        Me.ToLabel.TabIndex = 5
        Me.ToLabel.Text = "To"
        Me.ToLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MIQBItemFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(720, 446)
        Me.Controls.Add(Me.ToLabel)
        Me.Controls.Add(Me.findTo)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.findText)
        Me.Controls.Add(Me.findType)
        Me.Controls.Add(Me.Label2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MIQBItemFinder"
        Me.Text = "QuickBooks Item Finder"
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.findType, 0)
        Me.Controls.SetChildIndex(Me.findText, 0)
        Me.Controls.SetChildIndex(Me.btnFind, 0)
        Me.Controls.SetChildIndex(Me.findTo, 0)
        Me.Controls.SetChildIndex(Me.ToLabel, 0)
        Me.Controls.SetChildIndex(Me.inventoryGrid, 0)
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.companyName, 0)
        Me.Controls.SetChildIndex(Me.btnImport, 0)
        Me.Controls.SetChildIndex(Me.templateItemId, 0)
        Me.Controls.SetChildIndex(Me.btnGetMore, 0)
        Me.Controls.SetChildIndex(Me.useTemplate, 0)
        Me.Controls.SetChildIndex(Me.btnSelectAll, 0)
        Me.Controls.SetChildIndex(Me.btnImportRange, 0)
        DirectCast(Me.templateItemId, System.ComponentModel.ISupportInitialize).EndInit()
        DirectCast(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        DirectCast(Me.inventoryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        DirectCast(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).EndInit()
        DirectCast(Me.MiSourceComponent2, System.ComponentModel.ISupportInitialize).EndInit()
        DirectCast(Me.findType, System.ComponentModel.ISupportInitialize).EndInit()
        DirectCast(Me.findText, System.ComponentModel.ISupportInitialize).EndInit()
        DirectCast(Me.findTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
