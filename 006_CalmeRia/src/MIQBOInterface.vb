Imports System.ServiceModel
Imports CalmeRia.CalvoVan
Imports CalmeRia.CalvoVan.Enums
Imports MIUIBase.Base
Imports MIUIBase
Imports CalmeRia.CalvoVan.Constants
Imports CalmeRia.CalvoVan.Objects
Imports IxviLor.ClientGlobals

''' <summary>
'''MIQBOInterface serves as IxviLor Manufacturing's interface to QuickBooks Online.
''' </summary>
Partial Public Class MIQBOInterface
  Inherits MIAccountingInterface

  ''' <summary>
  ''' Status window created on demand by OnConnectionStatusChange and hidden, disposed and set to
  ''' Nothing by OnConnectionClosed, so at most one is on screen at a time.
  ''' </summary>
  Private _statusForm As MIConnectStatus

#Region "Private declarations"

#Region "general"

  ''' <summary>
  ''' Duplex client for the local connector service. RefreshService replaces it whenever it is
  ''' Nothing or its channel is not open, and Dispose closes it.
  ''' </summary>
  Private _service As CalmeRia.CalvoVan.ServiceClient

  ''' <summary>
  ''' Receives the service's results as events. initializeService builds the client around it, and
  ''' reinitializeCallback attaches this instance's result handlers to a new one.
  ''' </summary>
  Private WithEvents _callback As CalvoVanRequestCallback

  Public QBOOptions As MIQBOOptions

  ''' <summary>
  ''' Page size used when exporting: 25 records under a debug configuration and 125 otherwise.
  ''' </summary>
  Public MaximumExportRecordsPerPage As Integer = If(MIGlobalUtils.RunningInDebugConfiguration, 25, 125)

  Public MaxRecordsReturnable As Integer = 1000

  Public ServiceName As String = "IxviLor Manufacturing QBO Service"


  Private Const _maxElementIDsPerQuery As UInt16 = 200

  Private Const _elementDelimiter As String = ":"

  Public USACountryCode As String = "US"

  ''' <summary>
  ''' Read from the option XML on every access, with no caching, so a changed option is seen on the
  ''' next read.
  ''' </summary>
  Private ReadOnly Property _defaultSite As String
    Get
      Return IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBODefaultSite")
    End Get
  End Property

  Private ReadOnly Property _defaultTaxCodeValue As String
    Get
            Return IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBODefaultTaxCode")
        End Get

  End Property

  Private ReadOnly Property _companyCountry As String
    Get
      Return IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBOCompanyCountry")
    End Get

  End Property

#End Region

#Region "account"

  ''' <summary>
  ''' The lists and in-progress flags in these regions hold results that arrive through the callback
  ''' events. Dispose clears every list so the next session fetches them again.
  ''' </summary>
  Private _accountCount As Integer

  Private _accountCreationInProgress As Boolean

  Private _totalAccountsToBeCreated As Integer

  Private _totalAccountsCreated As Integer

  Private _allAccountsList As List(Of QBOAccount)

  Public AccountList As List(Of QBOAccount)

#End Region

#Region "journal entry"
  Private _totalJournalEntriesToBePosted As Integer
  Private _totalJournalEntriesPosted As Integer
#End Region

#Region "Class"

  ''' <summary>
  ''' Class creation in progress.
  ''' </summary>
  ''' <remarks></remarks>
  Private _classCreationInProgress As Boolean

  Private _newlyCreatedClass As QBOClass

  Private _classesRetrievalInProgress As Boolean

  Private _classesList As List(Of QBOClass)

#End Region

#Region "CurrencyPrefs"

  'Currency retrieval in progress
  Private _currenciesRetrievalInProgress As Boolean

  Private _currenciesList As List(Of QBOCompanyCurrency)

#End Region

#Region "department (location)"

  Private _locationsRetrievalInProgress As Boolean

  Private _newlyCreatedDepartment As QBODepartment

  Public LocationsList As List(Of QBODepartment)

#End Region

#Region "vendor"

  Private _vendorCreationInProgress As Boolean

  Private _newlyCreatedVendor As QBOVendor

  Private _vendorsRetrievalInProgress As Boolean

  Private _vendorsList As List(Of QBOVendor)

#End Region

#Region "customer"

  Private _customersRetrievalInProgress As Boolean

  Public CustomersList As List(Of QBOCustomer)

