<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MICheckMatchingGLAccounts
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MICheckMatchingGLAccounts))
        Dim MyStructureClass1 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass2 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Me.btnSelectAll = New Infragistics.Win.Misc.UltraButton()
        Me.btnCreateInAccounting = New Infragistics.Win.Misc.UltraButton()
        Me.btnPrint = New Infragistics.Win.Misc.UltraButton()
        Me.btnDone = New Infragistics.Win.Misc.UltraButton()
        Me.infoLabel = New System.Windows.Forms.Label()
        Me.companyName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.accountsGrid = New IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid()
        Me.MiSourceComponent1 = New IxviLor.Client.MISourceComponent.MISourceComponent(Me.components)
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.accountsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.Location = New System.Drawing.Point(16, 360)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(64, 23)
        Me.btnSelectAll.TabIndex = 44
        Me.btnSelectAll.Text = "Select All"
        '
        'btnCreateInAccounting
        '
        Me.btnCreateInAccounting.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCreateInAccounting.Location = New System.Drawing.Point(242, 376)
        Me.btnCreateInAccounting.Name = "btnCreateInAccounting"
        Me.btnCreateInAccounting.Size = New System.Drawing.Size(166, 23)
        Me.btnCreateInAccounting.TabIndex = 43
        Me.btnCreateInAccounting.Text = "Create in "
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(456, 376)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 42
        Me.btnPrint.Text = "Print"
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.Location = New System.Drawing.Point(576, 376)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.btnDone.TabIndex = 41
        Me.btnDone.Text = "Done"
        '
        'infoLabel
        '
        Me.infoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.infoLabel.Location = New System.Drawing.Point(88, 360)
        Me.infoLabel.Name = "infoLabel"
        Me.infoLabel.Size = New System.Drawing.Size(176, 24)
        Me.infoLabel.TabIndex = 40
        Me.infoLabel.Text = "Found "
        Me.infoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'companyName
        '
        Me.companyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.companyName.Location = New System.Drawing.Point(144, 16)
        Me.companyName.Name = "companyName"
        Me.companyName.ReadOnly = True
        Me.companyName.Size = New System.Drawing.Size(512, 21)
        Me.companyName.TabIndex = 39
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 23)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "Accounting Company"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'accountsGrid
        '
        Me.accountsGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.accountsGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.accountsGrid.Location = New System.Drawing.Point(16, 55)
        Me.accountsGrid.Name = "accountsGrid"
        Me.accountsGrid.Size = New System.Drawing.Size(640, 304)
        Me.accountsGrid.TabIndex = 37
        Me.accountsGrid.Text = "Northwind Production Accounts Missing In Accounting Chart of Accounts"
        '
        'MiSourceComponent1
        '
        Me.MiSourceComponent1.DVSettings = ""
        MyStructureClass1.ImplicitList = Nothing
        MyStructureClass1.IsReadOnly = True
        MyStructureClass1.KeyIndex = 0
        MyStructureClass1.KeyOrder = True
        MyStructureClass1.PageSize = -1
        MyStructureClass1.TableFilter = Nothing
        MyStructureClass1.TableName = "MIGLACCT"
        MyStructureClass2.ImplicitList = Nothing
        MyStructureClass2.IsReadOnly = True
        MyStructureClass2.KeyIndex = 0
        MyStructureClass2.KeyOrder = True
        MyStructureClass2.PageSize = -1
        MyStructureClass2.TableFilter = Nothing
        MyStructureClass2.TableName = "MIACCT"
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass1)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass2)
        Me.MiSourceComponent1.Name = "MiSourceComponent1"
        '
        'MICheckMatchingGLAccounts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(672, 414)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnCreateInAccounting)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.infoLabel)
        Me.Controls.Add(Me.companyName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.accountsGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MICheckMatchingGLAccounts"
        Me.Text = "Check Matching GL Accounts"
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.accountsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents btnSelectAll As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnCreateInAccounting As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnPrint As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnDone As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents infoLabel As System.Windows.Forms.Label
    Protected Friend WithEvents companyName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Protected Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents accountsGrid As IxviLor.Client.MIUltraDataGrid.MIUltraDataGrid
    Friend WithEvents MiSourceComponent1 As IxviLor.Client.MISourceComponent.MISourceComponent
End Class
