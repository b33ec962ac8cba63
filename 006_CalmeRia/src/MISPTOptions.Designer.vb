<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MISPTOptions
    Inherits MIAccountingOptions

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
        Me.cmbSPTYear = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.lblSPTYear = New System.Windows.Forms.Label
        Me.lblPeachtreeLogin = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.glUnitDec = New System.Windows.Forms.ComboBox
        Me.glTotalDec = New System.Windows.Forms.ComboBox
        Me.glQtyDec = New System.Windows.Forms.ComboBox
        Me.chkJobCode = New System.Windows.Forms.CheckBox
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSPTYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MIOPTN_GLFEEDSW
        '
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildW = 33
        Me.MIOPTN_GLFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.MIEDITBASE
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
        Me.MIOPTN_GLFEEDSW.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.enDefault
        '
        'MIOPTN_ICFEEDSW
        '
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_ICFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.MIEDITBASE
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
        Me.MIOPTN_ICFEEDSW.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.enDefault
        '
        'acctPassword
        '
        '
        'acctUserName
        '
        '
        'mfgVendor
        '
        Me.mfgVendor.ControlInfo.ChildH = 20
        Me.mfgVendor.ControlInfo.ChildW = 175
        Me.mfgVendor.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.MIEDIT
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
        Me.mfgVendor.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.enDefault
        '
        'cmbCompanyName
        '
        '
        'companyFileName
        '
        '
        'MIOPTN_APFEEDSW
        '
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_APFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.MIEDITBASE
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
        Me.MIOPTN_APFEEDSW.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.enDefault
        '
        'cmbSPTYear
        '
        Me.cmbSPTYear.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cmbSPTYear.Location = New System.Drawing.Point(142, 171)
        Me.cmbSPTYear.Name = "cmbSPTYear"
        Me.cmbSPTYear.Size = New System.Drawing.Size(144, 21)
        Me.cmbSPTYear.TabIndex = 61
        '
        'lblSPTYear
        '
        Me.lblSPTYear.AutoSize = True
        Me.lblSPTYear.Location = New System.Drawing.Point(2, 175)
        Me.lblSPTYear.Name = "lblSPTYear"
        Me.lblSPTYear.Size = New System.Drawing.Size(103, 13)
        Me.lblSPTYear.TabIndex = 62
        Me.lblSPTYear.Text = "Sage 50 US Version"
        '
        'lblPeachtreeLogin
        '
        Me.lblPeachtreeLogin.Location = New System.Drawing.Point(139, 125)
        Me.lblPeachtreeLogin.Name = "lblPeachtreeLogin"
        Me.lblPeachtreeLogin.Size = New System.Drawing.Size(373, 43)
        Me.lblPeachtreeLogin.TabIndex = 63
        Me.lblPeachtreeLogin.Text = "To use the auto-login settings with Sage 50 US, you must adjust a setting in Sage" & _
            " 50 US.  In Sage 50 US under the Options menu, de-select ""Start with Last Opened" & _
            " Company""."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 64
        Me.Label1.Text = "Quantity fields:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 65
        Me.Label2.Text = "Standard fields:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 13)
        Me.Label3.TabIndex = 66
        Me.Label3.Text = "Unit Price fields:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(262, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(192, 72)
        Me.Label4.TabIndex = 70
        Me.Label4.Text = "These options must match your Sage 50 US settings.  In Sage 50 US on the options " & _
            "menu, select ""Global"" and ensure the settings are the same."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.glUnitDec)
        Me.GroupBox1.Controls.Add(Me.glTotalDec)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.glQtyDec)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(5, 198)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(504, 93)
        Me.GroupBox1.TabIndex = 71
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sage 50 US Decimal Precision"
        '
        'glUnitDec
        '
        Me.glUnitDec.FormattingEnabled = True
        Me.glUnitDec.Location = New System.Drawing.Point(113, 65)
        Me.glUnitDec.Name = "glUnitDec"
        Me.glUnitDec.Size = New System.Drawing.Size(69, 21)
        Me.glUnitDec.TabIndex = 74
        '
        'glTotalDec
        '
        Me.glTotalDec.FormattingEnabled = True
        Me.glTotalDec.Location = New System.Drawing.Point(113, 41)
        Me.glTotalDec.Name = "glTotalDec"
        Me.glTotalDec.Size = New System.Drawing.Size(69, 21)
        Me.glTotalDec.TabIndex = 73
        '
        'glQtyDec
        '
        Me.glQtyDec.FormattingEnabled = True
        Me.glQtyDec.Location = New System.Drawing.Point(113, 17)
        Me.glQtyDec.Name = "glQtyDec"
        Me.glQtyDec.Size = New System.Drawing.Size(69, 21)
        Me.glQtyDec.TabIndex = 72
        '
        'chkJobCode
        '
        Me.chkJobCode.AutoSize = True
        Me.chkJobCode.Location = New System.Drawing.Point(360, 174)
        Me.chkJobCode.Name = "chkJobCode"
        Me.chkJobCode.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkJobCode.Size = New System.Drawing.Size(131, 17)
        Me.chkJobCode.TabIndex = 62
        Me.chkJobCode.Text = "Map Job Number Only"
        Me.chkJobCode.UseVisualStyleBackColor = True
        '
        'MISPTOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.chkJobCode)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblPeachtreeLogin)
        Me.Controls.Add(Me.lblSPTYear)
        Me.Controls.Add(Me.cmbSPTYear)
        Me.Name = "MISPTOptions"
        Me.Size = New System.Drawing.Size(512, 306)
        Me.Controls.SetChildIndex(Me.cmbSPTYear, 0)
        Me.Controls.SetChildIndex(Me.lblSPTYear, 0)
        Me.Controls.SetChildIndex(Me.lblPeachtreeLogin, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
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
        Me.Controls.SetChildIndex(Me.chkJobCode, 0)
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSPTYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbSPTYear As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblSPTYear As System.Windows.Forms.Label
    Friend WithEvents lblPeachtreeLogin As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents glUnitDec As System.Windows.Forms.ComboBox
    Friend WithEvents glTotalDec As System.Windows.Forms.ComboBox
    Friend WithEvents glQtyDec As System.Windows.Forms.ComboBox
    Friend WithEvents chkJobCode As System.Windows.Forms.CheckBox
End Class
