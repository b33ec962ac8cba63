<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MISAEProcessSalesOrders
    Inherits CalmeRia.MIProcessSalesOrders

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
        Me.chkIncludeQuotes = New System.Windows.Forms.CheckBox()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.toDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fromDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.locId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SalesOrdersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.jobId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.myDS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'locId
        '
        Me.locId.ControlInfo.ChildH = 20
        Me.locId.ControlInfo.ChildW = 84
        Me.locId.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.TextBox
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
        '
        'SalesOrdersGrid
        '
        Me.SalesOrdersGrid.DisplayLayout.ForceSerialization = True
        '
        'jobId
        '
        Me.jobId.ControlInfo.ChildH = 20
        Me.jobId.ControlInfo.ChildW = 67
        Me.jobId.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.TextBox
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
        '
        'chkIncludeQuotes
        '
        Me.chkIncludeQuotes.AutoSize = True
        Me.chkIncludeQuotes.Location = New System.Drawing.Point(341, 85)
        Me.chkIncludeQuotes.Name = "chkIncludeQuotes"
        Me.chkIncludeQuotes.Size = New System.Drawing.Size(98, 17)
        Me.chkIncludeQuotes.TabIndex = 53
        Me.chkIncludeQuotes.Text = "Include Quotes"
        Me.chkIncludeQuotes.UseVisualStyleBackColor = True
        '
        'MISAEProcessSalesOrders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.chkIncludeQuotes)
        Me.Name = "MISAEProcessSalesOrders"
        Me.Controls.SetChildIndex(Me.chkIncludeQuotes, 0)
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
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.toDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fromDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.locId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SalesOrdersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.jobId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.myDS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkIncludeQuotes As System.Windows.Forms.CheckBox

End Class
