<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIIntacctCustomerFinder
    Inherits CalmeRia.MIAccountingCustomerFinder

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
        CType(Me.findText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.findType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.customersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'customersGrid.DisplayLayout
        '
        Me.customersGrid.DisplayLayout.ForceSerialization = True
        '
        'MIIntacctCustomerFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(720, 446)
        Me.Name = "MIIntacctCustomerFinder"
        CType(Me.findText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.findType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.customersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
