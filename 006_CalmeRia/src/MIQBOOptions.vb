Imports DesktopIppOAuth2
Imports Infragistics.Win
Imports IxviLor.Client.MIEditControl
Imports IxviLor.ClientGlobals
Imports IxviLor.NetControlLibrary
Imports IxviLor.SharedGlobals
Imports System.IO
Imports System.ServiceModel
Imports System.ServiceProcess

Public Class MIQBOOptions

#Region "Variables"
    ''' <summary>
    ''' Created in the constructor and subscribed to both OAuth events; Dispose removes those
    ''' handlers before disposing it.
    ''' </summary>
    Private _connector As OAuthConnector
    Private ReadOnly _qboXfc As MIQBOInterface
    ''' <summary>
    ''' Raises TokenChanged, CompanyInfoRetrieved, DepartmentsRetrieved and ExceptionThrown, which
    ''' the handlers below turn into saved options and label updates. It is passed to RefreshService
    ''' together with _service.
    ''' </summary>
    Private WithEvents _callback As New CalvoVanRequestCallback

    Private ReadOnly _miSourceComponent1 As IxviLor.Client.MISourceComponent.MISourceComponent

    ''' <summary>
    ''' Stays Nothing until RefreshService fills it. It is reset to Nothing when access is found
    ''' revoked, and Dispose closes it or, if Close throws, aborts it.
    ''' </summary>
    Private _service As CalvoVan.ServiceClient

    ''' <summary>
    ''' Becomes True only after showHideDefaultSiteList has filled the site list. SaveSettings
    ''' writes QBODefaultSite only while this is True, so an unfilled combo never overwrites the
    ''' stored site.
    ''' </summary>
    Private _canSetDefaultSite As Boolean = False
    ''' <summary>
    ''' Set on first paint. Until then the change handlers ignore events, so values assigned while
    ''' the constructor loads settings do not write options or mark the form dirty.
    ''' </summary>
    Private _interfaceInitialized As Boolean = False
    ''' <summary>
    ''' Records whether the dataset had no pending changes before an automatic save. SaveOptionField
    ''' uses it to decide whether to accept all changes and clear the dirty flag.
    ''' </summary>
    Private _formWasClean As Boolean = True
    ''' <summary>
    ''' Resolved from the process's current directory when the control is created, not from the
    ''' executable's folder.
    ''' </summary>
    Private _servicePath As String = IO.Path.Combine(IO.Directory.GetCurrentDirectory, "CalvoVan\\MMQBOWinService.exe")

    Private _mSession As MISession

#End Region

#Region "Sub New / Properties"
    ''' <summary>
    ''' Loading order matters: the designer controls must exist before the saved options are copied
    ''' into them, and _qboXfc must be set before the service status, connection status and tax
    ''' codes are read.
    ''' </summary>
    Public Sub New(ByRef xfc As MIAccountingInterface, ByRef cm As CurrencyManager, ByRef miSrcComponent As IxviLor.Client.MISourceComponent.MISourceComponent, session As MISession)

        MyBase.New(xfc, cm)

        _mSession = session
        Me._miSourceComponent1 = miSrcComponent

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _qboXfc = DirectCast(acctXfc, MIQBOInterface)
        _qboXfc.QBOOptions = Me

        ' Add any initialization after the InitializeComponent() call.
        Call updateQBOServiceStatus()

        Dim dataView As DataRowView = DirectCast(cm.Current, DataRowView)

        Dim setting As String = MIConfigManager.GetOptionXML(dataView, "QBOClassesFromJobs", Nothing)
        ' An unset option counts as checked, because VB compares Nothing equal to an empty string.
        ' Only a stored "0" (or any other value) leaves it unchecked.
        chkJobsToClasses.Checked = setting = "1" OrElse setting = ""

        setting = MIConfigManager.GetOptionXML(dataView, "QBOAllowMultiloc", Nothing)
        chkAllowMultiLoc.Checked = setting = "1"

        Call showHideDefaultSiteList()
        'Default AP Account setting
        apAccount.ValueData = MIConfigManager.GetOptionXML(dataView, "QBAPAccount", Nothing)
        ''''''''' Begin Connector Changes '''''''''
        Dim baseLicense As String = String.Empty

        ' If this call reports any row in ErrorTable, baseLicense stays empty, and the client id
        ' and secret are looked up with an empty key.
        _miSourceComponent1.AdminService("", 21, True)
        If _miSourceComponent1.ErrorTable.Rows.Count = 0 Then
            baseLicense = CStr(_miSourceComponent1.AdminDS.Tables(0).Rows(0)("baseLicense"))
        End If

        Me._connector = New OAuthConnector(MIConfigManager.AppSettings.QBOClientId(baseLicense), MIConfigManager.AppSettings.QBOClientSecret(baseLicense))
        AddHandler Me._connector.IppOAuthSuccessEvent, AddressOf _connector_IppOAuthSuccess
        AddHandler Me._connector.IppOAuthFailureEvent, AddressOf _connector_IppOAuthFailure
        ' The default-site and tax-code properties, and every change handler, read the current
        ' options row through ey.
        ey = cm
        refreshConnectedStatus()
        refreshTaxCodes()
        ' optStr2 holds the company name that _callback_CompanyInfoRetreived saves through
        ' SaveOptionField.
        lblCompanyName.Text = CStr(MIConfigManager.Options("optStr2"))
        ''''''''' End Connector Changes '''''''
    End Sub

    ''' <summary>
    ''' Reads the stored value, not the combo selection, so handlers can compare the two to detect a
    ''' real change.
    ''' </summary>
    Private ReadOnly Property _defaultSite As String
        Get
            Dim view As DataRowView = DirectCast(ey.Current, DataRowView)
            Return MIConfigManager.GetOptionXML(view, "QBODefaultSite", Nothing)
        End Get
    End Property

    Private ReadOnly Property _defaultTaxCodeValue As String
        Get
            Dim view As DataRowView = DirectCast(ey.Current, DataRowView)
            Return MIConfigManager.GetOptionXML(view, "QBODefaultTaxCode", Nothing)
        End Get
    End Property
