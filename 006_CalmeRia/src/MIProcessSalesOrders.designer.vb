<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIProcessSalesOrders
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIProcessSalesOrders))
        Dim MyStructureClass1 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass2 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass3 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass4 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass5 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass6 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass7 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyNameClass1 As IxviLor.Client.MISourceComponent.MyNameClass = New IxviLor.Client.MISourceComponent.MyNameClass()
        Dim MyReadOnlyClass1 As IxviLor.Client.MISourceComponent.MyReadOnlyClass = New IxviLor.Client.MISourceComponent.MyReadOnlyClass()
        Dim MyNameClass2 As IxviLor.Client.MISourceComponent.MyNameClass = New IxviLor.Client.MISourceComponent.MyNameClass()
        Dim MyStructureClass8 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyNameClass3 As IxviLor.Client.MISourceComponent.MyNameClass = New IxviLor.Client.MISourceComponent.MyNameClass()
        Dim MyReadOnlyClass2 As IxviLor.Client.MISourceComponent.MyReadOnlyClass = New IxviLor.Client.MISourceComponent.MyReadOnlyClass()
        Dim MyNameClass4 As IxviLor.Client.MISourceComponent.MyNameClass = New IxviLor.Client.MISourceComponent.MyNameClass()
        Dim MyStructureClass9 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Me.companyName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnReturnOrder = New Infragistics.Win.Misc.UltraButton()
        Me.chkFGOnly = New System.Windows.Forms.CheckBox()
        Me.btnTransferOrder = New Infragistics.Win.Misc.UltraButton()
        Me.btnCreateMO = New Infragistics.Win.Misc.UltraButton()
        Me.btnRefresh = New Infragistics.Win.Misc.UltraButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.toDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor()
        Me.fromDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnFind = New Infragistics.Win.Misc.UltraButton()
        Me.locId = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.chkExcludeProcessed = New System.Windows.Forms.CheckBox()
        Me.btnCreateWOs = New Infragistics.Win.Misc.UltraButton()
        Me.btnGetMore = New Infragistics.Win.Misc.UltraButton()
        Me.SalesOrdersGrid = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.MiSourceComponent1 = New IxviLor.Client.MISourceComponent.MISourceComponent(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MiSourceComponent2 = New IxviLor.Client.MISourceComponent.MISourceComponent(Me.components)
        Me.MiSourceComponent3 = New IxviLor.Client.MISourceComponent.MISourceComponent(Me.components)
        Me.jobId = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.cmbFromLocation = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblFromLocation = New System.Windows.Forms.Label()
        Me.transDate = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.autobuildOverride = New IxviLor.Client.MIEditControl.MIEditControl()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.toDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fromDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.locId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SalesOrdersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.jobId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFromLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.transDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.autobuildOverride, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'companyName
        '
        Me.companyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.companyName.Location = New System.Drawing.Point(136, 9)
        Me.companyName.Name = "companyName"
        Me.companyName.ReadOnly = True
        Me.companyName.Size = New System.Drawing.Size(406, 21)
        Me.companyName.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 23)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Accounting Company"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnReturnOrder
        '
        Me.btnReturnOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReturnOrder.Location = New System.Drawing.Point(421, 440)
        Me.btnReturnOrder.Name = "btnReturnOrder"
        Me.btnReturnOrder.Size = New System.Drawing.Size(132, 25)
        Me.btnReturnOrder.TabIndex = 50
        Me.btnReturnOrder.Text = "Return Items < Sales"
        '
        'chkFGOnly
        '
        Me.chkFGOnly.AutoSize = True
        Me.chkFGOnly.Checked = True
        Me.chkFGOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFGOnly.Location = New System.Drawing.Point(337, 36)
        Me.chkFGOnly.Name = "chkFGOnly"
        Me.chkFGOnly.Size = New System.Drawing.Size(159, 17)
        Me.chkFGOnly.TabIndex = 49
        Me.chkFGOnly.Text = "Show Assembled Items Only"
        Me.chkFGOnly.UseVisualStyleBackColor = True
        '
        'btnTransferOrder
        '
        Me.btnTransferOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTransferOrder.Location = New System.Drawing.Point(285, 440)
        Me.btnTransferOrder.Name = "btnTransferOrder"
        Me.btnTransferOrder.Size = New System.Drawing.Size(132, 25)
        Me.btnTransferOrder.TabIndex = 48
        Me.btnTransferOrder.Text = "Transfer Items > Sales"
        '
        'btnCreateMO
        '
        Me.btnCreateMO.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCreateMO.Location = New System.Drawing.Point(13, 440)
        Me.btnCreateMO.Name = "btnCreateMO"
        Me.btnCreateMO.Size = New System.Drawing.Size(132, 25)
        Me.btnCreateMO.TabIndex = 47
        Me.btnCreateMO.Text = "Create Mfg. Order"
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(467, 390)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 46
        Me.btnRefresh.Text = "Refresh"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(240, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 23)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "to"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toDate
        '
        Me.toDate.Location = New System.Drawing.Point(272, 56)
        Me.toDate.Name = "toDate"
        Me.toDate.Size = New System.Drawing.Size(88, 21)
        Me.toDate.TabIndex = 44
        '
        'fromDate
        '
        Me.fromDate.Location = New System.Drawing.Point(136, 56)
        Me.fromDate.Name = "fromDate"
        Me.fromDate.Size = New System.Drawing.Size(88, 21)
        Me.fromDate.TabIndex = 43
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 24)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "Retrieve Orders from"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(416, 56)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(56, 23)
        Me.btnFind.TabIndex = 41
        Me.btnFind.Text = "Retrieve"
        '
        'locId
        '
        Me.locId.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.locId.AutoEndEdit = True
        Me.locId.BackColor = System.Drawing.Color.Transparent
        Me.locId.ControlInfo.ChildH = 20
        Me.locId.ControlInfo.ChildW = 84
        Me.locId.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.TextType
        Me.locId.ControlInfo.DataSource = ""
        Me.locId.ControlInfo.FieldName = ""
        Me.locId.ControlInfo.LabelLength = 70
        Me.locId.ControlInfo.ShowFinder = True
        Me.locId.ControlInfo.ShowNav = True
        Me.locId.ControlInfo.ShowNew = False
        Me.locId.ControlInfo.TableName = ""
        Me.locId.ControlInfoFinder.DisplayFields = New String() {"locId", "locName", "adr1", "adr2", "adr3", "adr4", "city", "state", "zip", "country", "status"}
        Me.locId.ControlInfoFinder.FinderAllowNew = False
        Me.locId.ControlInfoFinder.FinderDataTable = "MIDLOC"
        Me.locId.ControlInfoFinder.FinderFilter = ""
        Me.locId.ControlInfoFinder.LookupFields = ""
        Me.locId.ControlInfoFinder.OrderFields = Nothing
        Me.locId.ControlInfoFinder.ReturnFields = Nothing
        Me.locId.ControlInfoFinder.SearchFields = Nothing
        Me.locId.ControlReadOnly = False
        Me.locId.CurSource = Nothing
        Me.locId.Filter = ""
        Me.locId.Format = ""
        Me.locId.LabelBackColor = System.Drawing.Color.Empty
        Me.locId.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.locId.LabelText = "Location No."
        Me.locId.Location = New System.Drawing.Point(285, 393)
        Me.locId.Mask = ""
        Me.locId.mBM = Nothing
        Me.locId.Multiline = True
        Me.locId.Name = "locId"
        Me.locId.PositiveValue = False
        Me.locId.RequiredField = True
        Me.locId.Size = New System.Drawing.Size(174, 20)
        Me.locId.StoredInSrcCur = False
        Me.locId.Symbol = ""
        Me.locId.TabIndex = 40
        Me.locId.UseLabelText = True
        Me.locId.VScrollBars = False
        '
        'chkExcludeProcessed
        '
        Me.chkExcludeProcessed.Checked = True
        Me.chkExcludeProcessed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExcludeProcessed.Location = New System.Drawing.Point(136, 33)
        Me.chkExcludeProcessed.Name = "chkExcludeProcessed"
        Me.chkExcludeProcessed.Size = New System.Drawing.Size(160, 24)
        Me.chkExcludeProcessed.TabIndex = 39
        Me.chkExcludeProcessed.Text = "Exclude Processed Orders"
        '
        'btnCreateWOs
        '
        Me.btnCreateWOs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCreateWOs.Location = New System.Drawing.Point(149, 440)
        Me.btnCreateWOs.Name = "btnCreateWOs"
        Me.btnCreateWOs.Size = New System.Drawing.Size(132, 25)
        Me.btnCreateWOs.TabIndex = 38
        Me.btnCreateWOs.Text = "Create Work Order(s)"
        '
        'btnGetMore
        '
        Me.btnGetMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGetMore.Location = New System.Drawing.Point(13, 390)
        Me.btnGetMore.Name = "btnGetMore"
        Me.btnGetMore.Size = New System.Drawing.Size(100, 23)
        Me.btnGetMore.TabIndex = 37
        Me.btnGetMore.Text = "Get More Orders"
        '
        'SalesOrdersGrid
        '
        Me.SalesOrdersGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SalesOrdersGrid.Location = New System.Drawing.Point(0, 109)
        Me.SalesOrdersGrid.Name = "SalesOrdersGrid"
        Me.SalesOrdersGrid.Size = New System.Drawing.Size(558, 278)
        Me.SalesOrdersGrid.TabIndex = 36
        Me.SalesOrdersGrid.Text = "Sales Orders"
        '
        'MiSourceComponent1
        '
        Me.MiSourceComponent1.DVSettings = ""
        MyStructureClass1.ImplicitList = ""
        MyStructureClass1.IsReadOnly = True
        MyStructureClass1.KeyIndex = 0
        MyStructureClass1.KeyOrder = True
        MyStructureClass1.PageSize = 1
        MyStructureClass1.TableFilter = Nothing
        MyStructureClass1.TableName = "MIITEM"
        MyStructureClass2.ImplicitList = ""
        MyStructureClass2.IsReadOnly = True
        MyStructureClass2.KeyIndex = 0
        MyStructureClass2.KeyOrder = True
        MyStructureClass2.PageSize = 1
        MyStructureClass2.TableFilter = Nothing
        MyStructureClass2.TableName = "MIDLOC"
        MyStructureClass3.ImplicitList = ""
        MyStructureClass3.IsReadOnly = True
        MyStructureClass3.KeyIndex = 0
        MyStructureClass3.KeyOrder = True
        MyStructureClass3.PageSize = 1
        MyStructureClass3.TableFilter = Nothing
        MyStructureClass3.TableName = "MIBOMH"
        MyStructureClass4.ImplicitList = "partId@MIITEM>type;partId@MIITEM>descr;wohId@MIWOH>descr"
        MyStructureClass4.IsReadOnly = True
        MyStructureClass4.KeyIndex = 0
        MyStructureClass4.KeyOrder = True
        MyStructureClass4.PageSize = 1
        MyStructureClass4.TableFilter = Nothing
        MyStructureClass4.TableName = "MIWOD"
        MyStructureClass5.ImplicitList = "buildItem@MIITEM>type;buildItem@MIITEM>descr;buildItem@MIITEM>track"
        MyStructureClass5.IsReadOnly = True
        MyStructureClass5.KeyIndex = 0
        MyStructureClass5.KeyOrder = True
        MyStructureClass5.PageSize = 1
        MyStructureClass5.TableFilter = Nothing
        MyStructureClass5.TableName = "MIMOH"
        MyStructureClass6.ImplicitList = Nothing
        MyStructureClass6.IsReadOnly = True
        MyStructureClass6.KeyIndex = 0
        MyStructureClass6.KeyOrder = True
        MyStructureClass6.PageSize = 1
        MyStructureClass6.TableFilter = Nothing
        MyStructureClass6.TableName = "MIJOBH"
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass1)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass2)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass3)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass4)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass5)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass6)
        Me.MiSourceComponent1.Name = "MiSourceComponent1"
        '
        'MiSourceComponent2
        '
        Me.MiSourceComponent2.DVSettings = ""
        MyNameClass1.MyName = ""
        MyStructureClass7.ExpImplicitList.Add(MyNameClass1)
        MyReadOnlyClass1.ReadOnlyList = True
        MyStructureClass7.ExplicitIsReadOnly.Add(MyReadOnlyClass1)
        MyNameClass2.MyName = "MIWOD"
        MyStructureClass7.ExplicitList.Add(MyNameClass2)
        MyStructureClass7.ImplicitList = Nothing
        MyStructureClass7.IsReadOnly = True
        MyStructureClass7.KeyIndex = 0
        MyStructureClass7.KeyOrder = True
        MyStructureClass7.PageSize = 1
        MyStructureClass7.TableFilter = Nothing
        MyStructureClass7.TableName = "MIWOH"
        MyNameClass3.MyName = ""
        MyStructureClass8.ExpImplicitList.Add(MyNameClass3)
        MyReadOnlyClass2.ReadOnlyList = True
        MyStructureClass8.ExplicitIsReadOnly.Add(MyReadOnlyClass2)
        MyNameClass4.MyName = "MIMOMD"
        MyStructureClass8.ExplicitList.Add(MyNameClass4)
        MyStructureClass8.ImplicitList = Nothing
        MyStructureClass8.IsReadOnly = True
        MyStructureClass8.KeyIndex = 0
        MyStructureClass8.KeyOrder = True
        MyStructureClass8.PageSize = 1
        MyStructureClass8.TableFilter = Nothing
        MyStructureClass8.TableName = "MIMOH"
        Me.MiSourceComponent2.ListCollection.Add(MyStructureClass7)
        Me.MiSourceComponent2.ListCollection.Add(MyStructureClass8)
        Me.MiSourceComponent2.Name = "MiSourceComponent2"
        '
        'MiSourceComponent3
        '
        Me.MiSourceComponent3.DVSettings = ""
        MyStructureClass9.ImplicitList = Nothing
        MyStructureClass9.IsReadOnly = True
        MyStructureClass9.KeyIndex = 0
        MyStructureClass9.KeyOrder = True
        MyStructureClass9.PageSize = 1
        MyStructureClass9.TableFilter = Nothing
        MyStructureClass9.TableName = "MIXCHK"
        Me.MiSourceComponent3.ListCollection.Add(MyStructureClass9)
        Me.MiSourceComponent3.Name = "MiSourceComponent3"
        '
        'jobId
        '
        Me.jobId.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.jobId.AutoEndEdit = True
        Me.jobId.BackColor = System.Drawing.Color.Transparent
        Me.jobId.ControlInfo.ChildH = 20
        Me.jobId.ControlInfo.ChildW = 67
        Me.jobId.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.TextType
        Me.jobId.ControlInfo.DataSource = ""
        Me.jobId.ControlInfo.FieldName = ""
        Me.jobId.ControlInfo.LabelLength = 50
        Me.jobId.ControlInfo.ShowFinder = True
        Me.jobId.ControlInfo.ShowNav = True
        Me.jobId.ControlInfo.ShowNew = False
        Me.jobId.ControlInfo.TableName = ""
        Me.jobId.ControlInfoFinder.DisplayFields = Nothing
        Me.jobId.ControlInfoFinder.FinderAllowNew = False
        Me.jobId.ControlInfoFinder.FinderDataTable = "MIJOBH"
        Me.jobId.ControlInfoFinder.FinderFilter = ""
        Me.jobId.ControlInfoFinder.LookupFields = ""
        Me.jobId.ControlInfoFinder.OrderFields = Nothing
        Me.jobId.ControlInfoFinder.ReturnFields = Nothing
        Me.jobId.ControlInfoFinder.SearchFields = Nothing
        Me.jobId.ControlReadOnly = False
        Me.jobId.CurSource = Nothing
        Me.jobId.Filter = ""
        Me.jobId.Format = ""
        Me.jobId.LabelBackColor = System.Drawing.Color.Empty
        Me.jobId.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.jobId.LabelText = "Job No."
        Me.jobId.Location = New System.Drawing.Point(136, 393)
        Me.jobId.Mask = ""
        Me.jobId.mBM = Nothing
        Me.jobId.Multiline = True
        Me.jobId.Name = "jobId"
        Me.jobId.PositiveValue = False
        Me.jobId.Size = New System.Drawing.Size(137, 20)
        Me.jobId.StoredInSrcCur = False
        Me.jobId.Symbol = ""
        Me.jobId.TabIndex = 51
        Me.jobId.UseLabelText = True
        Me.jobId.VScrollBars = False
        '
        'cmbFromLocation
        '
        Me.cmbFromLocation.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cmbFromLocation.Location = New System.Drawing.Point(136, 82)
        Me.cmbFromLocation.Name = "cmbFromLocation"
        Me.cmbFromLocation.Size = New System.Drawing.Size(137, 21)
        Me.cmbFromLocation.TabIndex = 52
        '
        'lblFromLocation
        '
        Me.lblFromLocation.Location = New System.Drawing.Point(16, 79)
        Me.lblFromLocation.Name = "lblFromLocation"
        Me.lblFromLocation.Size = New System.Drawing.Size(79, 24)
        Me.lblFromLocation.TabIndex = 53
        Me.lblFromLocation.Text = "From Location"
        Me.lblFromLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'transDate
        '
        Me.transDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.transDate.AutoEndEdit = True
        Me.transDate.BackColor = System.Drawing.Color.Transparent
        Me.transDate.ControlInfo.ChildH = 20
        Me.transDate.ControlInfo.ChildW = 96
        Me.transDate.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.DateType
        Me.transDate.ControlInfo.DataSource = "MiSourceComponent3"
        Me.transDate.ControlInfo.FieldName = "date"
        Me.transDate.ControlInfo.LabelLength = 120
        Me.transDate.ControlInfo.ShowFinder = False
        Me.transDate.ControlInfo.ShowNav = True
        Me.transDate.ControlInfo.ShowNew = True
        Me.transDate.ControlInfo.TableName = "MIXCHK"
        Me.transDate.ControlInfoFinder.DisplayFields = Nothing
        Me.transDate.ControlInfoFinder.FinderAllowNew = False
        Me.transDate.ControlInfoFinder.FinderDataTable = ""
        Me.transDate.ControlInfoFinder.FinderFilter = ""
        Me.transDate.ControlInfoFinder.LookupFields = ""
        Me.transDate.ControlInfoFinder.OrderFields = Nothing
        Me.transDate.ControlInfoFinder.ReturnFields = Nothing
        Me.transDate.ControlInfoFinder.SearchFields = Nothing
        Me.transDate.ControlReadOnly = False
        Me.transDate.CurSource = Me.MiSourceComponent3
        Me.transDate.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.dec0
        Me.transDate.Filter = ""
        Me.transDate.Format = ""
        Me.transDate.LabelBackColor = System.Drawing.SystemColors.Control
        Me.transDate.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.transDate.LabelText = "Transaction Date"
        Me.transDate.Location = New System.Drawing.Point(334, 417)
        Me.transDate.Mask = ""
        Me.transDate.mBM = Nothing
        Me.transDate.Multiline = True
        Me.transDate.Name = "transDate"
        Me.transDate.PositiveValue = False
        Me.transDate.Size = New System.Drawing.Size(216, 20)
        Me.transDate.StoredInSrcCur = False
        Me.transDate.Symbol = ""
        Me.transDate.TabIndex = 54
        Me.transDate.TabStop = False
        Me.transDate.VScrollBars = False
        '
        'autobuildOverride
        '
        Me.autobuildOverride.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.autobuildOverride.AutoEndEdit = True
        Me.autobuildOverride.BackColor = System.Drawing.Color.Transparent
        Me.autobuildOverride.ControlInfo.ChildH = 20
        Me.autobuildOverride.ControlInfo.ChildW = 148
        Me.autobuildOverride.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.ComboType
        Me.autobuildOverride.ControlInfo.DataSource = "MiSourceComponent3"
        Me.autobuildOverride.ControlInfo.FieldName = "ovride"
        Me.autobuildOverride.ControlInfo.LabelLength = 120
        Me.autobuildOverride.ControlInfo.ShowFinder = False
        Me.autobuildOverride.ControlInfo.ShowNav = True
        Me.autobuildOverride.ControlInfo.ShowNew = True
        Me.autobuildOverride.ControlInfo.TableName = "MIXCHK"
        Me.autobuildOverride.ControlInfoFinder.DisplayFields = Nothing
        Me.autobuildOverride.ControlInfoFinder.FinderAllowNew = False
        Me.autobuildOverride.ControlInfoFinder.FinderDataTable = ""
        Me.autobuildOverride.ControlInfoFinder.FinderFilter = ""
        Me.autobuildOverride.ControlInfoFinder.LookupFields = ""
        Me.autobuildOverride.ControlInfoFinder.OrderFields = Nothing
        Me.autobuildOverride.ControlInfoFinder.ReturnFields = Nothing
        Me.autobuildOverride.ControlInfoFinder.SearchFields = Nothing
        Me.autobuildOverride.ControlReadOnly = False
        Me.autobuildOverride.CurSource = Me.MiSourceComponent3
        Me.autobuildOverride.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.dec0
        Me.autobuildOverride.Filter = ""
        Me.autobuildOverride.Format = ""
        Me.autobuildOverride.LabelBackColor = System.Drawing.SystemColors.Control
        Me.autobuildOverride.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.autobuildOverride.LabelText = "Transaction Date"
        Me.autobuildOverride.Location = New System.Drawing.Point(13, 417)
        Me.autobuildOverride.Mask = ""
        Me.autobuildOverride.mBM = Nothing
        Me.autobuildOverride.Multiline = True
        Me.autobuildOverride.Name = "autobuildOverride"
        Me.autobuildOverride.PositiveValue = False
        Me.autobuildOverride.Size = New System.Drawing.Size(268, 20)
        Me.autobuildOverride.StoredInSrcCur = False
        Me.autobuildOverride.Symbol = ""
        Me.autobuildOverride.TabIndex = 55
        Me.autobuildOverride.TabStop = False
        Me.autobuildOverride.VScrollBars = False
        '
        'MIProcessSalesOrders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.autobuildOverride)
        Me.Controls.Add(Me.transDate)
        Me.Controls.Add(Me.lblFromLocation)
        Me.Controls.Add(Me.cmbFromLocation)
        Me.Controls.Add(Me.jobId)
        Me.Controls.Add(Me.btnReturnOrder)
        Me.Controls.Add(Me.chkFGOnly)
        Me.Controls.Add(Me.btnTransferOrder)
        Me.Controls.Add(Me.btnCreateMO)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.toDate)
        Me.Controls.Add(Me.fromDate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.locId)
        Me.Controls.Add(Me.chkExcludeProcessed)
        Me.Controls.Add(Me.btnCreateWOs)
        Me.Controls.Add(Me.btnGetMore)
        Me.Controls.Add(Me.SalesOrdersGrid)
        Me.Controls.Add(Me.companyName)
        Me.Controls.Add(Me.Label1)
        Me.Name = "MIProcessSalesOrders"
        Me.Size = New System.Drawing.Size(558, 472)
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.toDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fromDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.locId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SalesOrdersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.jobId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFromLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.transDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.autobuildOverride, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents companyName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents btnReturnOrder As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents chkFGOnly As System.Windows.Forms.CheckBox
    Protected Friend WithEvents btnTransferOrder As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnCreateMO As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnRefresh As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents Label3 As System.Windows.Forms.Label
    Protected Friend WithEvents toDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Protected Friend WithEvents fromDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Protected Friend WithEvents Label2 As System.Windows.Forms.Label
    Protected Friend WithEvents btnFind As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents locId As IxviLor.Client.MIEditControl.MIEditControl
    Protected Friend WithEvents chkExcludeProcessed As System.Windows.Forms.CheckBox
    Protected Friend WithEvents btnCreateWOs As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnGetMore As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents SalesOrdersGrid As Infragistics.Win.UltraWinGrid.UltraGrid
    Protected Friend WithEvents MiSourceComponent1 As IxviLor.Client.MISourceComponent.MISourceComponent
    Protected Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Protected Friend WithEvents MiSourceComponent2 As IxviLor.Client.MISourceComponent.MISourceComponent
    Protected Friend WithEvents MiSourceComponent3 As IxviLor.Client.MISourceComponent.MISourceComponent
    Protected Friend WithEvents jobId As IxviLor.Client.MIEditControl.MIEditControl
    Friend WithEvents cmbFromLocation As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Protected Friend WithEvents lblFromLocation As System.Windows.Forms.Label
    Friend WithEvents transDate As IxviLor.Client.MIEditControl.MIEditControl
    Friend WithEvents autobuildOverride As IxviLor.Client.MIEditControl.MIEditControl

End Class
