<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIAccountingInvoiceOpts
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIAccountingInvoiceOpts))
        Dim MyStructureClass1 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.invoiceNum = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.cmbBillRefIdType = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.btnFindInQB = New Infragistics.Win.Misc.UltraButton()
        Me.chkAutoCreateVendor = New System.Windows.Forms.CheckBox()
        Me.supplierName = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.optionsSourceComponent = New IxviLor.Client.MISourceComponent.MISourceComponent()
        CType(Me.invoiceNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbBillRefIdType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.supplierName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optionsSourceComponent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(332, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(182, 13)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Accounting Bill of Receipt Reference"
        '
        'invoiceNum
        '
        Me.invoiceNum.AutoEndEdit = True
        Me.invoiceNum.BackColor = System.Drawing.Color.Transparent
        Me.invoiceNum.ControlInfo.ChildH = 20
        Me.invoiceNum.ControlInfo.ChildW = 152
        Me.invoiceNum.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.TextBox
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
        Me.invoiceNum.ControlReadOnly = False
        Me.invoiceNum.CurSource = Nothing
        Me.invoiceNum.Filter = ""
        Me.invoiceNum.Format = ""
        Me.invoiceNum.LabelBackColor = System.Drawing.Color.Empty
        Me.invoiceNum.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.invoiceNum.LabelText = "Invoice No."
        Me.invoiceNum.Location = New System.Drawing.Point(0, 26)
        Me.invoiceNum.Mask = ""
        Me.invoiceNum.mBM = Nothing
        Me.invoiceNum.Multiline = True
        Me.invoiceNum.Name = "invoiceNum"
        Me.invoiceNum.PositiveValue = False
        Me.invoiceNum.Size = New System.Drawing.Size(248, 20)
        Me.invoiceNum.StoredInSrcCur = False
        Me.invoiceNum.Symbol = ""
        Me.invoiceNum.TabIndex = 44
        Me.invoiceNum.UseLabelText = True
        Me.invoiceNum.VScrollBars = False
        '
        'cmbBillRefIdType
        '
        Me.cmbBillRefIdType.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem1.DataValue = CType(0, Short)
        ValueListItem1.DisplayText = "PO No."
        ValueListItem2.DataValue = CType(1, Short)
        ValueListItem2.DisplayText = "Invoice No."
        Me.cmbBillRefIdType.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2})
        Me.cmbBillRefIdType.Location = New System.Drawing.Point(520, 26)
        Me.cmbBillRefIdType.Name = "cmbBillRefIdType"
        Me.cmbBillRefIdType.Size = New System.Drawing.Size(144, 21)
        Me.cmbBillRefIdType.TabIndex = 43
        '
        'btnFindInQB
        '
        Appearance1.Image = My.Resources.Resources.Findx_20
        Me.btnFindInQB.Appearance = Appearance1
        Me.btnFindInQB.BackColorInternal = System.Drawing.Color.Transparent
        Me.btnFindInQB.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button
        Me.btnFindInQB.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFindInQB.Location = New System.Drawing.Point(321, -2)
        Me.btnFindInQB.Name = "btnFindInQB"
        Me.btnFindInQB.Size = New System.Drawing.Size(24, 24)
        Me.btnFindInQB.TabIndex = 42
        Me.btnFindInQB.TabStop = False
        Me.btnFindInQB.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'chkAutoCreateVendor
        '
        Me.chkAutoCreateVendor.AutoSize = True
        Me.chkAutoCreateVendor.Location = New System.Drawing.Point(359, 3)
        Me.chkAutoCreateVendor.Name = "chkAutoCreateVendor"
        Me.chkAutoCreateVendor.Size = New System.Drawing.Size(188, 17)
        Me.chkAutoCreateVendor.TabIndex = 41
        Me.chkAutoCreateVendor.Text = "Auto Create In Accounting System"
        Me.chkAutoCreateVendor.UseVisualStyleBackColor = True
        '
        'supplierName
        '
        Me.supplierName.AutoEndEdit = True
        Me.supplierName.BackColor = System.Drawing.Color.Transparent
        Me.supplierName.ControlInfo.ChildH = 20
        Me.supplierName.ControlInfo.ChildW = 224
        Me.supplierName.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.BusinessPartnerWithFinder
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
        Me.supplierName.ControlReadOnly = False
        Me.supplierName.CurSource = Nothing
        Me.supplierName.Filter = ""
        Me.supplierName.Format = ""
        Me.supplierName.LabelBackColor = System.Drawing.Color.Empty
        Me.supplierName.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.supplierName.LabelText = "Bill Vendor"
        Me.supplierName.Location = New System.Drawing.Point(0, 0)
        Me.supplierName.Mask = ""
        Me.supplierName.mBM = Nothing
        Me.supplierName.Multiline = False
        Me.supplierName.Name = "supplierName"
        Me.supplierName.PositiveValue = False
        Me.supplierName.Size = New System.Drawing.Size(320, 20)
        Me.supplierName.StoredInSrcCur = False
        Me.supplierName.Symbol = ""
        Me.supplierName.TabIndex = 40
        Me.supplierName.UseLabelText = True
        Me.supplierName.VScrollBars = False
        '
        'optionsSourceComponent
        '
        Me.optionsSourceComponent.DSManager = Nothing
        Me.optionsSourceComponent.DVSettings = ""
        MyStructureClass1.ImplicitList = Nothing
        MyStructureClass1.IsReadOnly = True
        MyStructureClass1.KeyIndex = 0
        MyStructureClass1.KeyOrder = True
        MyStructureClass1.PageSize = 1
        MyStructureClass1.TableFilter = Nothing
        MyStructureClass1.TableName = "MIOPTN"
        Me.optionsSourceComponent.ListCollection.Add(MyStructureClass1)
        Me.optionsSourceComponent.Name = "optionsSourceComponent"
        Me.optionsSourceComponent.TableFilter = "MIOPTN"
        '
        'MIAccountingInvoiceOpts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.invoiceNum)
        Me.Controls.Add(Me.cmbBillRefIdType)
        Me.Controls.Add(Me.btnFindInQB)
        Me.Controls.Add(Me.chkAutoCreateVendor)
        Me.Controls.Add(Me.supplierName)
        Me.Name = "MIAccountingInvoiceOpts"
        Me.Size = New System.Drawing.Size(679, 86)
        CType(Me.invoiceNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbBillRefIdType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.supplierName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optionsSourceComponent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected Friend WithEvents Label1 As Label
    Protected Friend WithEvents invoiceNum As IxviLor.Client.MIEditControl.MIEditControl
    Protected Friend WithEvents cmbBillRefIdType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Protected Friend WithEvents btnFindInQB As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents chkAutoCreateVendor As CheckBox
    Protected Friend WithEvents supplierName As IxviLor.Client.MIEditControl.MIEditControl
    Friend WithEvents optionsSourceComponent As IxviLor.Client.MISourceComponent.MISourceComponent
End Class
