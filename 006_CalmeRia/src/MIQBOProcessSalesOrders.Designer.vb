Partial Class MIQBOProcessSalesOrders
    Inherits CalmeRia.MIProcessSalesOrders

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
        Me.chkExcludeSalesReceipts = New System.Windows.Forms.CheckBox()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.toDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fromDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.locId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SalesOrdersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.jobId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.myDS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'locId
        '
        Me.locId.ControlInfo.ChildH = 20
        Me.locId.ControlInfo.ChildW = 82
        Me.locId.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.Standard
        Me.locId.ControlInfo.DataSource = ""
        Me.locId.ControlInfo.FieldName = ""
        Me.locId.ControlInfo.LabelLength = 70
        Me.locId.ControlInfo.ShowFinder = True
        Me.locId.ControlInfo.ShowNav = True
        Me.locId.ControlInfo.ShowNew = False
        Me.locId.ControlInfo.TableName = ""
        Me.locId.ControlInfoFinder.DisplayFields = New String() {"locId", "locName", "adr1", "adr2", "adr3", "adr4", "city", "state", "zip", "country", "status"}
        Me.locId.ControlInfoFinder.FinderAllowNew = False
        Me.locId.ControlInfoFinder.FinderDataTable = "MIDLOC"
        Me.locId.ControlInfoFinder.FinderFilter = ""
        Me.locId.ControlInfoFinder.LookupFields = ""
        Me.locId.ControlInfoFinder.OrderFields = Nothing
        Me.locId.ControlInfoFinder.ReturnFields = Nothing
        Me.locId.ControlInfoFinder.SearchFields = Nothing
        Me.locId.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'SalesOrdersGrid
        '
        Me.SalesOrdersGrid.DisplayLayout.ForceSerialization = True
        '
        'jobId
        '
        Me.jobId.ControlInfo.ChildH = 20
        Me.jobId.ControlInfo.ChildW = 65
        Me.jobId.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.Standard
        Me.jobId.ControlInfo.DataSource = ""
        Me.jobId.ControlInfo.FieldName = ""
        Me.jobId.ControlInfo.LabelLength = 50
        Me.jobId.ControlInfo.ShowFinder = True
        Me.jobId.ControlInfo.ShowNav = True
        Me.jobId.ControlInfo.ShowNew = False
        Me.jobId.ControlInfo.TableName = ""
        Me.jobId.ControlInfoFinder.DisplayFields = Nothing
        Me.jobId.ControlInfoFinder.FinderAllowNew = False
        Me.jobId.ControlInfoFinder.FinderDataTable = "MIJOBH"
        Me.jobId.ControlInfoFinder.FinderFilter = ""
        Me.jobId.ControlInfoFinder.LookupFields = ""
        Me.jobId.ControlInfoFinder.OrderFields = Nothing
        Me.jobId.ControlInfoFinder.ReturnFields = Nothing
        Me.jobId.ControlInfoFinder.SearchFields = Nothing
        Me.jobId.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'chkExcludeSalesReceipts
        '
        Me.chkExcludeSalesReceipts.AutoSize = True
        Me.chkExcludeSalesReceipts.Checked = True
        Me.chkExcludeSalesReceipts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExcludeSalesReceipts.Location = New System.Drawing.Point(358, 11)
        Me.chkExcludeSalesReceipts.Name = "chkExcludeSalesReceipts"
        Me.chkExcludeSalesReceipts.Size = New System.Drawing.Size(138, 17)
        Me.chkExcludeSalesReceipts.TabIndex = 56
        Me.chkExcludeSalesReceipts.Text = "Exclude Sales Receipts"
        Me.chkExcludeSalesReceipts.UseVisualStyleBackColor = True
        '
        'MIQBOProcessSalesOrders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.chkExcludeSalesReceipts)
        Me.Name = "MIQBOProcessSalesOrders"
        Me.Controls.SetChildIndex(Me.companyName, 0)
        Me.Controls.SetChildIndex(Me.SalesOrdersGrid, 0)
        Me.Controls.SetChildIndex(Me.btnGetMore, 0)
        Me.Controls.SetChildIndex(Me.btnCreateWOs, 0)
        Me.Controls.SetChildIndex(Me.chkExcludeProcessed, 0)
        Me.Controls.SetChildIndex(Me.locId, 0)
        Me.Controls.SetChildIndex(Me.btnFind, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.fromDate, 0)
        Me.Controls.SetChildIndex(Me.toDate, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.btnRefresh, 0)
        Me.Controls.SetChildIndex(Me.btnCreateMO, 0)
        Me.Controls.SetChildIndex(Me.btnTransferOrder, 0)
        Me.Controls.SetChildIndex(Me.chkFGOnly, 0)
        Me.Controls.SetChildIndex(Me.btnReturnOrder, 0)
        Me.Controls.SetChildIndex(Me.jobId, 0)
        Me.Controls.SetChildIndex(Me.lblFromLocation, 0)
        Me.Controls.SetChildIndex(Me.chkExcludeSalesReceipts, 0)
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.toDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fromDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.locId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SalesOrdersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.jobId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.myDS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chkExcludeSalesReceipts As CheckBox
End Class
