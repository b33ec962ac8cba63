<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class MIAccountingOptions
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
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Me.MIOPTN_GLFEEDSW = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.MIOPTN_ICFEEDSW = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.acctPassword = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.acctUserName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.poBillRefIdType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.mfgVendor = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.cmbCompanyName = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.poBillRefIdTypeLabel = New System.Windows.Forms.Label()
        Me.companyFileName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.btnCompanyBrowse = New Infragistics.Win.Misc.UltraButton()
        Me.acctCompanyLabel = New System.Windows.Forms.Label()
        Me.MIOPTN_APFEEDSW = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.chkCheckSessionDate = New IxviLor.Client.MIEditControl.MIEditControl()
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCheckSessionDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MIOPTN_GLFEEDSW
        '
        Me.MIOPTN_GLFEEDSW.AutoEndEdit = True
        Me.MIOPTN_GLFEEDSW.BackColor = System.Drawing.Color.Transparent
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildW = 33
        Me.MIOPTN_GLFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CheckBox
        Me.MIOPTN_GLFEEDSW.ControlInfo.DataSource = ""
        Me.MIOPTN_GLFEEDSW.ControlInfo.FieldName = ""
        Me.MIOPTN_GLFEEDSW.ControlInfo.LabelLength = 142
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_GLFEEDSW.ControlInfo.TableName = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderDataTable = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderFilter = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.LookupFields = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlReadOnly = false
        Me.MIOPTN_GLFEEDSW.CurSource = Nothing
        Me.MIOPTN_GLFEEDSW.En_Precision = CType(-1,IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        Me.MIOPTN_GLFEEDSW.Filter = ""
        Me.MIOPTN_GLFEEDSW.Format = ""
        Me.MIOPTN_GLFEEDSW.LabelBackColor = System.Drawing.Color.Transparent
        Me.MIOPTN_GLFEEDSW.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.MIOPTN_GLFEEDSW.LabelText = "General Ledger"
        Me.MIOPTN_GLFEEDSW.Location = New System.Drawing.Point(0, 0)
        Me.MIOPTN_GLFEEDSW.Mask = ""
        Me.MIOPTN_GLFEEDSW.mBM = Nothing
        Me.MIOPTN_GLFEEDSW.Multiline = true
        Me.MIOPTN_GLFEEDSW.Name = "MIOPTN_GLFEEDSW"
        Me.MIOPTN_GLFEEDSW.PositiveValue = false
        Me.MIOPTN_GLFEEDSW.Size = New System.Drawing.Size(175, 20)
        Me.MIOPTN_GLFEEDSW.StoredInSrcCur = false
        Me.MIOPTN_GLFEEDSW.Symbol = ""
        Me.MIOPTN_GLFEEDSW.TabIndex = 14
        Me.MIOPTN_GLFEEDSW.UseLabelText = true
        '
        'MIOPTN_ICFEEDSW
        '
        Me.MIOPTN_ICFEEDSW.AutoEndEdit = True
        Me.MIOPTN_ICFEEDSW.BackColor = System.Drawing.Color.Transparent
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_ICFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CheckBox
        Me.MIOPTN_ICFEEDSW.ControlInfo.DataSource = ""
        Me.MIOPTN_ICFEEDSW.ControlInfo.FieldName = ""
        Me.MIOPTN_ICFEEDSW.ControlInfo.LabelLength = 100
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_ICFEEDSW.ControlInfo.TableName = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderDataTable = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderFilter = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.LookupFields = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlReadOnly = false
        Me.MIOPTN_ICFEEDSW.CurSource = Nothing
        Me.MIOPTN_ICFEEDSW.En_Precision = CType(-1,IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        Me.MIOPTN_ICFEEDSW.Filter = ""
        Me.MIOPTN_ICFEEDSW.Format = ""
        Me.MIOPTN_ICFEEDSW.LabelBackColor = System.Drawing.Color.Transparent
        Me.MIOPTN_ICFEEDSW.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.MIOPTN_ICFEEDSW.LabelText = "Inventory Control"
        Me.MIOPTN_ICFEEDSW.Location = New System.Drawing.Point(216, 0)
        Me.MIOPTN_ICFEEDSW.Mask = ""
        Me.MIOPTN_ICFEEDSW.mBM = Nothing
        Me.MIOPTN_ICFEEDSW.Multiline = true
        Me.MIOPTN_ICFEEDSW.Name = "MIOPTN_ICFEEDSW"
        Me.MIOPTN_ICFEEDSW.PositiveValue = false
        Me.MIOPTN_ICFEEDSW.Size = New System.Drawing.Size(125, 20)
        Me.MIOPTN_ICFEEDSW.StoredInSrcCur = false
        Me.MIOPTN_ICFEEDSW.Symbol = ""
        Me.MIOPTN_ICFEEDSW.TabIndex = 12
        Me.MIOPTN_ICFEEDSW.UseLabelText = true
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = true
        Me.lblPassword.Location = New System.Drawing.Point(310, 104)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(53, 13)
        Me.lblPassword.TabIndex = 54
        Me.lblPassword.Text = "Password"
        '
        'acctPassword
        '
        Me.acctPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.acctPassword.Location = New System.Drawing.Point(369, 101)
        Me.acctPassword.Name = "acctPassword"
        Me.acctPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.acctPassword.Size = New System.Drawing.Size(122, 21)
        Me.acctPassword.TabIndex = 53
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = true
        Me.lblUserName.Location = New System.Drawing.Point(1, 104)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(60, 13)
        Me.lblUserName.TabIndex = 52
        Me.lblUserName.Text = "User Name"
        '
        'acctUserName
        '
        Me.acctUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.acctUserName.Location = New System.Drawing.Point(142, 101)
        Me.acctUserName.Name = "acctUserName"
        Me.acctUserName.Size = New System.Drawing.Size(126, 21)
        Me.acctUserName.TabIndex = 51
        '
        'poBillRefIdType
        '
        Me.poBillRefIdType.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        ValueListItem1.DataValue = CType(0,Short)
        ValueListItem1.DisplayText = "PO No."
        ValueListItem2.DataValue = CType(1,Short)
        ValueListItem2.DisplayText = "Invoice No."
        Me.poBillRefIdType.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2})
        Me.poBillRefIdType.Location = New System.Drawing.Point(142, 74)
        Me.poBillRefIdType.Name = "poBillRefIdType"
        Me.poBillRefIdType.Size = New System.Drawing.Size(144, 21)
        Me.poBillRefIdType.TabIndex = 50
        '
        'mfgVendor
        '
        Me.mfgVendor.AutoEndEdit = True
        Me.mfgVendor.BackColor = System.Drawing.Color.Transparent
        Me.mfgVendor.ControlInfo.ChildH = 20
        Me.mfgVendor.ControlInfo.ChildW = 175
        Me.mfgVendor.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.TextBox
        Me.mfgVendor.ControlInfo.DataSource = ""
        Me.mfgVendor.ControlInfo.FieldName = ""
        Me.mfgVendor.ControlInfo.LabelLength = 142
        Me.mfgVendor.ControlInfo.ShowFinder = False
        Me.mfgVendor.ControlInfo.ShowNav = True
        Me.mfgVendor.ControlInfo.ShowNew = False
        Me.mfgVendor.ControlInfo.TableName = ""
        Me.mfgVendor.ControlInfoFinder.DisplayFields = Nothing
        Me.mfgVendor.ControlInfoFinder.FinderAllowNew = False
        Me.mfgVendor.ControlInfoFinder.FinderDataTable = ""
        Me.mfgVendor.ControlInfoFinder.FinderFilter = ""
        Me.mfgVendor.ControlInfoFinder.LookupFields = ""
        Me.mfgVendor.ControlInfoFinder.OrderFields = Nothing
        Me.mfgVendor.ControlInfoFinder.ReturnFields = Nothing
        Me.mfgVendor.ControlInfoFinder.SearchFields = Nothing
        Me.mfgVendor.ControlReadOnly = false
        Me.mfgVendor.CurSource = Nothing
        Me.mfgVendor.En_Precision = CType(-1,IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        Me.mfgVendor.Filter = ""
        Me.mfgVendor.Format = ""
        Me.mfgVendor.LabelBackColor = System.Drawing.Color.Transparent
        Me.mfgVendor.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.mfgVendor.LabelText = "Manufacturing Vendor ID"
        Me.mfgVendor.Location = New System.Drawing.Point(0, 51)
        Me.mfgVendor.Mask = ""
        Me.mfgVendor.mBM = Nothing
        Me.mfgVendor.Multiline = false
        Me.mfgVendor.Name = "mfgVendor"
        Me.mfgVendor.PositiveValue = false
        Me.mfgVendor.Size = New System.Drawing.Size(317, 20)
        Me.mfgVendor.StoredInSrcCur = false
        Me.mfgVendor.Symbol = ""
        Me.mfgVendor.TabIndex = 49
        Me.mfgVendor.UseLabelText = true
        '
        'cmbCompanyName
        '
        Me.cmbCompanyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbCompanyName.Location = New System.Drawing.Point(142, 27)
        Me.cmbCompanyName.Name = "cmbCompanyName"
        Me.cmbCompanyName.Size = New System.Drawing.Size(287, 21)
        Me.cmbCompanyName.TabIndex = 47
        '
        'poBillRefIdTypeLabel
        '
        Me.poBillRefIdTypeLabel.AutoSize = true
        Me.poBillRefIdTypeLabel.Location = New System.Drawing.Point(0, 78)
        Me.poBillRefIdTypeLabel.Name = "poBillRefIdTypeLabel"
        Me.poBillRefIdTypeLabel.Size = New System.Drawing.Size(133, 13)
        Me.poBillRefIdTypeLabel.TabIndex = 55
        Me.poBillRefIdTypeLabel.Text = "Invoice Bill of Receipt Ref."
        '
        'companyFileName
        '
        Me.companyFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.companyFileName.Location = New System.Drawing.Point(142, 26)
        Me.companyFileName.Name = "companyFileName"
        Me.companyFileName.Size = New System.Drawing.Size(296, 21)
        Me.companyFileName.TabIndex = 56
        '
        'btnCompanyBrowse
        '
        Me.btnCompanyBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnCompanyBrowse.Location = New System.Drawing.Point(451, 24)
        Me.btnCompanyBrowse.Name = "btnCompanyBrowse"
        Me.btnCompanyBrowse.Size = New System.Drawing.Size(32, 23)
        Me.btnCompanyBrowse.TabIndex = 57
        Me.btnCompanyBrowse.Text = "..."
        '
        'acctCompanyLabel
        '
        Me.acctCompanyLabel.Location = New System.Drawing.Point(0, 26)
        Me.acctCompanyLabel.Name = "acctCompanyLabel"
        Me.acctCompanyLabel.Size = New System.Drawing.Size(139, 23)
        Me.acctCompanyLabel.TabIndex = 58
        Me.acctCompanyLabel.Text = "Company Database"
        Me.acctCompanyLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MIOPTN_APFEEDSW
        '
        Me.MIOPTN_APFEEDSW.AutoEndEdit = True
        Me.MIOPTN_APFEEDSW.BackColor = System.Drawing.Color.Transparent
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_APFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CheckBox
        Me.MIOPTN_APFEEDSW.ControlInfo.DataSource = ""
        Me.MIOPTN_APFEEDSW.ControlInfo.FieldName = ""
        Me.MIOPTN_APFEEDSW.ControlInfo.LabelLength = 100
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_APFEEDSW.ControlInfo.TableName = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderDataTable = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderFilter = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.LookupFields = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlReadOnly = false
        Me.MIOPTN_APFEEDSW.CurSource = Nothing
        Me.MIOPTN_APFEEDSW.En_Precision = CType(-1,IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        Me.MIOPTN_APFEEDSW.Filter = ""
        Me.MIOPTN_APFEEDSW.Format = ""
        Me.MIOPTN_APFEEDSW.LabelBackColor = System.Drawing.Color.Transparent
        Me.MIOPTN_APFEEDSW.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.MIOPTN_APFEEDSW.LabelText = "PO Invoicing"
        Me.MIOPTN_APFEEDSW.Location = New System.Drawing.Point(366, 0)
        Me.MIOPTN_APFEEDSW.Mask = ""
        Me.MIOPTN_APFEEDSW.mBM = Nothing
        Me.MIOPTN_APFEEDSW.Multiline = true
        Me.MIOPTN_APFEEDSW.Name = "MIOPTN_APFEEDSW"
        Me.MIOPTN_APFEEDSW.PositiveValue = false
        Me.MIOPTN_APFEEDSW.Size = New System.Drawing.Size(125, 20)
        Me.MIOPTN_APFEEDSW.StoredInSrcCur = false
        Me.MIOPTN_APFEEDSW.Symbol = ""
        Me.MIOPTN_APFEEDSW.TabIndex = 59
        Me.MIOPTN_APFEEDSW.UseLabelText = true
        '
        'chkCheckSessionDate
        '
        Me.chkCheckSessionDate.AutoEndEdit = false
        Me.chkCheckSessionDate.BackColor = System.Drawing.Color.Transparent
        Me.chkCheckSessionDate.ControlInfo.ChildH = 20
        Me.chkCheckSessionDate.ControlInfo.ChildW = 22
        Me.chkCheckSessionDate.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CheckBox
        Me.chkCheckSessionDate.ControlInfo.DataSource = ""
        Me.chkCheckSessionDate.ControlInfo.FieldName = ""
        Me.chkCheckSessionDate.ControlInfo.LabelLength = 164
        Me.chkCheckSessionDate.ControlInfo.ShowFinder = False
        Me.chkCheckSessionDate.ControlInfo.ShowNav = True
        Me.chkCheckSessionDate.ControlInfo.ShowNew = False
        Me.chkCheckSessionDate.ControlInfo.TableName = ""
        Me.chkCheckSessionDate.ControlInfoFinder.DisplayFields = Nothing
        Me.chkCheckSessionDate.ControlInfoFinder.FinderAllowNew = False
        Me.chkCheckSessionDate.ControlInfoFinder.FinderDataTable = ""
        Me.chkCheckSessionDate.ControlInfoFinder.FinderFilter = ""
        Me.chkCheckSessionDate.ControlInfoFinder.LookupFields = ""
        Me.chkCheckSessionDate.ControlInfoFinder.OrderFields = Nothing
        Me.chkCheckSessionDate.ControlInfoFinder.ReturnFields = Nothing
        Me.chkCheckSessionDate.ControlInfoFinder.SearchFields = Nothing
        Me.chkCheckSessionDate.ControlReadOnly = false
        Me.chkCheckSessionDate.CurSource = Nothing
        Me.chkCheckSessionDate.En_Precision = CType(-1,IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        Me.chkCheckSessionDate.Filter = ""
        Me.chkCheckSessionDate.Format = ""
        Me.chkCheckSessionDate.LabelBackColor = System.Drawing.Color.Empty
        Me.chkCheckSessionDate.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.chkCheckSessionDate.LabelText = "Error if After Session Date"
        Me.chkCheckSessionDate.Location = New System.Drawing.Point(313, 74)
        Me.chkCheckSessionDate.Mask = ""
        Me.chkCheckSessionDate.mBM = Nothing
        Me.chkCheckSessionDate.Multiline = false
        Me.chkCheckSessionDate.Name = "chkCheckSessionDate"
        Me.chkCheckSessionDate.PositiveValue = false
        Me.chkCheckSessionDate.Size = New System.Drawing.Size(186, 20)
        Me.chkCheckSessionDate.StoredInSrcCur = false
        Me.chkCheckSessionDate.Symbol = ""
        Me.chkCheckSessionDate.TabIndex = 60
        Me.chkCheckSessionDate.UseLabelText = true
        '
        'MIAccountingOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkCheckSessionDate)
        Me.Controls.Add(Me.MIOPTN_APFEEDSW)
        Me.Controls.Add(Me.acctCompanyLabel)
        Me.Controls.Add(Me.btnCompanyBrowse)
        Me.Controls.Add(Me.poBillRefIdTypeLabel)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.acctPassword)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.acctUserName)
        Me.Controls.Add(Me.poBillRefIdType)
        Me.Controls.Add(Me.mfgVendor)
        Me.Controls.Add(Me.cmbCompanyName)
        Me.Controls.Add(Me.MIOPTN_GLFEEDSW)
        Me.Controls.Add(Me.MIOPTN_ICFEEDSW)
        Me.Controls.Add(Me.companyFileName)
        Me.Name = "MIAccountingOptions"
        Me.Size = New System.Drawing.Size(512, 291)
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCheckSessionDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents lblPassword As Label
    Friend WithEvents lblUserName As Label
    Friend WithEvents poBillRefIdTypeLabel As Label
    Friend WithEvents acctCompanyLabel As Label
    Protected Friend WithEvents MIOPTN_GLFEEDSW As IxviLor.Client.MIEditControl.MIEditControl
    Protected Friend WithEvents MIOPTN_ICFEEDSW As IxviLor.Client.MIEditControl.MIEditControl
    Protected Friend WithEvents acctPassword As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Protected Friend WithEvents acctUserName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Protected Friend WithEvents poBillRefIdType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Protected Friend WithEvents mfgVendor As IxviLor.Client.MIEditControl.MIEditControl
    Protected Friend WithEvents cmbCompanyName As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Protected Friend WithEvents companyFileName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Protected Friend WithEvents btnCompanyBrowse As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents MIOPTN_APFEEDSW As IxviLor.Client.MIEditControl.MIEditControl
    Friend WithEvents chkCheckSessionDate As IxviLor.Client.MIEditControl.MIEditControl

End Class
