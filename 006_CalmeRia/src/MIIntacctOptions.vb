Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIUtils
Imports IxviLor.ClientGlobals.MIShowErrors
Imports IntacctAPI

''' <summary> Intacct Options control derived from base accounting options. Provides additional UI components and manages Intacct specific options/settings. </summary>
Partial Public Class MIIntacctOptions
    Inherits MIAccountingOptions

#Region "Private Variables"
    ' IntacctService associated with current options dialog
    Private _service As IntacctService

    ' MIIntacctInterface
    Private _interface As MIIntacctInterface

    ' Collection of Intacct entities
    Private _entities As List(Of ExtendedEntityInfo)

    ' Parameters used in Login() function. Should be cached in sync with configuration controls
    Private _staleService As Boolean = True
    ''' <summary>
    ''' _staleService starts True so the first UpdateService call builds a service. _loggedIn is set
    ''' True only by TestConnection and cleared by TestAfterCredentials; while it is False,
    ''' SaveSettings and the multi-entity checkbox stop before calling Intacct.
    ''' </summary>
    Private _loggedIn As Boolean = True
    ''' <summary>
    ''' These cached credentials mirror the credential controls but are updated only in each
    ''' control's Validated handler. Text the user is still typing is not used until the control
    ''' validates.
    ''' </summary>
    Private _userName As String
    Private _password As String
    Private _company As String

    ' Loaded/Saved values for Intacct Options
    Private _isMultiEntity As Boolean
    ''' <summary>
    ''' This is the entity ID chosen in locationIdInput. It is sent in the client login when
    ''' includeLocation is True. While _isMultiEntity is True, an empty value blocks both validation
    ''' and saving.
    ''' </summary>
    Private _locationID As String
    ''' <summary>
    ''' _invAsDemand's CheckedChanged handler keeps this in step with the checkbox, and SaveSettings
    ''' writes it to config.
    ''' </summary>
    Private _considerInvoiceAsDemand As Boolean
    ''' <summary>
    ''' Read once at construction to seed createWarehouseCheck. SaveSettings writes the checkbox
    ''' state directly, not this field.
    ''' </summary>
    Private _createWarehouse As Boolean
    ''' <summary>
    ''' Stays False until the Load handler finishes, so setting _invAsDemand.Checked from the saved
    ''' value does not mark the options dirty.
    ''' </summary>
    Private _interfaceInitialized As Boolean = False

#End Region

