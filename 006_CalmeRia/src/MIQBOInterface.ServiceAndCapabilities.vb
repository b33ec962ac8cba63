#Region " Imports "

Imports System.IO
Imports System.Linq
Imports System.ServiceProcess
Imports System.Windows.Forms

Imports Infragistics.Win.UltraWinGrid

Imports CalmeRia.CalvoVan
Imports CalmeRia.CalvoVan.Enums

Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIShowErrors
Imports IxviLor.SharedGlobals

#End Region

Partial Public Class MIQBOInterface
	Inherits MIAccountingInterface

#Region " Class-level Declarations "

#End Region

#Region " Public Functions "

#Region " Installation and Services "

	''' <summary>
	''' Accounting Service install status
	''' </summary>
	''' <returns>boolean value true if the QB service is installed and running. False otherwise.</returns>
	Public Function IsWindowsServiceInstalledAndRunning(Optional ByVal showAlerts As Boolean = True) As Boolean
		' The controller is disposed on every path, including both early False returns.
		Using sc = New ServiceController(ServiceName)
			' An uninstalled service is checked first, so a missing service reports only the
			' not-installed warning and never the not-running one.
			If Not IsWindowsServiceInstalled(sc) Then
				Dim errMsg = MIUtils.MessageReplace(rmLocal, "windowsServiceNotInstalled", ServiceName)
				' The warning row is recorded even when showAlerts is False, so silent callers
				' can still read it from errTable.
				InsertErrRow(errTable, MIERRORTYPE.Warnings, "", errMsg)
				If showAlerts Then
					MessageBox.Show(errMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
				Return False
			ElseIf sc.Status <> ServiceControllerStatus.Running Then
				Dim errMsg = MIUtils.MessageReplace(rmLocal, "windowsServiceNotRunning", ServiceName)
				InsertErrRow(errTable, MIERRORTYPE.Warnings, "", errMsg)
				If showAlerts Then
					MessageBox.Show(errMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
				Return False
			End If
		End Using
		Return True
	End Function

	Public Function IsWindowsServiceInstalled(sc As ServiceController) As Boolean
		Try
			' Length is never negative, so any successful read of ServiceName returns True.
			' The result therefore depends only on whether reading the property throws, which
			' ServiceController does when no service by that name exists.
			If sc.ServiceName.Length >= 0 Then
				Return True
			End If
		Catch ex As Exception

		End Try
		Return False
	End Function

	Public Function IsQBOWindowsServiceInstalled() As Boolean
		Using sc As New ServiceController(ServiceName)
			Return IsWindowsServiceInstalled(sc)
		End Using
	End Function

	Public Function RunQBOInstallHelper(arguments As String) As MIQBOInstallHelper.ReturnCode
		Dim psi = New ProcessStartInfo()
		' The helper is resolved under an CalvoVan folder of the current working
		' directory, not the executable's folder, so changing the working directory changes
		' which helper runs.
		psi.WorkingDirectory = Path.Combine(Directory.GetCurrentDirectory(), "CalvoVan")
		psi.FileName = "QBOInstallHelper.exe"
		psi.Arguments = arguments
		Dim myProcess As Process = Nothing
		Try
			myProcess = MIUtils.OpenFile(psi, False)
			' Blocks the calling thread until the helper exits, because its exit code is the
			' result.
			myProcess.WaitForExit()

			Return CType(myProcess.ExitCode, MIQBOInstallHelper.ReturnCode)
		Catch ex As Exception
			MessageBox.Show("Error: " & ex.Message)
			' On any failure the caller gets the enum's zero value after the message box, not
			' one of the named codes.
			Return 0
		Finally
			If myProcess IsNot Nothing Then
				myProcess.Close()
				myProcess.Dispose()
			End If
		End Try
	End Function


	Public Sub SaveTokenAndCheckAccess(ByVal token As QBOAccessToken,
	                                   Optional ByVal displayErrors As Boolean = True)

		' Encrypt the tokens before saving them to the company's option xml.
		If MIConfigManager.Options Is Nothing AndAlso token.MMCompanyID IsNot Nothing Then
			Dim lic As String = String.Empty
			Using cmp As New MISourceComponent
				cmp.AdminService("", IxviLor.Globals.gAdminOps.GetSysInfo, True)
				' The license is read only when the admin call reported no error rows. If
				' there are rows, lic keeps its empty initial value when the encryption key is
				' derived.
				If cmp.ErrorTable.Rows.Count = 0 Then
					lic = CStr(cmp.AdminDS.Tables(0).Rows(0).Item("baseLicense"))
				End If
			End Using
			Dim optXml As String = DBUtilities.GetoptXml(token.MMCompanyID)

			' Every setting is written into the same in-memory XML string, and nothing is
			' stored until SaveoptXml runs after the last field.
			MIConfigManager.SetOptionXml(QBOOptionSetting.AcctQBOIsConnected.ToString(), token.IsConnected, optXml)
			MIConfigManager.SetOptionXml(QBOOptionSetting.AcctQBOAccessToken.ToString(), _
							MIUtils.EncryptDataAES(token.AccessToken, MIAppSettings.QBOSecurityKey(lic)), optXml)
			MIConfigManager.SetOptionXml(QBOOptionSetting.AcctQBORefreshToken.ToString(), _
							MIUtils.EncryptDataAES(token.RefreshToken, MIAppSettings.QBOSecurityKey(lic)), optXml)
			MIConfigManager.SetOptionXml(QBOOptionSetting.AcctQBORealmID.ToString(), token.Realm, optXml)
			MIConfigManager.SetOptionXml(QBOOptionSetting.AcctQBOTokenIssueDate.ToString(), token.IssueDate, optXml)
			DBUtilities.SaveoptXml(token.MMCompanyID, optXml)
		Else
			saveOptionField(OPTIONXMLFIELD, Nothing)
		End If

		' Runs after the save, so a disconnected token is stored before the cached sites and
		' tax codes and the service client are dropped.
		If Not token.IsConnected Then
			If ContextManager.TempSettings IsNot Nothing Then
				ContextManager.TempSettings.Remove(QBOSites)
				ContextManager.TempSettings.Remove(QBOTaxCodes)
			End If
			_service = Nothing
			LogOff() 'This will force to get a new access token.
			InsertErrRow(errTable, MIERRORTYPE.Errors, "", rmLocal.GetString("qboAccessRevoked"))
			' Errors are cleared only after CheckForErrors reports them, and only when
			' displayErrors is set. Otherwise the revoked-access row stays in errTable for the
			' caller.
			If displayErrors AndAlso CheckForErrors(errTable) Then
				ClearErrors()
			End If
		End If
	End Sub


	''' <summary>
	''' Given a MISession, sets the IPrincipal identity based on its values.
	''' </summary>
	''' <param name="session">MISession object.</param>
	''' <remarks></remarks>
	Public Sub SetIdentityIfNeeded(session As IxviLor.Globals.MISession)

		' No identity is built for a missing session or a session that uses web services.
		If session Is Nothing OrElse session.UseWS Then
			Return
		End If

		' An existing named principal is kept, so only the first call on a thread with an
		' anonymous principal replaces it.
		If String.IsNullOrEmpty(Threading.Thread.CurrentPrincipal.Identity.Name) Then
			' We have to create a string with all the session data.
			Dim identityString = session.sUserId
			' Fields are joined with pipes in a fixed order. For example, user "ann" and org
			' "01" start the string as "ann|01|".
			identityString &= String.Format("|{0}", session.sOrgId)
			identityString &= String.Format("|{0}", session.sLang)
			identityString &= String.Format("|{0}", session.sDllPrefix)
			identityString &= String.Format("|{0}", session.ClientMAC)
			identityString &= String.Format("|{0}", session.sAcctXfcCapabilities)
			' The session time is written as comma-separated parts, for example
			' 2020,3,5,14,7,9, with no zero padding.
			identityString &= String.Format("|{0},{1},{2},{3},{4},{5}", session.dtSession.Year, session.dtSession.Month, session.dtSession.Day,
							session.dtSession.Hour, session.dtSession.Minute, session.dtSession.Second)
			' A null session ID becomes an empty final field, so the field count stays the
			' same.
			identityString &= String.Format("|{0}", If(session.ID, ""))

			Threading.Thread.CurrentPrincipal = New IxviLor.Security.MIPrincipal(New IxviLor.Security.MIIdentity(session.sUserId),
										session.sUserPwd, identityString, String.Empty)
		End If
	End Sub

	''' <summary>
	''' Replaces apostrophe with the escape character to prevent SQL injection in a QBO query.
	''' </summary>
	''' <param name="searchText">The text to modify.</param>
	Public Sub SanitizeQBOSearchString(ByRef searchText As String)
		' Every apostrophe gets a backslash prefix, for example O'Brien becomes O\'Brien. The
		' caller's variable is changed in place through ByRef.
		searchText = searchText.Replace("'", "\'")
	End Sub

	''' <summary>
	''' If this method is called from a non-Windows 7 machine, it will return immediately with the 
	''' 'Windows7NotDetectedReturnCode' .  If on Windows 7, it will check the registry for the presence of 
	''' the keys required keys to enableTLS 1.2. If they are not present, then use the QBOInstallHelper to 
	''' add the keys.
	''' </summary>
	''' <returns>
	''' Windows7NotSPECompliantReturnCode: If machine is already running Windows 7, but does not have SP 1.
	''' ErrorAddingKeysReturnCode: If error occurred when trying to add keys.
	''' KeysAddedReturnCode: If all keys were successfully added.
	''' UpdatedExistingKeyValueReturnCode: If all keys were successfully added and if some keys simply needed their value updated.
	''' Windows7NotDetectedReturnCode: If machine is running OS other than Windows 7.
	''' </returns>
	Public Function CheckWindows7ForQBOCompatibility() As MIQBOInstallHelper.ReturnCode

		If MIOS.GetWindowsVersion() = MIOS.WindowsVersion.Windows7 Then
			' The service-pack text must equal "Service Pack 1" exactly. Any other value,
			' including none, stops the check before the registry is touched.
			If Environment.OSVersion.ServicePack <> "Service Pack 1" Then
				InsertErrRow(errTable, MIERRORTYPE.Errors, "", rmLocal.GetString("Windows7TLSRegistryKeys_SP1required"))
				Return MIQBOInstallHelper.ReturnCode.Windows7NotSPECompliantReturnCode
			End If
			Dim requiredKeys = MIRegistry.RequiredRegistryKeysToEnableTLS12InWindows7SP1
			' The helper runs only if at least one key is missing or has a different value.
			' When every key already matches, the code falls through to
			' Windows7NotDetectedReturnCode.
			If requiredKeys.Any(Function(key) Not MIRegistry.RegistryKeyValueMatches(key)) Then ' As long as one key needs to be updated, run the install helper.
				Dim addedKeys As Integer = 0 ' Will displays messages to the user if this is >= 1. 
				Dim updatedKeys As Integer = 0 ' Will displays messages to the user if this is >= 1. 

				For Each key In requiredKeys ' Try to add or update all the keys whether or not every key needs to be added/updated. 
					' Each key runs a separate helper process, with the hive as its integer
					' value and the path, name and value in quotes. Keys that already match
					' are written again too.
					Dim rc = RunQBOInstallHelper($"SetRegistryKey {CInt(key.ParentHive)} ""{key.SubKeyPath}"" ""{key.KeyName}"" ""{key.KeyValue}""")
					Select Case rc
						Case MIQBOInstallHelper.ReturnCode.KeysAddedReturnCode
							addedKeys += 1
						Case MIQBOInstallHelper.ReturnCode.UpdatedExistingKeyValueReturnCode
							updatedKeys += 1
						Case MIQBOInstallHelper.ReturnCode.ErrorAddingKeysReturnCode
							InsertErrRow(errTable, MIERRORTYPE.Errors, "", rmLocal.GetString("Windows7TLSRegistryKeys_ErrorAddingKeys"))
							' The first failure ends the loop, so keys after it are not
							' attempted.
							Return MIQBOInstallHelper.ReturnCode.ErrorAddingKeysReturnCode
						Case Else
							' No action required.
					End Select
				Next
				' Additions take precedence over updates. For example, results Updated, Added
				' and another code give addedKeys 1 and updatedKeys 1, so KeysAddedReturnCode
				' is returned with only the keys-added warning.
				If addedKeys > 0 Then
					InsertErrRow(errTable, MIERRORTYPE.Warnings, "", rmLocal.GetString("Windows7TLSRegistryKeys_KeysAdded"))
					Return MIQBOInstallHelper.ReturnCode.KeysAddedReturnCode
				ElseIf updatedKeys > 0 Then
					InsertErrRow(errTable, MIERRORTYPE.Warnings, "", rmLocal.GetString("Windows7TLSRegistryKeys_KeysUpdated"))
					Return MIQBOInstallHelper.ReturnCode.UpdatedExistingKeyValueReturnCode
				End If
			End If
		End If

		' Also reached on Windows 7 SP1 when no key needed work, or when no helper run
		' reported an addition or update.
		Return MIQBOInstallHelper.ReturnCode.Windows7NotDetectedReturnCode ' QBO should work, so nothing was changed.
	End Function

	''' <summary>
	''' Records an exception reported by the CalvoVan and closes the connection status.
	''' </summary>
	Public Sub HandleServiceException(exceptionDetails As ExceptionDetails)
		Dim errMsg = MIUtils.MessageReplace(rmLocal, "serviceError", exceptionDetails.ActionAttempted)
		InsertErrRow(errTable, MIERRORTYPE.Errors, "", errMsg, 0, exceptionDetails.Message)
		' The registry check runs only when the earlier conditions already hold, because
		' AndAlso short-circuits. It can write registry keys as a side effect. A
		' Windows7NotDetectedReturnCode result here means the keys were already in place,
		' which is when the extra message is added.
		If MIOS.GetWindowsVersion() = MIOS.WindowsVersion.Windows7 AndAlso exceptionDetails.TypeName = "Intuit.Ipp.Exception.IdsException" AndAlso
		 exceptionDetails.Message = "The Response Stream was null or empty." AndAlso CheckWindows7ForQBOCompatibility() = MIQBOInstallHelper.ReturnCode.Windows7NotDetectedReturnCode Then ' QBO has some issues with Windows 7 TLS. This check displays a custom message.
			InsertErrRow(errTable, MIERRORTYPE.Errors, "", rmLocal.GetString("Windows7TLSRegistryKeys_ErrorAfterKeysExist"))
		End If
		' Runs for every reported exception, whether or not the Windows 7 message was added.
		CloseConnectionStatus()
	End Sub

	Public Overrides Function NeedsCredentials() As Boolean
		Return False
	End Function

#End Region

	Public Overrides Function CanSelectCompanyFromList() As Boolean
		Return False
	End Function

	''' <summary>
	''' Returns the name of the config file to check for QBO company setting.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function ConfigFileCompanySettingName() As String
		Return ""
	End Function

	''' <summary>
	''' Clears the logged-in flag whether or not forceClose is set. SaveTokenAndCheckAccess and
	''' SynchCurrency both use this to end a session.
	''' </summary>
	Public Overrides Sub LogOff(Optional ByVal forceClose As Boolean = False)
		loggedIn = False
		CloseConnectionStatus()
	End Sub

	Public Overrides Function IsAccountingSoftwareInstalled() As Boolean
		'Because this is in the cloud, it's ok to assume it is installed.
		Return True
	End Function

#Region " Settings & Permission functions "

	Public Overrides Function CanReadInventoryReorderLevel() As Boolean
		Return True
	End Function

	Public Overrides Function CanReadInventoryOnSalesOrderLevel() As Boolean
		Return True
	End Function

	''' <summary>
	''' If the accounting solution provides the option to enter sales receipts.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function CanReadSalesReceipts() As Boolean
		Return True
	End Function

	''' <summary>
	''' If the accounting solution provides an option to specify the Location for the sale.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function CanSpecifySalesLocation(Optional ByVal isWebApp As Boolean = False) As Boolean
		Return UsingMultilocationInventory()
	End Function

	''' <summary>
	''' If the accounting solution provides an option to specify the Location for each sales item.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function CanSpecifySalesOrderItemLocations() As Boolean
		Return False
	End Function

	''' <summary>
	''' If the user is allowed to edit the Accounting System Transaction Information in the sales order.
	''' </summary>
	Public Overrides Function CanUpdateSalesOrderSLTInfo() As Boolean
		Return True
	End Function

	Public Overrides Function HasNewSalesOrderConfigUI() As Boolean
		Return isCustomTxnNumbersEnabled()
	End Function

	Public Function UsingMultilocationInventory() As Boolean
		' Reads the option as text, so only the exact value "1" enables multiple locations.
		Return MIConfigManager.GetOptionXML("QBOAllowMultiloc") = "1"
	End Function

	Public Overrides Function UsingMulticurrency() As Boolean
		If _preferences Is Nothing Then
			getPreferences()
		End If
		' False when preferences could not be loaded, so an unreachable company is treated as
		' single-currency.
		Return If(_preferences IsNot Nothing, _preferences.CurrencyPrefs.MultiCurrencyEnabled, False)
	End Function

	Public Overrides Function GetHomeCurrency() As String
		Dim homeCurrencyRef As QBOReferenceType = getHomeCurrencyRef()
		' Falls back to "USD" when the company reports no home-currency reference.
		Return If(homeCurrencyRef Is Nothing, "USD", homeCurrencyRef.Value)
	End Function

	Public Overrides Function AutoSynchCurrency() As Boolean
		Return True
	End Function

	Public Overrides Sub SynchCurrency()
		' LogOn runs only when not already logged on. A failed logon exits before any session
		' or error handling.
		If Not IsLoggedOn AndAlso Not LogOn(False, False) Then
			Return
		End If
		If Not UsingMulticurrency() Then
			' Every exit ends the session. This path logs off explicitly because it is outside
			' the Try.
			LogOff()
			Return
		End If
		Try
			Using sc = New MISourceComponent
				'Set up SC to add / edit Currencies
				Dim c As New MyStructureClass()
				c.TableName = "MICCD"
				c.IsReadOnly = False
				c.PageSize = 0
				c.ImplicitList = ""
				sc.ListCollection.Add(c)
				' A PageSize of 0 with an empty ImplicitList is the setup used here to load
				' MICCD for editing before the currency rows are matched.
				sc.CreateDataSet()

				Dim dt As DataTable = sc.DS.Tables("MICCD")
				'Start with the update of MI based on QBO currencies.
				getCurrencies()
				If _currenciesList Is Nothing Then
					' Returning inside the Try still runs the Finally block, so the session is
					' closed and errors are shown even when no currency list came back.
					Return
				End If
				For Each currency As QBOCompanyCurrency In _currenciesList
					' Rows are matched on currency code through the table's primary key.
					' Unknown codes get a new row with only curId set before the shared
					' updates below.
					Dim drCurrency As DataRow = dt.Rows.Find(currency.Code)
					If drCurrency Is Nothing Then
						drCurrency = dt.NewRow
						drCurrency("curId") = currency.Code
						dt.Rows.Add(drCurrency)
					End If
					' The name is overwritten from the accounting service for both existing
					' and new currencies.
					drCurrency("curName") = currency.Name
					If drCurrency.IsNull("decSep") OrElse String.IsNullOrWhiteSpace(CStr(drCurrency("decSep"))) Then
						' A blank decimal separator is set to "." and an existing one is kept.
						drCurrency("decSep") = "."
					End If
					' The rate is updated only when the service sends one, so a currency
					' without a rate keeps its stored rate.
					If currency.ExchangeRate IsNot Nothing Then
						drCurrency("rate") = currency.ExchangeRate.Rate
					End If
				Next
				' The database update runs only when some row was added or changed.
				If dt.GetChanges IsNot Nothing Then
					sc.Update()
					If sc.ErrorTable.Rows.Count > 0 Then
						errTable.Merge(sc.ErrorTable)
					End If
				End If
			End Using
		Catch ex As Exception
			InsertErrRow(errTable, MIERRORTYPE.Errors, "", rmLocal.GetString("errorGettingCurrencies"), 0, ex.Message)
		Finally
			' Runs on success, on early return and after an exception. It closes the session,
			' shows any collected errors under the currency heading, and then empties
			' errTable.
			LogOff()
			CheckForErrors(errTable, rmLocal.GetString("errorGettingCurrencies"))
			ClearErrors()
		End Try

	End Sub

#End Region

#End Region

#Region " Internal Functions "

	Friend Overrides Function CheckAccountExists(acctNum As String, accountName As String) As Boolean
		' The lookup searches by name, and by account number only when no name is given.
		Dim searchTerm As String = accountName
		If String.IsNullOrEmpty(searchTerm) Then
			searchTerm = acctNum
		End If
		Dim myCheck As List(Of CalvoVan.QBOAccount) = GetAccounts(New List(Of String) From {searchTerm})
		Dim existsInAccounting As Boolean = False
		If myCheck IsNot Nothing Then
			' A match on either a non-empty account number or the name counts, both ignoring
			' case. For example, searching "Rent" with number "6100" matches an account named
			' "rent" that has any number.
			existsInAccounting = myCheck.Exists(Function(x) (Not String.IsNullOrEmpty(x.AcctNum) AndAlso x.AcctNum.Equals(acctNum, StringComparison.InvariantCultureIgnoreCase)) _
																												OrElse x.Name.Equals(accountName, StringComparison.InvariantCultureIgnoreCase))
		End If
		Return existsInAccounting
	End Function

	Public Overrides Function IsAccountTypeValid(ByVal acctType As IxviLor.Globals.gGLAcctTypes) As Boolean
		' The type must pass the base rules and also map to a service account type other than
		' Undefined.
		Return MyBase.IsAccountTypeValid(acctType) AndAlso getAccountingAccountType(acctType) <> AccountTypeEnum.Undefined
	End Function

	Public Overrides Function CreateAccounts(acctGrid As UltraGrid, ByRef useXFC As MIAccountingInterface) As DataTable
		' Without a connection, nothing is created and the current errTable is returned as is.
		If Not IsQBOConnected() Then
			Return errTable
		End If
		Dim activeRow As UltraGridRow

		For Each activeRow In acctGrid.Selected.Rows
			' Only selected rows whose issue text equals the localized "missing account" text
			' are created. Other selected rows are skipped.
			If activeRow.Cells("issue").Value = rmLocal.GetString("accountMissing") Then
				ChangeConnectionStatus(rmLocal.GetString("creatingAccounts"))
				Dim name As String = CStr(activeRow.Cells("name").Value)
				Dim acctId As String = CStr(activeRow.Cells("acctId").Value)
				Dim sbmAcctType = CType(activeRow.Cells("type").Value, IxviLor.Globals.gGLAcctTypes)
				' The usage column is optional in the grid. When it is absent, an empty string
				' goes to the detail-type mapping.
				Dim usage As String = If(activeRow.Cells.Exists("usage"), CStr(activeRow.Cells("usage").Value), String.Empty)

				If String.IsNullOrEmpty(name) Then
					name = acctId
				End If

				' Existence is not checked here, because the grid row already marks the
				' account as missing.
				CreateAccount(acctId, name, sbmAcctType, usage, False)
				' The first error stops creation of the remaining selected rows.
				If errTable.Rows.Count > 0 Then 'If there was an exception while inserting the account, handle it in the background worker thread as well.
					Exit For
				End If

			End If
		Next

		If errTable.Rows.Count = 0 Then
			' The wait for outstanding asynchronous creations happens only after an error-free
			' loop.
			waitForServiceResults(Function() Not _accountCreationInProgress, True)
		End If

		Return errTable
	End Function

	Protected Overrides Sub CreateAccount(acctNum As String, acctName As String, sbmAcctType As IxviLor.Globals.gGLAcctTypes)
		' The single-account path checks existence first and then waits for the service to
		' finish before returning.
		CreateAccount(acctNum, acctName, sbmAcctType, String.Empty, True)
		waitForServiceResults(Function() Not _accountCreationInProgress, True)
	End Sub

	Private Overloads Sub CreateAccount(acctNum As String, acctName As String, sbmAcctType As IxviLor.Globals.gGLAcctTypes, usage As String, checkExists As Boolean)
		Try
			' Stays False when the check is skipped. Otherwise it holds CheckAccountExists'
			' Boolean result, and Not applies to it below.
			Dim accountExists As Object = False
			If checkExists Then
				accountExists = CheckAccountExists(acctNum, acctName)
			End If
			' Any error already in errTable is shown under the create-account heading and
			' blocks the creation. The existence check can add such errors itself.
			If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, rmLocal.GetString("errorCreatingAccount")) AndAlso Not accountExists Then
				Dim parentName As String = Nothing
				' A colon path splits into parent and leaf. For example,
				' "Expenses:Office:Supplies" gives parent "Expenses:Office" and creates the
				' account "Supplies".
				Dim parts As String() = acctName.Split(":"c)
				If parts.Length > 1 Then
					Dim accounts As String() = New String(parts.Length - 2) {}
					For i As Integer = 0 To parts.Length - 2
						accounts(i) = parts(i)
					Next
					parentName = String.Join(":", accounts)
					acctName = parts(parts.Length - 1)
				End If

				Dim maxLength = MIConfigManager.AppSettings.QBOMaximumAccountNameLength
				' Only the leaf name is checked against the configured maximum. An overlong
				' name adds an exception row and sends nothing.
				If acctName.Length > maxLength Then
					Dim sErrorMessage = MIUtils.MessageReplace(rmLocal, "sbmAccountNameTooLong", acctName, CStr(maxLength))
					InsertErrRow(errTable, MIERRORTYPE.Exceptions, "", sErrorMessage)
					Return
				End If

				_totalAccountsToBeCreated += 1
				Dim acct As New QBOAccount() With {
					.Name = acctName,
					.AccountType = getAccountingAccountType(sbmAcctType),
					.AcctNum = If(acctNum, String.Empty),
					.AccountSubType = getAccountingDetailType(sbmAcctType, usage)
				}
				If parentName IsNot Nothing Then
					' The parent is resolved by its full colon path and attached as ParentRef
					' to the new account.
					acct.ParentRef = getAccountRef(parentName)
				End If
				' The request is sent only when the service refresh succeeds. The in-progress
				' flag is set first so the callers' wait sees the pending creation.
				If RefreshService(_service, _callback) Then
					_accountCreationInProgress = True
					_service.CreateAccount(acct)
				End If
			End If
		Catch ex As Exception
			' Any failure adds one generic create-account error. The exception's message is
			' not recorded.
			InsertErrRow(errTable, MIERRORTYPE.Errors, "", rmLocal.GetString("errorCreatingAccount"))
		End Try
	End Sub

#End Region

End Class