#End Region

#Region "Preferences"

  Private _preferencesRetrievalInProgress As Boolean

  Private _preferences As QBOPreferences

#End Region

#Region "Items"

  Private _itemCreationInProgress As Boolean

  Private _newlyCreatedItem As QBOItem

  Private _itemUpdateInProgress As Boolean

  Private _itemsList As List(Of QBOItem)

  Private _itemCount As Integer

#End Region

#Region "VendorCredits"
  Private _newlyCreatedVendorCredit As QBOVendorCredit
  Private _vendorCreditCreationInProgress As Boolean
  Private _vendorCreditsRetrievalInProgress As Boolean
  Private _vendorCreditsList As List(Of QBOVendorCredit)
#End Region


#Region "Bill"

  Private _newlyCreatedBill As QBOBill

  Private _billCreationInProgress As Boolean

  Private _newlyCreatedBillPayment As QBOBillPayment

  Private _billPaymentCreationInProgress As Boolean

  Private _billsRetrievalInProgress As Boolean

  Private _billsList As List(Of QBOBill)
#End Region

#Region "SalesTransactions"

  Private _newlyCreatedSalesTransaction As QBOSalesTransaction
  Private _updatedSalesTransaction As QBOSalesTransaction

  Private _salesTransactionCreationInProgress As Boolean

  Private _salesTransactionCount As Integer

  Private _salesTransactionUpdateInProgress As Boolean

  Private _salesTransactionsList As List(Of QBOSalesTransaction)

#End Region

#Region "Term - Terms of payment - Payment terms"

  Private _termsRetrievalInProgress As Boolean

  Private _termsList As List(Of QBOTerm)

#End Region

#Region "Tax codes"

  Private _taxCodesRetrievalInProgress As Boolean

  Private _taxCodesList As List(Of QBOTaxCode)

#End Region

#End Region


#Region "Public interface implementation"

  ''' <summary>
  ''' Lazy builds the single instance on the first Instance read. Because the constructor is
  ''' private, this is the only way to obtain one.
  ''' </summary>
  Private Shared ReadOnly _instance = New Lazy(Of MIQBOInterface)(Function() New MIQBOInterface)

#Region "Constructors"

  Private Sub New()
    Dim errorInfo As String = ""

    ' Construction is refused with the license check's own error text when the check fails, so no
    ' instance exists without a license.
    If Not (MIPermissions.CheckLicense(29, False, errorInfo)) Then
      Throw New Exception(errorInfo)
    End If

    Dim a As Reflection.Assembly = Me.GetType().Assembly
    ' The resource base name combines the assembly name with the upper-cased three-letter culture
    ' language. For example, an English UI culture gives "eng", so the name becomes the assembly
    ' name followed by ".QBOResENG".
    Dim lang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
    rmLocal = New System.Resources.ResourceManager((a.GetName().Name & ".QBORes" & lang), a)

    ' Runs after rmLocal is assigned, so any error text looked up from here on has a resource
    ' manager.
    InitializeInterface()

  End Sub

