Imports CalmeRia.MIAccountingVendorFinder
Imports IxviLor.ClientGlobals

Public Class MIAccountingInvoiceOpts
  ''' <summary>
  ''' Stays Nothing when the parameterless constructor is used; the Load setup and the
  ''' billVendorChanged notice on validation then never run.
  ''' </summary>
  Protected acctxfc As MIAccountingInterface
  Public Event billVendorChanged()

  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

  Public Sub New(ByRef xfc As MIAccountingInterface)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    acctxfc = xfc

  End Sub

  Public Property billVendor As String
    Get
      Return Me.supplierName.ValueData
    End Get
    Set(value As String)
      supplierName.ValueData = value
    End Set
  End Property

  Public Property autoCreateVendor As Boolean
    Get
      Return Me.chkAutoCreateVendor.Checked
    End Get
    Set(value As Boolean)
      chkAutoCreateVendor.Checked = value
    End Set
  End Property

  Public Property billRefIdType As Integer
    Get
      ' The combo's items carry 0 for "PO No." and 1 for "Invoice No.", so that is the range this
      ' property returns and accepts.
      Return Me.cmbBillRefIdType.Value
    End Get
    Set(value As Integer)
      Me.cmbBillRefIdType.Value = value
    End Set
  End Property

  Public Property invoiceNo As String
    Get
      Return Me.invoiceNum.ValueData
    End Get
    Set(value As String)
      Me.invoiceNum.ValueData = value
    End Set
  End Property

  Private Sub btnFindInQB_Click(sender As Object, e As EventArgs) Handles btnFindInQB.Click
    ' The finder is disposed when the block ends; the vendor is replaced and billVendorChanged
    ' raised only when a name was actually selected.
    Using vndfndr As MIAccountingVendorFinder = MIAccountingInterface.FindAccountingVendor
      If vndfndr IsNot Nothing Then
        If vndfndr.selectedVendorName IsNot Nothing Then
          supplierName.ValueData = vndfndr.selectedVendorName
          RaiseEvent billVendorChanged()
        End If
      End If
    End Using
  End Sub

  Private Sub MIAccountingInvoiceOpts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    If acctxfc IsNot Nothing Then
      ' The options row must be loaded first, because value assignments below can run
      ' cmbBillRefIdType_ValueChanged, which writes to Rows(0) of MIOPTN.
      Me.optionsSourceComponent.ReadOne("MIOPTN", Nothing, True, 2)
      ' Set whether auto create is necessary based on the canDo for this user's setting
      If Not MIAccountingInterface.CanDo(gAcctXfcCapability.cCreateVendor, acctxfc) Then
        chkAutoCreateVendor.Checked = False
        chkAutoCreateVendor.Hide()
      End If
      If acctxfc.useInvoiceNoReference Then
        cmbBillRefIdType.Value = 1
        cmbBillRefIdType.Hide()
        Label1.Hide()
      Else
        ' A missing stored choice defaults to 0 (PO No.); stored text that is not an integer makes
        ' Integer.Parse throw.
        If MIConfigManager.GetOptionXML("poInvoiceBillRefType").Length = 0 Then
          cmbBillRefIdType.Value = 0
        Else
          cmbBillRefIdType.Value = Integer.Parse(MIConfigManager.GetOptionXML("poInvoiceBillRefType"))
        End If
      End If
      ' The invoice number is cleared before the mask from the accounting interface is applied.
      invoiceNum.ValueData = ""
      invoiceNum.ResetControl()
      invoiceNum.Mask = acctxfc.InvoiceNoMask
      invoiceNum.SetMask()
      ' For QuickBooks or Sage 300, the vendor field is disabled and the finder button hidden.
      If MIConfigManager.Options("acctModule") = IxviLor.Globals.gAcctModules.agQuickBooks OrElse MIConfigManager.Options("acctModule") = IxviLor.Globals.gAcctModules.agSage300 Then
        supplierName.Enabled = False
        supplierName.ResetControl()
        Me.btnFindInQB.Visible = False
      End If
    End If
  End Sub

  Private Sub cmbBillRefIdType_ValueChanged(sender As Object, e As EventArgs) Handles cmbBillRefIdType.ValueChanged
    ' Referencing by invoice number (1) makes the invoice number mandatory.
    If cmbBillRefIdType.Value = 1 Then
      invoiceNum.RequiredField = True
    Else
      invoiceNum.RequiredField = False
    End If
    ' The option is rewritten only when it differs, but the options row, once loaded, is still
    ' saved on every change.
    If MIConfigManager.GetOptionXML("poInvoiceBillRefType") <> cmbBillRefIdType.Value.ToString() Then
      IxviLor.ClientGlobals.MIConfigManager.SetOptionXml("poInvoiceBillRefType", cmbBillRefIdType.Value.ToString)
    End If
    ' Capture new value to the database table
    If Me.optionsSourceComponent.DS.Tables("MIOPTN") IsNot Nothing AndAlso Me.optionsSourceComponent.DS.Tables("MIOPTN").Rows.Count > 0 Then
      Me.optionsSourceComponent.DS.Tables("MIOPTN").Rows(0).Item("optXml") = MIConfigManager.Options("optXml")
      Me.optionsSourceComponent.Update()
    End If
    invoiceNum.ResetControl()
  End Sub

  Private Sub supplierName_Validated(sender As Object, e As EventArgs) Handles supplierName.Validated
    If acctxfc IsNot Nothing Then
      RaiseEvent billVendorChanged()
    End If
  End Sub
End Class
