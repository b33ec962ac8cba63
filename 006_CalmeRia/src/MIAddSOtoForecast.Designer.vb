<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIAddSOtoForecast
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIAddSOtoForecast))
        Dim MyStructureClass1 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass2 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Me.forecastDescr = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.toSORef = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.fromSORef = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.toOrderDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor()
        Me.fromOrderDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnAdd = New Infragistics.Win.Misc.UltraButton()
        Me.UltraButton1 = New Infragistics.Win.Misc.UltraButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbLocId = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.filterDisplay = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.useAllItems = New System.Windows.Forms.RadioButton()
        Me.useItemRange = New System.Windows.Forms.RadioButton()
        Me.UseItemFilter = New System.Windows.Forms.RadioButton()
        Me.btnSetItemFilter = New Infragistics.Win.Misc.UltraButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.qtyScale = New Infragistics.Win.UltraWinEditors.UltraNumericEditor()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.offsetUnit = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.baseOffset = New Infragistics.Win.UltraWinEditors.UltraNumericEditor()
        Me.salesLocGroup = New System.Windows.Forms.GroupBox()
        Me.salesLocsList = New System.Windows.Forms.CheckedListBox()
        Me.toItem = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.MiSourceComponent1 = New IxviLor.Client.MISourceComponent.MISourceComponent(Me.components)
        Me.fromItem = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.forecastNo = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.grpInclude = New System.Windows.Forms.GroupBox()
        Me.salesTransactionTypesList = New System.Windows.Forms.CheckedListBox()
        CType(Me.forecastDescr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.toSORef, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fromSORef, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.toOrderDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fromOrderDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.cmbLocId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.filterDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.qtyScale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.offsetUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.baseOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.salesLocGroup.SuspendLayout()
        CType(Me.toItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fromItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.forecastNo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInclude.SuspendLayout()
        Me.SuspendLayout()
        '
        'forecastDescr
        '
        Me.forecastDescr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.forecastDescr.Enabled = False
        Me.forecastDescr.Location = New System.Drawing.Point(160, 11)
        Me.forecastDescr.Name = "forecastDescr"
        Me.forecastDescr.Size = New System.Drawing.Size(475, 21)
        Me.forecastDescr.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.toSORef)
        Me.GroupBox1.Controls.Add(Me.fromSORef)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(307, 50)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Invoice Reference Range"
        '
        'toSORef
        '
        Me.toSORef.Location = New System.Drawing.Point(185, 19)
        Me.toSORef.MaxLength = 60
        Me.toSORef.Name = "toSORef"
        Me.toSORef.Size = New System.Drawing.Size(100, 21)
        Me.toSORef.TabIndex = 1
        '
        'fromSORef
        '
        Me.fromSORef.Location = New System.Drawing.Point(53, 19)
        Me.fromSORef.MaxLength = 60
        Me.fromSORef.Name = "fromSORef"
        Me.fromSORef.Size = New System.Drawing.Size(100, 21)
        Me.fromSORef.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(159, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "To"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "From"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.toOrderDate)
        Me.GroupBox2.Controls.Add(Me.fromOrderDate)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 94)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(307, 56)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Invoice Date Range"
        '
        'toOrderDate
        '
        Me.toOrderDate.Location = New System.Drawing.Point(195, 20)
        Me.toOrderDate.Name = "toOrderDate"
        Me.toOrderDate.Size = New System.Drawing.Size(87, 21)
        Me.toOrderDate.TabIndex = 1
        '
        'fromOrderDate
        '
        Me.fromOrderDate.Location = New System.Drawing.Point(55, 19)
        Me.fromOrderDate.Name = "fromOrderDate"
        Me.fromOrderDate.Size = New System.Drawing.Size(88, 21)
        Me.fromOrderDate.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(169, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(20, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "To"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "From"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(222, 497)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 8
        Me.btnAdd.Text = "Retrieve"
        '
        'UltraButton1
        '
        Me.UltraButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UltraButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.UltraButton1.Location = New System.Drawing.Point(350, 497)
        Me.UltraButton1.Name = "UltraButton1"
        Me.UltraButton1.Size = New System.Drawing.Size(75, 23)
        Me.UltraButton1.TabIndex = 9
        Me.UltraButton1.Text = "Cancel"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.cmbLocId)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.filterDisplay)
        Me.GroupBox3.Controls.Add(Me.useAllItems)
        Me.GroupBox3.Controls.Add(Me.toItem)
        Me.GroupBox3.Controls.Add(Me.fromItem)
        Me.GroupBox3.Controls.Add(Me.useItemRange)
        Me.GroupBox3.Controls.Add(Me.UseItemFilter)
        Me.GroupBox3.Controls.Add(Me.btnSetItemFilter)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 268)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(623, 152)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Manufacturing Criteria"
        '
        'cmbLocId
        '
        Me.cmbLocId.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cmbLocId.Location = New System.Drawing.Point(116, 117)
        Me.cmbLocId.Name = "cmbLocId"
        Me.cmbLocId.Size = New System.Drawing.Size(110, 21)
        Me.cmbLocId.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(34, 121)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Location No."
        '
        'filterDisplay
        '
        Me.filterDisplay.AcceptsReturn = True
        Me.filterDisplay.Location = New System.Drawing.Point(245, 83)
        Me.filterDisplay.Multiline = True
        Me.filterDisplay.Name = "filterDisplay"
        Me.filterDisplay.ReadOnly = True
        Me.filterDisplay.Scrollbars = System.Windows.Forms.ScrollBars.Vertical
        Me.filterDisplay.Size = New System.Drawing.Size(353, 59)
        Me.filterDisplay.TabIndex = 6
        '
        'useAllItems
        '
        Me.useAllItems.AutoSize = True
        Me.useAllItems.Checked = True
        Me.useAllItems.Location = New System.Drawing.Point(18, 29)
        Me.useAllItems.Name = "useAllItems"
        Me.useAllItems.Size = New System.Drawing.Size(64, 17)
        Me.useAllItems.TabIndex = 0
        Me.useAllItems.TabStop = True
        Me.useAllItems.Text = "All Items"
        Me.useAllItems.UseVisualStyleBackColor = True
        '
        'useItemRange
        '
        Me.useItemRange.AutoSize = True
        Me.useItemRange.Location = New System.Drawing.Point(18, 58)
        Me.useItemRange.Name = "useItemRange"
        Me.useItemRange.Size = New System.Drawing.Size(102, 17)
        Me.useItemRange.TabIndex = 1
        Me.useItemRange.Text = "Use Item Range"
        Me.useItemRange.UseVisualStyleBackColor = True
        '
        'UseItemFilter
        '
        Me.UseItemFilter.AutoSize = True
        Me.UseItemFilter.Location = New System.Drawing.Point(18, 87)
        Me.UseItemFilter.Name = "UseItemFilter"
        Me.UseItemFilter.Size = New System.Drawing.Size(92, 17)
        Me.UseItemFilter.TabIndex = 2
        Me.UseItemFilter.Text = "Use Item Filter"
        Me.UseItemFilter.UseVisualStyleBackColor = True
        '
        'btnSetItemFilter
        '
        Me.btnSetItemFilter.Location = New System.Drawing.Point(116, 84)
        Me.btnSetItemFilter.Name = "btnSetItemFilter"
        Me.btnSetItemFilter.Size = New System.Drawing.Size(110, 23)
        Me.btnSetItemFilter.TabIndex = 5
        Me.btnSetItemFilter.Text = "Set Filter Criteria..."
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.qtyScale)
        Me.GroupBox5.Controls.Add(Me.UltraLabel1)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.offsetUnit)
        Me.GroupBox5.Controls.Add(Me.baseOffset)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 426)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(623, 65)
        Me.GroupBox5.TabIndex = 7
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Adjustments"
        '
        'qtyScale
        '
        Me.qtyScale.Location = New System.Drawing.Point(116, 28)
        Me.qtyScale.MaskInput = "+n,nnn.nnnnn"
        Me.qtyScale.Name = "qtyScale"
        Me.qtyScale.NumericType = Infragistics.Win.UltraWinEditors.NumericType.[Double]
        Me.qtyScale.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.qtyScale.Size = New System.Drawing.Size(73, 21)
        Me.qtyScale.TabIndex = 1
        Me.qtyScale.Value = 1.0R
        '
        'UltraLabel1
        '
        Me.UltraLabel1.Location = New System.Drawing.Point(18, 33)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(100, 23)
        Me.UltraLabel1.TabIndex = 0
        Me.UltraLabel1.Text = "Scale Quantity By"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(298, 33)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Offset Dates By"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'offsetUnit
        '
        Me.offsetUnit.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem1.DataValue = "Days"
        ValueListItem1.DisplayText = "Days"
        ValueListItem2.DataValue = "Weeks"
        ValueListItem2.DisplayText = "Weeks"
        ValueListItem3.DataValue = "Months"
        ValueListItem3.DisplayText = "Months"
        ValueListItem4.DataValue = "Years"
        ValueListItem4.DisplayText = "Years"
        Me.offsetUnit.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2, ValueListItem3, ValueListItem4})
        Me.offsetUnit.Location = New System.Drawing.Point(428, 28)
        Me.offsetUnit.Name = "offsetUnit"
        Me.offsetUnit.Size = New System.Drawing.Size(67, 21)
        Me.offsetUnit.TabIndex = 4
        '
        'baseOffset
        '
        Me.baseOffset.Location = New System.Drawing.Point(385, 29)
        Me.baseOffset.MaskInput = "nnnn"
        Me.baseOffset.MaxValue = 9999
        Me.baseOffset.MinValue = -9999
        Me.baseOffset.Name = "baseOffset"
        Me.baseOffset.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.baseOffset.Size = New System.Drawing.Size(37, 21)
        Me.baseOffset.TabIndex = 3
        '
        'salesLocGroup
        '
        Me.salesLocGroup.Controls.Add(Me.salesLocsList)
        Me.salesLocGroup.Location = New System.Drawing.Point(328, 38)
        Me.salesLocGroup.Name = "salesLocGroup"
        Me.salesLocGroup.Size = New System.Drawing.Size(307, 224)
        Me.salesLocGroup.TabIndex = 5
        Me.salesLocGroup.TabStop = False
        Me.salesLocGroup.Text = "Sales Locations"
        '
        'salesLocsList
        '
        Me.salesLocsList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.salesLocsList.CheckOnClick = True
        Me.salesLocsList.FormattingEnabled = True
        Me.salesLocsList.Location = New System.Drawing.Point(22, 23)
        Me.salesLocsList.Name = "salesLocsList"
        Me.salesLocsList.Size = New System.Drawing.Size(260, 169)
        Me.salesLocsList.TabIndex = 0
        '
        'toItem
        '
        Me.toItem.AutoEndEdit = True
        Me.toItem.BackColor = System.Drawing.Color.Transparent
        Me.toItem.ControlInfo.ChildH = 20
        Me.toItem.ControlInfo.ChildW = 142
        Me.toItem.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.Text
        Me.toItem.ControlInfo.DataSource = "MiSourceComponent1"
        Me.toItem.ControlInfo.FieldName = "itemHi"
        Me.toItem.ControlInfo.LabelLength = 80
        Me.toItem.ControlInfo.ShowFinder = True
        Me.toItem.ControlInfo.ShowNav = True
        Me.toItem.ControlInfo.ShowNew = False
        Me.toItem.ControlInfo.TableName = "MIXCRU"
        Me.toItem.ControlInfoFinder.AlwaysHideInactiveRecords = False
        Me.toItem.ControlInfoFinder.DisplayFields = New String() {"itemId", "descr", "sales", "type", "status"}
        Me.toItem.ControlInfoFinder.EnableTogglingClosedOrders = True
        Me.toItem.ControlInfoFinder.FinderAllowNew = False
        Me.toItem.ControlInfoFinder.FinderDataTable = "MIITEM"
        Me.toItem.ControlInfoFinder.FinderFilter = ""
        Me.toItem.ControlInfoFinder.LookupFields = ""
        Me.toItem.ControlInfoFinder.OrderFields = Nothing
        Me.toItem.ControlInfoFinder.ReturnFields = Nothing
        Me.toItem.ControlInfoFinder.SearchFields = Nothing
        Me.toItem.ControlReadOnly = False
        Me.toItem.CurSource = Me.MiSourceComponent1
        Me.toItem.Filter = ""
        Me.toItem.Format = ""
        Me.toItem.LabelBackColor = System.Drawing.SystemColors.Control
        Me.toItem.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.toItem.LabelText = ""
        Me.toItem.Location = New System.Drawing.Point(371, 55)
        Me.toItem.Mask = ""
        Me.toItem.mBM = Nothing
        Me.toItem.Multiline = True
        Me.toItem.Name = "toItem"
        Me.toItem.PositiveValue = False
        Me.toItem.Size = New System.Drawing.Size(244, 20)
        Me.toItem.StoredInSrcCur = False
        Me.toItem.Symbol = ""
        Me.toItem.TabIndex = 4
        Me.toItem.VScrollBars = False
        '
        'MiSourceComponent1
        '
        Me.MiSourceComponent1.DVSettings = ""
        MyStructureClass1.ImplicitList = Nothing
        MyStructureClass1.IsReadOnly = True
        MyStructureClass1.KeyIndex = 0
        MyStructureClass1.KeyOrder = True
        MyStructureClass1.PageSize = -1
        MyStructureClass1.TableFilter = Nothing
        MyStructureClass1.TableName = "MIDLOC"
        MyStructureClass2.ImplicitList = Nothing
        MyStructureClass2.IsReadOnly = True
        MyStructureClass2.KeyIndex = 0
        MyStructureClass2.KeyOrder = True
        MyStructureClass2.PageSize = 1
        MyStructureClass2.TableFilter = Nothing
        MyStructureClass2.TableName = "MIXCRU"
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass1)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass2)
        Me.MiSourceComponent1.Name = "MiSourceComponent1"
        '
        'fromItem
        '
        Me.fromItem.AutoEndEdit = True
        Me.fromItem.BackColor = System.Drawing.Color.Transparent
        Me.fromItem.ControlInfo.ChildH = 20
        Me.fromItem.ControlInfo.ChildW = 147
        Me.fromItem.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.Text
        Me.fromItem.ControlInfo.DataSource = "MiSourceComponent1"
        Me.fromItem.ControlInfo.FieldName = "itemLo"
        Me.fromItem.ControlInfo.LabelLength = 80
        Me.fromItem.ControlInfo.ShowFinder = True
        Me.fromItem.ControlInfo.ShowNav = True
        Me.fromItem.ControlInfo.ShowNew = False
        Me.fromItem.ControlInfo.TableName = "MIXCRU"
        Me.fromItem.ControlInfoFinder.AlwaysHideInactiveRecords = False
        Me.fromItem.ControlInfoFinder.DisplayFields = New String() {"itemId", "descr", "sales", "type", "status"}
        Me.fromItem.ControlInfoFinder.EnableTogglingClosedOrders = True
        Me.fromItem.ControlInfoFinder.FinderAllowNew = False
        Me.fromItem.ControlInfoFinder.FinderDataTable = "MIITEM"
        Me.fromItem.ControlInfoFinder.FinderFilter = ""
        Me.fromItem.ControlInfoFinder.LookupFields = ""
        Me.fromItem.ControlInfoFinder.OrderFields = Nothing
        Me.fromItem.ControlInfoFinder.ReturnFields = Nothing
        Me.fromItem.ControlInfoFinder.SearchFields = Nothing
        Me.fromItem.ControlReadOnly = False
        Me.fromItem.CurSource = Me.MiSourceComponent1
        Me.fromItem.Filter = ""
        Me.fromItem.Format = ""
        Me.fromItem.LabelBackColor = System.Drawing.SystemColors.Control
        Me.fromItem.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fromItem.LabelText = ""
        Me.fromItem.Location = New System.Drawing.Point(116, 56)
        Me.fromItem.Mask = ""
        Me.fromItem.mBM = Nothing
        Me.fromItem.Multiline = True
        Me.fromItem.Name = "fromItem"
        Me.fromItem.PositiveValue = False
        Me.fromItem.Size = New System.Drawing.Size(249, 20)
        Me.fromItem.StoredInSrcCur = False
        Me.fromItem.Symbol = ""
        Me.fromItem.TabIndex = 3
        Me.fromItem.VScrollBars = False
        '
        'forecastNo
        '
        Me.forecastNo.AutoEndEdit = True
        Me.forecastNo.BackColor = System.Drawing.Color.Transparent
        Me.forecastNo.ControlInfo.ChildH = 20
        Me.forecastNo.ControlInfo.ChildW = 62
        Me.forecastNo.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.Numeric
        Me.forecastNo.ControlInfo.DataSource = ""
        Me.forecastNo.ControlInfo.FieldName = ""
        Me.forecastNo.ControlInfo.LabelLength = 80
        Me.forecastNo.ControlInfo.ShowFinder = False
        Me.forecastNo.ControlInfo.ShowNav = True
        Me.forecastNo.ControlInfo.ShowNew = False
        Me.forecastNo.ControlInfo.TableName = ""
        Me.forecastNo.ControlInfoFinder.AlwaysHideInactiveRecords = False
        Me.forecastNo.ControlInfoFinder.DisplayFields = Nothing
        Me.forecastNo.ControlInfoFinder.EnableTogglingClosedOrders = True
        Me.forecastNo.ControlInfoFinder.FinderAllowNew = False
        Me.forecastNo.ControlInfoFinder.FinderDataTable = ""
        Me.forecastNo.ControlInfoFinder.FinderFilter = ""
        Me.forecastNo.ControlInfoFinder.LookupFields = ""
        Me.forecastNo.ControlInfoFinder.OrderFields = Nothing
        Me.forecastNo.ControlInfoFinder.ReturnFields = Nothing
        Me.forecastNo.ControlInfoFinder.SearchFields = Nothing
        Me.forecastNo.ControlReadOnly = False
        Me.forecastNo.CurSource = Nothing
        Me.forecastNo.Enabled = False
        Me.forecastNo.Filter = ""
        Me.forecastNo.Format = ""
        Me.forecastNo.LabelBackColor = System.Drawing.Color.Empty
        Me.forecastNo.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.forecastNo.LabelText = "Batch No."
        Me.forecastNo.Location = New System.Drawing.Point(12, 12)
        Me.forecastNo.Mask = ""
        Me.forecastNo.mBM = Nothing
        Me.forecastNo.Multiline = False
        Me.forecastNo.Name = "forecastNo"
        Me.forecastNo.PositiveValue = False
        Me.forecastNo.Size = New System.Drawing.Size(142, 20)
        Me.forecastNo.StoredInSrcCur = False
        Me.forecastNo.Symbol = ""
        Me.forecastNo.TabIndex = 0
        Me.forecastNo.UseLabelText = True
        Me.forecastNo.VScrollBars = False
        '
        'grpInclude
        '
        Me.grpInclude.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpInclude.Controls.Add(Me.salesTransactionTypesList)
        Me.grpInclude.Location = New System.Drawing.Point(12, 161)
        Me.grpInclude.Name = "grpInclude"
        Me.grpInclude.Size = New System.Drawing.Size(307, 101)
        Me.grpInclude.TabIndex = 4
        Me.grpInclude.TabStop = False
        Me.grpInclude.Text = "Include"
        '
        'salesTransactionTypesList
        '
        Me.salesTransactionTypesList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.salesTransactionTypesList.CheckOnClick = True
        Me.salesTransactionTypesList.FormattingEnabled = True
        Me.salesTransactionTypesList.Location = New System.Drawing.Point(18, 20)
        Me.salesTransactionTypesList.Name = "salesTransactionTypesList"
        Me.salesTransactionTypesList.Size = New System.Drawing.Size(267, 64)
        Me.salesTransactionTypesList.TabIndex = 0
        '
        'MIAddSOtoForecast
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(647, 532)
        Me.Controls.Add(Me.grpInclude)
        Me.Controls.Add(Me.salesLocGroup)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.UltraButton1)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.forecastDescr)
        Me.Controls.Add(Me.forecastNo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MIAddSOtoForecast"
        Me.Text = "Retrieve Sales Forecast"
        CType(Me.forecastDescr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.toSORef, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fromSORef, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.toOrderDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fromOrderDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.cmbLocId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.filterDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.qtyScale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.offsetUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.baseOffset, System.ComponentModel.ISupportInitialize).EndInit()
        Me.salesLocGroup.ResumeLayout(False)
        CType(Me.toItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fromItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.forecastNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInclude.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents forecastNo As IxviLor.Client.MIEditControl.MIEditControl
    Friend WithEvents forecastDescr As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents toOrderDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents fromOrderDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents btnAdd As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraButton1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents MiSourceComponent1 As IxviLor.Client.MISourceComponent.MISourceComponent
    Friend WithEvents toSORef As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents fromSORef As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSetItemFilter As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UseItemFilter As System.Windows.Forms.RadioButton
    Friend WithEvents fromItem As IxviLor.Client.MIEditControl.MIEditControl
    Friend WithEvents useItemRange As System.Windows.Forms.RadioButton
    Friend WithEvents useAllItems As System.Windows.Forms.RadioButton
    Friend WithEvents toItem As IxviLor.Client.MIEditControl.MIEditControl
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents offsetUnit As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents baseOffset As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents filterDisplay As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents qtyScale As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents salesLocGroup As System.Windows.Forms.GroupBox
    Friend WithEvents salesLocsList As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmbLocId As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents grpInclude As System.Windows.Forms.GroupBox
    Friend WithEvents salesTransactionTypesList As System.Windows.Forms.CheckedListBox

End Class