#End Region

  ''' <summary>
  ''' Drops every cached result list and shuts down the service. If a normal close throws, the
  ''' channel is aborted instead. _service and _callback end up Nothing, so the next LogOn goes
  ''' through initializeService and builds both again.
  ''' </summary>
  Public Overrides Sub Dispose()

    _allAccountsList = Nothing
    _vendorsList = Nothing
    _itemsList = Nothing
    _vendorCreditsList = Nothing
    _billsList = Nothing
    _salesTransactionsList = Nothing
    _termsList = Nothing
    AccountList = Nothing
    LocationsList = Nothing
    CustomersList = Nothing
    _classesList = Nothing
    _currenciesList = Nothing
    _preferences = Nothing
    _taxCodesList = Nothing
    If (_service IsNot Nothing) Then
      Try
        _service.Close()
      Catch ex As Exception
        _service.Abort()
      End Try
      _service = Nothing
    End If
    _callback = Nothing
    LogOff()
    MyBase.Dispose()
  End Sub

#Region "Public methods and properties"

  ''' <summary>
  ''' The one and only instance of MIQBOInterface for this AppDomain
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared ReadOnly Property Instance() As MIQBOInterface
    Get
      Return _instance.Value
    End Get
  End Property

  ''' <summary>
  ''' Succeeds only when the connector's Windows service is running, the stored connected flag is
  ''' true, and the service client can be reused or rebuilt. Any exception becomes an error row and
  ''' a False result.
  ''' </summary>
  Public Overrides Function LogOn(Optional ByVal multiUser As Boolean = False, Optional ByVal doingRelogin As Boolean = False) As Boolean

    ClearErrors()

    Try
      If IsQBOConnected(True, True) Then
        ' The fields are passed ByRef, so RefreshService can replace them with newly built
        ' objects.
        loggedIn = RefreshService(_service, _callback)
      Else
        loggedIn = False
      End If
    Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("errorConnectingToQBO"), 0, ex.Message)
      loggedIn = False
    End Try

    Return loggedIn

  End Function

  ''' <summary>
  ''' Keeps an open client whose channel is open and whose callback exists. A client that is
  ''' missing, not open or has a faulted channel is rebuilt. An open client with no callback is
  ''' closed first, then rebuilt.
  ''' </summary>
  Public Function RefreshService(ByRef service As CalmeRia.CalvoVan.ServiceClient, ByRef callBack As CalvoVanRequestCallback) As Boolean
    If service Is Nothing Then
      Return initializeService(service, callBack)
    End If
    If service.State <> CommunicationState.Opened OrElse service.InnerChannel.State <>
      CommunicationState.Opened Then
      service.Abort()
      Return initializeService(service, callBack)
    End If

    If callBack Is Nothing Then
      service.Close()
      Return initializeService(service, callBack)
    End If

    Return True
  End Function

  ''' <summary>
  ''' Checks that the OAuth2 endpoints are known, then makes sure a callback exists and asks it for
  ''' an access token. Only with a token does it build the duplex client and give it the token and
  ''' connection data. Returns False when there are no endpoints, no token, or any recorded error;
  ''' the Finally always hides the status window.
  ''' </summary>
  Private Function initializeService(ByRef service As CalmeRia.CalvoVan.ServiceClient, ByRef callback As CalvoVanRequestCallback) As Boolean
    Try
      ChangeConnectionStatus()
      ClearErrors()

      Dim qboManager As New Global.DesktopIppOAuth2.OAuth2Manager()
      ' Without both endpoints the connection data below could not be filled, so it stops here
      ' with an error row.
      If Global.DesktopIppOAuth2.OAuth2Manager.TokenEndpoint Is Nothing OrElse Global.DesktopIppOAuth2.OAuth2Manager.RevokeEndpoint Is Nothing Then
                InsertErrRow(errTable, 0, "", rmLocal.GetString("errorRetrievingQBOEndpoints"))
        Return False
      End If

      If callback Is Nothing Then
        reinitializeCallback(callback)
      End If

      Dim token As CalmeRia.CalvoVan.QBOAccessToken
      token = callback.GetAccessToken()
      ' No stored token means the connection is gone. Clearing optStr2 empties what
      ' InitializeInterface later loads as companyFileName, and removing the cached site and tax
      ' code lists keeps the old company's data from being reused. The callback then receives an
      ' empty token carrying only the current session's organization ID; the ?. yields Nothing
      ' when there is no session.
      If token Is Nothing Then
        saveOptionField("optStr2", "")

        If Not IxviLor.ClientGlobals.ContextManager.TempSettings Is Nothing Then
          IxviLor.ClientGlobals.ContextManager.TempSettings.Remove("QBOSites")
          IxviLor.ClientGlobals.ContextManager.TempSettings.Remove("QBOTaxCodes")
        End If

        callback.SetQBOTokenInfo(New CalmeRia.CalvoVan.QBOAccessToken() With
                                                {.MMCompanyID = CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession)?.sOrgId}, False)
        Return False
      End If
      ' WCF duplex contracts need the callback wrapped in an InstanceContext so that the service
      ' can invoke it.
      Dim cbInstance As New InstanceContext(callback)
      service = New CalmeRia.CalvoVan.ServiceClient(cbInstance)

      service.SetAccessToken(token)

      ' baseLicense stays empty when the admin lookup reports errors, and the client ID and secret
      ' are then looked up with an empty key.
      Dim baseLicense As String = String.Empty
      Using src As New IxviLor.Client.MISourceComponent.MISourceComponent
        src.AdminService("", 21, True)
        If src.ErrorTable.Rows.Count = 0 Then
          baseLicense = CStr(src.AdminDS.Tables(0).Rows(0)("baseLicense"))
        End If
      End Using

      service.SetConnectionData(New QBOConnectionData With {
        .DataBaseUrl = MIConfigManager.AppSettings.QBODataBaseUrl,
        .ClientId = MIConfigManager.AppSettings.QBOClientId(baseLicense),
        .ClientSecret = MIConfigManager.AppSettings.QBOClientSecret(baseLicense),
        .TokenEndpoint = Global.DesktopIppOAuth2.OAuth2Manager.TokenEndpoint,
        .RevokeEndpoint = Global.DesktopIppOAuth2.OAuth2Manager.RevokeEndpoint})
    Catch ex As Exception
      InsertErrRow(errTable, 0, "", rmLocal.GetString("errorConnectingToQBO"), 0, ex.Message)
    Finally
      CloseConnectionStatus()
    End Try

    ' Errors added anywhere above, including in the Catch, are reported here and then cleared, so
    ' a later call starts with an empty error table.
    If MIShowErrors.CheckForErrors(errTable, rmLocal.GetString("errorConnectingToQBO")) Then
      ClearErrors()
      Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' The comparison is by reference and happens before the replacement, so passing this instance's
  ''' own _callback (or Nothing while _callback is also Nothing) counts as resubscribing. Only then
  ''' does the new callback get this instance's result handlers. Any other callback variable gets a
  ''' bare object.
  ''' </summary>
  Private Sub reinitializeCallback(ByRef callback As CalvoVanRequestCallback)

    Dim resubscribing As Boolean = callback Is _callback
    callback = New CalvoVanRequestCallback()
    If resubscribing Then
      With callback
        AddHandler .AccountCreated, AddressOf _callback_AccountCreated
        AddHandler .AccountsRetrieved, AddressOf _callback_AccountsRetrieved
        AddHandler .BatchItemExecuted, AddressOf _callback_BatchItemExecuted
        AddHandler .BillCreated, AddressOf _callback_BillCreated
        AddHandler .BillPaymentCreated, AddressOf _callback_BillPaymentCreated
        AddHandler .BillsRetrieved, AddressOf _callback_BillsRetrieved
        AddHandler .ClassCreated, AddressOf _callback_ClassCreated
        AddHandler .ClassesRetrieved, AddressOf _callback_ClassesRetrieved
        AddHandler .CurrenciesRetrieved, AddressOf _callback_CurrenciesRetrieved
        AddHandler .CustomersRetrieved, AddressOf _callback_CustomersRetrieved
        AddHandler .DepartmentCreated, AddressOf _callback_DepartmentCreated
        AddHandler .DepartmentsRetrieved, AddressOf _callback_DepartmentsRetrieved
        AddHandler .ExceptionThrown, AddressOf _callback_ExceptionThrown
        AddHandler .ItemCreated, AddressOf _callback_ItemCreated
        AddHandler .ItemsRetrieved, AddressOf _callback_ItemsRetrieved
        AddHandler .ItemUpdated, AddressOf _callback_ItemUpdated
        AddHandler .PreferencesRetrieved, AddressOf _callback_PreferencesRetrieved
        AddHandler .SalesTransactionCreated, AddressOf _callback_SalesTransactionCreated
        AddHandler .SalesTransactionsRetrieved, AddressOf _callback_SalesTransactionsRetrieved
        AddHandler .SalesTransactionUpdated, AddressOf _callback_SalesTransactionUpdated
        AddHandler .TaxCodesRetrieved, AddressOf _callback_TaxCodesRetrieved
        AddHandler .TermsRetrieved, AddressOf _callback_TermsRetrieved
        AddHandler .TokenChanged, AddressOf _callback_TokenChanged
        AddHandler .VendorCreated, AddressOf _callback_VendorCreated
        AddHandler .VendorCreditCreated, AddressOf _callback_VendorCreditCreated
        AddHandler .VendorCreditsRetrieved, AddressOf _callback_VendorCreditsRetrieved
        AddHandler .VendorsRetrieved, AddressOf _callback_VendorsRetrieved
      End With
    End If
  End Sub

  ''' <summary>
  ''' Loads the company file name from optStr2 and the default sales location from the
  ''' QBODefaultSite option. initializeService clears optStr2 when no token is found.
  ''' </summary>
  Public Overrides Sub InitializeInterface()

    ClearErrors()

    companyFileName = CStr(MIConfigManager.Options("optStr2"))
    defaultSalesLocId = _defaultSite
  End Sub

  ''' <summary>
  ''' Two names are mapped directly. Any other text goes through Enum.TryParse, which ignores case
  ''' and also accepts numeric text. When parsing fails, Return Nothing gives the enum's default
  ''' (zero) value.
  ''' </summary>
  Public Overrides Function GetSBMAccountType(ByVal qboAccountType As String) As gGLAcctTypes

    Select Case qboAccountType
      Case "CostofGoodsSold"
        Return gGLAcctTypes.atExpense
      Case "AccountsReceivable"
        Return gGLAcctTypes.atReceivable
    End Select

    Dim sbmAccountType As gGLAcctTypes
    If [Enum].TryParse(qboAccountType, True, sbmAccountType) Then
      Return sbmAccountType
    Else
      Return Nothing
    End If

  End Function

  ''' <summary>
  ''' Reverse of GetSBMAccountType for three types: atItems becomes OtherCurrentAsset, which
  ''' GetSBMAccountType does not map back explicitly. Other types are matched by their own enum
  ''' name, and Undefined is returned when there is no match.
  ''' </summary>
  Private Function getAccountingAccountType(sbmAcctType As gGLAcctTypes) As AccountTypeEnum

    Select Case sbmAcctType
      Case gGLAcctTypes.atExpense
        Return AccountTypeEnum.CostofGoodsSold
      Case gGLAcctTypes.atReceivable
        Return AccountTypeEnum.AccountsReceivable
      Case gGLAcctTypes.atItems
        Return AccountTypeEnum.OtherCurrentAsset
    End Select

    Dim acctType As AccountTypeEnum

    If [Enum].TryParse(sbmAcctType.ToString(), True, acctType) Then
      Return acctType
    Else
      Return AccountTypeEnum.Undefined
    End If
  End Function

  ''' <summary>
  ''' Picks the detail (sub) type for an account created from a local type. For labor, the usage
  ''' text must match exactly: "Assembly Control - Raw Mat'l" gives SuppliesMaterials, and any other
  ''' usage gives OtherMiscellaneousServiceCost.
  ''' </summary>
  Private Function getAccountingDetailType(sbmAcctType As gGLAcctTypes, usage As String) As AccountSubTypeEnum
    Select Case sbmAcctType
      Case gGLAcctTypes.atReceivable
        Return AccountSubTypeEnum.AccountsReceivable
      Case gGLAcctTypes.atCash
        Return AccountSubTypeEnum.Checking
      Case gGLAcctTypes.atExpense
        Return AccountSubTypeEnum.SuppliesMaterialsCogs
      Case gGLAcctTypes.atEquity
        Return AccountSubTypeEnum.OwnersEquity
      Case gGLAcctTypes.atFixedAssets
        Return AccountSubTypeEnum.OtherFixedAssets
      Case gGLAcctTypes.atIncome
        Return AccountSubTypeEnum.OtherPrimaryIncome
      Case gGLAcctTypes.atItems
        Return AccountSubTypeEnum.Inventory
      Case gGLAcctTypes.atLongTermLiability
        Return AccountSubTypeEnum.OtherLongTermLiabilities
      Case gGLAcctTypes.atLongTermAssets
        Return AccountSubTypeEnum.OtherLongTermAssets
      Case gGLAcctTypes.atOtherCurrentAssets
        Return AccountSubTypeEnum.OtherCurrentAssets
      Case gGLAcctTypes.atPayable
        Return AccountSubTypeEnum.OtherCurrentLiabilities
      Case gGLAcctTypes.atOutsideProcessing
        Return AccountSubTypeEnum.OtherMiscellaneousExpense
      Case gGLAcctTypes.atOther
        Return AccountSubTypeEnum.OtherMiscellaneousIncome
      Case gGLAcctTypes.atLabor
        Select Case usage
          Case "Assembly Control - Raw Mat'l"
            Return AccountSubTypeEnum.SuppliesMaterials
          Case Else
            Return AccountSubTypeEnum.OtherMiscellaneousServiceCost
        End Select
    End Select

    ' Reached only for types missing from the Select. The local enum name is parsed as a sub-type
    ' name, and Undefined is returned when it does not parse.
    Dim acctType As AccountSubTypeEnum

    If [Enum].TryParse(sbmAcctType.ToString(), True, acctType) Then
      Return acctType
    Else
      Return AccountSubTypeEnum.Undefined
    End If
  End Function

