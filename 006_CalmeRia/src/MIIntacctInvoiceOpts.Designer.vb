<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIIntacctInvoiceOpts
    Inherits MIAccountingInvoiceOpts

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
        CType(Me.invoiceNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbBillRefIdType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.supplierName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'invoiceNum
        '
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
        Me.invoiceNum.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.MIINVOICEREF
        '
        'supplierName
        '
        Me.supplierName.ControlInfo.ChildH = 20
        Me.supplierName.ControlInfo.ChildW = 224
        Me.supplierName.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.Combo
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
        Me.supplierName.En_Precision = IxviLor.Client.MIEditControl.MIEditControl.EnPre.MIINVOICEREF
        '
        'MIIntacctInvoiceOpts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "MIIntacctInvoiceOpts"
        CType(Me.invoiceNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbBillRefIdType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.supplierName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
