Public Class MISAEInvoiceOpts
    Inherits MIAccountingInvoiceOpts
    ''' <summary>
    ''' The base constructor runs first, then the designer setup, then invoiceNum gets the localized
    ''' "lblDocNo" label.
    ''' </summary>
    Public Sub New(ByRef xfc As MIAccountingInterface)
        MyBase.New(xfc)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        invoiceNum.LabelText = xfc.rmLocal.GetString("lblDocNo")
    End Sub

End Class