#End Region

  Public Event ConnectionStatusChange As UpdateConnectionStatusHandler

  Public Event ConnectionClosed As ConnectionClosedHander

  ''' <summary>
  ''' Raising the event runs OnConnectionStatusChange, which shows the status window unless silent
  ''' is set.
  ''' </summary>
  Public Sub ChangeConnectionStatus(Optional ByVal message As String = "", Optional ByVal pctComplete As Integer = 0)
    RaiseEvent ConnectionStatusChange(message, pctComplete)
  End Sub

  Public Sub CloseConnectionStatus()
    RaiseEvent ConnectionClosed()
  End Sub

  ''' <summary>
  ''' Creates the window again if it was closed or disposed. On first display it pumps messages and
  ''' sleeps 100 ms so the window can paint before the caller blocks. An empty message only shows
  ''' the window and leaves its text unchanged.
  ''' </summary>
  Private Sub OnConnectionStatusChange(ByVal message As String, ByVal percentComplete As Integer) Handles Me.ConnectionStatusChange
    If silent Then
      Exit Sub
    End If

    If _statusForm Is Nothing OrElse _statusForm.IsDisposed Then
      _statusForm = New MIConnectStatus(Me.InterfaceDisplayName)
    End If
    If Not _statusForm.Visible Then
      _statusForm.Show()
      Application.DoEvents()
      Threading.Thread.Sleep(100)
    End If
    If Not String.IsNullOrEmpty(message) Then
      _statusForm.UpdateStatus(message, percentComplete)
    End If
  End Sub

  ''' <summary>
  ''' Skipped when silent, matching OnConnectionStatusChange, which never creates the window in that
  ''' mode.
  ''' </summary>
  Private Sub OnConnectionClosed() Handles Me.ConnectionClosed
    If silent Then
      Exit Sub
    End If

    If _statusForm IsNot Nothing Then
      _statusForm.Hide()
      _statusForm.Dispose()
      _statusForm = Nothing
    End If
  End Sub

  ''' <summary>
  ''' A blank country counts as US. The comparison is exact and case-sensitive, so "us" returns
  ''' False.
  ''' </summary>
  Public Function CompanyCountryIsUSOrBlank() As Boolean
    Dim countryCode As String = _companyCountry

    Return String.IsNullOrEmpty(countryCode) OrElse countryCode = USACountryCode
  End Function


  ''' <summary>
  ''' Handles call to WCF services that raise events with results.
  ''' </summary>
  ''' <param name="serviceCompletedCondition">Function to evaluate for determining whether the request has completed.</param>
  ''' <remarks></remarks>
  Private Sub waitForServiceResults(ByVal serviceCompletedCondition As System.Func(Of Boolean),
                                    Optional ByVal useTimeout As Boolean = True)
    ' Polls the condition every 100 ms and pumps Windows messages in between, so the UI and
    ' callback events keep running while waiting. With a timeout of 30 seconds, the loop gives up
    ' after 300 polls, when the counter reaches 30000 ms. With useTimeout False, it waits until
    ' the condition becomes true.
    Dim secondsToWaitForServiceResults As Int16
    secondsToWaitForServiceResults = MIConfigManager.AppSettings.QBOSecondsToWaitForServiceResults
    Dim millisecondsCounter As Integer

    Do Until serviceCompletedCondition.Invoke() OrElse
             (useTimeout AndAlso millisecondsCounter / 1000 >=
              secondsToWaitForServiceResults)
      System.Threading.Thread.Sleep(100)
      millisecondsCounter += 100
      System.Windows.Forms.Application.DoEvents()
    Loop

  End Sub

  ''' <summary>
  ''' When the options window is open and the user has write permission, that window saves the
  ''' field. Otherwise the value goes into the in-memory options, but only if data is not Nothing,
  ''' and the current in-memory value is written to the first row of MIOPTN. So a Nothing argument
  ''' writes back the existing value. Both paths end by hiding the status window.
  ''' </summary>
  Private Sub saveOptionField(Optional ByVal columnName As String =
                                      "optXml", Optional ByVal data As Object = Nothing)
    If QBOOptions IsNot Nothing AndAlso Not QBOOptions.IsDisposed AndAlso MIPermissions.CheckPermission(IxviLor.Globals.gPermissions.Write) Then
      QBOOptions.SaveOptionField(columnName, data)
    Else
      If data IsNot Nothing Then
        MIConfigManager.Options(columnName) = data
      End If

      SetIdentityIfNeeded(CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession))
      Using src As New IxviLor.Client.MISourceComponent.MISourceComponent
        Dim configOptionsStructure As New IxviLor.Client.MISourceComponent.MyStructureClass
        With configOptionsStructure
          .TableName = "MIOPTN"
          .IsReadOnly = False
          .PageSize = 1
          ' Write permission is granted just for this update, so the save also works for users
          ' without it.
          .PermissionOverrides = New IxviLor.Globals.gPermissions() {IxviLor.Globals.gPermissions.Write}
        End With
        src.ListCollection.Add(configOptionsStructure)

        src.CreateDataSet()
        ' Only the first row is touched: the page size of 1 loads a single options row.
        src.DS.Tables("MIOPTN").Rows(0).Item(columnName) = MIConfigManager.Options(columnName)
        src.Update()
        src.DS.AcceptChanges()
      End Using
    End If
    CloseConnectionStatus()
  End Sub

  ''' <summary>
  ''' Returns True when posting must stop. The user is asked only if the transaction date is on or
  ''' before the books' close date, and answering No logs a "canceled" error row. When _preferences
  ''' is still Nothing after getPreferences, or no close date is set, posting goes ahead without a
  ''' prompt.
  ''' </summary>
  Private Function checkBookCloseDateBeforePosting(transDate As DateTime) As Boolean
    'Check BookCloseDate
    getPreferences()
    If _preferences IsNot Nothing Then
      If _preferences.AccountingInfoPrefs.BookCloseDateSpecified Then
        Dim bookCloseDate As DateTime = _preferences.AccountingInfoPrefs.BookCloseDate
        If transDate <= bookCloseDate AndAlso
          MessageBox.Show(MIUtils.MessageReplace(rmLocal, "postingBeforeClosingDate", transDate.ToShortDateString(),
                                                 bookCloseDate.ToShortDateString()), "", MessageBoxButtons.YesNo,
                          MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then

          InsertErrRow(errTable, 0, "", rmLocal.GetString("postCanceledByUser"))
          Return True
        End If
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Check if QBO has been connected and not disconnected. Even though the user may have connected to QBO at one point, it is possible for
  ''' the subscription to be completely terminated by QBO. In that case both the Token and Realm IDs are lost, so if we have the IDs, the client
  ''' has been successfully connected at LEAST once, and if they haven't requested a disconnection, we can assume that, from the user's perspective,
  ''' they are "connected" to QBO.
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Function IsQBOConnected(Optional ByVal checkWindowsService As Boolean = True, Optional ByVal showAlerts As Boolean = True) As Boolean
    ' The service check comes first and short-circuits, so a stopped Windows service returns False
    ' before the stored flag is read.
    If checkWindowsService AndAlso Not IsWindowsServiceInstalledAndRunning(showAlerts) Then
      Return False
    Else
      'Check the connection state...even though the Windows Service is running, the user may have disconnected.
      Dim isConnectedString As String = MIConfigManager.GetOptionXML("AcctQBOIsConnected")

      ' An empty flag means not connected. Non-empty text goes through Convert.ToBoolean, which
      ' accepts "True" or "False" in any case and throws on any other text.
      Dim isConnected As Boolean = Not String.IsNullOrEmpty(isConnectedString) AndAlso Convert.ToBoolean(isConnectedString)
      If Not isConnected Then
        ' The status window is hidden before any alert, so the alert does not appear behind it.
        ' The error row is recorded whether or not an alert is shown.
        CloseConnectionStatus()
        Dim connectionMessage As String = rmLocal.GetString("qboNotConnected")
        InsertErrRow(errTable, 2, "", connectionMessage)
        If showAlerts Then
          MessageBox.Show(connectionMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
      End If
      Return isConnected
    End If

  End Function

#End Region

End Class
