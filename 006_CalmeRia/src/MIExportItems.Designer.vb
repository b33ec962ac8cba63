Partial Class MIExportItems
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIExportItems))
        Dim MyStructureClass1 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass
        Dim MyStructureClass2 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.MiSourceComponent1 = New IxviLor.Client.MISourceComponent.MISourceComponent(Me.components)
        Me.ItemsDataGrid = New IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
        Me.btnExport = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.ItemsFindToolbar = New IxviLor.NetControlLibrary.FindToolbar
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnFindInQB = New Infragistics.Win.Misc.UltraButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSelectAll = New Infragistics.Win.Misc.UltraButton
        Me.chkOnlySHowNonMapped = New System.Windows.Forms.CheckBox
        Me.showItems = New System.Windows.Forms.RadioButton
        Me.showBOMParts = New System.Windows.Forms.RadioButton
        Me.chkUpdateExistingItems = New System.Windows.Forms.CheckBox
        Me.templateItem = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ItemsDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MiSourceComponent1
        '
        Me.MiSourceComponent1.DVSettings = ""
        MyStructureClass1.ImplicitList = ""
        MyStructureClass1.IsReadOnly = True
        MyStructureClass1.KeyIndex = 0
        MyStructureClass1.KeyOrder = True
        MyStructureClass1.PageSize = -100
        MyStructureClass1.TableFilter = Nothing
        MyStructureClass1.TableName = "MIITEM"
        MyStructureClass2.ImplicitList = "partId@MIITEM>status;partId@MIITEM>type;partId@MIITEM>uOfM;partId@MIITEM>pick;" & _
            "partId@MIITEM>descr;partId@MIITEM>sales;partId@MIITEM>ref"
        MyStructureClass2.IsReadOnly = True
        MyStructureClass2.KeyIndex = 0
        MyStructureClass2.KeyOrder = True
        MyStructureClass2.PageSize = -100
        MyStructureClass2.TableFilter = Nothing
        MyStructureClass2.TableName = "MIBOMD"
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass1)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass2)
        Me.MiSourceComponent1.Name = "MiSourceComponent1"
        '
        'ItemsDataGrid
        '
        Me.ItemsDataGrid.AllowDeleteByKey = False
        Me.ItemsDataGrid.AllowNewRow = False
        Me.ItemsDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemsDataGrid.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControlOnLastCell
        Me.ItemsDataGrid.Location = New System.Drawing.Point(16, 50)
        Me.ItemsDataGrid.Name = "ItemsDataGrid"
        Me.ItemsDataGrid.Size = New System.Drawing.Size(680, 316)
        Me.ItemsDataGrid.TabIndex = 0
        Me.ItemsDataGrid.Text = "Select Items to Export"
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(296, 460)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 1
        Me.btnExport.Text = "Export"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(616, 460)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Done"
        '
        'ItemsFindToolbar
        '
        Me.ItemsFindToolbar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemsFindToolbar.BackColor = System.Drawing.SystemColors.Control
        Me.ItemsFindToolbar.Count = 0
        Me.ItemsFindToolbar.DataSource = Nothing
        Me.ItemsFindToolbar.Grid = Nothing
        Me.ItemsFindToolbar.Location = New System.Drawing.Point(16, 16)
        Me.ItemsFindToolbar.Name = "ItemsFindToolbar"
        Me.ItemsFindToolbar.Size = New System.Drawing.Size(680, 36)
        Me.ItemsFindToolbar.Stacked = False
        Me.ItemsFindToolbar.TabIndex = 3
        Me.ItemsFindToolbar.TableName = Nothing
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(160, 402)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(233, 23)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Item to use as Template"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFindInQB
        '
        Me.btnFindInQB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.Image = CType(resources.GetObject("Appearance1.Image"), Object)
        Me.btnFindInQB.Appearance = Appearance1
        Me.btnFindInQB.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnFindInQB.ButtonStyle = CType(9, Infragistics.Win.UIElementButtonStyle)
        Me.btnFindInQB.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFindInQB.Location = New System.Drawing.Point(620, 401)
        Me.btnFindInQB.Name = "btnFindInQB"
        Me.btnFindInQB.Size = New System.Drawing.Size(24, 24)
        Me.btnFindInQB.TabIndex = 33
        Me.btnFindInQB.TabStop = False
        Me.ToolTip1.SetToolTip(Me.btnFindInQB, "Find in Accounting software")
        Me.btnFindInQB.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.Location = New System.Drawing.Point(16, 372)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(64, 23)
        Me.btnSelectAll.TabIndex = 34
        Me.btnSelectAll.Text = "Select All"
        '
        'chkOnlySHowNonMapped
        '
        Me.chkOnlySHowNonMapped.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnlySHowNonMapped.Checked = True
        Me.chkOnlySHowNonMapped.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOnlySHowNonMapped.Location = New System.Drawing.Point(160, 372)
        Me.chkOnlySHowNonMapped.Name = "chkOnlySHowNonMapped"
        Me.chkOnlySHowNonMapped.Size = New System.Drawing.Size(184, 24)
        Me.chkOnlySHowNonMapped.TabIndex = 35
        Me.chkOnlySHowNonMapped.Text = "Only Show Non-Mapped Items"
        '
        'showItems
        '
        Me.showItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.showItems.Checked = True
        Me.showItems.Location = New System.Drawing.Point(392, 372)
        Me.showItems.Name = "showItems"
        Me.showItems.Size = New System.Drawing.Size(88, 24)
        Me.showItems.TabIndex = 36
        Me.showItems.TabStop = True
        Me.showItems.Text = "Show Items"
        '
        'showBOMParts
        '
        Me.showBOMParts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.showBOMParts.Location = New System.Drawing.Point(488, 372)
        Me.showBOMParts.Name = "showBOMParts"
        Me.showBOMParts.Size = New System.Drawing.Size(152, 24)
        Me.showBOMParts.TabIndex = 37
        Me.showBOMParts.Text = "Show BOM Components"
        '
        'chkUpdateExistingItems
        '
        Me.chkUpdateExistingItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUpdateExistingItems.Location = New System.Drawing.Point(160, 430)
        Me.chkUpdateExistingItems.Name = "chkUpdateExistingItems"
        Me.chkUpdateExistingItems.Size = New System.Drawing.Size(350, 24)
        Me.chkUpdateExistingItems.TabIndex = 38
        Me.chkUpdateExistingItems.Text = "Update existing items already in "
        '
        'templateItem
        '
        Me.templateItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.templateItem.DataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw
        Me.templateItem.DisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
        Me.templateItem.EditAs = CType(6, Infragistics.Win.UltraWinMaskedEdit.EditAsType)
        Me.templateItem.Location = New System.Drawing.Point(392, 404)
        Me.templateItem.Name = "templateItem"
        Me.templateItem.NonAutoSizeHeight = 20
        Me.templateItem.Size = New System.Drawing.Size(224, 20)
        Me.templateItem.TabIndex = 39
        '
        'MIExportItems
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(712, 498)
        Me.Controls.Add(Me.templateItem)
        Me.Controls.Add(Me.chkUpdateExistingItems)
        Me.Controls.Add(Me.showBOMParts)
        Me.Controls.Add(Me.showItems)
        Me.Controls.Add(Me.chkOnlySHowNonMapped)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnFindInQB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ItemsFindToolbar)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.ItemsDataGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MIExportItems"
        Me.Text = "Export IxviLor Manufacturing Items To "
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ItemsDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkUpdateExistingItems As System.Windows.Forms.CheckBox
    Friend WithEvents templateItem As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
    Friend WithEvents MiSourceComponent1 As IxviLor.Client.MISourceComponent.MISourceComponent
    Friend WithEvents ItemsDataGrid As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
    Friend WithEvents btnExport As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ItemsFindToolbar As IxviLor.NetControlLibrary.FindToolbar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnFindInQB As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnSelectAll As Infragistics.Win.Misc.UltraButton
    Friend WithEvents chkOnlySHowNonMapped As System.Windows.Forms.CheckBox
    Friend WithEvents showItems As System.Windows.Forms.RadioButton
    Friend WithEvents showBOMParts As System.Windows.Forms.RadioButton

End Class
