Imports IxviLor.Client

''' <summary>
''' Loads the bookkeeping-link options from the current settings row into the check boxes, radio
''' buttons and AP account field. SaveSettings writes them back as option XML, but only after the
''' base class save succeeds. The event handlers mark the options dirty when a control moves away
''' from its stored value. ShowHideDefaultSiteList picks the default-site control: the site combo
''' when multi-location is on, the free-text field when it is off but advanced inventory was
''' previously enabled, and neither otherwise. _interfaceInitialized keeps the multi-location
''' handler idle while the constructor fills the controls.
''' </summary>
Public Class MIQBOptions

    ''' <summary>
    ''' Set True in ShowHideDefaultSiteList's multi-location branch and back to False in its other
    ''' branch, so a save writes the combo's value only while the combo is the shown control.
    ''' </summary>
    Private canSetDefaultSite As Boolean = False
    ''' <summary>
    ''' Stays False until the constructor's last line, so the Checked assignment at load neither
    ''' writes QBAllowMultiloc nor marks the options dirty.
    ''' </summary>
    Private _interfaceInitialized As Boolean = False

    Public Sub New(ByRef xfc As MIAccountingInterface, ByRef cm As CurrencyManager)
        MyBase.New(xfc, cm)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim dataRow As DataRowView = cm.Current
        ' A missing or empty setting counts as on, because VB compares Nothing equal to "". For
        ' example, Nothing or "" checks the box, while "0" clears it.
        Dim forceJobsToClasses As String = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBClassesFromJobs", Nothing)
        If forceJobsToClasses = "1" Or forceJobsToClasses = "" Then
            chkJobsToClasses.Checked = True
        Else
            chkJobsToClasses.Checked = False
        End If

        chkAllowMultiLoc.Checked = (IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBAllowMultiloc", Nothing) = "1")
        chkAIPrevEnabled.Checked = (IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBAIPrevEnabled", Nothing) = "1")

        ' This box is disabled in the designer. It stays locked only when multi-location is on and
        ' the stored flag is clear.
        If chkAIPrevEnabled.Checked = True Or chkAllowMultiLoc.Checked = False Then
            chkAIPrevEnabled.Enabled = True
        End If

        Dim apAcctSetting As String = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBAPAccount", Nothing)
        ' Only a stored "1" selects Inventory Adjustment. Any other value, or none, falls to
        ' Receipt/Return, so exactly one button is checked after loading.
        rbICAdjustment.Checked = (IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBSalesTransfer", Nothing) = "1")
        If rbICAdjustment.Checked = False Then
            rbICReceipt.Checked = True
        End If
        ey = cm

        ' If this raises ValueDataChanged, the handler finds the value equal to the stored
        ' QBAPAccount and does not mark the options dirty.
        apAccount.ValueData = apAcctSetting
        ShowHideDefaultSiteList()
        _interfaceInitialized = True
    End Sub 'New

    Public Overrides Function SaveSettings() As Boolean
        If Not (MyBase.SaveSettings) Then
            Return False
        End If

        Dim xmlSetting As String
        Dim dataRow As DataRowView = CType(ey.Current, DataRowView)
        If chkJobsToClasses.Checked Then
            xmlSetting = "1"
        Else
            xmlSetting = "0"
        End If
        IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(dataRow, "QBClassesFromJobs", xmlSetting)

        ' A checked previously-enabled box requires a non-blank site in the text field. A blank or
        ' whitespace site shows an error and returns False, with QBClassesFromJobs already written
        ' but the options below still unwritten.
        If chkAIPrevEnabled.Checked Then
            xmlSetting = "1"
            If txtDeafultSite.ValueData Is Nothing OrElse txtDeafultSite.ValueData.ToString.Trim = "" Then
                MessageBox.Show(rmLocal.GetString("provideDefaultSite"), rmLocal.GetString("interfaceDisplayName"), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return False
            Else
                IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(dataRow, "QBDefaultSite", txtDeafultSite.ValueData.ToString.Trim)
            End If
        Else
            xmlSetting = "0"
        End If
        IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(dataRow, "QBAIPrevEnabled", xmlSetting)

        If rbICAdjustment.Checked Then
            xmlSetting = "1"
        Else
            xmlSetting = "0"
        End If
        IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(dataRow, "QBSalesTransfer", xmlSetting)


        IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(dataRow, "QBAPAccount", CStr(apAccount.ValueData))
        ' This runs after the text-field write above, so whenever canSetDefaultSite is True the
        ' combo's value is what QBDefaultSite keeps.
        If canSetDefaultSite Then
            IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(dataRow, "QBDefaultSite", CStr(cmbDefaultSite.Value))
        End If
        If IxviLor.ClientGlobals.ContextManager.TempSettings.ContainsKey("QBisUsingMultilocationInventory") Then
            IxviLor.ClientGlobals.ContextManager.TempSettings.Remove("QBisUsingMultilocationInventory")
        End If

        Return True
    End Function

    ''' <summary>
    ''' The base refresh runs first; then the sales-transfer buttons follow the row's icFeedSw
    ''' column, converted implicitly to Boolean.
    ''' </summary>
    Public Overrides Function AcctModuleChanged() As Boolean
        MyBase.AcctModuleChanged()
        Dim dataRow As DataRowView = ey.Current
        rbICAdjustment.Enabled = dataRow("icFeedSw")
        rbICReceipt.Enabled = dataRow("icFeedSw")
        Return True
    End Function

    ''' <summary>
    ''' Keeps the sales-transfer buttons in step with the inventory feed switch as the user toggles
    ''' it.
    ''' </summary>
    Private Sub MIOPTN_ICFEEDSW_ValueDataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIOPTN_ICFEEDSW.ValueDataChanged
        rbICAdjustment.Enabled = MIOPTN_ICFEEDSW.ValueData
        rbICReceipt.Enabled = MIOPTN_ICFEEDSW.ValueData
    End Sub

    Private Sub chkJobsToClasses_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkJobsToClasses.CheckedChanged
        DoOptionsDirty(True)
    End Sub

    Private Sub apAccount_ValueDataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles apAccount.ValueDataChanged
        Dim dataRow As DataRowView = CType(ey.Current, DataRowView)

        If apAccount.ValueData <> IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBAPAccount", Nothing) Then
            DoOptionsDirty(True)
        End If
    End Sub

    ''' <summary>
    ''' The account field changes only on OK with a non-null name. Its change handler then decides
    ''' whether the options are dirty.
    ''' </summary>
    Private Sub btnFindAccount_Click(sender As Object, e As EventArgs) Handles btnFindAccount.Click
        Dim dlgSelectFinder As MIAccountingAccountFinder = New MIQBAccountFinder
        Dim iResult As DialogResult = dlgSelectFinder.ShowDialog
        If iResult = Windows.Forms.DialogResult.OK Then
            If Not dlgSelectFinder Is Nothing Then
                If Not dlgSelectFinder.selectedAccountName Is Nothing Then
                    apAccount.ValueData = dlgSelectFinder.selectedAccountName
                End If
            End If
        End If
        dlgSelectFinder.Dispose()
    End Sub

    Private Sub cmbDefaultSite_ValueChanged(sender As Object, e As EventArgs) Handles cmbDefaultSite.ValueChanged
        Dim dataRow As DataRowView = CType(ey.Current, DataRowView)

        If cmbDefaultSite.Value <> IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBDefaultSite", Nothing) Then
            DoOptionsDirty(True)
        End If
    End Sub

    Private Sub chkAllowMultiLoc_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllowMultiLoc.CheckedChanged
        If _interfaceInitialized Then
            Dim xmlSetting As String
            Dim dataRow As DataRowView = CType(ey.Current, DataRowView)
            ' Multi-location and previously-enabled exclude each other. Turning multi-location on
            ' clears and locks the box, which fires its own handler; turning it off unlocks the
            ' box.
            chkAIPrevEnabled.Enabled = Not chkAllowMultiLoc.Checked
            If chkAllowMultiLoc.Checked Then
                chkAIPrevEnabled.Checked = False
            End If
            If chkAllowMultiLoc.Checked Then
                xmlSetting = "1"
            Else
                xmlSetting = "0"
            End If
            ' Unlike the other options, this one goes into the row at once rather than waiting for
            ' SaveSettings.
            IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(dataRow, "QBAllowMultiloc", xmlSetting)
            DoOptionsDirty(True)
            ShowHideDefaultSiteList()
        End If
    End Sub

    Private Sub rbICAdjustment_CheckedChanged(sender As Object, e As EventArgs) Handles rbICAdjustment.CheckedChanged
        Dim dataRow As DataRowView = CType(ey.Current, DataRowView)
        ' True only when the button disagrees with the stored value. For example, with "1" stored,
        ' unchecking Adjustment triggers a full SaveSettings that writes "0", after which the
        ' sibling handler finds agreement and does nothing.
        If Not rbICAdjustment.Checked AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBSalesTransfer", Nothing) = "1" OrElse rbICAdjustment.Checked AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBSalesTransfer", Nothing) <> "1" Then
            SaveSettings()
            DoOptionsDirty(True)
        End If
    End Sub

    Private Sub rbICReceipt_CheckedChanged(sender As Object, e As EventArgs) Handles rbICReceipt.CheckedChanged
        Dim dataRow As DataRowView = CType(ey.Current, DataRowView)
        ' This mirrors the Adjustment test: Receipt checked pairs with a stored value other than
        ' "1".
        If Not rbICReceipt.Checked AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBSalesTransfer", Nothing) <> "1" OrElse rbICReceipt.Checked AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBSalesTransfer", Nothing) = "1" Then
            SaveSettings()
            DoOptionsDirty(True)
        End If
    End Sub

    Private Sub chkAIPrevEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkAIPrevEnabled.CheckedChanged
        ShowHideDefaultSiteList()
        DoOptionsDirty(True)
    End Sub

    Private Sub ShowHideDefaultSiteList()
        If chkAllowMultiLoc.Checked Then
            ' The combo is refilled every time. The stored site is selected only if the list
            ' contains it, so an unlisted site leaves the combo's value unchanged.
            acctXfc.FillSalesLocsCombo(cmbDefaultSite, False, chkAllowMultiLoc.Checked)
            Dim dataRow As DataRowView = CType(ey.Current, DataRowView)
            Dim defaultSite As String = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBDefaultSite", Nothing)
            If Not defaultSite Is Nothing AndAlso cmbDefaultSite.Items.OfType(Of Infragistics.Win.ValueListItem).Any(Function(listItem) listItem.DataValue = defaultSite) Then
                cmbDefaultSite.Value = defaultSite
            End If
            canSetDefaultSite = True
            lblDefaultSite.Show()
            cmbDefaultSite.Show()
            txtDeafultSite.Hide()
        Else
            canSetDefaultSite = False
            If chkAIPrevEnabled.Checked Then
                txtDeafultSite.Show()
                lblDefaultSite.Show()
                cmbDefaultSite.Hide()
                Dim dataRow As DataRowView = CType(ey.Current, DataRowView)
                Dim defaultSite As String = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dataRow, "QBDefaultSite", Nothing)
                ' When no site is stored, the text field keeps whatever it already holds.
                If Not defaultSite Is Nothing Then
                    txtDeafultSite.ValueData = defaultSite
                End If
            Else
                txtDeafultSite.Hide()
                lblDefaultSite.Hide()
                cmbDefaultSite.Hide()
            End If

        End If
    End Sub
End Class