#Region "Constructor"
    ''' <summary>Standard constructor for an accounting options object .</summary>
    Public Sub New(ByRef xfc As MIAccountingInterface, ByRef cm As CurrencyManager)
        ' The base constructor runs before InitializeComponent, which sets properties on inherited
        ' controls such as companyFileName and acctPassword rather than creating them.
        MyBase.New(xfc, cm)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Load the localized resources for the current culture
        Dim thisAssem As System.Reflection.Assembly = Me.GetType.Assembly
        ' The resource base name is the assembly name, then IntacctRes, then the uppercased
        ' three-letter ISO language code. An English culture gives IntacctResENG.
        Dim lang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(thisAssem.GetName.Name & ".IntacctRes" & lang, thisAssem)

        ' Initialize Form Context
        _interface = MIIntacctInterface.Instance
        ' Credentials start from the values the shared interface singleton already holds, so the
        ' Load handler can enable the multi-entity checkbox without user input.
        _userName = _interface.interfaceUserName
        _password = _interface.interfacePassword
        _company = _interface.companyFileName

        ' Initialize Locally Cached Options
        _locationID = MIIntacctInterface.ParseConfigSetting("IntacctLocationId")
        ' Config values are stored as text, so booleans are read by comparing to True.ToString,
        ' which is "True". Any other value reads as False.
        _isMultiEntity = MIIntacctInterface.ParseConfigSetting("IntacctMultiEntity") = True.ToString
        _considerInvoiceAsDemand = MIIntacctInterface.ParseConfigSetting("IntacctConsiderInvoiceAsDemand") = True.ToString
        With Me
            ' The warehouse option comes from the option XML of ey's current row, not from the
            ' Intacct config settings above. SaveSettings writes it back to the same place.
            ._createWarehouse = MIConfigManager.GetOptionXML(CType(.ey.Current, DataRowView), "UpdateItemWarehouseOnSalesTransfer", Nothing) = True.ToString
        End With

    End Sub

#End Region

#Region "Initialization"

    ''' <summary> Populates UI components/initializes form based on saved config settings </summary>
    Private Sub MIIntacctOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters here. InitializeInterface positions the controls first, then the
        ' checkboxes take their saved values, and _interfaceInitialized is raised last so these
        ' assignments do not dirty the options.
        Me.Cursor = Cursors.WaitCursor

        ' Initialize UI Components
        InitializeInterface()

        ' Multi-entity can be toggled only when all three credentials are present, because
        ' checking the box starts a connection test that needs them.
        If Not String.IsNullOrEmpty(_userName) AndAlso Not String.IsNullOrEmpty(_password) AndAlso _
                Not String.IsNullOrEmpty(_company) Then
            ' Enable MultiEntity Menu
            multiEntityEnabled.Enabled = True
        End If

        _invAsDemand.Checked = _considerInvoiceAsDemand
        ' Setting this to True raises multiEntityEnabled_CheckedChanged, which may test the
        ' connection and query entities while the form is still loading.
        multiEntityEnabled.Checked = _isMultiEntity

        Me.Cursor = Cursors.Default

        ' From here on, toggling the invoice-as-demand box marks the options dirty.
        _interfaceInitialized = True

    End Sub

    ''' <summary> Provides initial state for controls available on options dialog </summary>
    Private Sub InitializeInterface()
        ' Update Control Layout
        poBillRefIdType.Top = companyFileName.Location.Y
        ' Controls are restacked from top to bottom, each 7 pixels below the bottom of the one
        ' above. poBillRefIdType takes the row companyFileName held, and companyFileName moves
        ' beneath it.
        poBillRefIdTypeLabel.Top = poBillRefIdType.Top

        createWarehouseCheck.Top = poBillRefIdType.Top
        ' Right-aligns the checkbox with a 10 pixel gap from this control's Right edge, on the
        ' same row as poBillRefIdType.
        createWarehouseCheck.Left = Me.Width - (createWarehouseCheck.Width + 10)

        ' Example: with poBillRefIdType at Y 78 and 21 pixels high, companyFileName moves to 78 +
        ' 21 + 7 = 106.
        companyFileName.Top = poBillRefIdType.Location.Y + poBillRefIdType.Height + 7
        acctCompanyLabel.Top = companyFileName.Top

        acctUserName.Top = companyFileName.Location.Y + companyFileName.Height + 7
        lblUserName.Top = acctUserName.Top

        ' User ID and password share one row, both 7 pixels below companyFileName. Their
        ' horizontal positions stay as the designer set them, 142 and 369.
        acctPassword.Top = companyFileName.Location.Y + companyFileName.Height + 7
        lblPassword.Top = acctPassword.Top

        ' The chain runs invoice checkbox, multi-entity checkbox, entity group, then test button.
        ' Moving an earlier control shifts every later one.
        _invAsDemand.Top = acctUserName.Location.Y + acctUserName.Height + 7

        multiEntityEnabled.Top = _invAsDemand.Location.Y + _invAsDemand.Height + 7
        multiEntityGroup.Top = multiEntityEnabled.Location.Y + multiEntityEnabled.Height + 7
        btnIntacctConnTest.Top = multiEntityGroup.Location.Y + multiEntityGroup.Height + 7

        ' Replace labels with Intacct labels
        acctCompanyLabel.Text = "Company ID"
        ' Only the text of the inherited labels changes. The controls behind them are the same
        ' ones the base options use.
        lblUserName.Text = "User ID"

        ' Disable unneeded control
        mfgVendor.Visible = False

        _invAsDemand.Checked = _considerInvoiceAsDemand
        ' The handler is detached while the saved value is applied, so loading does not dirty the
        ' options. It is reattached so later user clicks do.
        RemoveHandler createWarehouseCheck.CheckedChanged, AddressOf createWarehouseCheck_CheckedChanged
        createWarehouseCheck.Checked = _createWarehouse
        AddHandler createWarehouseCheck.CheckedChanged, AddressOf createWarehouseCheck_CheckedChanged
    End Sub

    ''' <summary>Populates MultiEntity UI Components/Initializes controls during login status change or during form load.</summary>
    Private Sub InitializeMultiEntityGroup()
        ' The list is rebuilt only for a multi-entity company with loaded entities; otherwise
        ' existing items are kept. After a rebuild the value is blanked so an entity from an
        ' earlier list cannot remain selected.
        If _isMultiEntity AndAlso Not _entities Is Nothing AndAlso _entities.Count > 0 Then
            locationIdInput.Items.Clear()
            For Each entityInfo As Entity In _entities
                ' Each item stores the entity ID as its value and shows the name as its text, so
                ' locationIdInput.Value yields the ID used for login.
                locationIdInput.Items.Add(entityInfo.ID, entityInfo.Name)
            Next

            ' Reset Location ID value when controls are cleared to avoid setting stale location ID values
            locationIdInput.Value = String.Empty
        End If

        ' Nothing below runs while the box is unchecked, so unchecking never clears the entity
        ' controls here.
        If multiEntityEnabled.Checked Then
            If Not _entities Is Nothing AndAlso _entities.Count > 0 Then
                locationIdInput.Enabled = True
                ' A cached entity is reselected. With none, the user is told how many entities
                ' exist and the drop-down opens to prompt a choice.
                If Not String.IsNullOrEmpty(_locationID) Then
                    locationIdInput.Value = _locationID
                Else
                    MessageBox.Show(MessageReplace(rmLocal, "enterLocationEntity", New String() {_entities.Count.ToString}), rmLocal.GetString("optionsAccountingTitle"))
                    locationIdInput.DropDown()
                End If
                refreshEntitiesButton.Enabled = True
            Else
                ' With no entities loaded, the entity controls are emptied and disabled and the
                ' cached ID is cleared, so a stale ID cannot go into a later login.
                locationIdInput.Items.Clear()
                locationIdInput.Clear()
                locationIdInput.Enabled = False
                _locationID = String.Empty
                refreshEntitiesButton.Enabled = False
            End If
        End If
    End Sub

