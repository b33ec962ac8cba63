<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MISSAItemFinder
    Inherits MIAccountingItemFinder

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MISSAItemFinder))
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Me.btnFind = New Infragistics.Win.Misc.UltraButton()
        Me.findText = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.findType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.templateItemId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.inventoryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.findText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.findType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'templateItemId
        '
        Me.templateItemId.ControlInfo.ChildH = 20
        Me.templateItemId.ControlInfo.ChildW = 142
        Me.templateItemId.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.SingleLineText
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
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(478, 47)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(48, 23)
        Me.btnFind.TabIndex = 58
        Me.btnFind.Text = "Find"
        '
        'findText
        '
        Me.findText.Location = New System.Drawing.Point(254, 47)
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
        Me.findType.Location = New System.Drawing.Point(94, 47)
        Me.findType.Name = "findType"
        Me.findType.Size = New System.Drawing.Size(144, 21)
        Me.findType.TabIndex = 56
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(14, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 24)
        Me.Label2.TabIndex = 55
        Me.Label2.Text = "Find Item(s)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MISSAItemFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(720, 446)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.findText)
        Me.Controls.Add(Me.findType)
        Me.Controls.Add(Me.Label2)
        Me.Name = "MISSAItemFinder"
        Me.Text = "Sage 50 CAN Item Finder"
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
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.findType, 0)
        Me.Controls.SetChildIndex(Me.findText, 0)
        Me.Controls.SetChildIndex(Me.btnFind, 0)
        CType(Me.templateItemId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.inventoryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.findText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.findType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents btnFind As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents findText As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Protected Friend WithEvents findType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Protected Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
