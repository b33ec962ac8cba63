<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIIntacctCheckMatchingGLAccounts
    Inherits CalmeRia.MICheckMatchingGLAccounts

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not components Is Nothing Then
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
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.accountsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'accountsGrid.DisplayLayout
        '
        Me.accountsGrid.DisplayLayout.ForceSerialization = True
        '
        'MIIntacctCheckMatchingGLAccounts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(672, 414)
        Me.Name = "MIIntacctCheckMatchingGLAccounts"
        Me.Text = "Check for Matching Intacct Accounts"
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.accountsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
