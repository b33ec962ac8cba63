<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIQBOOptions
    Inherits CalmeRia.MIAccountingOptions

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If

            If Me._service IsNot Nothing Then
                Try
                    Me._service.Close()
                Catch ex As Exception
                    'abort if close failed - we may have faulted during startup - Close would throw, Abort will not
                    Me._service.Abort()
                End Try
                Me._service = Nothing
            End If

            If Me._connector IsNot Nothing Then
                RemoveHandler Me._connector.IppOAuthSuccessEvent, AddressOf _connector_IppOAuthSuccess
                RemoveHandler Me._connector.IppOAuthFailureEvent, AddressOf _connector_IppOAuthFailure
                Me._connector.Dispose()
                Me._connector = Nothing
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.btnConnectQBO = New Infragistics.Win.Misc.UltraButton
        Me.btnRevokeQBOAccess = New Infragistics.Win.Misc.UltraButton
        Me.lblConnectedStatus = New System.Windows.Forms.Label
        Me.lblCompanyName = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.qboExtraControlsPanel = New System.Windows.Forms.Panel
        Me.lblDefaultTaxCode = New System.Windows.Forms.Label
        Me.cmbDefaultTaxCode = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.chkJobsToClasses = New System.Windows.Forms.CheckBox
        Me.startQBOServiceBtn = New Infragistics.Win.Misc.UltraButton
        Me.installQBOServiceBtn = New Infragistics.Win.Misc.UltraButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblServiceStatus = New System.Windows.Forms.Label
        Me.btnFindAccount = New Infragistics.Win.Misc.UltraButton
        Me.apAccount = New IxviLor.Client.MIEditControl.MIEditControl
        Me.lblDefaultSite = New System.Windows.Forms.Label
        Me.cmbDefaultSite = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.chkAllowMultiLoc = New System.Windows.Forms.CheckBox
        Me.lblCompanyID = New System.Windows.Forms.Label
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.qboExtraControlsPanel.SuspendLayout()
        CType(Me.cmbDefaultTaxCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.apAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDefaultSite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MIOPTN_GLFEEDSW
        '
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildW = 33
        Me.MIOPTN_GLFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CHECKBOX
        Me.MIOPTN_GLFEEDSW.ControlInfo.DataSource = ""
        Me.MIOPTN_GLFEEDSW.ControlInfo.FieldName = ""
        Me.MIOPTN_GLFEEDSW.ControlInfo.LabelLength = 142
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_GLFEEDSW.ControlInfo.TableName = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.AlwaysHideInactiveRecords = False
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.EnableTogglingClosedOrders = True
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderDataTable = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderFilter = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.LookupFields = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_GLFEEDSW.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'MIOPTN_ICFEEDSW
        '
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_ICFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CHECKBOX
        Me.MIOPTN_ICFEEDSW.ControlInfo.DataSource = ""
        Me.MIOPTN_ICFEEDSW.ControlInfo.FieldName = ""
        Me.MIOPTN_ICFEEDSW.ControlInfo.LabelLength = 100
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_ICFEEDSW.ControlInfo.TableName = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.AlwaysHideInactiveRecords = False
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.EnableTogglingClosedOrders = True
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderDataTable = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderFilter = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.LookupFields = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_ICFEEDSW.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'acctPassword
        '
        Me.acctPassword.Size = New System.Drawing.Size(105, 21)
        '
        'acctUserName
        '
        Me.acctUserName.Size = New System.Drawing.Size(109, 21)
        '
        'mfgVendor
        '
        Me.mfgVendor.ControlInfo.ChildH = 20
        Me.mfgVendor.ControlInfo.ChildW = 175
        Me.mfgVendor.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EDIT_FIELD
        Me.mfgVendor.ControlInfo.DataSource = ""
        Me.mfgVendor.ControlInfo.FieldName = ""
        Me.mfgVendor.ControlInfo.LabelLength = 142
        Me.mfgVendor.ControlInfo.ShowFinder = False
        Me.mfgVendor.ControlInfo.ShowNav = True
        Me.mfgVendor.ControlInfo.ShowNew = False
        Me.mfgVendor.ControlInfo.TableName = ""
        Me.mfgVendor.ControlInfoFinder.AlwaysHideInactiveRecords = False
        Me.mfgVendor.ControlInfoFinder.DisplayFields = Nothing
        Me.mfgVendor.ControlInfoFinder.EnableTogglingClosedOrders = True
        Me.mfgVendor.ControlInfoFinder.FinderAllowNew = False
        Me.mfgVendor.ControlInfoFinder.FinderDataTable = ""
        Me.mfgVendor.ControlInfoFinder.FinderFilter = ""
        Me.mfgVendor.ControlInfoFinder.LookupFields = ""
        Me.mfgVendor.ControlInfoFinder.OrderFields = Nothing
        Me.mfgVendor.ControlInfoFinder.ReturnFields = Nothing
        Me.mfgVendor.ControlInfoFinder.SearchFields = Nothing
        Me.mfgVendor.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'cmbCompanyName
        '
        Me.cmbCompanyName.Size = New System.Drawing.Size(270, 21)
        '
        'companyFileName
        '
        Me.companyFileName.Size = New System.Drawing.Size(279, 21)
        '
        'btnCompanyBrowse
        '
        Me.btnCompanyBrowse.Location = New System.Drawing.Point(434, 24)
        '
        'MIOPTN_APFEEDSW
        '
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_APFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CHECKBOX
        Me.MIOPTN_APFEEDSW.ControlInfo.DataSource = ""
        Me.MIOPTN_APFEEDSW.ControlInfo.FieldName = ""
        Me.MIOPTN_APFEEDSW.ControlInfo.LabelLength = 100
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_APFEEDSW.ControlInfo.TableName = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.AlwaysHideInactiveRecords = False
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.EnableTogglingClosedOrders = True
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderDataTable = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderFilter = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.LookupFields = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_APFEEDSW.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'btnConnectQBO
        '
        Me.btnConnectQBO.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance1.Image = My.Resources.Resources.C2QB_white_btn_lg_default
        Appearance1.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance1.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.btnConnectQBO.Appearance = Appearance1
        Me.btnConnectQBO.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Appearance4.Image = My.Resources.Resources.C2QB_white_btn_lg_hover
        Me.btnConnectQBO.HotTrackAppearance = Appearance4
        Me.btnConnectQBO.ImageSize = New System.Drawing.Size(131, 23)
        Me.btnConnectQBO.Location = New System.Drawing.Point(4, 173)
        Me.btnConnectQBO.Margin = New System.Windows.Forms.Padding(0)
        Me.btnConnectQBO.Name = "btnConnectQBO"
        Me.btnConnectQBO.ShowFocusRect = False
        Me.btnConnectQBO.ShowOutline = False
        Me.btnConnectQBO.Size = New System.Drawing.Size(135, 23)
        Me.btnConnectQBO.TabIndex = 61
        Me.btnConnectQBO.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnRevokeQBOAccess
        '
        Me.btnRevokeQBOAccess.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRevokeQBOAccess.Location = New System.Drawing.Point(6, 173)
        Me.btnRevokeQBOAccess.Name = "btnRevokeQBOAccess"
        Me.btnRevokeQBOAccess.Size = New System.Drawing.Size(109, 23)
        Me.btnRevokeQBOAccess.TabIndex = 68
        Me.btnRevokeQBOAccess.Text = "Revoke Access"
        '
        'lblConnectedStatus
        '
        Me.lblConnectedStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblConnectedStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnectedStatus.Location = New System.Drawing.Point(139, 144)
        Me.lblConnectedStatus.Name = "lblConnectedStatus"
        Me.lblConnectedStatus.Size = New System.Drawing.Size(150, 23)
        Me.lblConnectedStatus.TabIndex = 70
        Me.lblConnectedStatus.Text = "[QBO connection status]"
        Me.lblConnectedStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCompanyName
        '
        Me.lblCompanyName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCompanyName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyName.Location = New System.Drawing.Point(139, 121)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(234, 23)
        Me.lblCompanyName.TabIndex = 72
        Me.lblCompanyName.Text = "[Company Name]"
        Me.lblCompanyName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(3, 149)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 13)
        Me.lblStatus.TabIndex = 73
        Me.lblStatus.Text = "Status"
        '
        'qboExtraControlsPanel
        '
        Me.qboExtraControlsPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.qboExtraControlsPanel.Controls.Add(Me.lblDefaultTaxCode)
        Me.qboExtraControlsPanel.Controls.Add(Me.cmbDefaultTaxCode)
        Me.qboExtraControlsPanel.Controls.Add(Me.btnConnectQBO)
        Me.qboExtraControlsPanel.Controls.Add(Me.chkJobsToClasses)
        Me.qboExtraControlsPanel.Controls.Add(Me.startQBOServiceBtn)
        Me.qboExtraControlsPanel.Controls.Add(Me.installQBOServiceBtn)
        Me.qboExtraControlsPanel.Controls.Add(Me.Label1)
        Me.qboExtraControlsPanel.Controls.Add(Me.lblServiceStatus)
        Me.qboExtraControlsPanel.Controls.Add(Me.btnFindAccount)
        Me.qboExtraControlsPanel.Controls.Add(Me.apAccount)
        Me.qboExtraControlsPanel.Controls.Add(Me.lblDefaultSite)
        Me.qboExtraControlsPanel.Controls.Add(Me.cmbDefaultSite)
        Me.qboExtraControlsPanel.Controls.Add(Me.chkAllowMultiLoc)
        Me.qboExtraControlsPanel.Controls.Add(Me.lblCompanyID)
        Me.qboExtraControlsPanel.Controls.Add(Me.btnRevokeQBOAccess)
        Me.qboExtraControlsPanel.Controls.Add(Me.lblCompanyName)
        Me.qboExtraControlsPanel.Controls.Add(Me.lblStatus)
        Me.qboExtraControlsPanel.Controls.Add(Me.lblConnectedStatus)
        Me.qboExtraControlsPanel.Location = New System.Drawing.Point(0, 128)
        Me.qboExtraControlsPanel.Name = "qboExtraControlsPanel"
        Me.qboExtraControlsPanel.Size = New System.Drawing.Size(495, 207)
        Me.qboExtraControlsPanel.TabIndex = 74
        '
        'lblDefaultTaxCode
        '
        Me.lblDefaultTaxCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDefaultTaxCode.AutoSize = True
        Me.lblDefaultTaxCode.Location = New System.Drawing.Point(3, 101)
        Me.lblDefaultTaxCode.Name = "lblDefaultTaxCode"
        Me.lblDefaultTaxCode.Size = New System.Drawing.Size(90, 13)
        Me.lblDefaultTaxCode.TabIndex = 87
        Me.lblDefaultTaxCode.Text = "Default Tax Code"
        Me.lblDefaultTaxCode.Visible = False
        '
        'cmbDefaultTaxCode
        '
        Me.cmbDefaultTaxCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbDefaultTaxCode.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.cmbDefaultTaxCode.Location = New System.Drawing.Point(142, 97)
        Me.cmbDefaultTaxCode.Name = "cmbDefaultTaxCode"
        Me.cmbDefaultTaxCode.Size = New System.Drawing.Size(181, 21)
        Me.cmbDefaultTaxCode.TabIndex = 86
        Me.cmbDefaultTaxCode.Visible = False
        '
        'chkJobsToClasses
        '
        Me.chkJobsToClasses.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkJobsToClasses.AutoSize = True
        Me.chkJobsToClasses.Location = New System.Drawing.Point(142, 2)
        Me.chkJobsToClasses.Name = "chkJobsToClasses"
        Me.chkJobsToClasses.Size = New System.Drawing.Size(247, 17)
        Me.chkJobsToClasses.TabIndex = 85
        Me.chkJobsToClasses.Text = "Create Classes from IxviLor Manufacturing Jobs"
        Me.chkJobsToClasses.UseVisualStyleBackColor = True
        '
        'startQBOServiceBtn
        '
        Me.startQBOServiceBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.startQBOServiceBtn.Location = New System.Drawing.Point(328, 173)
        Me.startQBOServiceBtn.Name = "startQBOServiceBtn"
        Me.startQBOServiceBtn.Size = New System.Drawing.Size(155, 23)
        Me.startQBOServiceBtn.TabIndex = 84
        Me.startQBOServiceBtn.Text = "Start QuickBooks Service"
        '
        'installQBOServiceBtn
        '
        Me.installQBOServiceBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.installQBOServiceBtn.Location = New System.Drawing.Point(328, 173)
        Me.installQBOServiceBtn.Name = "installQBOServiceBtn"
        Me.installQBOServiceBtn.Size = New System.Drawing.Size(155, 23)
        Me.installQBOServiceBtn.TabIndex = 83
        Me.installQBOServiceBtn.Text = "Install QuickBooks Service"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(350, 123)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 82
        Me.Label1.Text = "Service Status:"
        '
        'lblServiceStatus
        '
        Me.lblServiceStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblServiceStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServiceStatus.Location = New System.Drawing.Point(348, 136)
        Me.lblServiceStatus.Name = "lblServiceStatus"
        Me.lblServiceStatus.Size = New System.Drawing.Size(143, 34)
        Me.lblServiceStatus.TabIndex = 81
        Me.lblServiceStatus.Text = "[QBO service status]"
        Me.lblServiceStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFindAccount
        '
        Me.btnFindAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance2.Image = My.Resources.Resources.Findx_20
        Me.btnFindAccount.Appearance = Appearance2
        Me.btnFindAccount.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnFindAccount.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.btnFindAccount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFindAccount.Location = New System.Drawing.Point(328, 21)
        Me.btnFindAccount.Name = "btnFindAccount"
        Me.btnFindAccount.Size = New System.Drawing.Size(24, 24)
        Me.btnFindAccount.TabIndex = 80
        Me.btnFindAccount.TabStop = False
        Me.btnFindAccount.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'apAccount
        '
        Me.apAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.apAccount.AutoEndEdit = True
        Me.apAccount.BackColor = System.Drawing.Color.Transparent
        Me.apAccount.ControlInfo.ChildH = 20
        Me.apAccount.ControlInfo.ChildW = 180
        Me.apAccount.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EDIT_FIELD
        Me.apAccount.ControlInfo.DataSource = ""
        Me.apAccount.ControlInfo.FieldName = ""
        Me.apAccount.ControlInfo.LabelLength = 140
        Me.apAccount.ControlInfo.ShowFinder = False
        Me.apAccount.ControlInfo.ShowNav = True
        Me.apAccount.ControlInfo.ShowNew = False
        Me.apAccount.ControlInfo.TableName = ""
        Me.apAccount.ControlInfoFinder.AlwaysHideInactiveRecords = False
        Me.apAccount.ControlInfoFinder.DisplayFields = Nothing
        Me.apAccount.ControlInfoFinder.EnableTogglingClosedOrders = True
        Me.apAccount.ControlInfoFinder.FinderAllowNew = False
        Me.apAccount.ControlInfoFinder.FinderDataTable = ""
        Me.apAccount.ControlInfoFinder.FinderFilter = ""
        Me.apAccount.ControlInfoFinder.LookupFields = ""
        Me.apAccount.ControlInfoFinder.OrderFields = Nothing
        Me.apAccount.ControlInfoFinder.ReturnFields = Nothing
        Me.apAccount.ControlInfoFinder.SearchFields = Nothing
        Me.apAccount.ControlReadOnly = False
        Me.apAccount.CurSource = Nothing
        Me.apAccount.Filter = ""
        Me.apAccount.Format = ""
        Me.apAccount.LabelBackColor = System.Drawing.Color.Empty
        Me.apAccount.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.apAccount.LabelText = "Default AP Account"
        Me.apAccount.Location = New System.Drawing.Point(2, 25)
        Me.apAccount.Mask = ""
        Me.apAccount.mBM = Nothing
        Me.apAccount.Multiline = False
        Me.apAccount.Name = "apAccount"
        Me.apAccount.PositiveValue = False
        Me.apAccount.Size = New System.Drawing.Size(320, 20)
        Me.apAccount.StoredInSrcCur = False
        Me.apAccount.Symbol = ""
        Me.apAccount.TabIndex = 79
        Me.apAccount.UseLabelText = True
        Me.apAccount.VScrollBars = False
        '
        'lblDefaultSite
        '
        Me.lblDefaultSite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDefaultSite.AutoSize = True
        Me.lblDefaultSite.Location = New System.Drawing.Point(3, 74)
        Me.lblDefaultSite.Name = "lblDefaultSite"
        Me.lblDefaultSite.Size = New System.Drawing.Size(62, 13)
        Me.lblDefaultSite.TabIndex = 78
        Me.lblDefaultSite.Text = "Default Site"
        '
        'cmbDefaultSite
        '
        Me.cmbDefaultSite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbDefaultSite.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.cmbDefaultSite.Location = New System.Drawing.Point(142, 70)
        Me.cmbDefaultSite.Name = "cmbDefaultSite"
        Me.cmbDefaultSite.Size = New System.Drawing.Size(181, 21)
        Me.cmbDefaultSite.TabIndex = 77
        '
        'chkAllowMultiLoc
        '
        Me.chkAllowMultiLoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAllowMultiLoc.AutoSize = True
        Me.chkAllowMultiLoc.Location = New System.Drawing.Point(142, 51)
        Me.chkAllowMultiLoc.Name = "chkAllowMultiLoc"
        Me.chkAllowMultiLoc.Size = New System.Drawing.Size(119, 17)
        Me.chkAllowMultiLoc.TabIndex = 76
        Me.chkAllowMultiLoc.Text = "Allow Multi-location "
        Me.chkAllowMultiLoc.UseVisualStyleBackColor = True
        '
        'lblCompanyID
        '
        Me.lblCompanyID.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCompanyID.AutoSize = True
        Me.lblCompanyID.Location = New System.Drawing.Point(3, 126)
        Me.lblCompanyID.Name = "lblCompanyID"
        Me.lblCompanyID.Size = New System.Drawing.Size(65, 13)
        Me.lblCompanyID.TabIndex = 74
        Me.lblCompanyID.Text = "Company ID"
        '
        'MIQBOOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.qboExtraControlsPanel)
        Me.Name = "MIQBOOptions"
        Me.Size = New System.Drawing.Size(495, 337)
        Me.Controls.SetChildIndex(Me.companyFileName, 0)
        Me.Controls.SetChildIndex(Me.MIOPTN_ICFEEDSW, 0)
        Me.Controls.SetChildIndex(Me.MIOPTN_GLFEEDSW, 0)
        Me.Controls.SetChildIndex(Me.cmbCompanyName, 0)
        Me.Controls.SetChildIndex(Me.mfgVendor, 0)
        Me.Controls.SetChildIndex(Me.poBillRefIdType, 0)
        Me.Controls.SetChildIndex(Me.acctUserName, 0)
        Me.Controls.SetChildIndex(Me.acctPassword, 0)
        Me.Controls.SetChildIndex(Me.btnCompanyBrowse, 0)
        Me.Controls.SetChildIndex(Me.MIOPTN_APFEEDSW, 0)
        Me.Controls.SetChildIndex(Me.qboExtraControlsPanel, 0)
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.qboExtraControlsPanel.ResumeLayout(False)
        Me.qboExtraControlsPanel.PerformLayout()
        CType(Me.cmbDefaultTaxCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.apAccount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDefaultSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnConnectQBO As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRevokeQBOAccess As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblConnectedStatus As System.Windows.Forms.Label
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents qboExtraControlsPanel As System.Windows.Forms.Panel
    Friend WithEvents lblCompanyID As System.Windows.Forms.Label
    Friend WithEvents chkAllowMultiLoc As System.Windows.Forms.CheckBox
    Friend WithEvents lblDefaultSite As System.Windows.Forms.Label
    Friend WithEvents cmbDefaultSite As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Protected Friend WithEvents btnFindAccount As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents apAccount As IxviLor.Client.MIEditControl.MIEditControl
    Friend WithEvents startQBOServiceBtn As Infragistics.Win.Misc.UltraButton
    Friend WithEvents installQBOServiceBtn As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblServiceStatus As System.Windows.Forms.Label
    Friend WithEvents chkJobsToClasses As System.Windows.Forms.CheckBox
    Friend WithEvents lblDefaultTaxCode As System.Windows.Forms.Label
    Friend WithEvents cmbDefaultTaxCode As Infragistics.Win.UltraWinEditors.UltraComboEditor
End Class
