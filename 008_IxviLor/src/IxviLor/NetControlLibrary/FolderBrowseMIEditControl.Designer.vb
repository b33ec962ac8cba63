Namespace IxviLor.NetControlLibrary
Partial Class FolderBrowseMIEditControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MiEditControl1 As Client.MIEditControl.MIEditControl
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MiEditControl1 = New IxviLor.Client.MIEditControl.MIEditControl()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.MiEditControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MiEditControl1
        '
        Me.MiEditControl1.ControlInfo.ChildH = 20
        Me.MiEditControl1.ControlInfo.ChildW = 228
        Me.MiEditControl1.ControlInfo.controlType = IxviLor.Client.MIEditControl.ControlType.EditControl
        Me.MiEditControl1.ControlInfo.DataSource = ""
        Me.MiEditControl1.ControlInfo.FieldName = ""
        Me.MiEditControl1.ControlInfo.LabelLength = 0
        Me.MiEditControl1.ControlInfo.ShowFinder = True
        Me.MiEditControl1.ControlInfo.ShowNav = True
        Me.MiEditControl1.ControlInfo.ShowNew = True
        Me.MiEditControl1.ControlInfo.TableName = ""
        Me.MiEditControl1.ControlInfoFinder.DisplayFields = Nothing
        Me.MiEditControl1.ControlInfoFinder.FinderDataTable = ""
        Me.MiEditControl1.ControlInfoFinder.FinderFilter = ""
        Me.MiEditControl1.ControlInfoFinder.OrderFields = Nothing
        Me.MiEditControl1.ControlInfoFinder.ReturnFields = Nothing
        Me.MiEditControl1.ControlInfoFinder.SearchFields = Nothing
        Me.MiEditControl1.CurSource = Nothing
        Me.MiEditControl1.Filter = ""
        Me.MiEditControl1.LabelText = Nothing
        Me.MiEditControl1.Location = New System.Drawing.Point(0, 0)
        Me.MiEditControl1.mBM = Nothing
        Me.MiEditControl1.Multiline = True
        Me.MiEditControl1.Name = "MiEditControl1"
        Me.MiEditControl1.Size = New System.Drawing.Size(248, 20)
        Me.MiEditControl1.TabIndex = 0
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(248, 0)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(24, 20)
        Me.cmdBrowse.TabIndex = 1
        Me.cmdBrowse.TabStop = False
        Me.cmdBrowse.Text = "..."
        '
        'FolderBrowseMIEditControl
        '
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.MiEditControl1)
        Me.Name = "FolderBrowseMIEditControl"
        Me.Size = New System.Drawing.Size(272, 24)
        CType(Me.MiEditControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
