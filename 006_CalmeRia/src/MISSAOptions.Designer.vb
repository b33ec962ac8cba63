<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MISSAOptions
    Inherits MIAccountingOptions

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.btnValidateItemRefs = New Infragistics.Win.Misc.UltraButton()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.btnFindAccount = New Infragistics.Win.Misc.UltraButton()
        Me.apAccount = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.lblSSAYear = New System.Windows.Forms.Label()
        Me.cmbSSAYear = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.TaxDistributionAccount = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.chkJobCode = New System.Windows.Forms.CheckBox()
        Me.btnFindTaxAccount = New Infragistics.Win.Misc.UltraButton()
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
        CType(Me.cmbSSAYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TaxDistributionAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MIOPTN_GLFEEDSW
        '
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildW = 33
        Me.MIOPTN_GLFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EditCurrency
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
        Me.MIOPTN_GLFEEDSW.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.UseRoverPrec
        '
        'MIOPTN_ICFEEDSW
        '
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_ICFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EditCurrency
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
        Me.MIOPTN_ICFEEDSW.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.UseRoverPrec
        '
        'mfgVendor
        '
        Me.mfgVendor.ControlInfo.ChildH = 20
        Me.mfgVendor.ControlInfo.ChildW = 175
        Me.mfgVendor.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EditSingleLineText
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
        Me.mfgVendor.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.UseRoverPrec
        '
        'MIOPTN_APFEEDSW
        '
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_APFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EditCurrency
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
        Me.MIOPTN_APFEEDSW.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.UseRoverPrec
        '
        'btnValidateItemRefs
        '
        Me.btnValidateItemRefs.Location = New System.Drawing.Point(142, 230)
        Me.btnValidateItemRefs.Name = "btnValidateItemRefs"
        Me.btnValidateItemRefs.Size = New System.Drawing.Size(126, 23)
        Me.btnValidateItemRefs.TabIndex = 69
        Me.btnValidateItemRefs.Text = "Repair Item Refs"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(142, 259)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(349, 18)
        Me.ProgressBar1.TabIndex = 70
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(286, 235)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(55, 13)
        Me.lblProgress.TabIndex = 63
        Me.lblProgress.Text = "Checking "
        '
        'btnFindAccount
        '
        Appearance3.Image = My.Resources.Resources.Findx_20
        Me.btnFindAccount.Appearance = Appearance3
        Me.btnFindAccount.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnFindAccount.ButtonStyle = Infragistics.Win.UIElementButtonStyle.VisualStudio2005ButtonFill
        Me.btnFindAccount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFindAccount.Location = New System.Drawing.Point(329, 124)
        Me.btnFindAccount.Name = "btnFindAccount"
        Me.btnFindAccount.Size = New System.Drawing.Size(24, 24)
        Me.btnFindAccount.TabIndex = 66
        Me.btnFindAccount.TabStop = False
        Me.btnFindAccount.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'apAccount
        '
        Me.apAccount.AutoEndEdit = True
        Me.apAccount.BackColor = System.Drawing.Color.Transparent
        Me.apAccount.ControlInfo.ChildH = 20
        Me.apAccount.ControlInfo.ChildW = 180
        Me.apAccount.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EditSingleLineText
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
        Me.apAccount.LabelText = "AP Account"
        Me.apAccount.Location = New System.Drawing.Point(2, 128)
        Me.apAccount.Mask = ""
        Me.apAccount.mBM = Nothing
        Me.apAccount.Multiline = False
        Me.apAccount.Name = "apAccount"
        Me.apAccount.PositiveValue = False
        Me.apAccount.Size = New System.Drawing.Size(320, 20)
        Me.apAccount.StoredInSrcCur = False
        Me.apAccount.Symbol = ""
        Me.apAccount.TabIndex = 65
        Me.apAccount.UseLabelText = True
        Me.apAccount.VScrollBars = False
        '
        'lblSSAYear
        '
        Me.lblSSAYear.AutoSize = True
        Me.lblSSAYear.Location = New System.Drawing.Point(3, 183)
        Me.lblSSAYear.Name = "lblSSAYear"
        Me.lblSSAYear.Size = New System.Drawing.Size(110, 13)
        Me.lblSSAYear.TabIndex = 68
        Me.lblSSAYear.Text = "Sage 50 CAN Version"
        '
        'cmbSSAYear
        '
        ValueListItem1.DataValue = "ValueListItem0"
        ValueListItem1.DisplayText = SSA_VERSION_OLD
        ValueListItem2.DataValue = "ValueListItem5"
        ValueListItem2.DisplayText = "2013"
        Me.cmbSSAYear.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cmbSSAYear.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2})
        Me.cmbSSAYear.Location = New System.Drawing.Point(142, 179)
        Me.cmbSSAYear.Name = "cmbSSAYear"
        Me.cmbSSAYear.Size = New System.Drawing.Size(144, 21)
        Me.cmbSSAYear.TabIndex = 67
        '
        'TaxDistributionAccount
        '
        Me.TaxDistributionAccount.AutoEndEdit = True
        Me.TaxDistributionAccount.BackColor = System.Drawing.Color.Transparent
        Me.TaxDistributionAccount.ControlInfo.ChildH = 20
        Me.TaxDistributionAccount.ControlInfo.ChildW = 182
        Me.TaxDistributionAccount.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EditSingleLineText
        Me.TaxDistributionAccount.ControlInfo.DataSource = ""
        Me.TaxDistributionAccount.ControlInfo.FieldName = ""
        Me.TaxDistributionAccount.ControlInfo.LabelLength = 140
        Me.TaxDistributionAccount.ControlInfo.ShowFinder = False
        Me.TaxDistributionAccount.ControlInfo.ShowNav = True
        Me.TaxDistributionAccount.ControlInfo.ShowNew = False
        Me.TaxDistributionAccount.ControlInfo.TableName = ""
        Me.TaxDistributionAccount.ControlInfoFinder.DisplayFields = Nothing
        Me.TaxDistributionAccount.ControlInfoFinder.FinderAllowNew = False
        Me.TaxDistributionAccount.ControlInfoFinder.FinderDataTable = ""
        Me.TaxDistributionAccount.ControlInfoFinder.FinderFilter = ""
        Me.TaxDistributionAccount.ControlInfoFinder.LookupFields = ""
        Me.TaxDistributionAccount.ControlInfoFinder.OrderFields = Nothing
        Me.TaxDistributionAccount.ControlInfoFinder.ReturnFields = Nothing
        Me.TaxDistributionAccount.ControlInfoFinder.SearchFields = Nothing
        Me.TaxDistributionAccount.ControlReadOnly = False
        Me.TaxDistributionAccount.CurSource = Nothing
        Me.TaxDistributionAccount.Filter = ""
        Me.TaxDistributionAccount.Format = ""
        Me.TaxDistributionAccount.LabelBackColor = System.Drawing.Color.Empty
        Me.TaxDistributionAccount.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TaxDistributionAccount.LabelText = "Tax Expense Account"
        Me.TaxDistributionAccount.Location = New System.Drawing.Point(2, 153)
        Me.TaxDistributionAccount.Mask = ""
        Me.TaxDistributionAccount.mBM = Nothing
        Me.TaxDistributionAccount.Multiline = False
        Me.TaxDistributionAccount.Name = "TaxDistributionAccount"
        Me.TaxDistributionAccount.PositiveValue = False
        Me.TaxDistributionAccount.Size = New System.Drawing.Size(322, 20)
        Me.TaxDistributionAccount.StoredInSrcCur = False
        Me.TaxDistributionAccount.Symbol = ""
        Me.TaxDistributionAccount.TabIndex = 66
        Me.TaxDistributionAccount.UseLabelText = True
        Me.TaxDistributionAccount.VScrollBars = False
        '
        'chkJobCode
        '
        Me.chkJobCode.AutoSize = True
        Me.chkJobCode.Location = New System.Drawing.Point(360, 183)
        Me.chkJobCode.Name = "chkJobCode"
        Me.chkJobCode.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkJobCode.Size = New System.Drawing.Size(131, 17)
        Me.chkJobCode.TabIndex = 68
        Me.chkJobCode.Text = "Map Job Number Only"
        Me.chkJobCode.UseVisualStyleBackColor = True
        '
        'btnFindTaxAccount
        '
        Appearance1.Image = My.Resources.Resources.Findx_20
        Me.btnFindTaxAccount.Appearance = Appearance1
        Me.btnFindTaxAccount.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnFindTaxAccount.ButtonStyle = Infragistics.Win.UIElementButtonStyle.VisualStudio2005ButtonFill
        Me.btnFindTaxAccount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFindTaxAccount.Location = New System.Drawing.Point(329, 149)
        Me.btnFindTaxAccount.Name = "btnFindTaxAccount"
        Me.btnFindTaxAccount.Size = New System.Drawing.Size(24, 24)
        Me.btnFindTaxAccount.TabIndex = 71
        Me.btnFindTaxAccount.TabStop = False
        Me.btnFindTaxAccount.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'MISSAOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.btnFindTaxAccount)
        Me.Controls.Add(Me.chkJobCode)
        Me.Controls.Add(Me.TaxDistributionAccount)
        Me.Controls.Add(Me.lblSSAYear)
        Me.Controls.Add(Me.cmbSSAYear)
        Me.Controls.Add(Me.btnFindAccount)
        Me.Controls.Add(Me.apAccount)
        Me.Controls.Add(Me.btnValidateItemRefs)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblProgress)
        Me.Name = "MISSAOptions"
        Me.Controls.SetChildIndex(Me.lblProgress, 0)
        Me.Controls.SetChildIndex(Me.ProgressBar1, 0)
        Me.Controls.SetChildIndex(Me.btnValidateItemRefs, 0)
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
        Me.Controls.SetChildIndex(Me.cmbSSAYear, 0)
        Me.Controls.SetChildIndex(Me.lblSSAYear, 0)
        Me.Controls.SetChildIndex(Me.TaxDistributionAccount, 0)
        Me.Controls.SetChildIndex(Me.chkJobCode, 0)
        Me.Controls.SetChildIndex(Me.btnFindTaxAccount, 0)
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
        CType(Me.cmbSSAYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TaxDistributionAccount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnValidateItemRefs As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Protected Friend WithEvents btnFindAccount As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents apAccount As IxviLor.Client.MIEditControl.MIEditControl
    Friend WithEvents lblSSAYear As System.Windows.Forms.Label
    Friend WithEvents cmbSSAYear As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents TaxDistributionAccount As IxviLor.Client.MIEditControl.MIEditControl
    Friend WithEvents chkJobCode As CheckBox
    Protected Friend WithEvents btnFindTaxAccount As Infragistics.Win.Misc.UltraButton
End Class
