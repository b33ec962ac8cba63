Imports System.Windows.Forms

Public Class MISAEOptions
    Inherits MIAccountingOptions
    Private cmMIOPTN As CurrencyManager

#Region "Constructor"
    Public Sub New(ByRef xfc As MIAccountingInterface, ByRef cm As CurrencyManager)
        MyBase.New(xfc, cm)
        ' Assigned before any control is set below, because setting Checked on the radio buttons
        ' and check box fires their handlers, and those handlers read cmMIOPTN.Current.
        cmMIOPTN = cm
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Get strings from this assembly's resource file
        Dim ExecutingAssembly As System.Reflection.Assembly
        Dim LangCode As String
        ExecutingAssembly = Me.GetType().Assembly
        LangCode = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' The resource name is built from the assembly name, ".SAERes" and the upper-cased
        ' three-letter language code, so an English culture ("eng") looks for
        ' "<assembly>.SAEResENG".
        rmLocal = New System.Resources.ResourceManager([String].Concat(ExecutingAssembly.GetName().Name, ".SAERes", LangCode), ExecutingAssembly)

        ' Loads once from whichever options row is current when the panel is built; later handlers
        ' read cmMIOPTN.Current again each time.
        Dim row As DataRowView = cm.Current

        With row
            ' Only a stored "1" selects Receipt/Return, so a missing or any other value falls back
            ' to Inventory Adjustment and exactly one of the pair ends up checked.
            rbICReceipt.Checked = (IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAESalesTransfer", Nothing) = "1")
            If Not rbICReceipt.Checked Then
                rbICAdjustment.Checked = True
            End If

            cbPostAPInvoiceBatch.Checked = (IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAEPostAPInvoice", Nothing) = "1")
            rbCurrencyRateSource1.Checked = (IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAECurrencyRateSource", Nothing) = "1")
            cbAutoSync.Checked = (IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAEAutoSync", Nothing) = "1")
            ' The rate type is loaded as stored text, with no conversion.
            txtRateType.Text = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAECurrencyRateType", Nothing)
            ' Whatever was stored, this radio is always left checked, so SaveSettings writes "1"
            ' for the rate source.
            If Not rbCurrencyRateSource1.Checked Then
                rbCurrencyRateSource1.Checked = True
            End If
            If CBool(row("multiCurSw")) Then
                Me.grpCurrency.Enabled = True
            Else
                Me.grpCurrency.Enabled = False
            End If

        End With

    End Sub
#End Region

    Public Overrides Function AcctModuleChanged() As Boolean
        ' The base result is ignored, and this override always returns True.
        MyBase.AcctModuleChanged()
        Dim row As DataRowView = cmMIOPTN.Current
        ' Feed flags from the row are converted implicitly to Boolean, so disabled feeds lock
        ' their matching SAE controls.
        rbICAdjustment.Enabled = row("icFeedSw")
        rbICReceipt.Enabled = row("icFeedSw")
        cbPostAPInvoiceBatch.Enabled = row("apFeedSw")
        grpCurrency.Enabled = row("multiCurSw")
        Return True
    End Function

    Public Overrides Sub MultiCurrencyChanged(ByVal multiCurSw As Boolean)
        If multiCurSw Then
            Me.grpCurrency.Enabled = True
        Else
            Me.grpCurrency.Enabled = False
        End If
    End Sub


    Public Overrides Function SaveSettings() As Boolean
        ' If the base options fail to save, none of the SAE options below are written.
        If MyBase.SaveSettings() = False Then
            Return False
        End If

        Dim row As DataRowView
        Dim optionSetting As String
        row = cmMIOPTN.Current
        If rbICReceipt.Checked = True Then
            optionSetting = "1"
        Else
            optionSetting = "0"
        End If
        ' Each option is stored as "1" or "0", except the rate type, which is written as raw text;
        ' every call rewrites all five SAE options, not just the one that changed.
        IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(row, "SAESalesTransfer", optionSetting)

        If cbPostAPInvoiceBatch.Checked = True Then
            optionSetting = "1"
        Else
            optionSetting = "0"
        End If
        IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(row, "SAEPostAPInvoice", optionSetting)

        If rbCurrencyRateSource1.Checked = True Then
            optionSetting = "1"
        Else
            optionSetting = "0"
        End If
        IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(row, "SAECurrencyRateSource", optionSetting)

        optionSetting = txtRateType.Text
        IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(row, "SAECurrencyRateType", optionSetting)

        If cbAutoSync.Checked = True Then
            optionSetting = "1"
        Else
            optionSetting = "0"
        End If
        IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(row, "SAEAutoSync", optionSetting)

        Return True
    End Function


    Private Sub cbPostAPInvoiceBatch_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles cbPostAPInvoiceBatch.Validated
        Dim row As DataRowView
        row = cmMIOPTN.Current
        ' Saves only when the box differs from the stored value, so a Validated event with no real
        ' change writes nothing; being Validated, it fires when focus leaves the box, not on each
        ' click.
        If (cbPostAPInvoiceBatch.Checked = True AndAlso Not IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAEPostAPInvoice", Nothing) = "1") OrElse (cbPostAPInvoiceBatch.Checked = False AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAEPostAPInvoice", Nothing) = "1") Then
            SaveSettings()
            Me.DoOptionsDirty(True)
        End If
    End Sub

    Private Sub rbCurrencyRateSource1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCurrencyRateSource1.CheckedChanged
        Dim row As DataRowView
        row = cmMIOPTN.Current
        ' The comparison with the stored value keeps programmatic changes that already match the
        ' stored value from triggering a save.
        If (rbCurrencyRateSource1.Checked = True AndAlso Not IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAECurrencyRateSource", Nothing) = "1") OrElse (rbCurrencyRateSource1.Checked = False AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAECurrencyRateSource", Nothing) = "1") Then
            SaveSettings()
            Me.DoOptionsDirty(True)
        End If
    End Sub

    Private Sub MIOPTN_ICFEEDSW_ValueDataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIOPTN_ICFEEDSW.ValueDataChanged
        ' Mirrors AcctModuleChanged live, so toggling the inventory feed enables or disables both
        ' sales-transfer choices at once.
        rbICAdjustment.Enabled = Me.MIOPTN_ICFEEDSW.ValueData
        rbICReceipt.Enabled = Me.MIOPTN_ICFEEDSW.ValueData
    End Sub

    Private Sub MIOPTN_APFEEDSW_ValueDataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIOPTN_APFEEDSW.ValueDataChanged
        cbPostAPInvoiceBatch.Enabled = Me.MIOPTN_APFEEDSW.ValueData
    End Sub

    Private Sub txtRateType_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRateType.Validated
        Dim row As DataRowView
        ' Upper-cases before comparing, so typing "spot" over a stored "SPOT" counts as no change
        ' and nothing is saved.
        txtRateType.Text = txtRateType.Text.ToUpper
        row = cmMIOPTN.Current
        If txtRateType.Text <> IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAECurrencyRateType", Nothing) Then
            SaveSettings()
            Me.DoOptionsDirty(True)
        End If
    End Sub

    Private Sub rbICAdjustment_CheckedChanged(sender As Object, e As EventArgs) Handles rbICAdjustment.CheckedChanged
        Dim row As DataRowView
        row = cmMIOPTN.Current
        ' Stored "1" means Receipt/Return, so checking Adjustment while "1" is stored, or clearing
        ' it while something else is stored, is a change that needs saving.
        If (rbICAdjustment.Checked AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAESalesTransfer", Nothing) = "1") OrElse (Not rbICAdjustment.Checked AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAESalesTransfer", Nothing) <> "1") Then
            SaveSettings()
            Me.DoOptionsDirty(True)
        End If
    End Sub

    Private Sub rbICReceipt_CheckedChanged(sender As Object, e As EventArgs) Handles rbICReceipt.CheckedChanged
        Dim row As DataRowView
        row = cmMIOPTN.Current
        ' Both radio handlers watch the same option: when the user switches, whichever fires first
        ' saves, and the other then finds the stored value already matching and does nothing.
        ' During loading the stored value already matches, so no save happens.
        If (rbICReceipt.Checked AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAESalesTransfer", Nothing) <> "1") OrElse (Not rbICReceipt.Checked AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAESalesTransfer", Nothing) = "1") Then
            SaveSettings()
            Me.DoOptionsDirty(True)
        End If
    End Sub

    Private Sub btnSyncRates_Click(sender As Object, e As System.EventArgs) Handles btnSyncRates.Click
        ' Reads the multi-currency flag from the global options, not from cmMIOPTN's current row,
        ' and does nothing when it is off.
        If CBool(IxviLor.ClientGlobals.MIConfigManager.Options("multiCurSw")) Then
            ' The cast throws if acctXfc is not an MISAEInterface.
            CType(acctXfc, MISAEInterface).SynchCurrency()
            ' Records the sync as today's date in yyyy-MM-dd form, for example 2-digit month and
            ' day padded with zeros.
            IxviLor.ClientGlobals.MIConfigManager.AppSettings.SetAppsetting("SAELastCurrencySynch", DateTime.Today.ToString("yyyy-MM-dd"))
        End If
    End Sub

    Private Sub cbAutoSync_CheckedChanged(sender As Object, e As EventArgs) Handles cbAutoSync.CheckedChanged
        Dim row As DataRowView
        row = cmMIOPTN.Current
        ' As with the other handlers, it saves only when the box disagrees with the stored
        ' "1"/"0", then marks the options dirty.
        If (cbAutoSync.Checked AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAEAutoSync", Nothing) <> "1") OrElse (Not cbAutoSync.Checked AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(row, "SAEAutoSync", Nothing) = "1") Then
            SaveSettings()
            Me.DoOptionsDirty(True)
        End If
    End Sub

End Class
