<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MISAESOFinder
    Inherits MIAccountingSOFinder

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MISAESOFinder))
        Me.cbIncludeQuotes = New System.Windows.Forms.CheckBox()
        CType(Me.toDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fromDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SalesOrdersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.myDS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SalesOrdersGrid
        '
        Me.SalesOrdersGrid.DisplayLayout.ForceSerialization = True
        Me.SalesOrdersGrid.TabIndex = 57
        '
        'cbIncludeQuotes
        '
        Me.cbIncludeQuotes.AutoSize = True
        Me.cbIncludeQuotes.Location = New System.Drawing.Point(316, 72)
        Me.cbIncludeQuotes.Name = "cbIncludeQuotes"
        Me.cbIncludeQuotes.Size = New System.Drawing.Size(98, 17)
        Me.cbIncludeQuotes.TabIndex = 56
        Me.cbIncludeQuotes.Text = "Include Quotes"
        Me.cbIncludeQuotes.UseVisualStyleBackColor = True
        '
        'MISAESOFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(584, 438)
        Me.Controls.Add(Me.cbIncludeQuotes)
        Me.Name = "MISAESOFinder"
        Me.Text = "Sage 300 ERP Sales Order Finder"
        Me.Controls.SetChildIndex(Me.cbIncludeQuotes, 0)
        Me.Controls.SetChildIndex(Me.SalesOrdersGrid, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.companyName, 0)
        Me.Controls.SetChildIndex(Me.btnFind, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.fromDate, 0)
        Me.Controls.SetChildIndex(Me.toDate, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.btnGetMore, 0)
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnUnlink, 0)
        Me.Controls.SetChildIndex(Me.lblFromLocation, 0)
        CType(Me.toDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fromDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SalesOrdersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.myDS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbIncludeQuotes As CheckBox
End Class