#End Region

#Region "Options Management"

    ''' <summary>
    ''' OnSave handler for Intacct Accounting Options. Tests Intacct connection and challenges invalid options settings.
    ''' Cancels save process if no connection validated or certain options settings invalid
    ''' </summary>
    ''' <returns>Boolean indicating whether save process should be cancelled.</returns>
    Public Overrides Function SaveSettings() As Boolean
        ' Set focus to control that saves the data and is checked on validation
        Me.Parent.Focus()

        ' True lets the save proceed. Every False path returns before any Intacct setting is
        ' written, and Finally restores the cursor on every path.
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Missing credentials fail at once, without contacting Intacct.
            If String.IsNullOrEmpty(_company) OrElse String.IsNullOrEmpty(_userName) OrElse String.IsNullOrEmpty(_password) Then
                MessageBox.Show(MessageReplace(rmLocal, "connectionUnsuccessful", New String() {rmLocal.GetString("basicAuthFailed")}), _
                rmLocal.GetString("optionsAccountingTitle"))
                Return False
            Else
                ' A silent test runs only when the service is marked stale. A failed test still
                ' shows its message, and the False _loggedIn then stops the save.
                If _staleService Then TestConnection(True)
                ' Refreshes _isMultiEntity from Intacct before the entity check below, so a
                ' company that has become multi-entity forces an entity choice.
                If _loggedIn Then UpdateMultiEntity(True) Else Return False

                ' Handle saving changes to settings
                If (_isMultiEntity AndAlso String.IsNullOrEmpty(_locationID)) Then
                    Dim warningMessage As String = MessageReplace(rmLocal, "userEnterEntity", New String() {companyFileName.Text})
                    MessageBox.Show(warningMessage, rmLocal.GetString("optionsAccountingTitle"))
                    ' Checking the box raises its CheckedChanged handler, which loads the entities
                    ' and opens the entity list for the user.
                    If Not multiEntityEnabled.Checked Then
                        multiEntityEnabled.Checked = True
                    End If
                    Return False
                ElseIf Not MyBase.SaveSettings() Then
                    Return False
                Else
                    ' Update Locally Cached Options
                    MIIntacctInterface.SaveConfigSetting("IntacctLocationId", MIIntacctInterface.BuildConfigSetting(_locationID))
                    ' Booleans are saved as "True" or "False" text, matching the comparisons in
                    ' the constructor.
                    MIIntacctInterface.SaveConfigSetting("IntacctMultiEntity", MIIntacctInterface.BuildConfigSetting(_isMultiEntity.ToString))
                    MIIntacctInterface.SaveConfigSetting("IntacctConsiderInvoiceAsDemand", MIIntacctInterface.BuildConfigSetting(_considerInvoiceAsDemand.ToString))
                    ' The warehouse option is taken straight from the checkbox and written into
                    ' the current row's option XML.
                    MIConfigManager.SetOptionXml(Me.ey.Current, "UpdateItemWarehouseOnSalesTransfer", createWarehouseCheck.Checked.ToString)

                    ' The shared interface receives this form's service only after the base save
                    ' and the config writes succeed.
                    _interface.UpdateService(_service)

                    ' Check for transaction definitions -- present warning if missing
                    Try
                        ' A False result only produces a warning; the save still returns True.
                        If Not _interface.CheckICTransactionDefs() Then

                            ' We didn't find all expected transaction definitions but there were no Intacct errors -- display warning and continue.
                            MessageBox.Show( _
                                rmLocal.GetString("warnMissingIxviLorDefs"), _
                                MessageReplace(rmLocal, "captionInterface", New String() {_company}), _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                        End If

                    Catch e As IntacctResponseException
                        ' A single Intacct error shows its detail plus the missing-definitions
                        ' warning, and the save still succeeds. Zero or several errors show the
                        ' exception message and refuse the save.
                        If e.Errors.Count = 1 Then
                            ' We were unable to query for transaction -- for now, just assume inteface is misconfigured and notify user.
                            MessageBox.Show(
                                e.Errors(0).DescriptionDetail,
                                MessageReplace(rmLocal, "captionInterface", New String() {_company}), _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)

                            ' Notify user of missing definitions
                            MessageBox.Show( _
                                rmLocal.GetString("warnMissingIxviLorDefs"), _
                                MessageReplace(rmLocal, "captionInterface", New String() {_company}), _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                        Else
                            MessageBox.Show(
                                e.Message,
                                MessageReplace(rmLocal, "captionInterface", New String() {_company}), _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                            Return False
                        End If
                    End Try
                End If
            End If

            ' Reached after saving and any definition warnings; every Return inside Try still runs
            ' Finally.
            Return True
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

#End Region

#Region "Testing"
    ''' <summary> Test connection to Intacct using mock information present in fields on options form if provided. </summary>
    Private Sub btnIntacctConnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIntacctConnTest.Click
        TestConnection()
    End Sub

    ''' <summary> Test connection to Intacct using mock information present in fields on options form if provided. </summary>
    ''' <param name="silent"> Boolean value indicating whether test function should be run silently or with UI notifications. </param>
    Private Sub TestConnection(Optional ByVal silent As Boolean = False)
        Dim resultState As Boolean
        Dim connMessage As String

        ' Display connection testing message
        If Not silent Then _interface.ChangeConnectionStatus(rmLocal.GetString("connectionTesting"), 0)

        ' Every outcome ends in Finally, which sets _loggedIn. Failures always show a message box,
        ' even when silent; success is shown only when not silent.
        Try
            ' If any credential is missing, no service is built and the test fails with the
            ' basic-auth message.
            If Not String.IsNullOrEmpty(_userName) AndAlso Not String.IsNullOrEmpty(_password) AndAlso Not String.IsNullOrEmpty(_company) Then

                ' Build IntacctService
                UpdateService()

                ' Test Company ID distinct from UserName/Password strings
                Dim prefResp As CompanyPrefsResponse = _service.Execute(Of CompanyPrefsResponse)(New GetCompanyPrefs("ME"))
                ' The company preferences request checks the company ID. Errors with either of the
                ' two listed numbers are ignored, and any other error fails the test.
                Dim criticalError As Boolean = False

                If prefResp.HasError Then
                    For Each err As IntacctResponseBase.ErrorInfo In prefResp.Errors
                        ' Filter out expected authentication warnings during login that do not indicate invalid Company Name
                        If err.Number <> "PL04000005" AndAlso err.Number <> "BL04000172" Then
                            criticalError = True
                            Exit For
                        End If
                    Next
                End If

                If Not criticalError Then

                    ' If all errors during login attempt are auth (PL0400005) attempt, Company ID validated successfully
                    If _locationID <> String.Empty Then
                        ' The success message names the entity when one is cached; both branches
                        ' count as logged in.
                        resultState = True
                        connMessage = MessageReplace(rmLocal, "connectionSuccessfulWithEntity", New String() {_company, _locationID})
                    Else
                        resultState = True
                        connMessage = MessageReplace(rmLocal, "connectionSuccessful", New String() {_company})
                    End If
                Else
                    resultState = False
                    ' GetErrorString supplies the Intacct error text placed in the failure
                    ' message.
                    connMessage = MessageReplace(rmLocal, "connectionUnsuccessful", New String() {prefResp.GetErrorString()})
                End If

            Else
                resultState = False
                connMessage = MessageReplace(rmLocal, "connectionUnsuccessful", New String() {rmLocal.GetString("basicAuthFailed")})
            End If
        Catch ex As LoginFailedException
            ' Login and Intacct response failures put the exception message in the
            ' connection-failed text. Any other exception uses the unexpected-error text instead.
            resultState = False
            connMessage = MessageReplace(rmLocal, "connectionUnsuccessful", New String() {ex.Message})
        Catch ex As IntacctResponseException
            resultState = False
            connMessage = MessageReplace(rmLocal, "connectionUnsuccessful", New String() {ex.Message})
        Catch ex As Exception
            resultState = False
            connMessage = MessageReplace(rmLocal, "unexpectedError", New String() {ex.Message})
        Finally
            ' Return form state to reflect login success/failure
            If resultState Then
                ' On success the status window is closed only if it was opened, which happens only
                ' when not silent. On failure it is always closed.
                If Not silent Then
                    _interface.CloseConnectionStatus()
                    MessageBox.Show(connMessage, rmLocal.GetString("optionsAccountingTitle"))
                End If
            Else
                _interface.CloseConnectionStatus()
                MessageBox.Show(connMessage, rmLocal.GetString("optionsAccountingTitle"))
            End If
            ' This is the only assignment that can make _loggedIn True.
            _loggedIn = resultState
        End Try
    End Sub

    ''' <summary> Updates IntacctService interface if stale or not yet created. </summary>
    ''' <param name="includeLocation"> Boolean value indicating whether location ID should be included in auth call </param>
    Private Sub UpdateService(Optional ByVal includeLocation As Boolean = True)
        ' Does nothing unless _staleService is set, so includeLocation takes effect only on a
        ' rebuild. A service built one way stays in use until something marks it stale again.
        If _staleService Then
            If Not String.IsNullOrEmpty(_company) AndAlso Not String.IsNullOrEmpty(_userName) AndAlso Not String.IsNullOrEmpty(_password) Then
                ' Update Intacct Service
                Dim licenseNumber As String = String.Empty
                Dim securityKey As String
                Dim controlAuth As ControlAuthentication
                Dim clientAuth As ClientAuthentication

                ' update sdk security key
                Using misc As New IxviLor.Client.MISourceComponent.MISourceComponent
                    misc.AdminService("", IxviLor.Client.MISourceComponent.MISourceComponent.MICommandEnum.miAdminSvc_GetSystemID, True)
                    ' Only the first row's baseLicense is used, and only when the admin call
                    ' reported no error rows.
                    If misc.ErrorTable.Rows.Count = 0 Then licenseNumber = CStr(misc.AdminDS.Tables(0).Rows(0)("baseLicense"))
                End Using

                securityKey = ZenveNor.Client.ZenveNorClient.GetValue(ZenveNor.Client.ZenveNorClient.ReqKey.SRN_IntacctP, licenseNumber)
                ' The stored key is Base64 text and is decoded to a UTF-8 string before being used
                ' for control authentication.
                securityKey = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(securityKey))

                controlAuth = New ControlAuthentication("SENDER_ID_PLACEHOLDER", securityKey)
                If includeLocation Then
                    ' With includeLocation, the cached entity ID goes into the client login so
                    ' requests run in that entity; otherwise the login is at company level.
                    clientAuth = New ClientAuthentication(_userName, _password, _company, _locationID, "")
                Else
                    clientAuth = New ClientAuthentication(_userName, _password, _company, "", "")
                End If

                _service = New IntacctService(controlAuth, clientAuth)
                ' _staleService is cleared only after a successful build. The message branch below
                ' leaves the service stale and _service unchanged.
                _staleService = False
            Else
                MessageBox.Show(MessageReplace(rmLocal, "connectionUnsuccessful", New String() {rmLocal.GetString("basicAuthFailed")}), _
                    rmLocal.GetString("optionsAccountingTitle"))
                Return
            End If
        End If
    End Sub
