<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIAccountingItemFinder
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIAccountingItemFinder))
        Dim MyStructureClass1 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass
        Dim MyStructureClass2 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass
        Dim MyStructureClass3 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass
        Dim MyNameClass1 As IxviLor.Client.MISourceComponent.MyNameClass = New IxviLor.Client.MISourceComponent.MyNameClass
        Dim MyReadOnlyClass1 As IxviLor.Client.MISourceComponent.MyReadOnlyClass = New IxviLor.Client.MISourceComponent.MyReadOnlyClass
        Dim MyNameClass2 As IxviLor.Client.MISourceComponent.MyNameClass = New IxviLor.Client.MISourceComponent.MyNameClass
        Me.btnImportRange = New Infragistics.Win.Misc.UltraButton()
        Me.btnSelectAll = New Infragistics.Win.Misc.UltraButton()
        Me.useTemplate = New System.Windows.Forms.CheckBox()
        Me.btnGetMore = New Infragistics.Win.Misc.UltraButton()
        Me.templateItemId = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.MiSourceComponent1 = New IxviLor.Client.MISourceComponent.MISourceComponent(Me.components)
        Me.btnImport = New Infragistics.Win.Misc.UltraButton()
        Me.companyName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.btnSelect = New Infragistics.Win.Misc.UltraButton()
        Me.inventoryGrid = New IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid()
        Me.MiSourceComponent2 = New IxviLor.Client.MISourceComponent.MISourceComponent(Me.components)
        Me.cmbFromLocation = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblSalesLoc = New System.Windows.Forms.Label()
        CType(Me.templateItemId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.inventoryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFromLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnImportRange
        '
        Me.btnImportRange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportRange.Location = New System.Drawing.Point(376, 408)
        Me.btnImportRange.Name = "btnImportRange"
        Me.btnImportRange.Size = New System.Drawing.Size(94, 23)
        Me.btnImportRange.TabIndex = 27
        Me.btnImportRange.Text = "Import Range"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.Location = New System.Drawing.Point(86, 376)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(64, 23)
        Me.btnSelectAll.TabIndex = 21
        Me.btnSelectAll.Text = "Select All"
        '
        'useTemplate
        '
        Me.useTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.useTemplate.Location = New System.Drawing.Point(179, 377)
        Me.useTemplate.Name = "useTemplate"
        Me.useTemplate.Size = New System.Drawing.Size(16, 16)
        Me.useTemplate.TabIndex = 22
        '
        'btnGetMore
        '
        Me.btnGetMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGetMore.Location = New System.Drawing.Point(16, 376)
        Me.btnGetMore.Name = "btnGetMore"
        Me.btnGetMore.Size = New System.Drawing.Size(64, 23)
        Me.btnGetMore.TabIndex = 20
        Me.btnGetMore.Text = "Get More"
        '
        'templateItemId
        '
        Me.templateItemId.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.templateItemId.AutoEndEdit = True
        Me.templateItemId.BackColor = System.Drawing.Color.Transparent
        Me.templateItemId.ControlInfo.ChildH = 20
        Me.templateItemId.ControlInfo.ChildW = 142
        Me.templateItemId.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.TextBox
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
        Me.templateItemId.ControlReadOnly = False
        Me.templateItemId.CurSource = Me.MiSourceComponent1
        Me.templateItemId.Filter = ""
        Me.templateItemId.Format = ""
        Me.templateItemId.LabelBackColor = System.Drawing.SystemColors.Control
        Me.templateItemId.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.templateItemId.LabelText = "Use template Item No."
        Me.templateItemId.Location = New System.Drawing.Point(201, 376)
        Me.templateItemId.Mask = ""
        Me.templateItemId.mBM = Nothing
        Me.templateItemId.Multiline = True
        Me.templateItemId.Name = "templateItemId"
        Me.templateItemId.PositiveValue = False
        Me.templateItemId.Size = New System.Drawing.Size(282, 20)
        Me.templateItemId.StoredInSrcCur = False
        Me.templateItemId.Symbol = ""
        Me.templateItemId.TabIndex = 23
        Me.templateItemId.UseLabelText = True
        Me.templateItemId.VScrollBars = False
        '
        'MiSourceComponent1
        '
        Me.MiSourceComponent1.DVSettings = ""
        MyStructureClass1.ImplicitList = Nothing
        MyStructureClass1.IsReadOnly = True
        MyStructureClass1.KeyIndex = 0
        MyStructureClass1.KeyOrder = True
        MyStructureClass1.PageSize = 1
        MyStructureClass1.TableFilter = Nothing
        MyStructureClass1.TableName = "MIITEM"
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass1)
        Me.MiSourceComponent1.Name = "MiSourceComponent1"
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(224, 408)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(94, 23)
        Me.btnImport.TabIndex = 24
        Me.btnImport.Text = "Import Selected"
        '
        'companyName
        '
        Me.companyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.companyName.Location = New System.Drawing.Point(136, 16)
        Me.companyName.Name = "companyName"
        Me.companyName.ReadOnly = True
        Me.companyName.Size = New System.Drawing.Size(568, 21)
        Me.companyName.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 23)
        Me.Label1.TabIndex = 17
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
        Me.btnCancel.TabIndex = 26
        Me.btnCancel.Text = "Cancel"
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.Location = New System.Drawing.Point(528, 408)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnSelect.TabIndex = 25
        Me.btnSelect.Text = "Select"
        '
        'inventoryGrid
        '
        Me.inventoryGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.inventoryGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.inventoryGrid.Location = New System.Drawing.Point(16, 80)
        Me.inventoryGrid.Name = "inventoryGrid"
        Me.inventoryGrid.Size = New System.Drawing.Size(688, 288)
        Me.inventoryGrid.TabIndex = 19
        Me.inventoryGrid.Text = "Accounting Inventory Items"
        '
        'MiSourceComponent2
        '
        Me.MiSourceComponent2.DVSettings = ""
        MyStructureClass2.ImplicitList = Nothing
        MyStructureClass2.IsReadOnly = True
        MyStructureClass2.KeyIndex = 0
        MyStructureClass2.KeyOrder = True
        MyStructureClass2.PageSize = 1
        MyStructureClass2.TableFilter = Nothing
        MyStructureClass2.TableName = "MIITEM"
        MyNameClass1.MyName = ""
        MyStructureClass3.ExpImplicitList.Add(MyNameClass1)
        MyReadOnlyClass1.ReadOnlyList = True
        MyStructureClass3.ExplicitIsReadOnly.Add(MyReadOnlyClass1)
        MyNameClass2.MyName = "MIBOMD"
        MyStructureClass3.ExplicitList.Add(MyNameClass2)
        MyStructureClass3.ImplicitList = Nothing
        MyStructureClass3.IsReadOnly = True
        MyStructureClass3.KeyIndex = 0
        MyStructureClass3.KeyOrder = True
        MyStructureClass3.PageSize = 1
        MyStructureClass3.TableFilter = Nothing
        MyStructureClass3.TableName = "MIBOMH"
        Me.MiSourceComponent2.ListCollection.Add(MyStructureClass2)
        Me.MiSourceComponent2.ListCollection.Add(MyStructureClass3)
        Me.MiSourceComponent2.Name = "MiSourceComponent2"
        '
        'cmbFromLocation
        '
        Me.cmbFromLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbFromLocation.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cmbFromLocation.Location = New System.Drawing.Point(567, 375)
        Me.cmbFromLocation.Name = "cmbFromLocation"
        Me.cmbFromLocation.Size = New System.Drawing.Size(137, 21)
        Me.cmbFromLocation.TabIndex = 53
        '
        'lblSalesLoc
        '
        Me.lblSalesLoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSalesLoc.AutoSize = True
        Me.lblSalesLoc.Location = New System.Drawing.Point(489, 380)
        Me.lblSalesLoc.Name = "lblSalesLoc"
        Me.lblSalesLoc.Size = New System.Drawing.Size(77, 13)
        Me.lblSalesLoc.TabIndex = 54
        Me.lblSalesLoc.Text = "Sales Location"
        '
        'MIAccountingItemFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(720, 446)
        Me.Controls.Add(Me.lblSalesLoc)
        Me.Controls.Add(Me.cmbFromLocation)
        Me.Controls.Add(Me.btnImportRange)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.useTemplate)
        Me.Controls.Add(Me.btnGetMore)
        Me.Controls.Add(Me.templateItemId)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.companyName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.inventoryGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MIAccountingItemFinder"
        Me.Text = "Accounting Item Finder"
        CType(Me.templateItemId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.inventoryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFromLocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents btnImportRange As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnSelectAll As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents useTemplate As System.Windows.Forms.CheckBox
    Protected Friend WithEvents btnGetMore As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents templateItemId As IxviLor.Client.MIEditControl.MIEditControl
    Protected Friend WithEvents btnImport As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents companyName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Protected Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnSelect As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents inventoryGrid As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
    Protected Friend WithEvents MiSourceComponent1 As IxviLor.Client.MISourceComponent.MISourceComponent
    Protected Friend WithEvents MiSourceComponent2 As IxviLor.Client.MISourceComponent.MISourceComponent
    Friend WithEvents cmbFromLocation As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblSalesLoc As System.Windows.Forms.Label
End Class
