<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIIntacctOptions
    Inherits MIAccountingOptions

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnIntacctConnTest = New Infragistics.Win.Misc.UltraButton()
        Me.locationIdLabel = New System.Windows.Forms.Label()
        Me.multiEntityGroup = New System.Windows.Forms.GroupBox()
        Me.refreshEntitiesButton = New Infragistics.Win.Misc.UltraButton()
        Me.locationIdInput = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.multiEntityEnabled = New System.Windows.Forms.CheckBox()
        Me.createWarehouseCheck = New System.Windows.Forms.CheckBox()
        Me._invAsDemand = New System.Windows.Forms.CheckBox()
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.multiEntityGroup.SuspendLayout()
        CType(Me.locationIdInput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MIOPTN_GLFEEDSW
        '
        '
        '
        '
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_GLFEEDSW.ControlInfo.ChildW = 33
        Me.MIOPTN_GLFEEDSW.ControlInfo.controlType = CType(5, IxviLor.Client.MIEditControl.ControlType)
        Me.MIOPTN_GLFEEDSW.ControlInfo.DataSource = ""
        Me.MIOPTN_GLFEEDSW.ControlInfo.FieldName = ""
        Me.MIOPTN_GLFEEDSW.ControlInfo.LabelLength = 142
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_GLFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_GLFEEDSW.ControlInfo.TableName = ""
        '
        '
        '
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderDataTable = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.FinderFilter = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.LookupFields = ""
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_GLFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_GLFEEDSW.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'MIOPTN_ICFEEDSW
        '
        '
        '
        '
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_ICFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_ICFEEDSW.ControlInfo.controlType = CType(5, IxviLor.Client.MIEditControl.ControlType)
        Me.MIOPTN_ICFEEDSW.ControlInfo.DataSource = ""
        Me.MIOPTN_ICFEEDSW.ControlInfo.FieldName = ""
        Me.MIOPTN_ICFEEDSW.ControlInfo.LabelLength = 100
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_ICFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_ICFEEDSW.ControlInfo.TableName = ""
        '
        '
        '
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderDataTable = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.FinderFilter = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.LookupFields = ""
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_ICFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_ICFEEDSW.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'acctPassword
        '
        Me.acctPassword.Location = New System.Drawing.Point(369, 105)
        Me.acctPassword.TabIndex = 58
        '
        'acctUserName
        '
        Me.acctUserName.Location = New System.Drawing.Point(142, 105)
        Me.acctUserName.TabIndex = 57
        '
        'poBillRefIdType
        '
        Me.poBillRefIdType.Location = New System.Drawing.Point(142, 78)
        '
        'mfgVendor
        '
        '
        '
        '
        Me.mfgVendor.ControlInfo.ChildH = 20
        Me.mfgVendor.ControlInfo.ChildW = 175
        Me.mfgVendor.ControlInfo.controlType = CType(1, IxviLor.Client.MIEditControl.ControlType)
        Me.mfgVendor.ControlInfo.DataSource = ""
        Me.mfgVendor.ControlInfo.FieldName = ""
        Me.mfgVendor.ControlInfo.LabelLength = 142
        Me.mfgVendor.ControlInfo.ShowFinder = False
        Me.mfgVendor.ControlInfo.ShowNav = True
        Me.mfgVendor.ControlInfo.ShowNew = False
        Me.mfgVendor.ControlInfo.TableName = ""
        '
        '
        '
        Me.mfgVendor.ControlInfoFinder.DisplayFields = Nothing
        Me.mfgVendor.ControlInfoFinder.FinderAllowNew = False
        Me.mfgVendor.ControlInfoFinder.FinderDataTable = ""
        Me.mfgVendor.ControlInfoFinder.FinderFilter = ""
        Me.mfgVendor.ControlInfoFinder.LookupFields = ""
        Me.mfgVendor.ControlInfoFinder.OrderFields = Nothing
        Me.mfgVendor.ControlInfoFinder.ReturnFields = Nothing
        Me.mfgVendor.ControlInfoFinder.SearchFields = Nothing
        Me.mfgVendor.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        Me.mfgVendor.Location = New System.Drawing.Point(0, 52)
        '
        'cmbCompanyName
        '
        Me.cmbCompanyName.Enabled = False
        '
        'MIOPTN_APFEEDSW
        '
        '
        '
        '
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildH = 20
        Me.MIOPTN_APFEEDSW.ControlInfo.ChildW = 25
        Me.MIOPTN_APFEEDSW.ControlInfo.controlType = CType(5, IxviLor.Client.MIEditControl.ControlType)
        Me.MIOPTN_APFEEDSW.ControlInfo.DataSource = ""
        Me.MIOPTN_APFEEDSW.ControlInfo.FieldName = ""
        Me.MIOPTN_APFEEDSW.ControlInfo.LabelLength = 100
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowFinder = False
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowNav = True
        Me.MIOPTN_APFEEDSW.ControlInfo.ShowNew = False
        Me.MIOPTN_APFEEDSW.ControlInfo.TableName = ""
        '
        '
        '
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.DisplayFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderAllowNew = False
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderDataTable = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.FinderFilter = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.LookupFields = ""
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.OrderFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.ReturnFields = Nothing
        Me.MIOPTN_APFEEDSW.ControlInfoFinder.SearchFields = Nothing
        Me.MIOPTN_APFEEDSW.En_Precision = CType(-1, IxviLor.Client.MIEditControl.MIEditControl.EnPre)
        '
        'btnIntacctConnTest
        '
        Me.btnIntacctConnTest.Location = New System.Drawing.Point(180, 251)
        Me.btnIntacctConnTest.Name = "btnIntacctConnTest"
        Me.btnIntacctConnTest.Size = New System.Drawing.Size(161, 23)
        Me.btnIntacctConnTest.TabIndex = 66
        Me.btnIntacctConnTest.Text = "Test Intacct Connection"
        '
        'locationIdLabel
        '
        Me.locationIdLabel.AutoSize = True
        Me.locationIdLabel.Location = New System.Drawing.Point(6, 22)
        Me.locationIdLabel.Name = "locationIdLabel"
        Me.locationIdLabel.Size = New System.Drawing.Size(33, 13)
        Me.locationIdLabel.TabIndex = 62
        Me.locationIdLabel.Text = "Entity"
        '
        'multiEntityGroup
        '
        Me.multiEntityGroup.Controls.Add(Me.refreshEntitiesButton)
        Me.multiEntityGroup.Controls.Add(Me.locationIdInput)
        Me.multiEntityGroup.Controls.Add(Me.locationIdLabel)
        Me.multiEntityGroup.Location = New System.Drawing.Point(6, 184)
        Me.multiEntityGroup.Name = "multiEntityGroup"
        Me.multiEntityGroup.Size = New System.Drawing.Size(485, 54)
        Me.multiEntityGroup.TabIndex = 65
        Me.multiEntityGroup.TabStop = False
        Me.multiEntityGroup.Text = "Intacct Multi-Entity"
        '
        'refreshEntitiesButton
        '
        Me.refreshEntitiesButton.Location = New System.Drawing.Point(317, 17)
        Me.refreshEntitiesButton.Name = "refreshEntitiesButton"
        Me.refreshEntitiesButton.Size = New System.Drawing.Size(129, 23)
        Me.refreshEntitiesButton.TabIndex = 66
        Me.refreshEntitiesButton.Text = "Refresh Entity List"
        '
        'locationIdInput
        '
        Me.locationIdInput.Enabled = False
        Me.locationIdInput.LimitToList = True
        Me.locationIdInput.Location = New System.Drawing.Point(136, 18)
        Me.locationIdInput.Name = "locationIdInput"
        Me.locationIdInput.Size = New System.Drawing.Size(144, 21)
        Me.locationIdInput.TabIndex = 65
        '
        'multiEntityEnabled
        '
        Me.multiEntityEnabled.AutoSize = True
        Me.multiEntityEnabled.Enabled = False
        Me.multiEntityEnabled.Location = New System.Drawing.Point(0, 161)
        Me.multiEntityEnabled.Name = "multiEntityEnabled"
        Me.multiEntityEnabled.Size = New System.Drawing.Size(119, 17)
        Me.multiEntityEnabled.TabIndex = 64
        Me.multiEntityEnabled.Text = "Multi-Entity Enabled"
        Me.multiEntityEnabled.UseVisualStyleBackColor = True
        '
        'createWarehouseCheck
        '
        Me.createWarehouseCheck.AutoSize = True
        Me.createWarehouseCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.createWarehouseCheck.Location = New System.Drawing.Point(333, 55)
        Me.createWarehouseCheck.Name = "createWarehouseCheck"
        Me.createWarehouseCheck.Size = New System.Drawing.Size(158, 17)
        Me.createWarehouseCheck.TabIndex = 67
        Me.createWarehouseCheck.Text = "Create Warehouse Records"
        Me.createWarehouseCheck.UseVisualStyleBackColor = True
        '
        '_invAsDemand
        '
        Me._invAsDemand.AutoSize = True
        Me._invAsDemand.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._invAsDemand.Location = New System.Drawing.Point(0, 132)
        Me._invAsDemand.Name = "_invAsDemand"
        Me._invAsDemand.Size = New System.Drawing.Size(162, 17)
        Me._invAsDemand.TabIndex = 68
        Me._invAsDemand.Text = "Consider Invoice as Demand"
        Me._invAsDemand.UseVisualStyleBackColor = True
        '
        'MIIntacctOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._invAsDemand)
        Me.Controls.Add(Me.multiEntityEnabled)
        Me.Controls.Add(Me.multiEntityGroup)
        Me.Controls.Add(Me.btnIntacctConnTest)
        Me.Controls.Add(Me.createWarehouseCheck)
        Me.Name = "MIIntacctOptions"
        Me.Controls.SetChildIndex(Me.createWarehouseCheck, 0)
        Me.Controls.SetChildIndex(Me.btnIntacctConnTest, 0)
        Me.Controls.SetChildIndex(Me.multiEntityGroup, 0)
        Me.Controls.SetChildIndex(Me.mfgVendor, 0)
        Me.Controls.SetChildIndex(Me.poBillRefIdType, 0)
        Me.Controls.SetChildIndex(Me.acctUserName, 0)
        Me.Controls.SetChildIndex(Me.acctPassword, 0)
        Me.Controls.SetChildIndex(Me.companyFileName, 0)
        Me.Controls.SetChildIndex(Me.MIOPTN_ICFEEDSW, 0)
        Me.Controls.SetChildIndex(Me.MIOPTN_GLFEEDSW, 0)
        Me.Controls.SetChildIndex(Me.cmbCompanyName, 0)
        Me.Controls.SetChildIndex(Me.btnCompanyBrowse, 0)
        Me.Controls.SetChildIndex(Me.MIOPTN_APFEEDSW, 0)
        Me.Controls.SetChildIndex(Me.multiEntityEnabled, 0)
        Me.Controls.SetChildIndex(Me._invAsDemand, 0)
        CType(Me.MIOPTN_GLFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_ICFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.acctUserName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.poBillRefIdType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mfgVendor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCompanyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.companyFileName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MIOPTN_APFEEDSW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.multiEntityGroup.ResumeLayout(False)
        Me.multiEntityGroup.PerformLayout()
        CType(Me.locationIdInput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnIntacctConnTest As Infragistics.Win.Misc.UltraButton
    Friend WithEvents locationIdLabel As System.Windows.Forms.Label
    Friend WithEvents multiEntityGroup As System.Windows.Forms.GroupBox
    Friend WithEvents locationIdInput As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents multiEntityEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents createWarehouseCheck As System.Windows.Forms.CheckBox
    Friend WithEvents refreshEntitiesButton As Infragistics.Win.Misc.UltraButton
    Friend WithEvents _invAsDemand As System.Windows.Forms.CheckBox
End Class
