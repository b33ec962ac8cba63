<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIQBOptions
    Inherits CalmeRia.MIAccountingOptions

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
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.chkJobsToClasses = New System.Windows.Forms.CheckBox
        Me.apAccount = New IxviLor.Client.MIEditControl.MIEditControl
        Me.btnFindAccount = New Infragistics.Win.Misc.UltraButton
        Me.cmbDefaultSite = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.lblDefaultSite = New System.Windows.Forms.Label
        Me.chkAllowMultiLoc = New System.Windows.Forms.CheckBox
        Me.grpSalesTransfer = New System.Windows.Forms.GroupBox
        Me.rbICAdjustment = New System.Windows.Forms.RadioButton
        Me.rbICReceipt = New System.Windows.Forms.RadioButton
        Me.chkAIPrevEnabled = New System.Windows.Forms.CheckBox
        Me.txtDeafultSite = New IxviLor.Client.MIEditControl.MIEditControl
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.apAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDefaultSite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSalesTransfer.SuspendLayout()
        CType(Me.txtDeafultSite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MIOPTN_GLFEEDSW
        '
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildW = 33
        Me.MIOPTN_GLFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CheckBoxControl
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
        Me.MIOPTN_GLFEEDSW.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'MIOPTN_ICFEEDSW
        '
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_ICFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CheckBoxControl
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
        Me.MIOPTN_ICFEEDSW.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'mfgVendor
        '
        Me.mfgVendor.ControlInfo.ChildH = 20
        Me.mfgVendor.ControlInfo.ChildW = 175
        Me.mfgVendor.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EditControl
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
        Me.mfgVendor.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'MIOPTN_APFEEDSW
        '
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_APFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CheckBoxControl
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
        Me.MIOPTN_APFEEDSW.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'chkJobsToClasses
        '
        Me.chkJobsToClasses.AutoSize = True
        Me.chkJobsToClasses.Location = New System.Drawing.Point(142, 128)
        Me.chkJobsToClasses.Name = "chkJobsToClasses"
        Me.chkJobsToClasses.Size = New System.Drawing.Size(247, 17)
        Me.chkJobsToClasses.TabIndex = 61
        Me.chkJobsToClasses.Text = "Create Classes from IxviLor Manufacturing Jobs"
        Me.chkJobsToClasses.UseVisualStyleBackColor = True
        '
        'apAccount
        '
        Me.apAccount.AutoEndEdit = True
        Me.apAccount.BackColor = System.Drawing.Color.Transparent
        Me.apAccount.ControlInfo.ChildH = 20
        Me.apAccount.ControlInfo.ChildW = 180
        Me.apAccount.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EditControl
        Me.apAccount.ControlInfo.DataSource = ""
        Me.apAccount.ControlInfo.FieldName = ""
        Me.apAccount.ControlInfo.LabelLength = 140
        Me.apAccount.ControlInfo.ShowFinder = False
        Me.apAccount.ControlInfo.ShowNav = True
        Me.apAccount.ControlInfo.ShowNew = False
        Me.apAccount.ControlInfo.TableName = ""
        Me.apAccount.ControlInfoFinder.DisplayFields = Nothing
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
        Me.apAccount.Location = New System.Drawing.Point(3, 205)
        Me.apAccount.Mask = ""
        Me.apAccount.mBM = Nothing
        Me.apAccount.Multiline = False
        Me.apAccount.Name = "apAccount"
        Me.apAccount.PositiveValue = False
        Me.apAccount.Size = New System.Drawing.Size(320, 20)
        Me.apAccount.StoredInSrcCur = False
        Me.apAccount.Symbol = ""
        Me.apAccount.TabIndex = 63
        Me.apAccount.UseLabelText = True
        Me.apAccount.VScrollBars = False
        '
        'btnFindAccount
        '
        Appearance3.Image = My.Resources.Resources.Findx_20
        Me.btnFindAccount.Appearance = Appearance3
        Me.btnFindAccount.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnFindAccount.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007RibbonButton
        Me.btnFindAccount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFindAccount.Location = New System.Drawing.Point(329, 201)
        Me.btnFindAccount.Name = "btnFindAccount"
        Me.btnFindAccount.Size = New System.Drawing.Size(24, 24)
        Me.btnFindAccount.TabIndex = 64
        Me.btnFindAccount.TabStop = False
        Me.btnFindAccount.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'cmbDefaultSite
        '
        Me.cmbDefaultSite.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.cmbDefaultSite.Location = New System.Drawing.Point(142, 278)
        Me.cmbDefaultSite.Name = "cmbDefaultSite"
        Me.cmbDefaultSite.Size = New System.Drawing.Size(181, 21)
        Me.cmbDefaultSite.TabIndex = 65
        '
        'lblDefaultSite
        '
        Me.lblDefaultSite.AutoSize = True
        Me.lblDefaultSite.Location = New System.Drawing.Point(3, 282)
        Me.lblDefaultSite.Name = "lblDefaultSite"
        Me.lblDefaultSite.Size = New System.Drawing.Size(62, 13)
        Me.lblDefaultSite.TabIndex = 66
        Me.lblDefaultSite.Text = "Default Site"
        '
        'chkAllowMultiLoc
        '
        Me.chkAllowMultiLoc.AutoSize = True
        Me.chkAllowMultiLoc.Location = New System.Drawing.Point(142, 233)
        Me.chkAllowMultiLoc.Name = "chkAllowMultiLoc"
        Me.chkAllowMultiLoc.Size = New System.Drawing.Size(218, 17)
        Me.chkAllowMultiLoc.TabIndex = 67
        Me.chkAllowMultiLoc.Text = "Allow Advanced Inventory Multi-location "
        Me.chkAllowMultiLoc.UseVisualStyleBackColor = True
        '
        'grpSalesTransfer
        '
        Me.grpSalesTransfer.Controls.Add(Me.rbICAdjustment)
        Me.grpSalesTransfer.Controls.Add(Me.rbICReceipt)
        Me.grpSalesTransfer.Location = New System.Drawing.Point(142, 154)
        Me.grpSalesTransfer.Name = "grpSalesTransfer"
        Me.grpSalesTransfer.Size = New System.Drawing.Size(327, 44)
        Me.grpSalesTransfer.TabIndex = 68
        Me.grpSalesTransfer.TabStop = False
        Me.grpSalesTransfer.Text = "Sales Transfer"
        '
        'rbICAdjustment
        '
        Me.rbICAdjustment.AutoSize = True
        Me.rbICAdjustment.Location = New System.Drawing.Point(21, 19)
        Me.rbICAdjustment.Name = "rbICAdjustment"
        Me.rbICAdjustment.Size = New System.Drawing.Size(124, 17)
        Me.rbICAdjustment.TabIndex = 0
        Me.rbICAdjustment.TabStop = True
        Me.rbICAdjustment.Text = "Inventory Adjustment"
        Me.rbICAdjustment.UseVisualStyleBackColor = True
        '
        'rbICReceipt
        '
        Me.rbICReceipt.AutoSize = True
        Me.rbICReceipt.Location = New System.Drawing.Point(186, 19)
        Me.rbICReceipt.Name = "rbICReceipt"
        Me.rbICReceipt.Size = New System.Drawing.Size(99, 17)
        Me.rbICReceipt.TabIndex = 1
        Me.rbICReceipt.TabStop = True
        Me.rbICReceipt.Text = "Receipt/Return"
        Me.rbICReceipt.UseVisualStyleBackColor = True
        '
        'chkAIPrevEnabled
        '
        Me.chkAIPrevEnabled.AutoSize = True
        Me.chkAIPrevEnabled.Enabled = False
        Me.chkAIPrevEnabled.Location = New System.Drawing.Point(142, 253)
        Me.chkAIPrevEnabled.Name = "chkAIPrevEnabled"
        Me.chkAIPrevEnabled.Size = New System.Drawing.Size(238, 17)
        Me.chkAIPrevEnabled.TabIndex = 69
        Me.chkAIPrevEnabled.Text = "Advanced Inventory was previously enabled "
        Me.chkAIPrevEnabled.UseVisualStyleBackColor = True
        '
        'txtDeafultSite
        '
        Me.txtDeafultSite.AutoEndEdit = True
        Me.txtDeafultSite.BackColor = System.Drawing.Color.Transparent
        Me.txtDeafultSite.ControlInfo.ChildH = 20
        Me.txtDeafultSite.ControlInfo.ChildW = 181
        Me.txtDeafultSite.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EditControl
        Me.txtDeafultSite.ControlInfo.DataSource = ""
        Me.txtDeafultSite.ControlInfo.FieldName = ""
        Me.txtDeafultSite.ControlInfo.LabelLength = 0
        Me.txtDeafultSite.ControlInfo.ShowFinder = False
        Me.txtDeafultSite.ControlInfo.ShowNav = True
        Me.txtDeafultSite.ControlInfo.ShowNew = False
        Me.txtDeafultSite.ControlInfo.TableName = ""
        Me.txtDeafultSite.ControlInfoFinder.DisplayFields = Nothing
        Me.txtDeafultSite.ControlInfoFinder.FinderAllowNew = False
        Me.txtDeafultSite.ControlInfoFinder.FinderDataTable = ""
        Me.txtDeafultSite.ControlInfoFinder.FinderFilter = ""
        Me.txtDeafultSite.ControlInfoFinder.LookupFields = ""
        Me.txtDeafultSite.ControlInfoFinder.OrderFields = Nothing
        Me.txtDeafultSite.ControlInfoFinder.ReturnFields = Nothing
        Me.txtDeafultSite.ControlInfoFinder.SearchFields = Nothing
        Me.txtDeafultSite.ControlReadOnly = False
        Me.txtDeafultSite.CurSource = Nothing
        Me.txtDeafultSite.Filter = ""
        Me.txtDeafultSite.Format = ""
        Me.txtDeafultSite.LabelBackColor = System.Drawing.Color.Empty
        Me.txtDeafultSite.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDeafultSite.LabelText = "Default Site"
        Me.txtDeafultSite.Location = New System.Drawing.Point(142, 279)
        Me.txtDeafultSite.Mask = ""
        Me.txtDeafultSite.mBM = Nothing
        Me.txtDeafultSite.Multiline = False
        Me.txtDeafultSite.Name = "txtDeafultSite"
        Me.txtDeafultSite.PositiveValue = False
        Me.txtDeafultSite.Size = New System.Drawing.Size(181, 20)
        Me.txtDeafultSite.StoredInSrcCur = False
        Me.txtDeafultSite.Symbol = ""
        Me.txtDeafultSite.TabIndex = 71
        Me.txtDeafultSite.UseLabelText = True
        Me.txtDeafultSite.Visible = False
        Me.txtDeafultSite.VScrollBars = False
        '
        'MIQBOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.txtDeafultSite)
        Me.Controls.Add(Me.chkAIPrevEnabled)
        Me.Controls.Add(Me.grpSalesTransfer)
        Me.Controls.Add(Me.chkAllowMultiLoc)
        Me.Controls.Add(Me.lblDefaultSite)
        Me.Controls.Add(Me.cmbDefaultSite)
        Me.Controls.Add(Me.btnFindAccount)
        Me.Controls.Add(Me.apAccount)
        Me.Controls.Add(Me.chkJobsToClasses)
        Me.Name = "MIQBOptions"
        Me.Size = New System.Drawing.Size(512, 328)
        Me.Controls.SetChildIndex(Me.chkJobsToClasses, 0)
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
        Me.Controls.SetChildIndex(Me.apAccount, 0)
        Me.Controls.SetChildIndex(Me.btnFindAccount, 0)
        Me.Controls.SetChildIndex(Me.cmbDefaultSite, 0)
        Me.Controls.SetChildIndex(Me.lblDefaultSite, 0)
        Me.Controls.SetChildIndex(Me.chkAllowMultiLoc, 0)
        Me.Controls.SetChildIndex(Me.grpSalesTransfer, 0)
        Me.Controls.SetChildIndex(Me.chkAIPrevEnabled, 0)
        Me.Controls.SetChildIndex(Me.txtDeafultSite, 0)
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.apAccount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDefaultSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSalesTransfer.ResumeLayout(False)
        Me.grpSalesTransfer.PerformLayout()
        CType(Me.txtDeafultSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkJobsToClasses As System.Windows.Forms.CheckBox
    Protected Friend WithEvents apAccount As IxviLor.Client.MIEditControl.MIEditControl
    Protected Friend WithEvents btnFindAccount As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmbDefaultSite As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblDefaultSite As System.Windows.Forms.Label
    Friend WithEvents chkAllowMultiLoc As System.Windows.Forms.CheckBox
    Friend WithEvents grpSalesTransfer As System.Windows.Forms.GroupBox
    Friend WithEvents rbICAdjustment As System.Windows.Forms.RadioButton
    Friend WithEvents rbICReceipt As System.Windows.Forms.RadioButton
    Friend WithEvents chkAIPrevEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents txtDeafultSite As IxviLor.Client.MIEditControl.MIEditControl
End Class