#End Region

#Region "Saving the data"
    ''' <summary>
    ''' Save is blocked for a company whose country is neither US nor blank when no default tax code
    ''' is stored and the combo offers at least one non-empty code. For example, a company in
    ''' another country with codes loaded but none chosen gets a prompt and focus on the combo, and
    ''' nothing is saved.
    ''' </summary>
    Public Overrides Function SaveSettings() As Boolean
        If Not _qboXfc.CompanyCountryIsUSOrBlank AndAlso String.IsNullOrEmpty(_defaultTaxCodeValue) AndAlso cmbDefaultTaxCode.Items.OfType(Of ValueListItem).Any(Function(item) Not String.IsNullOrEmpty(CStr(item.DataValue))) Then
            MessageBox.Show(rmLocal.GetString("pleaseSelectDefaultTaxCode"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cmbDefaultTaxCode.Focus()
            Return False
        End If

        ' The base options are saved first. If that fails, none of the QBO-specific values below
        ' are written.
        If MyBase.SaveSettings = False Then
            Return False
        End If
        Dim dv As DataRowView = DirectCast(ey.Current, DataRowView)
        If _canSetDefaultSite Then
            MIConfigManager.SetOptionXml(dv, "QBODefaultSite", CStr(cmbDefaultSite.Value))
        End If
        'AP Account
        MIConfigManager.SetOptionXml(dv, "QBAPAccount", CStr(apAccount.ValueData))
        ' Update pushes both the base and QBO option edits in one call, so a failure rolls back
        ' both tables together.
        _miSourceComponent1.Update()
        If MIShowErrors.CheckForErrors(_miSourceComponent1.ErrorTable, Me.Text, True, False, "") Then
            'ok we must rollback the ds here since the below call will also rollback dv (these two are the same)
            _miSourceComponent1.DS.Tables("MIOPTN").RejectChanges()
            _miSourceComponent1.DS.Tables("MIACCT").RejectChanges()
            Return False
        End If
        ' Accepting here marks the dataset clean, so changesHaveBeenSaved returns True afterwards
        ' without prompting.
        _miSourceComponent1.DS.Tables("MIOPTN").AcceptChanges()
        _miSourceComponent1.DS.Tables("MIACCT").AcceptChanges()
        _formWasClean = True
        Return True
    End Function
#End Region

#Region "Custom UI"
    ''' <summary>
    ''' Runs on every paint, but the work is idempotent; its main effect is switching on the change
    ''' handlers after the first draw.
    ''' </summary>
    Private Sub MIQBOOptions_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        Call initializeInterface()
    End Sub

    ''' <summary>
    ''' Requires the helper service to be running and all edits to be saved. Connect only starts the
    ''' sign-in, and the outcome arrives later through the success or failure event.
    ''' </summary>
    Private Sub btnConnectQBO_Click(sender As Object, e As EventArgs) Handles btnConnectQBO.Click
        If Not _qboXfc.IsWindowsServiceInstalledAndRunning(True) Then
            Call updateQBOServiceStatus()
            Exit Sub
        End If

        ' With pending edits the user is asked to save. Declining, cancelling or a failed save
        ' leaves the connection untouched.
        If changesHaveBeenSaved() Then
            _formWasClean = True
            _qboXfc.ChangeConnectionStatus("", 0)
            ' A False result means the connector could not start its local listener, so the status
            ' display opened just above is closed again here.
            If Not _connector.Connect(MIConfigManager.AppSettings.QBOInternalListenerBaseAddress, Nothing) Then
                _qboXfc.CloseConnectionStatus()
                MessageBox.Show(rmLocal.GetString("noListenerPortsAvailable"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The same preconditions as connecting apply. No result is read here; the disconnected case is
    ''' handled in _callback_TokenChanged.
    ''' </summary>
    Private Sub btnRevokeQBOAccess_Click(sender As Object, e As EventArgs) Handles btnRevokeQBOAccess.Click
        If Not _qboXfc.IsWindowsServiceInstalledAndRunning(True) Then
            Call updateQBOServiceStatus()
            Exit Sub
        End If

        If changesHaveBeenSaved() Then
            _formWasClean = True
            _qboXfc.ChangeConnectionStatus("", 0)
            ' RevokeAccess is called only when RefreshService reports success for the service
            ' client.
            If _qboXfc.RefreshService(_service, _callback) Then
                _service.RevokeAccess()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The option XML is updated right away, not at save time. Only the dirty flag waits for
    ''' SaveSettings.
    ''' </summary>
    Private Sub chkJobsToClasses_CheckedChanged(sender As Object, e As EventArgs) Handles chkJobsToClasses.CheckedChanged
        If _interfaceInitialized Then
            Dim view As DataRowView = DirectCast(ey.Current, DataRowView)
            MIConfigManager.SetOptionXml(view, "QBOClassesFromJobs", If(chkJobsToClasses.Checked, "1", "0"))
            DoOptionsDirty(True)
        End If
    End Sub
    ''' <summary>
    ''' Turning multi-location on fills and shows the default-site list. Turning it off hides the
    ''' list; either way the connection labels are redrawn.
    ''' </summary>
    Private Sub chkAllowMultiLoc_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllowMultiLoc.CheckedChanged
        If _interfaceInitialized Then
            Dim view As DataRowView = DirectCast(ey.Current, DataRowView)

            MIConfigManager.SetOptionXml(view, "QBOAllowMultiloc", If(chkAllowMultiLoc.Checked, "1", "0"))
            DoOptionsDirty(True)
            Call showHideDefaultSiteList()
            refreshConnectedStatus()
        End If
    End Sub

    ''' <summary>
    ''' Only marks the form dirty. The selected site is written to the options in SaveSettings.
    ''' </summary>
    Private Sub cmbDefaultSite_ValueChanged(sender As Object, e As EventArgs) Handles cmbDefaultSite.ValueChanged
        If _interfaceInitialized AndAlso cmbDefaultSite.Value <> _defaultSite Then
            DoOptionsDirty(True)
        End If
    End Sub

    ''' <summary>
    ''' The Visible check ignores changes while the combo is hidden for US or blank-country
    ''' companies, such as when refreshTaxCodes fills it.
    ''' </summary>
    Private Sub cmbDefaultTaxCode_ValueChanged(sender As Object, e As EventArgs) Handles cmbDefaultTaxCode.ValueChanged
        If _interfaceInitialized AndAlso cmbDefaultTaxCode.Visible AndAlso cmbDefaultTaxCode.Value <> _defaultTaxCodeValue Then
            Dim view As DataRowView = DirectCast(ey.Current, DataRowView)
            MIConfigManager.SetOptionXml(view, "QBODefaultTaxCode", CStr(cmbDefaultTaxCode.Value))
            DoOptionsDirty(True)
        End If
    End Sub
    ''' <summary>
    ''' The account is compared with the stored value and only marked dirty when it differs; it is
    ''' written in SaveSettings.
    ''' </summary>
    Private Sub apAccount_ValueDataChanged(sender As Object, e As EventArgs) Handles apAccount.ValueDataChanged
        If _interfaceInitialized Then
            Dim dv As DataRowView = DirectCast(ey.Current, DataRowView)
            If apAccount.ValueData <> MIConfigManager.GetOptionXML(dv, "QBAPAccount", Nothing) Then
                DoOptionsDirty(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigning the chosen name to apAccount raises ValueDataChanged, which marks the form dirty
    ''' if the name differs from the stored one.
    ''' </summary>
    Private Sub btnFindAccount_Click(sender As Object, e As EventArgs) Handles btnFindAccount.Click
        Dim mybox As MIAccountingAccountFinder = New MIQBOAccountFinder(0)
        Dim res As DialogResult = mybox.ShowDialog()
        If res = System.Windows.Forms.DialogResult.OK AndAlso mybox IsNot Nothing AndAlso mybox.selectedAccountName IsNot Nothing Then
            Me.apAccount.ValueData = mybox.selectedAccountName
        End If
    End Sub

#End Region

#Region "Helper Functions/Methods"

    ''' <summary>
    ''' Returns False when the user lacks write permission. With pending dataset changes it returns
    ''' the SaveSettings result only if the user answers Yes, and False for No, Cancel or when
    ''' prompting is off. It returns True when nothing is pending.
    ''' </summary>
    Private Function changesHaveBeenSaved(Optional promptUserToSaveChanges As Boolean = True) As Boolean
        If MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.Write, True) = False Then
            Return False
        End If

        If _miSourceComponent1.DS.GetChanges() IsNot Nothing Then
            If promptUserToSaveChanges Then
                If MsgBox(rmLocal.GetString("mustSaveChangesFirst"), MsgBoxStyle.YesNoCancel, rmLocal.GetString("saveChanges")) = MsgBoxResult.Yes Then
                    Return SaveSettings()
                End If
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Hides the company-file controls of the base options and moves the PO bill reference row and
    ''' the extra panel up into the freed space.
    ''' </summary>
    Private Sub initializeInterface()
        'hide controls not supported by quickbooks online
        btnCompanyBrowse.Visible = False
        acctCompanyLabel.Visible = False
        companyFileName.Visible = False
        ' acctCompanyLabel keeps its Top after being hidden, so its position can still be borrowed
        ' here.
        poBillRefIdTypeLabel.Top = acctCompanyLabel.Top
        poBillRefIdType.Top = btnCompanyBrowse.Top
        qboExtraControlsPanel.Top = 74

        _interfaceInitialized = True
    End Sub

    ''' <summary>
    ''' The connect and revoke buttons sit at the same spot in the panel, so exactly one of them is
    ''' shown.
    ''' </summary>
    Private Sub refreshConnectedStatus()
        Dim isConnected As Boolean = _qboXfc.IsQBOConnected(False, False)
        If isConnected Then
            lblConnectedStatus.Text = "Connected"
            lblConnectedStatus.ForeColor = Color.ForestGreen
        Else
            lblCompanyName.Text = ""
            lblConnectedStatus.Text = "Not connected"
            lblConnectedStatus.ForeColor = Color.Red
        End If
        btnConnectQBO.Visible = Not isConnected
        btnRevokeQBOAccess.Visible = isConnected
    End Sub
    ''' <summary>
    ''' For US or blank-country companies the tax-code controls are hidden and nothing else changes.
    ''' Otherwise the clean state is recorded, the combo is filled, and the stored code is chosen if
    ''' it is listed, else the first item. For example, a stored code missing from a three-item list
    ''' selects item 0.
    ''' </summary>
    Private Sub refreshTaxCodes()
        If _qboXfc.CompanyCountryIsUSOrBlank Then
            lblDefaultTaxCode.Hide()
            cmbDefaultTaxCode.Hide()
        Else
            ' Captured before filling the combo, because the selection below can fire ValueChanged
            ' and write the options row.
            _formWasClean = _miSourceComponent1.DS.GetChanges Is Nothing

            _qboXfc.FillTaxCodesCombo(cmbDefaultTaxCode, True)
            Dim currentValue As String = _defaultTaxCodeValue
            If currentValue IsNot Nothing AndAlso cmbDefaultTaxCode.Items.OfType(Of ValueListItem).Any(Function(listItem) listItem.DataValue = currentValue) Then
                cmbDefaultTaxCode.Value = currentValue
            ElseIf cmbDefaultTaxCode.Items.Count > 0 Then
                cmbDefaultTaxCode.SelectedIndex = 0
            End If

            ' An empty selection marks the form dirty, so the missing tax code is raised by
            ' SaveSettings' check.
            If String.IsNullOrEmpty(CStr(cmbDefaultTaxCode.Value)) Then
                DoOptionsDirty(True)
            End If

            lblDefaultTaxCode.Show()
            cmbDefaultTaxCode.Show()
        End If
    End Sub

    ''' <summary>
    ''' If data is given it is first placed in MIConfigManager.Options, and that column is then
    ''' copied into the first MIOPTN row and saved at once.
    ''' </summary>
    Public Sub SaveOptionField(Optional ByVal columnName As String = "optXml", _
                               Optional ByVal data As Object = Nothing)
        If (data IsNot Nothing) Then
            MIConfigManager.Options(columnName) = data
        End If

        _qboXfc.SetIdentityIfNeeded(_mSession)
        Me._miSourceComponent1.DS.Tables("MIOPTN").Rows(0).Item(columnName) = MIConfigManager.Options(columnName)

        ' When the user had no pending edits, the automatic save is accepted and the dirty flag
        ' cleared so the form does not look modified. Otherwise the user's own edits stay pending.
        Me._miSourceComponent1.Update()
        ' if form is clean (there were no previous changes) the the call to Update will cause the DS to have no changeset
        If _formWasClean Then
            Me._miSourceComponent1.DS.AcceptChanges()
            DoOptionsDirty(False)
        End If
    End Sub

    ''' <summary>
    ''' Called from the constructor, after a successful sign-in and when multi-location is toggled.
    ''' </summary>
    Private Sub showHideDefaultSiteList()
        If chkAllowMultiLoc.Checked Then
            _formWasClean = _miSourceComponent1.DS.GetChanges Is Nothing

            acctXfc.FillSalesLocsCombo(cmbDefaultSite, False, chkAllowMultiLoc.Checked)
            Dim defaultSite As String = _defaultSite
            ' The stored site is selected only if the list contains it; otherwise the combo keeps
            ' whatever the fill left selected.
            If defaultSite IsNot Nothing AndAlso cmbDefaultSite.Items.OfType(Of ValueListItem).Any(Function(listItem) listItem.DataValue = defaultSite) Then
                cmbDefaultSite.Value = defaultSite
            End If

            _canSetDefaultSite = True
            lblDefaultSite.Show()
            cmbDefaultSite.Show()
        Else
            lblDefaultSite.Hide()
            cmbDefaultSite.Hide()
        End If
    End Sub

#End Region

#Region "Saving the Refresh Token as the form is showing"

    ''' <summary>
    ''' Builds a connected token stamped with the current UTC time. It then runs the rest on the UI
    ''' thread: the callback gets the token first, and only if RefreshService succeeds is the token
    ''' sent to the service, company info requested and the site list refreshed.
    ''' </summary>
    Private Sub _connector_IppOAuthSuccess(accessToken As String, refreshToken As String, realmId As String)
        Try
            Dim token As New CalvoVan.QBOAccessToken() With {
                .IsConnected = True,
                .Realm = realmId,
                .IssueDate = DateTime.UtcNow,
                .AccessToken = accessToken,
                .RefreshToken = refreshToken}

            Me.Invoke(Sub()
                          _callback.SetQBOTokenInfo(token, False)
                          If _qboXfc.RefreshService(_service, _callback) Then
                              _service.SetAccessToken(token)
                              _service.GetCompanyInfo()
                              showHideDefaultSiteList()
                          End If
                      End Sub)
        Catch ex As Exception
            ' Any exception, including one raised inside the invoked block, becomes a row in the
            ' interface's error table rather than propagating to the connector.
            MIAccountingInterface.InsertErrRow(_qboXfc.errTable, 0, "", rmLocal.GetString("errorSavingAccessToken"), 1, ex.Message, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Closes the status display opened by the connect button. Invoke marshals the call to the UI
    ''' thread.
    ''' </summary>
    Private Sub _connector_IppOAuthFailure()
        Me.Invoke(Sub()
                      _qboXfc.CloseConnectionStatus()
                  End Sub)
    End Sub

    ''' <summary>
    ''' Every token change is saved to the options immediately. When the service reports that it is
    ''' no longer connected, the stored country, company name and cached site and tax-code lists are
    ''' cleared and the service client is dropped before logging off.
    ''' </summary>
    Private Sub _callback_TokenChanged(token As CalvoVan.QBOAccessToken, tokenRefreshed As Boolean) Handles _callback.TokenChanged
        If tokenRefreshed Then
            _formWasClean = _miSourceComponent1.DS.GetChanges Is Nothing
        End If

        If Me.InvokeRequired Then
            ' SaveOptionField touches controls and the dataset, so it is marshalled to the UI
            ' thread when the event arrives on another thread.
            Me.Invoke(Sub() SaveOptionField())
        Else
            SaveOptionField()
        End If

        If Not _qboXfc.IsQBOConnected(False, False) Then
            Dim dv As DataRowView = DirectCast(ey.Current, DataRowView)
            MIConfigManager.SetOptionXml(dv, "QBOCompanyCountry", "")
            SaveOptionField("optStr2", "")
            SaveOptionField()

            If ContextManager.TempSettings IsNot Nothing Then
                ContextManager.TempSettings.Remove("QBOSites")
                ContextManager.TempSettings.Remove("QBOTaxCodes")
            End If

            _service = Nothing
            _qboXfc.LogOff(False)
            MessageBox.Show(rmLocal.GetString("qboAccessRevoked"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        refreshConnectedStatus()

        _qboXfc.CloseConnectionStatus()
    End Sub

    ''' <summary>
    ''' The country and company name are each saved at once. The tax-code list is then rebuilt
    ''' before the status display is closed.
    ''' </summary>
    Private Sub _callback_CompanyInfoRetreived() Handles _callback.CompanyInfoRetrieved
        Dim dv As DataRowView = DirectCast(ey.Current, DataRowView)
        MIConfigManager.SetOptionXml(dv, "QBOCompanyCountry", _callback.CompanyInfo.Country)
        SaveOptionField()
        lblCompanyName.Text = _callback.CompanyInfo.CompanyName
        SaveOptionField("optStr2", lblCompanyName.Text)
        refreshTaxCodes()
        _qboXfc.CloseConnectionStatus()
    End Sub

    ''' <summary>
    ''' The departments received from the service replace the interface's location list.
    ''' </summary>
    Private Sub _callback_DepartmentsRetrieved() Handles _callback.DepartmentsRetrieved
        _qboXfc.LocationsList = _callback.Departments
        _qboXfc.CloseConnectionStatus()
    End Sub

    ''' <summary>
    ''' The service exception details are first added to the error table by HandleServiceException,
    ''' and then shown to the user.
    ''' </summary>
    Private Sub _callback_ExceptionThrown() Handles _callback.ExceptionThrown
        _qboXfc.HandleServiceException(_callback.ExceptionDetails)
        MIShowErrors.CheckForErrors(_qboXfc.errTable, "", True, False, "")
    End Sub

#End Region

#Region "QuickBooks Service Tab 8/2/2014"

    Private Function getBaseAddressWithPort(ByVal baseAddress As String) As String
        Return String.Format("{0}:{1}/", baseAddress, MIConfigManager.AppSettings.QBOListenerStartingPort)
    End Function

    ''' <summary>
    ''' Sets the status label and chooses between the install and start buttons. Not installed shows
    ''' install, stopped shows start, and running shows a green or orange label. Any other state,
    ''' such as pending, leaves the display as it was.
    ''' </summary>
    Private Sub updateQBOServiceStatus()
        Using service As New ServiceController(_qboXfc.ServiceName)
            If Not _qboXfc.IsWindowsServiceInstalled(service) Then
                lblServiceStatus.Text = rmLocal.GetString("QBONotInstalled")
                lblServiceStatus.ForeColor = Color.Red
                startQBOServiceBtn.Visible = False
                installQBOServiceBtn.Visible = True
            Else
                service.Refresh()
                If service.Status = ServiceControllerStatus.Stopped Then
                    lblServiceStatus.Text = rmLocal.GetString("QBOServiceNotRunning")
                    lblServiceStatus.ForeColor = Color.Red
                    startQBOServiceBtn.Visible = True
                    installQBOServiceBtn.Visible = False
                ElseIf service.Status = ServiceControllerStatus.Running Then

                    ' When the two addresses differ as text, both host names are resolved to IPv4
                    ' and compared. So localhost and a name that resolves to the same address
                    ' still count as configured.
                    Try
                        Dim externalUri As String = getBaseAddressWithPort(MIConfigManager.AppSettings.QBOExternalListenerBaseAddress)

                        Dim internalUri As String = getBaseAddressWithPort(MIConfigManager.AppSettings.QBOInternalListenerBaseAddress)

                        If externalUri = internalUri Then
                            lblServiceStatus.Text = rmLocal.GetString("QBOServiceRunning")
                            lblServiceStatus.ForeColor = Color.Green
                        Else
                            Dim externalIpv4Address As String = MIUtils.GetIPv4Address(New Uri(externalUri).Host)
                            Dim internalIpv4Address As String = MIUtils.GetIPv4Address(New Uri(internalUri).Host)

                            If externalIpv4Address = internalIpv4Address Then
                                lblServiceStatus.Text = rmLocal.GetString("QBOServiceRunning")
                                lblServiceStatus.ForeColor = Color.Green
                            Else
                                lblServiceStatus.Text = rmLocal.GetString("QBOServiceRunningHostNotConfigured")
                                lblServiceStatus.ForeColor = Color.Orange
                            End If
                        End If
                    Catch
                        ' A malformed URI or a failed address lookup is reported as a running
                        ' service whose host is not configured.
                        lblServiceStatus.Text = rmLocal.GetString("QBOServiceRunningHostNotConfigured")
                        lblServiceStatus.ForeColor = Color.Orange
                    End Try

                    startQBOServiceBtn.Visible = False
                    installQBOServiceBtn.Visible = True
                End If
            End If
        End Using
    End Sub

    Private Sub startQBOServiceBtn_Click(sender As Object, e As EventArgs) Handles startQBOServiceBtn.Click
        runQBOInstallHelper(String.Format("Start ""{0}""", _qboXfc.ServiceName))
    End Sub

    ''' <summary>
    ''' An existing install is removed first, so installing again also reinstalls. Both runs pass
    ''' the same quoted name, path and address arguments.
    ''' </summary>
    Private Sub installQBOServiceBtn_Click(sender As Object, e As EventArgs) Handles installQBOServiceBtn.Click
        Dim baseAddress As Object = getBaseAddressWithPort(MIConfigManager.AppSettings.QBOInternalListenerBaseAddress).Replace("localhost", "+")

        Using service As New ServiceController(_qboXfc.ServiceName)
            If _qboXfc.IsWindowsServiceInstalled(service) Then
                runQBOInstallHelper(String.Format("Uninstall ""{0}"" ""{1}"" ""{2}""", _qboXfc.ServiceName, _servicePath, baseAddress))
            End If
        End Using

        runQBOInstallHelper(String.Format("Install ""{0}"" ""{1}"" ""{2}""", _qboXfc.ServiceName, _servicePath, baseAddress))
    End Sub

    ''' <summary>
    ''' Every helper run ends by refreshing the service status display.
    ''' </summary>
    Private Sub runQBOInstallHelper(arguments As String)
        Dim result As MIQBOInstallHelper.ReturnCode = _qboXfc.RunQBOInstallHelper(arguments)
        ' For a non-zero code, if the service is installed, the call waits for it to report
        ' Running, for at most the 30 seconds the service control manager itself allows a start;
        ' a service still not running then is shown as such by the refresh below.
        If result <> 0 Then
            Using service As New ServiceController(_qboXfc.ServiceName)
                If _qboXfc.IsWindowsServiceInstalled(service) Then
                    Try
                        service.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
                    Catch ex As System.ServiceProcess.TimeoutException
                    End Try
                End If
            End Using
        End If

        ' Two of the return codes carry a message for the user; any other code shows nothing.
        Select Case result
            Case MIQBOInstallHelper.ReturnCode.Windows7TLSRegistryKeys_KeysAdded
                MessageBox.Show(rmLocal.GetString("Windows7TLSRegistryKeys_KeysAdded"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case MIQBOInstallHelper.ReturnCode.Windows7TLSRegistryKeys_KeysUpdated
                MessageBox.Show(rmLocal.GetString("Windows7TLSRegistryKeys_KeysUpdated"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select

        updateQBOServiceStatus()
    End Sub

#End Region

End Class
