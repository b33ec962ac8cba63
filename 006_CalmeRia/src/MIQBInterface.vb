Imports System.EnvironmentVariableTarget
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports DesktopIppOAuth2.OAuth2HttpClient
Imports CalmeRia.MIQBInterface
Imports IxviLor.SharedGlobals.gSharedGlobals
Imports IxviLor.ClientGlobals
Imports SBAIAPI.SBAIV4
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class MIQBInterface
  Inherits MIAccountingInterface

  ''' <summary>
  ''' Keeps one shared connection to a local QuickBooks Desktop company file through QBFC 12 COM
  ''' objects and passes request sets through it for the rest of the accounting integration. LogOn
  ''' opens the session, records which qbXML versions the running QuickBooks supports, builds the
  ''' request set at the highest of them and checks the currency settings. Callers then fill
  ''' msgSetRq, call RequestResponse, and reset it with ClearRequests between calls. RequestResponse
  ''' reconnects once when a COM call fails. The inactivity timer is stopped during logon and during
  ''' each request and restarted afterwards, so it only closes an idle session. Account types are
  ''' mapped in both directions between the two systems' charts of accounts.
  ''' </summary>
  Private Shared QBLastLoggedOutDelay As Double

  ''' <summary>
  ''' Created fresh on every LogOn attempt; RequestResponse reads it, so requests need a prior
  ''' successful LogOn.
  ''' </summary>
  Private sessManager As Interop.QBFC12.QBSessionManager
  ''' <summary>
  ''' Holds the latest response set; RequestResponse returns only its first response.
  ''' </summary>
  Private msgSetRs As Interop.QBFC12.IMsgSetResponse
  ''' <summary>
  ''' Built by a non-relogin LogOn at the highest supported SDK version; a relogin keeps the
  ''' existing object and its queued requests.
  ''' </summary>
  Public msgSetRq As Interop.QBFC12.IMsgSetRequest
  Public QBProdName As String
  ''' <summary>
  ''' The supportsSDK flags are only ever set to True here, by LogOn, from the versions QuickBooks
  ''' reports for the session.
  ''' </summary>
  Public supportsSDK50 As Boolean = False
  Public supportsSDK40 As Boolean = False
  Public supportsSDK80 As Boolean = False
  Public supportsSDK100 As Boolean = False
  Public supportsSDK120 As Boolean = False
  Private isUsingMulticurrency As Boolean = False
  Private checkedMulticurrency As Boolean = False
  Private homeCurrency As String = Nothing
  Private isUsingMultilocationInventory As Boolean = False
  ''' <summary>
  ''' True when no QBW32 or QBW process was running at the moment LogOn started.
  ''' </summary>
  Private loggedInWhileQBClosed As Boolean = False

  ''' <summary>
  ''' The constructor runs on the first read of Instance, and a Lazy built from a factory caches any
  ''' exception it throws, so a failed license check fails every later read too.
  ''' </summary>
  Private Shared ReadOnly _instance = New Lazy(Of MIQBInterface)(Function() New MIQBInterface())
  ''' <summary>
  ''' Returns a thread-safe Lazy instance of the MIQBInterface.
  ''' </summary>
  Public Shared ReadOnly Property Instance As MIQBInterface
    Get
      Return _instance.Value
    End Get
  End Property

  Private Sub New()

    Dim errMsg As String = ""
    If Not IxviLor.ClientGlobals.MIPermissions.CheckLicense(6, False, errMsg) Then
      Throw New Exception(errMsg)
    End If

    ' The resource name is the assembly name plus ".QBRes" plus the upper-cased three-letter
    ' language, e.g. "<assembly>.QBResENG" under an English culture.
    Dim asm As Assembly = Me.GetType.Assembly
    Dim LangName As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
    rmLocal = New System.Resources.ResourceManager(asm.GetName.Name & ".QBRes" & LangName, asm)

    ' The shared delay is seeded with the current elapsed seconds, so the wait loop in LogOn ends
    ' at once unless this value is later raised.
    If QBLastLoggedOutDelay = 0 Then QBLastLoggedOutDelay = IxviLor.ClientGlobals.MIUtils.GetElapsedTimeThisCentury.TotalSeconds

    InitializeInterface()
  End Sub

  Private ReadOnly Property DefaultSite As String
    Get
      Return IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBDefaultSite")
    End Get
  End Property

  Public Shared ReadOnly Property UOfMRefPrefix As String
    Get
      Return "By the "
    End Get
  End Property

  ''' <summary>
  ''' Depends on supportsSDK80, which LogOn sets, so reading this before logging on always gives the
  ''' list without CurrencyRef.
  ''' </summary>
  Public ReadOnly Property VendorFields As String()
    Get
      Dim fields As String()
      If supportsSDK80 Then
        fields = New String() {"Name", "CompanyName", "VendorAddress", "Phone", "Fax", "Contact", "Email", "CurrencyRef", "IsActive"}
      Else
        fields = New String() {"Name", "CompanyName", "VendorAddress", "Phone", "Fax", "Contact", "Email", "IsActive"}
      End If
      Return fields
    End Get
  End Property

  ''' <summary>
  ''' Reads the company file and credentials from app settings and the default sales site from the
  ''' options XML, the same option DefaultSite reads.
  ''' </summary>
  Public Overrides Sub InitializeInterface()
    ClearErrors()
    ParseCompanyFileAndCredentials(GetSBMAppSetting("QBCompanyFile"))
    defaultSalesLocId = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBDefaultSite")
  End Sub

  Public Overrides Function IsAccountingSoftwareInstalled() As Boolean

    ' TempSettings is created here when missing; LogOn expects it to exist.
    If IxviLor.ClientGlobals.ContextManager.TempSettings Is Nothing Then
      IxviLor.ClientGlobals.ContextManager.TempSettings = New Hashtable
    End If

    ' A failure is cached under "QBnotInstalled", so after one failed COM creation this returns
    ' False without trying again.
    If IxviLor.ClientGlobals.ContextManager.TempSettings.ContainsKey("QBnotInstalled") Then Return False
    Try
      ' Creating the session manager fails when the QBFC COM library isn't registered, which is
      ' taken as QuickBooks not being installed.
      Dim sessMgr = New Interop.QBFC12.QBSessionManager
    Catch ex As Exception
      Dim asm As Assembly = Assembly.GetExecutingAssembly
      Dim LangName As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
      rmLocal = New System.Resources.ResourceManager(asm.GetName.Name & ".QBRes" & LangName, asm)
      InsertErrRow(errTable, 0, "", rmLocal.GetString("qbNotInstalled") & ex.Message)
      Dim dummy As Boolean = True
      IxviLor.ClientGlobals.ContextManager.TempSettings.Add("QBnotInstalled", dummy)
      Return False
    End Try
    Return True
  End Function

  Public Overrides Function LogOn(Optional ByVal multiUser As Boolean = False, Optional ByVal doingRelogin As Boolean = False) As Boolean
    ' Short-circuits on the cached failure from IsAccountingSoftwareInstalled or from an earlier
    ' LogOn.
    If IxviLor.ClientGlobals.ContextManager.TempSettings.ContainsKey("QBnotInstalled") Then Return False

    'stop the inactivity timer so that it does not try to close the account while we are logging on
    IxviLor.ClientGlobals.MIUtils.StopAccountingIntegrationInactivityTimer()

    If MyBase.LogOn(multiUser, doingRelogin:=False) Then Return True 'base method logs on. If already logged on, return true
    'go through trial provider connection to create a QBXML session manager
    Dim WasBlank As Boolean = (companyFileName.Length = 0)
    Using cs As New MIConnectStatus(InterfaceDisplayName)
      If Not silent Then cs.Show()
      Application.DoEvents()
      ' Spins, pumping messages, until the elapsed seconds reach QBLastLoggedOutDelay.
      While IxviLor.ClientGlobals.MIUtils.GetElapsedTimeThisCentury.TotalSeconds < QBLastLoggedOutDelay
        Application.DoEvents()
      End While
      Try
        sessManager = New Interop.QBFC12.QBSessionManager
      Catch ex As Exception
        InsertErrRow(errTable, 0, "", rmLocal.GetString("qbNotInstalled"))
        CloseSession()
        If Not silent Then cs.Hide()
        IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True)
        Dim dummy As Boolean = True
        IxviLor.ClientGlobals.ContextManager.TempSettings.Add("QBnotInstalled", dummy)
        Return False
      End Try
      Try

        Try
          'there does not seem to be a reliable way to check whether we logged in while QB was closed.
          Dim qbWins = System.Diagnostics.Process.GetProcessesByName("QBW32")
          Dim qbWinW = System.Diagnostics.Process.GetProcessesByName("QBW")
          loggedInWhileQBClosed = qbWins.Count + qbWinW.Count < 1
        Catch ex As Exception
          loggedInWhileQBClosed = False
        End Try

        ' Connects to the local QuickBooks Desktop; with an empty companyFileName, BeginSession
        ' uses whichever company file QuickBooks has open.
        sessManager.OpenConnection2("IxviLor.SBM", "IxviLor Mfg.", Interop.QBFC12.ENConnectionType.ctLocalQBD)
        If multiUser Then
          ' Multi-user mode is forced only when requested; otherwise the file is used in whatever
          ' mode it is already open.
          sessManager.BeginSession(companyFileName, Interop.QBFC12.ENOpenMode.omMultiUser)
        Else
          sessManager.BeginSession(companyFileName, Interop.QBFC12.ENOpenMode.omDontCare)
        End If
        'determine what versions of qbXML are supported by the local version of QuickBooks
        For Each thisVersion In sessManager.QBXMLVersionsForSession()
          If thisVersion = "12.0" Then
            supportsSDK120 = True
          ElseIf thisVersion = "10.0" Then
            supportsSDK100 = True
          ElseIf thisVersion = "8.0" Then
            supportsSDK80 = True
          ElseIf thisVersion = "5.0" Then
            supportsSDK50 = True
          ElseIf thisVersion = "4.0" Then
            supportsSDK40 = True
          End If
        Next
        ' 4.0 is the minimum accepted; e.g. a product reporting only "2.0" and "3.0" sets no flag
        ' and is refused here.
        If Not supportsSDK40 Then
          'we refuse to log in if this version doesn't support at least SDK4.0.
          InsertErrRow(errTable, 0, "", rmLocal.GetString("qbVersionNotSupported"))
          CloseSession()
          IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True)
          Return False
        End If
        ' Replaces the configured name with the path QuickBooks reports for the open file.
        companyFileName = sessManager.GetCurrentCompanyFileName()

        ' A relogin from RequestResponse skips this block so the caller's pending requests in
        ' msgSetRq are not cleared.
        If Not doingRelogin Then
          'get qb product name through SDK
          If supportsSDK120 Then
            ' The highest supported version wins, e.g. a product reporting "8.0" and "10.0" gets a
            ' 10.0 request set.
            msgSetRq = sessManager.CreateMsgSetRequest("US", 12, 0)
          ElseIf supportsSDK100 Then
            msgSetRq = sessManager.CreateMsgSetRequest("US", 10, 0)
          ElseIf supportsSDK80 Then
            msgSetRq = sessManager.CreateMsgSetRequest("US", 8, 0)
          ElseIf supportsSDK50 Then
            msgSetRq = sessManager.CreateMsgSetRequest("US", 5, 0)
          Else
            msgSetRq = sessManager.CreateMsgSetRequest("US", 4, 0)
          End If

          msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
          msgSetRq.AppendHostQueryRq()
          ' Status is not checked, so a host query that answers with a warning still yields the
          ' product name.
          Dim response As Interop.QBFC12.IResponse = RequestResponse(False)
          If Not response Is Nothing Then
            Dim hostRs As Interop.QBFC12.IHostRet = response.Detail
            QBProdName = hostRs.ProductName.GetValue
          End If
          msgSetRq.ClearRequests()
          msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
        End If
        ' Set before the currency checks, so a currency mismatch is reported to the user but the
        ' logon still succeeds and returns True.
        loggedIn = True

        If UsingMulticurrency AndAlso Not IxviLor.ClientGlobals.MIConfigManager.Options("multiCurSw") Then
          InsertErrRow(errTable, 0, "", rmLocal.GetString("inconsistentMulticurrency"))
          If Not silent Then cs.Hide()
          IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True)
        ElseIf UsingMulticurrency AndAlso IxviLor.ClientGlobals.MIConfigManager.Options("homeCur") <> GetHomeCurrency() Then
          InsertErrRow(errTable, 0, "", rmLocal.GetString("inconsistentHomeCurrency"))
          cs.Hide()
          IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True)
        End If
      Catch ex As Exception
        ' QuickBooks error text is matched by lower-cased prefix, and only when no company file
        ' name is known; the localized messages chosen here are the ones ReadRunningCompanyFile
        ' compares against.
        If companyFileName = "" And ex.Message.ToLower.StartsWith("if quickbooks is not running") Then
          InsertErrRow(errTable, 0, "", rmLocal.GetString("noCompanyFileAndQBNotRunning"))
        ElseIf companyFileName = "" And ex.Message.ToLower.StartsWith("could not start quickbooks") Then
          InsertErrRow(errTable, 0, "", rmLocal.GetString("noCompanyFileAndQBNotRunning"))
        ElseIf companyFileName = "" And ex.Message.ToLower.StartsWith("the quickbooks company data file is currently open in a mode other than the one specified") Then
          InsertErrRow(errTable, 0, "", rmLocal.GetString("qbCompanyOpenInWrongMode"))
        Else
          InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & ex.Message)
        End If
        ' Every failure path releases the partly opened session before returning False.
        CloseSession()
        If Not silent Then
          cs.Hide()
          IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True)
        End If
        Return False
      End Try
      cs.Hide()
    End Using
    ' Only the first successful logon without a configured file writes the setting; failures while
    ' saving are ignored because the logon has already succeeded.
    If WasBlank Then
      Try
        companyFileName = sessManager.GetCurrentCompanyFileName()
        IxviLor.ClientGlobals.MIConfigManager.AppSettings.SetAppsetting("QBCompanyFile", companyFileName)
      Catch ex As Exception
        'no action needed
      End Try
    End If

    'current incarnation of the IxviLor Mfg. interface does not need the company file name.
    'we are allowed to log in without it.
    Return True
  End Function

  ''' <summary>
  ''' Without forceClose the session stays open and the restarted inactivity timer closes it later,
  ''' so repeated calls reuse one connection.
  ''' </summary>
  Public Overrides Sub LogOff(Optional forceClose As Boolean = False)
    If forceClose Then
      CloseSession()
    Else
      IxviLor.ClientGlobals.MIUtils.ResetAccountingIntegrationInactivityTimer()
    End If
  End Sub

  ''' <summary>
  ''' Returns Nothing on cancel and leaves companyFileName unchanged; the caller decides whether to
  ''' store the chosen path.
  ''' </summary>
  Public Overloads Overrides Function BrowseCompany() As String
    Dim ofDlg As New OpenFileDialog
    ofDlg.FileName = companyFileName
    ofDlg.Filter = rmLocal.GetString("companyFileFilter")
    ofDlg.DefaultExt = ".QBW"
    ofDlg.CheckFileExists = True
    If ofDlg.ShowDialog = DialogResult.Cancel Then Return Nothing
    Return ofDlg.FileName
  End Function

  ''' <summary>
  ''' These capability answers are fixed for QuickBooks regardless of version or session state.
  ''' </summary>
  Public Overrides Function CanReadInventoryReorderLevel() As Boolean
    Return True
  End Function
  Public Overrides Function CanReadInventoryOnSalesOrderLevel() As Boolean
    Return True
  End Function
  Public Overrides Function CanInvoiceTaxes() As Boolean
    Return True
  End Function

  Public Overrides Function CanCreateSalesOrders() As Boolean
    Return True
  End Function
  Public Overrides Function CanReadSalesEstimates() As Boolean
    Return True
  End Function
  Public Overrides Function CanReadSalesReceipts() As Boolean
    Return True
  End Function
  Public Overrides Function CanReadCustomers() As Boolean
    Return True
  End Function
  ''' <summary>
  ''' Sales locations are offered only when the company file uses multi-location inventory.
  ''' </summary>
  Public Overrides Function CanSpecifySalesLocation(Optional ByVal isWebApp As Boolean = False) As Boolean
    Return UsingMultilocationInventory(isWebApp)
  End Function
  Public Overrides Function CanSpecifySalesOrderItemLocations() As Boolean
    Return UsingMultilocationInventory(False)
  End Function
  Public Overrides Function CanSpecifySOLines() As Boolean
    Return True
  End Function
  Public Overrides Function CanGetInvoiceDueDate() As Boolean
    Return True
  End Function
  Public Overrides Function CanUpdateSalesOrderSLTInfo() As Boolean
    Return True
  End Function
  Public Overrides Function SupportsInactivityTimeout() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Returns the first response of the set, or Nothing after writing a row to errTable; callers
  ''' must test for Nothing.
  ''' </summary>
  Public Function RequestResponse(Optional checkStatusCode As Boolean = True) As Interop.QBFC12.IResponse
    Try
      'ensure that inactivity timer does not close the logon while during a QB call
      IxviLor.ClientGlobals.MIUtils.StopAccountingIntegrationInactivityTimer()
      Dim loops As Integer = 0
      Do
        Try
          ' A success sets loops to 0, which ends the loop.
          msgSetRs = sessManager.DoRequests(msgSetRq)
          loops = 0
        Catch ex As System.Runtime.InteropServices.COMException
          'automatically try again in case the connection was temporarily lost
          loops += 1
          ' Trace: first COM failure makes loops 1, the session is closed and reopened as a
          ' relogin, and Continue Do reaches "Until loops <> 1", which is False, so the request is
          ' sent again; a second failure makes loops 2 and is rethrown to the outer handler.
          If loops < 2 Then
            CloseSession()
            If LogOn(False, True) Then
              Continue Do
            Else
              Return Nothing
            End If
          Else
            Throw
          End If
        Catch ex2 As NullReferenceException
          InsertErrRow(errTable, 0, "", String.Format("{0}{1}", rmLocal.GetString("qbErrPrefix"), rmLocal.GetString("sessionLostDueToInactivityTimeout")))
          Return Nothing
        End Try
      Loop Until loops <> 1


      Dim response As Interop.QBFC12.IResponse = msgSetRs.ResponseList.GetAt(0)
      If checkStatusCode Then
        ' A nonzero status is accepted only at Info severity; e.g. status 1 with severity "Info"
        ' is returned, while any nonzero status at another severity returns Nothing with the
        ' QuickBooks message logged.
        If response.StatusCode.ToString <> "0" AndAlso response.StatusSeverity <> "Info" Then
          InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & response.StatusMessage.ToString)
          Return Nothing
        End If
      End If
      Return response
    Catch ex As Exception
      InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & ex.Message)
      Return Nothing
    Finally
      ' Runs on every exit path, including the relogin path, because LogOn itself stops the timer.
      IxviLor.ClientGlobals.MIUtils.StartAccountingIntegrationInactivityTimer()
    End Try
  End Function

  ''' <summary>
  ''' wasLoggedOn is True when this method did the logon itself, and only then is LogOff called
  ''' before returning.
  ''' </summary>
  Public Overloads Overrides Function ReadRunningCompanyFile() As Boolean
    Dim wasLoggedOn As Boolean = False

    Dim tryAgain As Boolean = False
    Do
      tryAgain = False
      ClearErrors()
      If Not IsLoggedOn() Then
        If LogOn() Then
          wasLoggedOn = True
          ClearErrors()
        ElseIf errTable.Rows.Count = 0 Then
          Return False
        End If
      End If
      ' Only the first error row decides the outcome: the two recoverable messages prompt the user
      ' to retry, and anything else is shown and ends with False.
      If errTable.Rows.Count > 0 Then
        If errTable.Rows(0).Item("ERRMSG") = rmLocal.GetString("noCompanyFileAndQBNotRunning") Then
          If MessageBox.Show(rmLocal.GetString("noCompanyFileAndQBNotRunning"), "", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.OK Then
            tryAgain = True
            Continue Do
          Else
            If wasLoggedOn Then
              LogOff()
            End If
            Return False
          End If
        ElseIf errTable.Rows(0).Item("ERRMSG") = rmLocal.GetString("qbCompanyOpenInWrongMode") Then
          If MessageBox.Show(rmLocal.GetString("qbCompanyOpenInWrongMode"), "", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.OK Then
            tryAgain = True
            Continue Do
          Else
            If wasLoggedOn Then
              LogOff()
            End If
            Return False
          End If
        Else
          IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True)
          If wasLoggedOn Then
            LogOff()
          End If
          Return False
        End If
      End If
    Loop While tryAgain
    If wasLoggedOn Then LogOff()
    Return True
  End Function

  Public Overrides Function ConfigFileCompanySettingName() As String
    Return "QBCompanyFile"
  End Function

  Public Overrides Function SupportsMulticurrency() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' msgSetRq exists only after a successful non-relogin LogOn.
  ''' </summary>
  Public Sub ClearRequests()
    msgSetRq.ClearRequests()
    'need to set error behavior again because clear requests sets it to stop on error
    msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
  End Sub

  ''' <summary>
  ''' Matching is exact and case-sensitive on QuickBooks type names; an unknown name returns 0.
  ''' </summary>
  Public Overrides Function GetSBMAccountType(qbAccountType As String) As IxviLor.Globals.gGLAcctTypes
    'keep in sync with P_R_Setup_GL_Account_Detail lookups
    Select Case qbAccountType
      Case "Income"
        Return gGLAcctTypes.gcIncome
      Case "CostOfGoodsSold"
        Return gGLAcctTypes.gcCOGS
      Case "Expense"
        Return gGLAcctTypes.gcExpense
      Case "OtherIncome"
        Return gGLAcctTypes.gcOtherIncome
      Case "OtherExpense"
        Return gGLAcctTypes.gcOtherExpense
      Case "Cash"
        Return gGLAcctTypes.gcCash
      Case "Bank"
        Return gGLAcctTypes.gcCurrentCash
      Case "OtherCurrentAsset"
        Return gGLAcctTypes.gcOtherCurrentAsset
      Case "InventoryAsset"
        Return gGLAcctTypes.gcInventory
      Case "OtherAsset"
        Return gGLAcctTypes.gcOtherAsset
      Case "FixedAsset"
        Return gGLAcctTypes.gcFixedAsset
      Case "CreditCard"
        Return gGLAcctTypes.gcCreditCard
      Case "CurrentLiability"
        Return gGLAcctTypes.gcOtherCurrentLiability
      Case "Long-TermLiability"
        Return gGLAcctTypes.gcLongTermLiability
      Case "AccountsPayable"
        Return gGLAcctTypes.gcAccountsPayable
      Case "AccountsReceivable"
        Return gGLAcctTypes.gcCurrentReceivables
      Case "Equity"
        Return gGLAcctTypes.gcEquity
      Case Else
        Return 0
    End Select
  End Function

  ''' <summary>
  ''' Several SBM types share one QuickBooks type, so a round trip can change the type: gcCash,
  ''' gcInventory and gcOtherAsset all become atOtherAsset, and "OtherAsset" reads back through
  ''' GetSBMAccountType as gcOtherAsset.
  ''' </summary>
  Private Function GetAccountingAccountType(sbmType As Integer) As Interop.QBFC12.ENAccountType
    Select Case sbmType
      'Should choose one which IxviLor chosen will not map to.
      'need at least one that will never map to so that we can decide which SBM accounts to export QB data as 
      'which even if QB data cannot be imported back to IxviLor for that account
      Case gGLAcctTypes.gcIncome
        Return Interop.QBFC12.ENAccountType.atIncome '13
      Case gGLAcctTypes.gcCash
        Return Interop.QBFC12.ENAccountType.atOtherAsset
      Case gGLAcctTypes.gcCOGS
        Return Interop.QBFC12.ENAccountType.atCostOfGoodsSold
      Case gGLAcctTypes.gcCreditCard
        Return Interop.QBFC12.ENAccountType.atCreditCard
      Case gGLAcctTypes.gcEquity
        Return Interop.QBFC12.ENAccountType.atEquity '12
      Case gGLAcctTypes.gcExpense
        Return Interop.QBFC12.ENAccountType.atExpense
      Case gGLAcctTypes.gcFixedAsset
        Return Interop.QBFC12.ENAccountType.atFixedAsset
      Case gGLAcctTypes.gcInventory
        Return Interop.QBFC12.ENAccountType.atOtherAsset
      Case gGLAcctTypes.gcLongTermLiability
        Return Interop.QBFC12.ENAccountType.atLongTermLiability '11
      Case gGLAcctTypes.gcOtherAsset
        Return Interop.QBFC12.ENAccountType.atOtherAsset '7
      Case gGLAcctTypes.gcOtherCurrentAsset
        Return Interop.QBFC12.ENAccountType.atOtherCurrentAsset
      Case gGLAcctTypes.gcOtherCurrentLiability
        Return Interop.QBFC12.ENAccountType.atOtherCurrentLiability
      Case gGLAcctTypes.gcOtherExpense
        Return Interop.QBFC12.ENAccountType.atOtherExpense
      Case gGLAcctTypes.gcOtherIncome
        Return Interop.QBFC12.ENAccountType.atOtherIncome
      ' gcEquity and gcOtherCapital both map to atEquity.
      Case gGLAcctTypes.gcOtherCapital
        Return Interop.QBFC12.ENAccountType.atEquity
      Case gGLAcctTypes.gcCurrentReceivables
        Return Interop.QBFC12.ENAccountType.atAccountsReceivable '4
      Case gGLAcctTypes.gcAccountsPayable
        Return Interop.QBFC12.ENAccountType.atAccountsPayable
      Case gGLAcctTypes.gcCurrentCash
        Return Interop.QBFC12.ENAccountType.atBank '3
      ' Any type not listed maps to atNonPosting.
      Case Else
        Return Interop.QBFC12.ENAccountType.atNonPosting
    End Select
  End Function

End Class
