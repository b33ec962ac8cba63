<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MIQBOLocFinder
    Inherits MIAccountingLocFinder

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'MIQBOLocFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 446)
        Me.Name = "MIQBOLocFinder"
        Me.Text = "Quickbooks Online Location Finder"
        Me.ResumeLayout(False)

    End Sub

End Class
