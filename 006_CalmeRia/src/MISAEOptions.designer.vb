<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MISAEOptions
    Inherits CalmeRia.MIAccountingOptions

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
        Me.grpProcessing = New System.Windows.Forms.GroupBox()
        Me.grpCurrency = New System.Windows.Forms.GroupBox()
        Me.cbAutoSync = New System.Windows.Forms.CheckBox()
        Me.btnSyncRates = New Infragistics.Win.Misc.UltraButton()
        Me.lblRateType = New System.Windows.Forms.Label()
        Me.txtRateType = New System.Windows.Forms.RichTextBox()
        Me.rbCurrencyRateSource1 = New System.Windows.Forms.RadioButton()
        Me.grpPOInvoice = New System.Windows.Forms.GroupBox()
        Me.cbPostAPInvoiceBatch = New System.Windows.Forms.CheckBox()
        Me.grpSalesTransfer = New System.Windows.Forms.GroupBox()
        Me.rbICAdjustment = New System.Windows.Forms.RadioButton()
        Me.rbICReceipt = New System.Windows.Forms.RadioButton()
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpProcessing.SuspendLayout()
        Me.grpCurrency.SuspendLayout()
        Me.grpPOInvoice.SuspendLayout()
        Me.grpSalesTransfer.SuspendLayout()
        Me.SuspendLayout()
        '
        'MIOPTN_GLFEEDSW
        '
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildW = 33
        Me.MIOPTN_GLFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CheckBox
        Me.MIOPTN_GLFEEDSW.ControlInfo.DataSource = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfo.FieldName = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfo.LabelLength = 142
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_GLFEEDSW.ControlInfo.TableName = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderDataTable = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderFilter = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.LookupFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_GLFEEDSW.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.UseGlobal
        '
        'MIOPTN_ICFEEDSW
        '
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_ICFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CheckBox
        Me.MIOPTN_ICFEEDSW.ControlInfo.DataSource = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfo.FieldName = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfo.LabelLength = 100
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_ICFEEDSW.ControlInfo.TableName = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderDataTable = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderFilter = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.LookupFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_ICFEEDSW.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.UseGlobal
        '
        'mfgVendor
        '
        Me.mfgVendor.ControlInfo.ChildH = 20
        Me.mfgVendor.ControlInfo.ChildW = 175
        Me.mfgVendor.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.Combobox
        Me.mfgVendor.ControlInfo.DataSource = Nothing
        Me.mfgVendor.ControlInfo.FieldName = Nothing
        Me.mfgVendor.ControlInfo.LabelLength = 142
        Me.mfgVendor.ControlInfo.ShowFinder = False
        Me.mfgVendor.ControlInfo.ShowNav = True
        Me.mfgVendor.ControlInfo.ShowNew = False
        Me.mfgVendor.ControlInfo.TableName = Nothing
        Me.mfgVendor.ControlInfoFinder.DisplayFields = Nothing
        Me.mfgVendor.ControlInfoFinder.FinderAllowNew = False
        Me.mfgVendor.ControlInfoFinder.FinderDataTable = Nothing
        Me.mfgVendor.ControlInfoFinder.FinderFilter = Nothing
        Me.mfgVendor.ControlInfoFinder.LookupFields = Nothing
        Me.mfgVendor.ControlInfoFinder.OrderFields = Nothing
        Me.mfgVendor.ControlInfoFinder.ReturnFields = Nothing
        Me.mfgVendor.ControlInfoFinder.SearchFields = Nothing
        Me.mfgVendor.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.UseGlobal
        '
        'MIOPTN_APFEEDSW
        '
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_APFEEDSW.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.CheckBox
        Me.MIOPTN_APFEEDSW.ControlInfo.DataSource = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfo.FieldName = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfo.LabelLength = 100
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_APFEEDSW.ControlInfo.TableName = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderDataTable = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderFilter = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.LookupFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_APFEEDSW.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.UseGlobal
        '
        'grpProcessing
        '
        Me.grpProcessing.Controls.Add(Me.grpCurrency)
        Me.grpProcessing.Controls.Add(Me.grpPOInvoice)
        Me.grpProcessing.Controls.Add(Me.grpSalesTransfer)
        Me.grpProcessing.Location = New System.Drawing.Point(14, 128)
        Me.grpProcessing.Name = "grpProcessing"
        Me.grpProcessing.Size = New System.Drawing.Size(477, 201)
        Me.grpProcessing.TabIndex = 61
        Me.grpProcessing.TabStop = False
        Me.grpProcessing.Text = "Processing Options"
        '
        'grpCurrency
        '
        Me.grpCurrency.Controls.Add(Me.cbAutoSync)
        Me.grpCurrency.Controls.Add(Me.btnSyncRates)
        Me.grpCurrency.Controls.Add(Me.lblRateType)
        Me.grpCurrency.Controls.Add(Me.txtRateType)
        Me.grpCurrency.Controls.Add(Me.rbCurrencyRateSource1)
        Me.grpCurrency.Location = New System.Drawing.Point(32, 118)
        Me.grpCurrency.Name = "grpCurrency"
        Me.grpCurrency.Size = New System.Drawing.Size(327, 70)
        Me.grpCurrency.TabIndex = 64
        Me.grpCurrency.TabStop = False
        Me.grpCurrency.Text = "Currency Rates"
        '
        'cbAutoSync
        '
        Me.cbAutoSync.AutoSize = True
        Me.cbAutoSync.Location = New System.Drawing.Point(21, 47)
        Me.cbAutoSync.Name = "cbAutoSync"
        Me.cbAutoSync.Size = New System.Drawing.Size(146, 17)
        Me.cbAutoSync.TabIndex = 66
        Me.cbAutoSync.Text = "Automatically Sync Rates"
        Me.cbAutoSync.UseVisualStyleBackColor = True
        '
        'btnSyncRates
        '
        Me.btnSyncRates.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSyncRates.Location = New System.Drawing.Point(21, 19)
        Me.btnSyncRates.Name = "btnSyncRates"
        Me.btnSyncRates.Size = New System.Drawing.Size(104, 23)
        Me.btnSyncRates.TabIndex = 65
        Me.btnSyncRates.Text = "Sync Rates Now"
        '
        'lblRateType
        '
        Me.lblRateType.AutoSize = True
        Me.lblRateType.Location = New System.Drawing.Point(185, 42)
        Me.lblRateType.Name = "lblRateType"
        Me.lblRateType.Size = New System.Drawing.Size(57, 13)
        Me.lblRateType.TabIndex = 3
        Me.lblRateType.Text = "Rate Type"
        '
        'txtRateType
        '
        Me.txtRateType.Location = New System.Drawing.Point(261, 41)
        Me.txtRateType.Multiline = False
        Me.txtRateType.Name = "txtRateType"
        Me.txtRateType.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.txtRateType.Size = New System.Drawing.Size(34, 18)
        Me.txtRateType.TabIndex = 2
        Me.txtRateType.Text = ""
        '
        'rbCurrencyRateSource1
        '
        Me.rbCurrencyRateSource1.AutoSize = True
        Me.rbCurrencyRateSource1.Checked = True
        Me.rbCurrencyRateSource1.Location = New System.Drawing.Point(185, 18)
        Me.rbCurrencyRateSource1.Name = "rbCurrencyRateSource1"
        Me.rbCurrencyRateSource1.Size = New System.Drawing.Size(96, 17)
        Me.rbCurrencyRateSource1.TabIndex = 1
        Me.rbCurrencyRateSource1.TabStop = True
        Me.rbCurrencyRateSource1.Text = "Sage 300 ERP"
        Me.rbCurrencyRateSource1.UseVisualStyleBackColor = True
        Me.rbCurrencyRateSource1.Visible = False
        '
        'grpPOInvoice
        '
        Me.grpPOInvoice.Controls.Add(Me.cbPostAPInvoiceBatch)
        Me.grpPOInvoice.Location = New System.Drawing.Point(32, 68)
        Me.grpPOInvoice.Name = "grpPOInvoice"
        Me.grpPOInvoice.Size = New System.Drawing.Size(327, 44)
        Me.grpPOInvoice.TabIndex = 63
        Me.grpPOInvoice.TabStop = False
        Me.grpPOInvoice.Text = "PO Invoicing"
        '
        'cbPostAPInvoiceBatch
        '
        Me.cbPostAPInvoiceBatch.AutoSize = True
        Me.cbPostAPInvoiceBatch.Location = New System.Drawing.Point(21, 19)
        Me.cbPostAPInvoiceBatch.Name = "cbPostAPInvoiceBatch"
        Me.cbPostAPInvoiceBatch.Size = New System.Drawing.Size(209, 17)
        Me.cbPostAPInvoiceBatch.TabIndex = 2
        Me.cbPostAPInvoiceBatch.Text = "Automatically Post AP Invoice Batches"
        Me.cbPostAPInvoiceBatch.UseVisualStyleBackColor = True
        '
        'grpSalesTransfer
        '
        Me.grpSalesTransfer.Controls.Add(Me.rbICAdjustment)
        Me.grpSalesTransfer.Controls.Add(Me.rbICReceipt)
        Me.grpSalesTransfer.Location = New System.Drawing.Point(32, 19)
        Me.grpSalesTransfer.Name = "grpSalesTransfer"
        Me.grpSalesTransfer.Size = New System.Drawing.Size(327, 44)
        Me.grpSalesTransfer.TabIndex = 61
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
        'MISAEOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpProcessing)
        Me.Name = "MISAEOptions"
        Me.Size = New System.Drawing.Size(512, 346)
        Me.Controls.SetChildIndex(Me.grpProcessing, 0)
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
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpProcessing.ResumeLayout(False)
        Me.grpCurrency.ResumeLayout(False)
        Me.grpCurrency.PerformLayout()
        Me.grpPOInvoice.ResumeLayout(False)
        Me.grpPOInvoice.PerformLayout()
        Me.grpSalesTransfer.ResumeLayout(False)
        Me.grpSalesTransfer.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpProcessing As System.Windows.Forms.GroupBox
    Friend WithEvents grpSalesTransfer As System.Windows.Forms.GroupBox
    Friend WithEvents rbICAdjustment As System.Windows.Forms.RadioButton
    Friend WithEvents rbICReceipt As System.Windows.Forms.RadioButton
    Friend WithEvents grpCurrency As System.Windows.Forms.GroupBox
    Friend WithEvents grpPOInvoice As System.Windows.Forms.GroupBox
    Friend WithEvents cbPostAPInvoiceBatch As System.Windows.Forms.CheckBox
    Friend WithEvents rbCurrencyRateSource1 As System.Windows.Forms.RadioButton
    Friend WithEvents lblRateType As System.Windows.Forms.Label
    Friend WithEvents txtRateType As System.Windows.Forms.RichTextBox
    Protected Friend WithEvents btnSyncRates As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cbAutoSync As System.Windows.Forms.CheckBox

End Class
