Namespace GallaLio
Partial Class MIQueryBuilder
    Inherits MIFormEventsBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem11 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem12 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem13 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIQueryBuilder))
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem5 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem6 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem7 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem14 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem17 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem18 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem19 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem8 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem9 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem10 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem16 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem20 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem21 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem15 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem22 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem25 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem26 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem27 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem28 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem29 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem30 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem31 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem32 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem33 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem34 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem35 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem36 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem37 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ValueListItem23 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem24 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tlpClauseControls = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlClauseColumn1Controls = New System.Windows.Forms.Panel()
        Me.pnlAddRemoveExtraFieldsLeftSide = New System.Windows.Forms.Panel()
        Me.tlpAddRemoveExtraFieldsLeftSide = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlExtraComparisonFieldsLeftSide = New System.Windows.Forms.Panel()
        Me.tlpExtraComparisonFieldsLeftSide = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbExtraFieldsNumOperator = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.btnRemoveExtraComparisonField = New System.Windows.Forms.Button()
        Me.btnAddExtraComparisonField = New System.Windows.Forms.Button()
        Me.cmbFieldName = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.pnlClauseColumn2Controls = New System.Windows.Forms.Panel()
        Me.cmbNumOperator = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cmbStringOperator = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cmbChoiceOperator = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.pnlClauseColumn3Controls = New System.Windows.Forms.Panel()
        Me.cmbCompareType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cmbDateCompareType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.pnlClauseColumn4Controls = New System.Windows.Forms.Panel()
        Me.cmbRelativeDateSpan = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cmbReportParamFromTo = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.testNumValue = New Infragistics.Win.UltraWinEditors.UltraNumericEditor()
        Me.cmbFieldName2 = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.relativeDateValue = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit()
        Me.cmbTestChoice = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.datePicker = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor()
        Me.todayLabel = New System.Windows.Forms.Label()
        Me.testValue = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit()
        Me.btnFinder = New Infragistics.Win.Misc.UltraButton()
        Me.cmbReportParamNames = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cmbBoolChoice = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.btnEditFields = New Infragistics.Win.Misc.UltraButton()
        Me.btnAdd = New Infragistics.Win.Misc.UltraButton()
        Me.btnModify = New Infragistics.Win.Misc.UltraButton()
        Me.btnDone = New Infragistics.Win.Misc.UltraButton()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.queryFilter = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.btnNOT = New Infragistics.Win.Misc.UltraButton()
        Me.btnOR = New Infragistics.Win.Misc.UltraButton()
        Me.btnAND = New Infragistics.Win.Misc.UltraButton()
        Me.btnRemove = New Infragistics.Win.Misc.UltraButton()
        Me.btnIndentOut = New Infragistics.Win.Misc.UltraButton()
        Me.btnIndentIn = New Infragistics.Win.Misc.UltraButton()
        Me.btnMoveDown = New Infragistics.Win.Misc.UltraButton()
        Me.btnMoveUp = New Infragistics.Win.Misc.UltraButton()
        Me.criteriaItems = New System.Windows.Forms.ListBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.btnExport = New Infragistics.Win.Misc.UltraButton()
        Me.btnImport = New Infragistics.Win.Misc.UltraButton()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnBack = New Infragistics.Win.Misc.UltraButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1.SuspendLayout()
        Me.tlpClauseControls.SuspendLayout()
        Me.pnlClauseColumn1Controls.SuspendLayout()
        Me.pnlAddRemoveExtraFieldsLeftSide.SuspendLayout()
        Me.tlpAddRemoveExtraFieldsLeftSide.SuspendLayout()
        Me.pnlExtraComparisonFieldsLeftSide.SuspendLayout()
        Me.tlpExtraComparisonFieldsLeftSide.SuspendLayout()
        CType(Me.cmbExtraFieldsNumOperator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFieldName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlClauseColumn2Controls.SuspendLayout()
        CType(Me.cmbNumOperator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbStringOperator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbChoiceOperator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlClauseColumn3Controls.SuspendLayout()
        CType(Me.cmbCompareType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDateCompareType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlClauseColumn4Controls.SuspendLayout()
        CType(Me.cmbRelativeDateSpan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbReportParamFromTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.testNumValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFieldName2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTestChoice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datePicker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbReportParamNames, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbBoolChoice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.queryFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tlpClauseControls)
        Me.GroupBox1.Controls.Add(Me.btnEditFields)
        Me.GroupBox1.Controls.Add(Me.btnAdd)
        Me.GroupBox1.Controls.Add(Me.btnModify)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(774, 148)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Clause"
        '
        'tlpClauseControls
        '
        Me.tlpClauseControls.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpClauseControls.ColumnCount = 4
        Me.tlpClauseControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 54.0!))
        Me.tlpClauseControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 115.0!))
        Me.tlpClauseControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 115.0!))
        Me.tlpClauseControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 46.0!))
        Me.tlpClauseControls.Controls.Add(Me.pnlClauseColumn1Controls, 0, 0)
        Me.tlpClauseControls.Controls.Add(Me.pnlClauseColumn2Controls, 1, 0)
        Me.tlpClauseControls.Controls.Add(Me.pnlClauseColumn3Controls, 2, 0)
        Me.tlpClauseControls.Controls.Add(Me.pnlClauseColumn4Controls, 3, 0)
        Me.tlpClauseControls.Location = New System.Drawing.Point(3, 16)
        Me.tlpClauseControls.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpClauseControls.Name = "tlpClauseControls"
        Me.tlpClauseControls.RowCount = 1
        Me.tlpClauseControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpClauseControls.Size = New System.Drawing.Size(768, 97)
        Me.tlpClauseControls.TabIndex = 31
        '
        'pnlClauseColumn1Controls
        '
        Me.pnlClauseColumn1Controls.Controls.Add(Me.pnlAddRemoveExtraFieldsLeftSide)
        Me.pnlClauseColumn1Controls.Controls.Add(Me.cmbFieldName)
        Me.pnlClauseColumn1Controls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlClauseColumn1Controls.Location = New System.Drawing.Point(0, 0)
        Me.pnlClauseColumn1Controls.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlClauseColumn1Controls.Name = "pnlClauseColumn1Controls"
        Me.pnlClauseColumn1Controls.Size = New System.Drawing.Size(290, 97)
        Me.pnlClauseColumn1Controls.TabIndex = 0
        '
        'pnlAddRemoveExtraFieldsLeftSide
        '
        Me.pnlAddRemoveExtraFieldsLeftSide.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAddRemoveExtraFieldsLeftSide.Controls.Add(Me.tlpAddRemoveExtraFieldsLeftSide)
        Me.pnlAddRemoveExtraFieldsLeftSide.Location = New System.Drawing.Point(-4, 26)
        Me.pnlAddRemoveExtraFieldsLeftSide.Name = "pnlAddRemoveExtraFieldsLeftSide"
        Me.pnlAddRemoveExtraFieldsLeftSide.Size = New System.Drawing.Size(294, 62)
        Me.pnlAddRemoveExtraFieldsLeftSide.TabIndex = 55
        '
        'tlpAddRemoveExtraFieldsLeftSide
        '
        Me.tlpAddRemoveExtraFieldsLeftSide.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpAddRemoveExtraFieldsLeftSide.ColumnCount = 1
        Me.tlpAddRemoveExtraFieldsLeftSide.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpAddRemoveExtraFieldsLeftSide.Controls.Add(Me.pnlExtraComparisonFieldsLeftSide, 0, 0)
        Me.tlpAddRemoveExtraFieldsLeftSide.Controls.Add(Me.btnAddExtraComparisonField, 0, 1)
        Me.tlpAddRemoveExtraFieldsLeftSide.Location = New System.Drawing.Point(0, 0)
        Me.tlpAddRemoveExtraFieldsLeftSide.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpAddRemoveExtraFieldsLeftSide.MinimumSize = New System.Drawing.Size(0, 25)
        Me.tlpAddRemoveExtraFieldsLeftSide.Name = "tlpAddRemoveExtraFieldsLeftSide"
        Me.tlpAddRemoveExtraFieldsLeftSide.RowCount = 2
        Me.tlpAddRemoveExtraFieldsLeftSide.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpAddRemoveExtraFieldsLeftSide.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.tlpAddRemoveExtraFieldsLeftSide.Size = New System.Drawing.Size(292, 57)
        Me.tlpAddRemoveExtraFieldsLeftSide.TabIndex = 31
        Me.tlpAddRemoveExtraFieldsLeftSide.Visible = False
        '
        'pnlExtraComparisonFieldsLeftSide
        '
        Me.pnlExtraComparisonFieldsLeftSide.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlExtraComparisonFieldsLeftSide.AutoScroll = True
        Me.pnlExtraComparisonFieldsLeftSide.AutoSize = True
        Me.pnlExtraComparisonFieldsLeftSide.Controls.Add(Me.tlpExtraComparisonFieldsLeftSide)
        Me.pnlExtraComparisonFieldsLeftSide.Location = New System.Drawing.Point(0, 0)
        Me.pnlExtraComparisonFieldsLeftSide.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlExtraComparisonFieldsLeftSide.Name = "pnlExtraComparisonFieldsLeftSide"
        Me.pnlExtraComparisonFieldsLeftSide.Size = New System.Drawing.Size(292, 30)
        Me.pnlExtraComparisonFieldsLeftSide.TabIndex = 56
        '
        'tlpExtraComparisonFieldsLeftSide
        '
        Me.tlpExtraComparisonFieldsLeftSide.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpExtraComparisonFieldsLeftSide.ColumnCount = 3
        Me.tlpExtraComparisonFieldsLeftSide.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpExtraComparisonFieldsLeftSide.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 42.0!))
        Me.tlpExtraComparisonFieldsLeftSide.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpExtraComparisonFieldsLeftSide.Controls.Add(Me.cmbExtraFieldsNumOperator, 1, 0)
        Me.tlpExtraComparisonFieldsLeftSide.Controls.Add(Me.btnRemoveExtraComparisonField, 0, 0)
        Me.tlpExtraComparisonFieldsLeftSide.Location = New System.Drawing.Point(3, 3)
        Me.tlpExtraComparisonFieldsLeftSide.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpExtraComparisonFieldsLeftSide.Name = "tlpExtraComparisonFieldsLeftSide"
        Me.tlpExtraComparisonFieldsLeftSide.RowCount = 1
        Me.tlpExtraComparisonFieldsLeftSide.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.tlpExtraComparisonFieldsLeftSide.Size = New System.Drawing.Size(289, 27)
        Me.tlpExtraComparisonFieldsLeftSide.TabIndex = 55
        '
        'cmbExtraFieldsNumOperator
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Me.cmbExtraFieldsNumOperator.Appearance = Appearance1
        Me.cmbExtraFieldsNumOperator.BackColor = System.Drawing.Color.Transparent
        Me.cmbExtraFieldsNumOperator.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem1.DataValue = "+"
        ValueListItem1.DisplayText = "+"
        ValueListItem11.DataValue = "-"
        ValueListItem11.DisplayText = "-"
        ValueListItem12.DataValue = "*"
        ValueListItem12.DisplayText = "×"
        ValueListItem13.DataValue = "/"
        ValueListItem13.DisplayText = "÷"
        Me.cmbExtraFieldsNumOperator.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem11, ValueListItem12, ValueListItem13})
        Me.cmbExtraFieldsNumOperator.LimitToList = True
        Me.cmbExtraFieldsNumOperator.Location = New System.Drawing.Point(31, 3)
        Me.cmbExtraFieldsNumOperator.Name = "cmbExtraFieldsNumOperator"
        Me.cmbExtraFieldsNumOperator.Size = New System.Drawing.Size(35, 21)
        Me.cmbExtraFieldsNumOperator.TabIndex = 56
        Me.cmbExtraFieldsNumOperator.Text = "+"
        Me.cmbExtraFieldsNumOperator.Visible = False
        '
        'btnRemoveExtraComparisonField
        '
        Me.btnRemoveExtraComparisonField.BackColor = System.Drawing.Color.Transparent
        Me.btnRemoveExtraComparisonField.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnRemoveExtraComparisonField.FlatAppearance.BorderSize = 0
        Me.btnRemoveExtraComparisonField.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveExtraComparisonField.ForeColor = System.Drawing.Color.Transparent
        Me.btnRemoveExtraComparisonField.Image = CType(resources.GetObject("btnRemoveExtraComparisonField.Image"), System.Drawing.Image)
        Me.btnRemoveExtraComparisonField.Location = New System.Drawing.Point(3, 3)
        Me.btnRemoveExtraComparisonField.Name = "btnRemoveExtraComparisonField"
        Me.btnRemoveExtraComparisonField.Size = New System.Drawing.Size(21, 21)
        Me.btnRemoveExtraComparisonField.TabIndex = 58
        Me.btnRemoveExtraComparisonField.UseVisualStyleBackColor = False
        Me.btnRemoveExtraComparisonField.Visible = False
        '
        'btnAddExtraComparisonField
        '
        Me.btnAddExtraComparisonField.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray
        Me.btnAddExtraComparisonField.FlatAppearance.BorderSize = 0
        Me.btnAddExtraComparisonField.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddExtraComparisonField.Image = CType(resources.GetObject("btnAddExtraComparisonField.Image"), System.Drawing.Image)
        Me.btnAddExtraComparisonField.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddExtraComparisonField.Location = New System.Drawing.Point(3, 33)
        Me.btnAddExtraComparisonField.Name = "btnAddExtraComparisonField"
        Me.btnAddExtraComparisonField.Size = New System.Drawing.Size(188, 21)
        Me.btnAddExtraComparisonField.TabIndex = 57
        Me.btnAddExtraComparisonField.Text = "Add extra field to comparison"
        Me.btnAddExtraComparisonField.UseVisualStyleBackColor = True
        '
        'cmbFieldName
        '
        Me.cmbFieldName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFieldName.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cmbFieldName.Location = New System.Drawing.Point(3, 3)
        Me.cmbFieldName.Name = "cmbFieldName"
        Me.cmbFieldName.Size = New System.Drawing.Size(281, 21)
        Me.cmbFieldName.TabIndex = 8
        '
        'pnlClauseColumn2Controls
        '
        Me.pnlClauseColumn2Controls.Controls.Add(Me.cmbNumOperator)
        Me.pnlClauseColumn2Controls.Controls.Add(Me.cmbStringOperator)
        Me.pnlClauseColumn2Controls.Controls.Add(Me.cmbChoiceOperator)
        Me.pnlClauseColumn2Controls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlClauseColumn2Controls.Location = New System.Drawing.Point(290, 0)
        Me.pnlClauseColumn2Controls.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlClauseColumn2Controls.Name = "pnlClauseColumn2Controls"
        Me.pnlClauseColumn2Controls.Size = New System.Drawing.Size(115, 97)
        Me.pnlClauseColumn2Controls.TabIndex = 1
        '
        'cmbNumOperator
        '
        Me.cmbNumOperator.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem2.DataValue = "="
        ValueListItem2.DisplayText = "="
        ValueListItem3.DataValue = ">"
        ValueListItem3.DisplayText = ">"
        ValueListItem4.DataValue = "<"
        ValueListItem4.DisplayText = "<"
        ValueListItem5.DataValue = ">="
        ValueListItem5.DisplayText = ">="
        ValueListItem6.DataValue = "<="
        ValueListItem6.DisplayText = "<="
        ValueListItem7.DataValue = "<>"
        ValueListItem7.DisplayText = "Not ="
        Me.cmbNumOperator.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem2, ValueListItem3, ValueListItem4, ValueListItem5, ValueListItem6, ValueListItem7})
        Me.cmbNumOperator.Location = New System.Drawing.Point(2, 3)
        Me.cmbNumOperator.Name = "cmbNumOperator"
        Me.cmbNumOperator.Size = New System.Drawing.Size(88, 21)
        Me.cmbNumOperator.TabIndex = 9
        Me.cmbNumOperator.Text = ">"
        '
        'cmbStringOperator
        '
        Me.cmbStringOperator.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem14.DataValue = "="
        ValueListItem14.DisplayText = "="
        ValueListItem17.DataValue = "Contains"
        ValueListItem17.DisplayText = "Contains"
        ValueListItem18.DataValue = "DoesNotContain"
        ValueListItem18.DisplayText = "Does Not Contain"
        ValueListItem19.DataValue = "StartsWith"
        ValueListItem19.DisplayText = "Starts With"
        ValueListItem8.DataValue = "<>"
        ValueListItem8.DisplayText = "Not ="
        ValueListItem9.DataValue = ">"
        ValueListItem9.DisplayText = ">"
        ValueListItem10.DataValue = "<"
        ValueListItem10.DisplayText = "<"
        ValueListItem16.DataValue = ">="
        ValueListItem16.DisplayText = ">="
        ValueListItem20.DataValue = "<="
        ValueListItem20.DisplayText = "<="
        ValueListItem21.DataValue = "IS NOT NULL"
        ValueListItem21.DisplayText = "Exists"
        ValueListItem15.DataValue = "IS NULL"
        ValueListItem15.DisplayText = "Does Not Exist"
        Me.cmbStringOperator.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem14, ValueListItem17, ValueListItem18, ValueListItem19, ValueListItem8, ValueListItem9, ValueListItem10, ValueListItem16, ValueListItem20, ValueListItem21, ValueListItem15})
        Me.cmbStringOperator.Location = New System.Drawing.Point(2, 26)
        Me.cmbStringOperator.MaxDropDownItems = 11
        Me.cmbStringOperator.Name = "cmbStringOperator"
        Me.cmbStringOperator.Size = New System.Drawing.Size(112, 21)
        Me.cmbStringOperator.TabIndex = 10
        '
        'cmbChoiceOperator
        '
        Me.cmbChoiceOperator.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem22.DataValue = "="
        ValueListItem22.DisplayText = "Is"
        ValueListItem25.DataValue = "<>"
        ValueListItem25.DisplayText = "Is Not"
        Me.cmbChoiceOperator.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem22, ValueListItem25})
        Me.cmbChoiceOperator.Location = New System.Drawing.Point(2, 49)
        Me.cmbChoiceOperator.Name = "cmbChoiceOperator"
        Me.cmbChoiceOperator.Size = New System.Drawing.Size(88, 21)
        Me.cmbChoiceOperator.TabIndex = 11
        Me.cmbChoiceOperator.Text = "Is"
        '
        'pnlClauseColumn3Controls
        '
        Me.pnlClauseColumn3Controls.Controls.Add(Me.cmbCompareType)
        Me.pnlClauseColumn3Controls.Controls.Add(Me.cmbDateCompareType)
        Me.pnlClauseColumn3Controls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlClauseColumn3Controls.Location = New System.Drawing.Point(405, 0)
        Me.pnlClauseColumn3Controls.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlClauseColumn3Controls.Name = "pnlClauseColumn3Controls"
        Me.pnlClauseColumn3Controls.Size = New System.Drawing.Size(115, 97)
        Me.pnlClauseColumn3Controls.TabIndex = 2
        '
        'cmbCompareType
        '
        Me.cmbCompareType.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem26.DataValue = "Value"
        ValueListItem26.DisplayText = "Value"
        ValueListItem27.DataValue = "OtherField"
        ValueListItem27.DisplayText = "Field"
        ValueListItem28.DataValue = "CurrentUser"
        ValueListItem28.DisplayText = "Current User"
        Me.cmbCompareType.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem26, ValueListItem27, ValueListItem28})
        Me.cmbCompareType.Location = New System.Drawing.Point(1, 3)
        Me.cmbCompareType.Name = "cmbCompareType"
        Me.cmbCompareType.Size = New System.Drawing.Size(112, 21)
        Me.cmbCompareType.TabIndex = 19
        Me.cmbCompareType.Text = "Value"
        '
        'cmbDateCompareType
        '
        Me.cmbDateCompareType.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem29.DataValue = "Value"
        ValueListItem29.DisplayText = "Specific Date"
        ValueListItem30.DataValue = "RelativeDate"
        ValueListItem30.DisplayText = "Relative Date"
        ValueListItem31.DataValue = "OtherField"
        ValueListItem31.DisplayText = "Field"
        Me.cmbDateCompareType.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem29, ValueListItem30, ValueListItem31})
        Me.cmbDateCompareType.Location = New System.Drawing.Point(1, 26)
        Me.cmbDateCompareType.Name = "cmbDateCompareType"
        Me.cmbDateCompareType.Size = New System.Drawing.Size(112, 21)
        Me.cmbDateCompareType.TabIndex = 20
        Me.cmbDateCompareType.Text = "Specific Date"
        '
        'pnlClauseColumn4Controls
        '
        Me.pnlClauseColumn4Controls.Controls.Add(Me.cmbRelativeDateSpan)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.cmbReportParamFromTo)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.testNumValue)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.cmbFieldName2)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.relativeDateValue)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.cmbTestChoice)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.datePicker)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.todayLabel)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.testValue)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.btnFinder)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.cmbReportParamNames)
        Me.pnlClauseColumn4Controls.Controls.Add(Me.cmbBoolChoice)
        Me.pnlClauseColumn4Controls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlClauseColumn4Controls.Location = New System.Drawing.Point(520, 0)
        Me.pnlClauseColumn4Controls.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlClauseColumn4Controls.Name = "pnlClauseColumn4Controls"
        Me.pnlClauseColumn4Controls.Size = New System.Drawing.Size(248, 97)
        Me.pnlClauseColumn4Controls.TabIndex = 3
        '
        'cmbRelativeDateSpan
        '
        Me.cmbRelativeDateSpan.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem32.DataValue = "Days"
        ValueListItem32.DisplayText = "Days"
        ValueListItem33.DataValue = "Weeks"
        ValueListItem33.DisplayText = "Weeks"
        ValueListItem34.DataValue = "Months"
        ValueListItem34.DisplayText = "Months"
        ValueListItem35.DataValue = "Years"
        ValueListItem35.DisplayText = "Years"
        Me.cmbRelativeDateSpan.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem32, ValueListItem33, ValueListItem34, ValueListItem35})
        Me.cmbRelativeDateSpan.Location = New System.Drawing.Point(109, 71)
        Me.cmbRelativeDateSpan.Name = "cmbRelativeDateSpan"
        Me.cmbRelativeDateSpan.Size = New System.Drawing.Size(104, 21)
        Me.cmbRelativeDateSpan.TabIndex = 44
        Me.cmbRelativeDateSpan.Text = "Days"
        '
        'cmbReportParamFromTo
        '
        Me.cmbReportParamFromTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbReportParamFromTo.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem36.DataValue = "From"
        ValueListItem37.DataValue = "To"
        Me.cmbReportParamFromTo.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem36, ValueListItem37})
        Me.cmbReportParamFromTo.Location = New System.Drawing.Point(164, 48)
        Me.cmbReportParamFromTo.Name = "cmbReportParamFromTo"
        Me.cmbReportParamFromTo.Size = New System.Drawing.Size(57, 21)
        Me.cmbReportParamFromTo.TabIndex = 52
        '
        'testNumValue
        '
        Me.testNumValue.Location = New System.Drawing.Point(96, 25)
        Me.testNumValue.Name = "testNumValue"
        Me.testNumValue.NumericType = Infragistics.Win.UltraWinEditors.NumericType.[Double]
        Me.testNumValue.Size = New System.Drawing.Size(114, 21)
        Me.testNumValue.TabIndex = 53
        '
        'cmbFieldName2
        '
        Me.cmbFieldName2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFieldName2.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cmbFieldName2.Location = New System.Drawing.Point(6, 117)
        Me.cmbFieldName2.Name = "cmbFieldName2"
        Me.cmbFieldName2.Size = New System.Drawing.Size(228, 21)
        Me.cmbFieldName2.TabIndex = 18
        '
        'relativeDateValue
        '
        Appearance2.TextHAlignAsString = "Right"
        Me.relativeDateValue.Appearance = Appearance2
        Me.relativeDateValue.EditAs = Infragistics.Win.UltraWinMaskedEdit.EditAsType.Number
        Me.relativeDateValue.InputMask = "+nnn"
        Me.relativeDateValue.Location = New System.Drawing.Point(61, 71)
        Me.relativeDateValue.Name = "relativeDateValue"
        Me.relativeDateValue.NonAutoSizeHeight = 20
        Me.relativeDateValue.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.relativeDateValue.Size = New System.Drawing.Size(40, 20)
        Me.relativeDateValue.TabIndex = 45
        Me.relativeDateValue.Text = "++0"
        '
        'cmbTestChoice
        '
        Me.cmbTestChoice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTestChoice.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cmbTestChoice.Location = New System.Drawing.Point(6, 94)
        Me.cmbTestChoice.Name = "cmbTestChoice"
        Me.cmbTestChoice.Size = New System.Drawing.Size(188, 21)
        Me.cmbTestChoice.TabIndex = 13
        '
        'datePicker
        '
        Me.datePicker.Location = New System.Drawing.Point(6, 140)
        Me.datePicker.Name = "datePicker"
        Me.datePicker.Size = New System.Drawing.Size(96, 21)
        Me.datePicker.TabIndex = 14
        '
        'todayLabel
        '
        Me.todayLabel.AutoSize = True
        Me.todayLabel.Location = New System.Drawing.Point(13, 75)
        Me.todayLabel.Name = "todayLabel"
        Me.todayLabel.Size = New System.Drawing.Size(37, 13)
        Me.todayLabel.TabIndex = 46
        Me.todayLabel.Text = "Today"
        Me.todayLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'testValue
        '
        Me.testValue.Location = New System.Drawing.Point(6, 3)
        Me.testValue.Name = "testValue"
        Me.testValue.NonAutoSizeHeight = 20
        Me.testValue.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.testValue.Size = New System.Drawing.Size(200, 20)
        Me.testValue.TabIndex = 15
        '
        'btnFinder
        '
        Appearance3.Image = CType(resources.GetObject("Appearance3.Image"), Object)
        Me.btnFinder.Appearance = Appearance3
        Me.btnFinder.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnFinder.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.btnFinder.Location = New System.Drawing.Point(206, 2)
        Me.btnFinder.Name = "btnFinder"
        Me.btnFinder.Size = New System.Drawing.Size(24, 23)
        Me.btnFinder.TabIndex = 50
        Me.btnFinder.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'cmbReportParamNames
        '
        Me.cmbReportParamNames.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbReportParamNames.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cmbReportParamNames.Location = New System.Drawing.Point(6, 48)
        Me.cmbReportParamNames.Name = "cmbReportParamNames"
        Me.cmbReportParamNames.Size = New System.Drawing.Size(152, 21)
        Me.cmbReportParamNames.TabIndex = 51
        '
        'cmbBoolChoice
        '
        Me.cmbBoolChoice.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem23.DataValue = "1"
        ValueListItem23.DisplayText = "True"
        ValueListItem24.DataValue = "0"
        ValueListItem24.DisplayText = "False"
        Me.cmbBoolChoice.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem23, ValueListItem24})
        Me.cmbBoolChoice.Location = New System.Drawing.Point(6, 25)
        Me.cmbBoolChoice.Name = "cmbBoolChoice"
        Me.cmbBoolChoice.Size = New System.Drawing.Size(88, 21)
        Me.cmbBoolChoice.TabIndex = 16
        '
        'btnEditFields
        '
        Me.btnEditFields.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEditFields.Location = New System.Drawing.Point(8, 116)
        Me.btnEditFields.Name = "btnEditFields"
        Me.btnEditFields.Size = New System.Drawing.Size(120, 23)
        Me.btnEditFields.TabIndex = 54
        Me.btnEditFields.Text = "Edit Related Fields..."
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(184, 116)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 49
        Me.btnAdd.Text = "Add"
        '
        'btnModify
        '
        Me.btnModify.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnModify.Location = New System.Drawing.Point(288, 116)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(75, 23)
        Me.btnModify.TabIndex = 48
        Me.btnModify.Text = "Modify"
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDone.Location = New System.Drawing.Point(152, 636)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.btnDone.TabIndex = 19
        Me.btnDone.Text = "Set"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(264, 636)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 21
        Me.btnCancel.Text = "Cancel"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.queryFilter)
        Me.GroupBox2.Controls.Add(Me.btnNOT)
        Me.GroupBox2.Controls.Add(Me.btnOR)
        Me.GroupBox2.Controls.Add(Me.btnAND)
        Me.GroupBox2.Controls.Add(Me.btnRemove)
        Me.GroupBox2.Controls.Add(Me.btnIndentOut)
        Me.GroupBox2.Controls.Add(Me.btnIndentIn)
        Me.GroupBox2.Controls.Add(Me.btnMoveDown)
        Me.GroupBox2.Controls.Add(Me.btnMoveUp)
        Me.GroupBox2.Controls.Add(Me.criteriaItems)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(774, 466)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Criteria"
        '
        'queryFilter
        '
        Me.queryFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.queryFilter.Location = New System.Drawing.Point(16, 434)
        Me.queryFilter.Name = "queryFilter"
        Me.queryFilter.ReadOnly = True
        Me.queryFilter.Size = New System.Drawing.Size(654, 21)
        Me.queryFilter.TabIndex = 30
        '
        'btnNOT
        '
        Me.btnNOT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNOT.Location = New System.Drawing.Point(686, 240)
        Me.btnNOT.Name = "btnNOT"
        Me.btnNOT.Size = New System.Drawing.Size(75, 23)
        Me.btnNOT.TabIndex = 29
        Me.btnNOT.Text = "NOT"
        '
        'btnOR
        '
        Me.btnOR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOR.Location = New System.Drawing.Point(686, 208)
        Me.btnOR.Name = "btnOR"
        Me.btnOR.Size = New System.Drawing.Size(75, 23)
        Me.btnOR.TabIndex = 28
        Me.btnOR.Text = "OR"
        '
        'btnAND
        '
        Me.btnAND.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAND.Location = New System.Drawing.Point(686, 176)
        Me.btnAND.Name = "btnAND"
        Me.btnAND.Size = New System.Drawing.Size(75, 23)
        Me.btnAND.TabIndex = 27
        Me.btnAND.Text = "AND"
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Location = New System.Drawing.Point(686, 288)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 26
        Me.btnRemove.Text = "Delete"
        '
        'btnIndentOut
        '
        Me.btnIndentOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnIndentOut.Location = New System.Drawing.Point(686, 128)
        Me.btnIndentOut.Name = "btnIndentOut"
        Me.btnIndentOut.Size = New System.Drawing.Size(75, 23)
        Me.btnIndentOut.TabIndex = 22
        Me.btnIndentOut.Text = "< Out"
        '
        'btnIndentIn
        '
        Me.btnIndentIn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnIndentIn.Location = New System.Drawing.Point(686, 96)
        Me.btnIndentIn.Name = "btnIndentIn"
        Me.btnIndentIn.Size = New System.Drawing.Size(75, 23)
        Me.btnIndentIn.TabIndex = 21
        Me.btnIndentIn.Text = "In >"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDown.Location = New System.Drawing.Point(686, 56)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(75, 23)
        Me.btnMoveDown.TabIndex = 20
        Me.btnMoveDown.Text = "Move Down"
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveUp.Location = New System.Drawing.Point(686, 24)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(75, 23)
        Me.btnMoveUp.TabIndex = 19
        Me.btnMoveUp.Text = "Move Up"
        '
        'criteriaItems
        '
        Me.criteriaItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.criteriaItems.Location = New System.Drawing.Point(16, 24)
        Me.criteriaItems.Name = "criteriaItems"
        Me.criteriaItems.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.criteriaItems.Size = New System.Drawing.Size(654, 381)
        Me.criteriaItems.TabIndex = 15
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(448, 636)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 24
        Me.btnExport.Text = "Export"
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(560, 636)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 25
        Me.btnImport.Text = "Import"
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBack.Location = New System.Drawing.Point(40, 636)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 26
        Me.btnBack.Text = "<< Back"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 9)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1MinSize = 148
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel2MinSize = 366
        Me.SplitContainer1.Size = New System.Drawing.Size(774, 618)
        Me.SplitContainer1.SplitterDistance = 148
        Me.SplitContainer1.TabIndex = 27
        '
        'MIQueryBuilder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(795, 666)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDone)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(790, 632)
        Me.Name = "MIQueryBuilder"
        Me.Text = "Set Criteria"
        Me.GroupBox1.ResumeLayout(False)
        Me.tlpClauseControls.ResumeLayout(False)
        Me.pnlClauseColumn1Controls.ResumeLayout(False)
        Me.pnlClauseColumn1Controls.PerformLayout()
        Me.pnlAddRemoveExtraFieldsLeftSide.ResumeLayout(False)
        Me.tlpAddRemoveExtraFieldsLeftSide.ResumeLayout(False)
        Me.tlpAddRemoveExtraFieldsLeftSide.PerformLayout()
        Me.pnlExtraComparisonFieldsLeftSide.ResumeLayout(False)
        Me.tlpExtraComparisonFieldsLeftSide.ResumeLayout(False)
        Me.tlpExtraComparisonFieldsLeftSide.PerformLayout()
        CType(Me.cmbExtraFieldsNumOperator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFieldName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlClauseColumn2Controls.ResumeLayout(False)
        Me.pnlClauseColumn2Controls.PerformLayout()
        CType(Me.cmbNumOperator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbStringOperator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbChoiceOperator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlClauseColumn3Controls.ResumeLayout(False)
        Me.pnlClauseColumn3Controls.PerformLayout()
        CType(Me.cmbCompareType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDateCompareType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlClauseColumn4Controls.ResumeLayout(False)
        Me.pnlClauseColumn4Controls.PerformLayout()
        CType(Me.cmbRelativeDateSpan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbReportParamFromTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.testNumValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFieldName2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTestChoice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datePicker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbReportParamNames, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbBoolChoice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.queryFilter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
