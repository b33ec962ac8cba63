''' <summary>
''' Moves accounting-integration settings between the current row read through ey, an accounting
''' interface and the application settings. On Load the row's feed switches and vendor code fill the
''' controls, then AcctModuleChanged shows or hides controls from the interface's capabilities and
''' fills the company and credential fields. Switch and vendor edits are written straight into the
''' row, and the bill reference type into the row's option XML, while company, credential and
''' session-date edits only raise OptionsDirty until SaveSettings stores them. Every handler reads
''' ey.Current, and only the two-argument constructor assigns ey, so that constructor must be used
''' before the control loads or is edited.
''' </summary>
Public Class MIAccountingOptions
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Assigned only by the two-argument constructor; the parameterless one leaves it Nothing.
    ''' </summary>
    Protected ey As CurrencyManager
    Protected rmCommon As Resources.ResourceManager
    Protected rmLocal As Resources.ResourceManager
    Protected acctXfc As MIAccountingInterface
    ''' <summary>
    ''' Raised here only with True, when an edit differs from the stored value; DoOptionsDirty lets
    ''' subclasses raise it with either state.
    ''' </summary>
    Public Event OptionsDirty(state As Boolean)
    ''' <summary>
    ''' Handlers fill the ByRef result; DoCheckSave hands back whatever they set.
    ''' </summary>
    Public Event SaveOptions(ByRef result As GallaLio.MIDetailsTemplate.CheckSaveResult)
    Public showSOSLTcheckbox As Boolean
    ''' <summary>
    ''' Set to True by the browse button and the company and credential Validated handlers whenever
    ''' a value differs from the interface's stored one; nothing in this class sets it back to
    ''' False.
    ''' </summary>
    Public needsLoginTest As Boolean = false

    Public Sub New()
        MyBase.New()

        ' In design mode no interface is created, so acctXfc stays Nothing and Load exits early,
        ' leaving the designer layout untouched.
        If Not IxviLor.ClientGlobals.MIUtils.RunningInDesignMode
            acctXfc = Global.CalmeRia.MIAccountingInterface.CreateAccountingInterface
            If Not acctXfc Is Nothing Then
                rmLocal = acctXfc.rmLocal
                ' Read before InitializeComponent, so the flag is set before any control exists.
                showSOSLTcheckbox = acctXfc.CanUpdateSalesOrderSLTInfo
            End If
        End If

        InitializeComponent()

        Dim thisAsm As Reflection.Assembly = Me.GetType().Assembly
        Dim langStr As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        '############# is this really necessary ????
        rmCommon = New System.Resources.ResourceManager(thisAsm.GetName().Name & ".Res" & langStr, thisAsm)
    End Sub

    ''' <summary>
    ''' Stores the caller's interface and currency manager rather than creating its own, unlike the
    ''' parameterless constructor.
    ''' </summary>
    Public Sub New(ByRef xfc As MIAccountingInterface, ByRef cm As CurrencyManager)
        MyBase.New()

        acctXfc = xfc
        If Not acctXfc Is Nothing Then
            rmLocal = acctXfc.rmLocal
            showSOSLTcheckbox = acctXfc.CanUpdateSalesOrderSLTInfo
        End If

        InitializeComponent()

        Dim thisAsm As Reflection.Assembly = Me.GetType().Assembly
        Dim langStr As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        '############# is this really necessary ????
        rmCommon = New System.Resources.ResourceManager(thisAsm.GetName().Name & ".Res" & langStr, thisAsm)

        Me.ey = cm
    End Sub

    Protected Sub DoOptionsDirty(state As Boolean)
        RaiseEvent OptionsDirty(state)
    End Sub

    Protected Function DoCheckSave() As GallaLio.MIDetailsTemplate.CheckSaveResult
        Dim result As GallaLio.MIDetailsTemplate.CheckSaveResult
        RaiseEvent SaveOptions(result)
        Return result
    End Function

    Public Overridable Sub MultiCurrencyChanged(multiCurSw As Boolean)
        '# override this in the subclass if the program should show/hide Currency field
    End Sub

    Private Sub SaveConfig(key As String, value As String)
        IxviLor.ClientGlobals.MIConfigManager.AppSettings.SetAppsetting(key, value)
    End Sub

    ''' <summary>
    ''' Writes the session-date flag into the current row's option XML and the company value into
    ''' the application settings; the feed switches and vendor are not written here because the
    ''' ValueDataChanged handlers already put them in the row. Returns True on every path that
    ''' completes.
    ''' </summary>
    Public Overridable Function SaveSettings() As Boolean
        '#-----------------------------------------------------------------
        '# these settings may eventually be moved into Xoptions in IXVILOR_Preference table......
        If acctXfc.useWarnPastSessionDate Then
            If chkCheckSessionDate.Visible Then
                Dim drTop As DataRowView = ey.Current
                ' A checked box stores "1" and an unchecked one "0", the same values
                ' AcctModuleChanged and the session-date handler compare with "0".
                If chkCheckSessionDate.ValueData Then
                    IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(drTop, "checkPastSession", "1")
                Else
                    IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(drTop, "checkPastSession", "0")
                End If
            End If
        End If

        '#-----------------------------------------------------------------
        Dim tmp As String
        ' The company value comes from whichever control AcctModuleChanged made visible for this
        ' interface: the list combo or the free-text file name.
        If acctXfc.CanSelectCompanyFromList Then
            tmp = cmbCompanyName.Text
        Else
            tmp = companyFileName.Text
        End If
        If acctXfc.NeedsCredentials Then
            ' With credentials the stored setting is the combined string, not the bare company
            ' name, so anything reading this key has to split it again.
            tmp = MIAccountingInterface.CombineCompanyFileAndCredentials(tmp, acctUserName.Text, acctPassword.Text)
        End If
        ' Saved under the key the interface names, so each accounting module keeps its own company
        ' setting.
        SaveConfig(acctXfc.ConfigFileCompanySettingName, tmp)
        Return True
    End Function

    ''' <summary>
    ''' Reconfigures the panel for the current interface; Load calls it once after filling the
    ''' controls, and being Overridable lets subclasses change the layout. When acctXfc is Nothing
    ''' it changes nothing and still returns True.
    ''' </summary>
    Public Overridable Function AcctModuleChanged() As Boolean
        Dim dr As DataRowView = ey.Current

        If Not acctXfc Is Nothing Then
            MIOPTN_GLFEEDSW.Visible = acctXfc.CanExportSubledger
            MIOPTN_ICFEEDSW.Visible = acctXfc.CanTransferToSales
            MIOPTN_APFEEDSW.Visible = acctXfc.CanInvoicePO AndAlso IxviLor.ClientGlobals.MIPermissions.CheckLicense(3, False, Nothing)
            If acctXfc.useInvoiceNoReference Then
                poBillRefIdType.Visible = false
                poBillRefIdTypeLabel.Visible = false
                ' Forces item 1, shown as "Invoice No.", while the selector is hidden, so this
                ' interface always uses the invoice-number reference.
                poBillRefIdType.Value = 1
            Else
                poBillRefIdType.Visible = acctXfc.CanInvoicePO
                poBillRefIdTypeLabel.Visible = acctXfc.CanInvoicePO
            End If
            mfgVendor.Visible = true
            acctCompanyLabel.Show

            '# mfg vendor refers to the alternate key of a vendor to be selected for open orders
            '# assign a default value when user first works with it.....
            If dr("optStr1").trim.length = 0 Then
                dr.BeginEdit()
                dr("optStr1") = "IxviLor"
                dr.EndEdit()
            End If

            ' Read before the branch; in file mode it is read again once ReadRunningCompanyFile
            ' has succeeded.
            Dim DB As String = acctXfc.companyFileName
            If acctXfc.CanSelectCompanyFromList Then
                btnCompanyBrowse.Visible = acctXfc.CanBrowseCompanyFile
                companyFileName.Hide
                cmbCompanyName.Show
                ' Cleared first so that repeated calls do not add the same company twice.
                cmbCompanyName.Items.Clear
                Dim acctCos As ArrayList = acctXfc.GetCompanies
                For Each s As String In acctCos
                    cmbCompanyName.Items.Add(s, s)
                Next
                ' Set after the list is filled so the stored company can match one of the items.
                cmbCompanyName.Value = DB
            Else
                cmbCompanyName.Hide
                btnCompanyBrowse.Visible = acctXfc.CanBrowseCompanyFile
                companyFileName.Visible = true
                companyFileName.Text = DB
                If companyFileName.Text.Length = 0 Then
                    If acctXfc.ReadRunningCompanyFile Then
                        DB = acctXfc.companyFileName
                        ' The object returned is disposed as soon as the call returns; the empty
                        ' block keeps nothing from it.
                        Using tmp As IDisposable = MIAccountingInterface.CheckMatchingGLAccounts
                        End Using
                        companyFileName.Text = DB
                        ' The file name was filled in by the code rather than typed, so the panel
                        ' is flagged unsaved for the user to confirm.
                        RaiseEvent OptionsDirty(true)
                    End If
                End If
            End If

            If acctXfc.NeedsCredentials Then
                lblUserName.Show
                lblPassword.Show
                acctUserName.Show
                acctPassword.Show
                ' These stored values are what the credential Validated handlers compare against
                ' to decide whether a login test is needed.
                acctUserName.Text = acctXfc.interfaceUserName
                acctPassword.Text = acctXfc.interfacePassword
            Else
                lblUserName.Hide
                lblPassword.Hide
                acctUserName.Hide
                acctPassword.Hide
            End If

            chkCheckSessionDate.Visible = acctXfc.useWarnPastSessionDate
            If chkCheckSessionDate.Visible Then
                ' Any stored value other than "0", such as "1", shows the box checked.
                chkCheckSessionDate.ValueData = (IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("checkPastSession") <> "0")
            End If

        End If
        Return true
    End Function

    Private Sub BrowseCompanies()

        Dim companyItems As ArrayList
        ' A separate interface is created for the row's acctModule and disposed as soon as its
        ' list has been read; the list itself outlives the Using block.
        Using xfc As MIAccountingInterface = MIAccountingInterface.CreateAccountingInterface(CType(CType(ey.Current, DataRowView)("acctModule"), IxviLor.Globals.gAcctModules))
            If xfc Is Nothing Then Exit Sub
            companyItems = xfc.BrowseCompanies
        End Using
        If companyItems Is Nothing Then Exit Sub

        ' Only the items are replaced; the selected value is not set and OptionsDirty is not
        ' raised here.
        cmbCompanyName.Items.Clear
        For Each item As String In companyItems
            cmbCompanyName.Items.Add(item, item)
        Next

    End Sub
    Private Sub btnCompanyBrowse_Click(sender As Object, e As EventArgs) Handles btnCompanyBrowse.Click
        Using xfc As MIAccountingInterface = MIAccountingInterface.CreateAccountingInterface(CType(CType(ey.Current, DataRowView)("acctModule"), IxviLor.Globals.gAcctModules))
            If xfc Is Nothing Then Exit Sub

            If xfc.CanSelectCompanyFromList Then
                ' In list mode browsing only refreshes the combo items; the user's later choice is
                ' picked up by cmbCompanyName_Validated.
                BrowseCompanies
            Else
                Dim tmp As String = xfc.BrowseCompany
                ' A Nothing result leaves both fields and the dirty state as they were.
                If tmp Is Nothing Then Exit Sub

                If companyFileName.Visible Then
                    companyFileName.Text = tmp
                Else
                    cmbCompanyName.Value = tmp
                End If

                ' Compared with the fresh interface's stored company, so picking the already-saved
                ' file changes nothing.
                If tmp <> xfc.companyFileName Then
                    needsLoginTest = true
                    RaiseEvent OptionsDirty(true)
                End If
            End If
        End Using
    End Sub
    Private Sub cmbCompanyName_Validated(sender As Object, e As EventArgs) Handles cmbCompanyName.Validated
        Using xfc As MIAccountingInterface = MIAccountingInterface.CreateAccountingInterface(CType(CType(ey.Current, DataRowView)("acctModule"), IxviLor.Globals.gAcctModules))
            If xfc Is Nothing Then Exit Sub

            If cmbCompanyName.Text <> xfc.companyFileName Then
                needsLoginTest = true
                RaiseEvent OptionsDirty(true)
            End If
        End Using
    End Sub

    Private Sub poBillRefIdType_Validated(sender As Object, e As EventArgs) Handles poBillRefIdType.Validated
        Dim dr As DataRowView = ey.Current
        ' Unlike the company fields, this writes the option XML at once. Example: the stored value
        ' is "0" and the user picks "Invoice No.", so "1" <> "0", "1" is written and the panel is
        ' flagged dirty.
        If poBillRefIdType.Value.ToString <> IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dr, "poInvoiceBillRefType") Then
            IxviLor.ClientGlobals.MIConfigManager.SetOptionXml(dr, "poInvoiceBillRefType", poBillRefIdType.Value.ToString)
            RaiseEvent OptionsDirty(true)
        End If
    End Sub

    Private Sub QBCompanyFile_Validated(sender As Object, e As EventArgs) Handles companyFileName.Validated
        Using xfc As MIAccountingInterface = MIAccountingInterface.CreateAccountingInterface(CType(CType(ey.Current, DataRowView)("acctModule"), IxviLor.Globals.gAcctModules))
            If xfc Is Nothing Then Exit Sub

            If companyFileName.Text <> xfc.companyFileName Then
                needsLoginTest = true
                RaiseEvent OptionsDirty(true)
            End If
        End Using
    End Sub


    Private Sub acctPassword_Validated(sender As Object, e As EventArgs) Handles acctPassword.Validated
        Using xfc As MIAccountingInterface = MIAccountingInterface.CreateAccountingInterface(CType(CType(ey.Current, DataRowView)("acctModule"), IxviLor.Globals.gAcctModules))
            If xfc Is Nothing Then Exit Sub

            If acctPassword.Text <> xfc.interfacePassword Then
                needsLoginTest = true
                RaiseEvent OptionsDirty(true)
            End If
        End Using
    End Sub

    Private Sub acctUserName_Validated(sender As Object, e As EventArgs) Handles acctUserName.Validated
        Using xfc As MIAccountingInterface = MIAccountingInterface.CreateAccountingInterface(CType(CType(ey.Current, DataRowView)("acctModule"), IxviLor.Globals.gAcctModules))
            If xfc Is Nothing Then Exit Sub

            If acctUserName.Text <> xfc.interfaceUserName Then
                needsLoginTest = true
                RaiseEvent OptionsDirty(true)
            End If
        End Using
    End Sub

    Private Sub MIAccountingOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If acctXfc is Nothing then
            exit sub
        end if

        ' get the settings from the current data record and fill in the UI
        Dim dr As DataRowView = ey.Current
        ' If setting ValueData raises ValueDataChanged, those handlers find equal values and leave
        ' the row alone.
        MIOPTN_GLFEEDSW.ValueData = dr("glFeedSw")
        MIOPTN_APFEEDSW.ValueData = dr("apFeedSw")
        MIOPTN_ICFEEDSW.ValueData = dr("icFeedSw")
        mfgVendor.ValueData = dr("optStr1")

        Dim i As String
        i = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dr, "poInvoiceBillRefType")
        ' A zero-length option selects item 0, shown as "PO No.".
        If i.Length = 0
            poBillRefIdType.Value = 0
        Else
            poBillRefIdType.Value = Integer.Parse(i)
        End If

        ' Must run after the controls are filled, because it may replace a blank vendor and set
        ' the company and credential fields.
        AcctModuleChanged
    End Sub
    ''' <summary>
    ''' Only the bill reference type is refreshed each time the panel is shown; the other controls
    ''' keep their current values.
    ''' </summary>
    Private Sub MIAccountingOptions_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If acctXfc is Nothing then
            exit sub
        end if

        Dim dr As DataRowView = ey.Current
        If Me.Visible then
            Dim i As String
            i = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dr, "poInvoiceBillRefType")
            If i.Length = 0
                poBillRefIdType.Value = 0
            Else
                poBillRefIdType.Value = Integer.Parse(i)
            End If
        end if
    End Sub
    Private Sub MIOPTN_GLFEEDSW_ValueDataChanged(sender As Object, e As EventArgs) Handles MIOPTN_GLFEEDSW.ValueDataChanged
        Dim dr As DataRowView = ey.Current

        ' Writes only when the value differs, so no edit is opened when the box already matches
        ' the row; the same pattern is used for the AP, IC and vendor handlers below.
        If MIOPTN_GLFEEDSW.ValueData <> dr("glFeedSw") Then
            dr.BeginEdit()
            dr("glFeedSw") = MIOPTN_GLFEEDSW.ValueData
            dr.EndEdit
        End If
    End Sub
    Private Sub MIOPTN_APFEEDSW_ValueDataChanged(sender As Object, e As EventArgs) Handles MIOPTN_APFEEDSW.ValueDataChanged
        Dim dr As DataRowView = ey.Current

        If MIOPTN_APFEEDSW.ValueData <> dr("apFeedSw") Then
            dr.BeginEdit()
            dr("apFeedSw") = MIOPTN_APFEEDSW.ValueData
            dr.EndEdit
        End If
    End Sub
    Private Sub MIOPTN_ICFEEDSW_ValueDataChanged(sender As Object, e As EventArgs) Handles MIOPTN_ICFEEDSW.ValueDataChanged
        Dim dr As DataRowView = ey.Current

        If MIOPTN_ICFEEDSW.ValueData <> dr("icFeedSw") Then
            dr.BeginEdit()
            dr("icFeedSw") = MIOPTN_ICFEEDSW.ValueData
            dr.EndEdit
        End If
    End Sub
    Private Sub mfgVendor_ValueDataChanged(sender As Object, e As EventArgs) Handles mfgVendor.ValueDataChanged
        Dim dr As DataRowView = ey.Current

        If mfgVendor.ValueData <> dr("optStr1") Then
            dr.BeginEdit()
            dr("optStr1") = mfgVendor.ValueData
            dr.EndEdit
        End If
    End Sub

    Private Sub chkCheckSessionDate_ValueDataChanged(sender As Object, e As EventArgs) Handles chkCheckSessionDate.ValueDataChanged
        Dim dr As DataRowView = ey.Current

        ' Only compares with the stored option and flags the panel dirty; SaveSettings does the
        ' writing. Example: stored "0" and the box is checked, so the second branch raises
        ' OptionsDirty.
        If Not chkCheckSessionDate.ValueData AndAlso (IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dr, "checkPastSession") <> "0") Then
            RaiseEvent OptionsDirty(true)
        ElseIf chkCheckSessionDate.ValueData AndAlso (IxviLor.ClientGlobals.MIConfigManager.GetOptionXML(dr, "checkPastSession") = "0") Then
            RaiseEvent OptionsDirty(true)
        End If
    End Sub
End Class