#End Region

#Region "MultiEntity Management"

    ''' <summary> Prompts user to select a primary entity if multi-entity is enabled. </summary>
    ''' <param name="silent"> Boolean value indicating whether test function should be run silently or with UI notifications. </param>
    Private Sub UpdateMultiEntity(Optional ByVal silent As Boolean = False)
        ' The service is rebuilt only if stale; otherwise the last login is reused, including its
        ' entity.
        UpdateService()

        If Not silent Then
            _interface.ChangeConnectionStatus(rmLocal.GetString("gettingMultiEntityStatus"), 0)
        End If
        Try
            Dim prefResp As CompanyPrefsResponse = _service.Execute(Of CompanyPrefsResponse)(New GetCompanyPrefs("ME"))
            ' An AGREEMENT preference marks the company multi-entity directly. Otherwise the
            ' company counts as multi-entity only when at least one active entity is returned.
            If prefResp.Preferences.ContainsKey("AGREEMENT") Then
                _isMultiEntity = True
            Else
                ' Get list of active entities
                UpdateEntities()
                _isMultiEntity = Not _entities Is Nothing AndAlso _entities.Count > 0
            End If
        Catch ex As IntacctResponseException
            ' Errors are not rethrown. They go into the shared errTable, which callers read with
            ' CheckForErrors, and _isMultiEntity keeps its previous value.
            MIAccountingInterface.InsertErrRow(_interface.errTable, 0, "", rmLocal.GetString("errorGettingMEStatus"), 1, "", "", False)
        Finally
            If Not silent Then
                _interface.CloseConnectionStatus()
            End If
        End Try
    End Sub

    ''' <summary>Reads the active entities defined in Intacct</summary>
    ''' <param name="includeLocation">Boolean indicating whether location ID should be included in Intacct Auth</param>
    Private Sub UpdateEntities(Optional ByVal includeLocation As Boolean = True)
        ' Passing False gives a company-level login, so the entity read is not scoped to the
        ' cached entity. This applies only when the service is stale.
        UpdateService(includeLocation)
        Try
            Dim entitiesResp As ReadEntitiesByQueryResponse = _service.Execute(Of ReadEntitiesByQueryResponse)(New ReadEntitiesByQuery())
            ' On failure _entities keeps its previous list, and the error goes to errTable with
            ' the exception message.
            _entities = entitiesResp.Entities
        Catch ex As IntacctResponseException
            MIAccountingInterface.InsertErrRow(_interface.errTable, 0, "", rmLocal.GetString("errorGettingEntities"), 1, ex.Message, "", False)
        End Try
    End Sub

    ''' <summary>Resets login state after user edits login credentials and updates multi-entity control availability.</summary>
    Private Sub TestAfterCredentials()
        ' Marks the service for rebuild and the login as unverified, so the next save or
        ' multi-entity check runs a fresh connection test.
        _staleService = True
        _loggedIn = False
        If Not String.IsNullOrEmpty(_userName) AndAlso Not String.IsNullOrEmpty(_password) AndAlso Not String.IsNullOrEmpty(_company) Then
            multiEntityEnabled.Enabled = True
        Else
            ' Unchecking here raises multiEntityEnabled_CheckedChanged before the box is disabled.
            multiEntityEnabled.Checked = False
            multiEntityEnabled.Enabled = False
        End If
    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>Manage visibility for shared vendor control</summary>
    Private Sub mfgVendor_VisibleChanged(sender As Object, e As EventArgs) Handles mfgVendor.VisibleChanged
        ' Hides the vendor control again whenever it becomes visible, so it never shows on this
        ' form.
        If mfgVendor.Visible Then mfgVendor.Visible = False
    End Sub

    ''' <summary> Handle Locations ID updates. Update Location Options, cache location ID used in login auth attempts. </summary>
    Private Sub locationIdInput_Validated(sender As Object, e As EventArgs) Handles locationIdInput.Validated
        ' Compares with the cached ID, so validating without a change does nothing. A change marks
        ' the service stale because the entity is part of the login.
        If locationIdInput.Value <> _locationID Then
            _locationID = CStr(locationIdInput.Value)

            ' Mark options dirty if location differs from the saved setting
            If _locationID <> MIConfigManager.AppSettings.GetAppSetting("IntacctLocationId", Nothing) Then
                DoOptionsDirty(True)
            End If
            TestAfterCredentials()
        End If
    End Sub

    ''' <summary>Validates that data provided used to login is present if using multi-entity.</summary>
    Private Sub MIIntacctOptions_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles MyBase.Validating
        ' Cancelling keeps focus on this control until an entity is chosen for a multi-entity
        ' company. SaveSettings makes the same check again.
        If _isMultiEntity AndAlso String.IsNullOrEmpty(_locationID) Then
            Dim warningMessage As String = MessageReplace(rmLocal, "userEnterEntity", New String() {companyFileName.Text})
            MessageBox.Show(warningMessage, rmLocal.GetString("optionsAccountingTitle"))
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Handles test logic for multi-entity checkbox. Checks connection; updates multi-entity status; gets list of entities;
    ''' updates control state.
    ''' </summary>
    Private Sub multiEntityEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles multiEntityEnabled.CheckedChanged
        Me.Cursor = Cursors.WaitCursor

        ' Checking runs a silent connection test if needed, then the multi-entity query. If the
        ' login fails, nothing more happens and the box stays checked.
        If multiEntityEnabled.Checked Then
            If _staleService Then TestConnection(True)

            If _loggedIn Then
                UpdateMultiEntity()

                ' CheckForErrors reads the errTable rows written by UpdateMultiEntity. The errors
                ' are then cleared so they do not resurface on a later check.
                If Not CheckForErrors(_interface.errTable, rmLocal.GetString("errorGettingMEStatus")) Then
                    If _isMultiEntity Then
                        ' Entities may already be loaded, because UpdateMultiEntity calls
                        ' UpdateEntities when no AGREEMENT preference is found.
                        If _entities Is Nothing Then
                            ' Get list of active entities if needed
                            UpdateEntities()
                        End If

                        If Not CheckForErrors(_interface.errTable, rmLocal.GetString("errorGettingEntities")) Then
                            InitializeMultiEntityGroup()
                        Else
                            _interface.ClearErrors()
                        End If
                    Else
                        MessageBox.Show(MessageReplace(rmLocal, "errorNotMultiEntity", New String() {_company}), rmLocal.GetString("optionsAccountingTitle"))
                        ' Unchecking re-enters this handler through the Else branch. There
                        ' _isMultiEntity is False, so only InitializeMultiEntityGroup runs.
                        multiEntityEnabled.Checked = False
                    End If
                Else
                    _interface.ClearErrors()
                End If
            End If

        Else
            ' A multi-entity company cannot be switched off. The box is forced back on, which
            ' re-enters the checked branch, with a warning first when no entity is chosen.
            If _isMultiEntity Then
                If String.IsNullOrEmpty(_locationID) Then
                    MessageBox.Show(MessageReplace(rmLocal, "errorMultiEntity", New String() {_company}), rmLocal.GetString("optionsAccountingTitle"))
                End If
                multiEntityEnabled.Checked = True
            Else
                InitializeMultiEntityGroup()
            End If

        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary> This routine updates our list of locations. </summary>
    Private Sub refreshEntitiesButton_Click(sender As Object, e As EventArgs) Handles refreshEntitiesButton.Click
        ' Preserve the current service
        Dim interimService As IntacctService = _service

        ' Clearing the cached entity and marking the service stale make UpdateEntities(False)
        ' build a company-level login that lists every entity.
        _locationID = String.Empty

        ' Reset refresh triggers
        _staleService = True

        UpdateEntities(False)
        ' The list is repopulated and, with no cached entity, the user is prompted to choose one.
        ' The earlier service is then put back, so the company-level service built for the listing
        ' is dropped.
        InitializeMultiEntityGroup()

        ' Makes sure that we are using an unadulterated service at update time
        _service = interimService
    End Sub

    ''' <summary> Handles revalidation logic when user ID modified </summary>
    Private Sub acctUserName_Validated(sender As Object, e As EventArgs) Handles acctUserName.Validated
        ' A new user ID clears the password, both the cached copy and the box, so this handler
        ' never pairs an old password with a new user.
        If acctUserName.Text <> _userName Then
            _userName = acctUserName.Text
            _password = String.Empty
            acctPassword.Text = String.Empty
            TestAfterCredentials()
        End If
    End Sub

    ''' <summary> Handles revalidation logic when password modified </summary>
    Private Sub acctPassword_Validated(sender As Object, e As EventArgs) Handles acctPassword.Validated
        ' Only a real change invalidates the login; leaving the field unchanged does not force a
        ' retest.
        If acctPassword.Text <> _password Then
            _password = acctPassword.Text
            TestAfterCredentials()
        End If
    End Sub

    ''' <summary>
    ''' Handles revalidation logic when CompanyID/name modified. Update stale Entity data.
    ''' </summary>
    Private Sub companyFileName_Validated(sender As Object, e As EventArgs) Handles companyFileName.Validated
        ' Changing the company invalidates everything tied to it: credentials, multi-entity state,
        ' the entity list and the transaction-definitions flag.
        If companyFileName.Text <> _company Then
            _company = companyFileName.Text

            ' Reset username/password
            _userName = String.Empty
            acctUserName.Text = String.Empty
            _password = String.Empty
            acctPassword.Text = String.Empty

            ' Reset entity status
            _isMultiEntity = False
            _locationID = String.Empty
            _entities = Nothing
            _interface.TransactionDefinitionsFound = False
            ' With entities cleared, this empties and disables the entity controls if the box is
            ' still checked. TestAfterCredentials then unchecks and disables the box, since the
            ' credentials are now empty.
            InitializeMultiEntityGroup()

            ' Reset login status
            TestAfterCredentials()
        End If
    End Sub

    ''' <summary> Handles dirty settings when checkbox is toggled </summary>
    Private Sub createWarehouseCheck_CheckedChanged(sender As Object, e As EventArgs) Handles createWarehouseCheck.CheckedChanged
        ' Every toggle marks the options dirty. InitializeInterface detaches this handler while
        ' applying the saved value, so loading does not.
        DoOptionsDirty(True)
    End Sub

    ''' <summary>
    ''' _considerInvoiceAsDemand follows every change, including the one at load, but the options
    ''' are marked dirty only after Load completes.
    ''' </summary>
    Private Sub _invAsDemand_CheckedChanged(sender As Object, e As EventArgs) Handles _invAsDemand.CheckedChanged
        _considerInvoiceAsDemand = _invAsDemand.Checked
        If _interfaceInitialized Then ' Don't dirty the options when this is first set (around form load time.)
            DoOptionsDirty(True)
        End If
    End Sub

#End Region

End Class
