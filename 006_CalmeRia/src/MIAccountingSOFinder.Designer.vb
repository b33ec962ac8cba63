<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIAccountingSOFinder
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MIAccountingSOFinder))
        Dim MyStructureClass1 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass2 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass3 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass4 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Dim MyStructureClass5 As IxviLor.Client.MISourceComponent.MyStructureClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        Me.btnUnlink = New Infragistics.Win.Misc.UltraButton()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.btnSelect = New Infragistics.Win.Misc.UltraButton()
        Me.btnGetMore = New Infragistics.Win.Misc.UltraButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.toDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor()
        Me.fromDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnFind = New Infragistics.Win.Misc.UltraButton()
        Me.companyName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SalesOrdersGrid = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.MiSourceComponent1 = New IxviLor.Client.MISourceComponent.MISourceComponent(Me.components)
        Me.lblFromLocation = New System.Windows.Forms.Label()
        Me.cmbFromLocation = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        CType(Me.toDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fromDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SalesOrdersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFromLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnUnlink
        '
        Me.btnUnlink.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUnlink.Location = New System.Drawing.Point(316, 404)
        Me.btnUnlink.Name = "btnUnlink"
        Me.btnUnlink.Size = New System.Drawing.Size(75, 23)
        Me.btnUnlink.TabIndex = 53
        Me.btnUnlink.Text = "Unlink"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(488, 404)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 52
        Me.btnCancel.Text = "Cancel"
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.Location = New System.Drawing.Point(201, 404)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnSelect.TabIndex = 51
        Me.btnSelect.Text = "Select"
        '
        'btnGetMore
        '
        Me.btnGetMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGetMore.Location = New System.Drawing.Point(24, 404)
        Me.btnGetMore.Name = "btnGetMore"
        Me.btnGetMore.Size = New System.Drawing.Size(75, 23)
        Me.btnGetMore.TabIndex = 50
        Me.btnGetMore.Text = "Get More"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(224, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 23)
        Me.Label3.TabIndex = 49
        Me.Label3.Text = "to"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toDate
        '
        Me.toDate.Location = New System.Drawing.Point(256, 44)
        Me.toDate.Name = "toDate"
        Me.toDate.Size = New System.Drawing.Size(88, 21)
        Me.toDate.TabIndex = 48
        '
        'fromDate
        '
        Me.fromDate.Location = New System.Drawing.Point(120, 44)
        Me.fromDate.Name = "fromDate"
        Me.fromDate.Size = New System.Drawing.Size(88, 21)
        Me.fromDate.TabIndex = 47
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 24)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Find Order(s) from"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(424, 44)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(48, 23)
        Me.btnFind.TabIndex = 45
        Me.btnFind.Text = "Find"
        '
        'companyName
        '
        Me.companyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.companyName.Location = New System.Drawing.Point(136, 12)
        Me.companyName.Name = "companyName"
        Me.companyName.ReadOnly = True
        Me.companyName.Size = New System.Drawing.Size(432, 21)
        Me.companyName.TabIndex = 44
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 23)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "Accounting Company"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SalesOrdersGrid
        '
        Me.SalesOrdersGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SalesOrdersGrid.Location = New System.Drawing.Point(16, 97)
        Me.SalesOrdersGrid.Name = "SalesOrdersGrid"
        Me.SalesOrdersGrid.Size = New System.Drawing.Size(552, 291)
        Me.SalesOrdersGrid.TabIndex = 42
        Me.SalesOrdersGrid.Text = "Sales Orders"
        '
        'MiSourceComponent1
        '
        Me.MiSourceComponent1.DVSettings = ""
        MyStructureClass1.ImplicitList = ""
        MyStructureClass1.IsReadOnly = True
        MyStructureClass1.KeyIndex = 0
        MyStructureClass1.KeyOrder = True
        MyStructureClass1.PageSize = 1
        MyStructureClass1.TableFilter = Nothing
        MyStructureClass1.TableName = "MIITEM"
        MyStructureClass2.ImplicitList = ""
        MyStructureClass2.IsReadOnly = True
        MyStructureClass2.KeyIndex = 0
        MyStructureClass2.KeyOrder = True
        MyStructureClass2.PageSize = 1
        MyStructureClass2.TableFilter = Nothing
        MyStructureClass2.TableName = "MIDLOC"
        MyStructureClass3.ImplicitList = ""
        MyStructureClass3.IsReadOnly = True
        MyStructureClass3.KeyIndex = 0
        MyStructureClass3.KeyOrder = True
        MyStructureClass3.PageSize = 1
        MyStructureClass3.TableFilter = Nothing
        MyStructureClass3.TableName = "MIBOMH"
        MyStructureClass4.ImplicitList = "partId@MIITEM>type;partId@MIITEM>descr;wohId@MIWOH>descr"
        MyStructureClass4.IsReadOnly = True
        MyStructureClass4.KeyIndex = 0
        MyStructureClass4.KeyOrder = True
        MyStructureClass4.PageSize = 1
        MyStructureClass4.TableFilter = Nothing
        MyStructureClass4.TableName = "MIWOD"
        MyStructureClass5.ImplicitList = "buildItem@MIITEM>type"
        MyStructureClass5.IsReadOnly = True
        MyStructureClass5.KeyIndex = 0
        MyStructureClass5.KeyOrder = True
        MyStructureClass5.PageSize = 1
        MyStructureClass5.TableFilter = Nothing
        MyStructureClass5.TableName = "MIMOH"
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass1)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass2)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass3)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass4)
        Me.MiSourceComponent1.ListCollection.Add(MyStructureClass5)
        Me.MiSourceComponent1.Name = "MiSourceComponent1"
        '
        'lblFromLocation
        '
        Me.lblFromLocation.Location = New System.Drawing.Point(16, 67)
        Me.lblFromLocation.Name = "lblFromLocation"
        Me.lblFromLocation.Size = New System.Drawing.Size(87, 24)
        Me.lblFromLocation.TabIndex = 55
        Me.lblFromLocation.Text = "From Location"
        Me.lblFromLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbFromLocation
        '
        Me.cmbFromLocation.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.cmbFromLocation.Location = New System.Drawing.Point(120, 70)
        Me.cmbFromLocation.Name = "cmbFromLocation"
        Me.cmbFromLocation.Size = New System.Drawing.Size(137, 21)
        Me.cmbFromLocation.TabIndex = 54
        '
        'MIAccountingSOFinder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(584, 438)
        Me.Controls.Add(Me.lblFromLocation)
        Me.Controls.Add(Me.cmbFromLocation)
        Me.Controls.Add(Me.btnUnlink)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.btnGetMore)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.toDate)
        Me.Controls.Add(Me.fromDate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.companyName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SalesOrdersGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MIAccountingSOFinder"
        Me.Text = "MIAccountingSOFinder"
        CType(Me.toDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fromDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SalesOrdersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MiSourceComponent1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFromLocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents btnUnlink As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnSelect As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents btnGetMore As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents Label3 As System.Windows.Forms.Label
    Protected Friend WithEvents toDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Protected Friend WithEvents fromDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Protected Friend WithEvents Label2 As System.Windows.Forms.Label
    Protected Friend WithEvents btnFind As Infragistics.Win.Misc.UltraButton
    Protected Friend WithEvents companyName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Protected Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents SalesOrdersGrid As Infragistics.Win.UltraWinGrid.UltraGrid
    Protected Friend WithEvents MiSourceComponent1 As IxviLor.Client.MISourceComponent.MISourceComponent
    Protected Friend WithEvents lblFromLocation As System.Windows.Forms.Label
    Friend WithEvents cmbFromLocation As Infragistics.Win.UltraWinEditors.UltraComboEditor
End Class
