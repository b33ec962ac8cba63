<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIQBOInvoiceOpts
    Inherits MIAccountingInvoiceOpts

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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.apAccount = New IxviLor.Client.MIEditControl.MIEditControl
        Me.btnFindAccount = New Infragistics.Win.Misc.UltraButton
        CType(Me.invoiceNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbBillRefIdType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.supplierName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.apAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'invoiceNum
        '
        Me.invoiceNum.ControlInfo.ChildH = 20
        Me.invoiceNum.ControlInfo.ChildW = 152
        Me.invoiceNum.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.NumberType
        Me.invoiceNum.ControlInfo.DataSource = ""
        Me.invoiceNum.ControlInfo.FieldName = ""
        Me.invoiceNum.ControlInfo.LabelLength = 96
        Me.invoiceNum.ControlInfo.ShowFinder = False
        Me.invoiceNum.ControlInfo.ShowNav = True
        Me.invoiceNum.ControlInfo.ShowNew = False
        Me.invoiceNum.ControlInfo.TableName = ""
        Me.invoiceNum.ControlInfoFinder.DisplayFields = Nothing
        Me.invoiceNum.ControlInfoFinder.FinderAllowNew = False
        Me.invoiceNum.ControlInfoFinder.FinderDataTable = ""
        Me.invoiceNum.ControlInfoFinder.FinderFilter = ""
        Me.invoiceNum.ControlInfoFinder.LookupFields = ""
        Me.invoiceNum.ControlInfoFinder.OrderFields = Nothing
        Me.invoiceNum.ControlInfoFinder.ReturnFields = Nothing
        Me.invoiceNum.ControlInfoFinder.SearchFields = Nothing
        Me.invoiceNum.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'supplierName
        '
        Me.supplierName.ControlInfo.ChildH = 20
        Me.supplierName.ControlInfo.ChildW = 224
        Me.supplierName.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.StringType
        Me.supplierName.ControlInfo.DataSource = ""
        Me.supplierName.ControlInfo.FieldName = ""
        Me.supplierName.ControlInfo.LabelLength = 96
        Me.supplierName.ControlInfo.ShowFinder = False
        Me.supplierName.ControlInfo.ShowNav = True
        Me.supplierName.ControlInfo.ShowNew = False
        Me.supplierName.ControlInfo.TableName = ""
        Me.supplierName.ControlInfoFinder.DisplayFields = Nothing
        Me.supplierName.ControlInfoFinder.FinderAllowNew = False
        Me.supplierName.ControlInfoFinder.FinderDataTable = ""
        Me.supplierName.ControlInfoFinder.FinderFilter = ""
        Me.supplierName.ControlInfoFinder.LookupFields = ""
        Me.supplierName.ControlInfoFinder.OrderFields = Nothing
        Me.supplierName.ControlInfoFinder.ReturnFields = Nothing
        Me.supplierName.ControlInfoFinder.SearchFields = Nothing
        Me.supplierName.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'apAccount
        '
        Me.apAccount.AutoEndEdit = True
        Me.apAccount.BackColor = System.Drawing.Color.Transparent
        Me.apAccount.ControlInfo.ChildH = 20
        Me.apAccount.ControlInfo.ChildW = 224
        Me.apAccount.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.StringType
        Me.apAccount.ControlInfo.DataSource = ""
        Me.apAccount.ControlInfo.FieldName = ""
        Me.apAccount.ControlInfo.LabelLength = 96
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
        Me.apAccount.Location = New System.Drawing.Point(0, 52)
        Me.apAccount.Mask = ""
        Me.apAccount.mBM = Nothing
        Me.apAccount.Multiline = False
        Me.apAccount.Name = "apAccount"
        Me.apAccount.PositiveValue = False
        Me.apAccount.Size = New System.Drawing.Size(320, 20)
        Me.apAccount.StoredInSrcCur = False
        Me.apAccount.Symbol = ""
        Me.apAccount.TabIndex = 49
        Me.apAccount.UseLabelText = True
        Me.apAccount.VScrollBars = False
        '
        'btnFindAccount
        '
        Appearance1.Image = My.Resources.Resources.Findx_20
        Me.btnFindAccount.Appearance = Appearance1
        Me.btnFindAccount.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnFindAccount.ButtonStyle = CType(9, Infragistics.Win.UIElementButtonStyle)
        Me.btnFindAccount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFindAccount.Location = New System.Drawing.Point(321, 46)
        Me.btnFindAccount.Name = "btnFindAccount"
        Me.btnFindAccount.Size = New System.Drawing.Size(24, 24)
        Me.btnFindAccount.TabIndex = 48
        Me.btnFindAccount.TabStop = False
        Me.btnFindAccount.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'MIQBOInvoiceOpts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.apAccount)
        Me.Controls.Add(Me.btnFindAccount)
        Me.Name = "MIQBOInvoiceOpts"
        Me.Size = New System.Drawing.Size(679, 66)
        Me.Controls.SetChildIndex(Me.supplierName, 0)
        Me.Controls.SetChildIndex(Me.chkAutoCreateVendor, 0)
        Me.Controls.SetChildIndex(Me.btnFindInQB, 0)
        Me.Controls.SetChildIndex(Me.cmbBillRefIdType, 0)
        Me.Controls.SetChildIndex(Me.invoiceNum, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.btnFindAccount, 0)
        Me.Controls.SetChildIndex(Me.apAccount, 0)
        CType(Me.invoiceNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbBillRefIdType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.supplierName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.apAccount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#Region " Properties "

    Protected Friend WithEvents apAccount As IxviLor.Client.MIEditControl.MIEditControl
    Protected Friend WithEvents btnFindAccount As Infragistics.Win.Misc.UltraButton


#End Region 'Properties

End Class
