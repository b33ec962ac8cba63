Partial Public Class MIIntacctInvoiceOpts

    ''' <summary>
    ''' Tied to the Intacct interface, as MIIntacctInterface.CreateInvoiceOptionsUI builds it; the
    ''' designer code runs after the base constructor, as in the other invoice option panels.
    ''' </summary>
    Public Sub New(ByRef xfc As MIAccountingInterface)
        MyBase.New(xfc)
        Me.InitializeComponent()
        intacctInterface = TryCast(xfc, MIIntacctInterface)
    End Sub

    ''' <summary>
    ''' Stays Nothing unless set elsewhere, and while it is Nothing the vendor status check is
    ''' skipped.
    ''' </summary>
    Private intacctInterface As CalmeRia.MIIntacctInterface
    ''' <summary>
    ''' Runs each time the supplier combo finishes validating.
    ''' </summary>
    Private Sub checkVendorStatus() Handles supplierName.Validated
        If Me.intacctInterface IsNot Nothing Then
            Dim vendor As IntacctAPI.Vendor = Me.intacctInterface.GetVendor(CType(Me.supplierName.ValueData, String))
            ' No warning if no vendor is found or its Status is true.
            If vendor Is Nothing OrElse vendor.Status Then Return
            MsgBox("The selected vendor is inactive in Intacct", MsgBoxStyle.Exclamation, "Warning: Inactive Vendor")
        End If
    End Sub
End Class
