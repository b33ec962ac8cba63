Imports IxviLor.client.NetControlLibrary
Imports IxviLor
Imports IxviLor.ClientGlobals
Imports IxviLor.SharedGlobals
Imports IxviLor.SharedGlobals.miStrUtilities
Imports System.Windows.Forms
Imports IxviLor.client.MISourceComponent

''' <summary>
''' Base for every accounting connector. Shared factory methods read the acctModule option, check
''' the licence and installation, and return an initialized connector. Callers test features through
''' CanDo and the overridable Can functions, then call the transfer, invoice and lookup members,
''' most of which here are empty defaults returning errTable, Nothing, False or their input.
''' Instances carry a login state that Dispose ends, so the shared helpers always hold a created
''' interface in Using or Try/Finally.
''' </summary>
Public MustInherit Class MIAccountingInterface
    Implements IDisposable

    ''' <summary>
    ''' Derived LogOn implementations set this. IsLoggedOn exposes it, and Dispose reads it to
    ''' decide whether LogOff must run, so a connector that opens a session without setting it is
    ''' never logged off on disposal.
    ''' </summary>
    Protected loggedIn As Boolean = False

    ''' <summary>
    ''' Holds the error rows collected during an operation, with the columns from buildErrTable. The
    ''' base transfer and check methods return this same table object, so rows pile up across calls
    ''' until ClearErrors, LogOn or UserAbort empties it.
    ''' </summary>
    Public errTable As DataTable

    ''' <summary>
    ''' SBMVendorName falls back to this name when option optStr1 is blank.
    ''' </summary>
    Public Const INTEGRATION_SBMVENDOR As String = "IxviLor"

    ''' <summary>
    ''' rmCommon is loaded in the constructor. rmLocal is never assigned in this class, so a derived
    ''' connector must set it before any of the following run, or they fail with a
    ''' NullReferenceException: CompanyNameLabel, InterfaceDisplayName, GetSalesLocs,
    ''' DisplayableSalesLoc and CheckTransAccounts.
    ''' </summary>
    Public rmCommon As Resources.ResourceManager
    Public rmLocal As Resources.ResourceManager

    Public companyName As String

#Region "Company file and credentials settings"

    ''' <summary>
    ''' ParseCompanyFileAndCredentials fills this from the part of the setting before the first "@",
    ''' or from the whole setting when it has no "@". A Nothing setting makes it an empty string.
    ''' </summary>
    Public companyFileName As String

    Public LicenseException As Exception
#End Region

    ''' <summary>
    ''' ParseCompanyFileAndCredentials resets both to empty strings first. They stay empty unless
    ''' the setting carries a non-empty user name after "@" followed by a colon.
    ''' </summary>
    Public interfaceUserName As String
    Public interfacePassword As String

    ''' <summary>
    ''' Backing value for DefaultSalesLoc. An empty string makes FillSalesLocsCombo select the first
    ''' combo entry instead of a named location.
    ''' </summary>
    Protected defaultSalesLocId As String = ""

    ''' <summary>
    ''' DataValue of the "all locations" entry that FillSalesLocsCombo adds when includeAll is True.
    ''' Callers compare the selected combo value with this field to detect that choice, so changing
    ''' it changes what counts as "all".
    ''' </summary>
    Public allLocsVal As String = "--ALL--"

    Public lookupDisplayedSalesLoc As Boolean = False

    ''' <summary>
    ''' Whether to redirect the fiscal year start/end date
    ''' </summary>
    Public overrideFiscalPeriod As Boolean = False

    ''' <summary>
    ''' The date to use if overrideFiscalPeriod is true.  Otherwise, the fiscal period end date is use
    ''' </summary>
    Public overrideFiscalPeriodDT As Date = Date.Today

    Public silent As Boolean = False

    Public Property InSLTRangeTransfer As Boolean = False

    Public useVendorId As Boolean = False
    Public useInvoiceNoReference As Boolean = False
    Public useInvoiceSalesLoc As Boolean = False
    Public useWarnPastSessionDate As Boolean = False

    ''' <summary>
    ''' Called once per process by CreateAccountingInterface. Its result is cached under the
    ''' "AcctXfcInstalled" key and reused by every later creation, so a connector's implementation
    ''' runs only for the first interface built.
    ''' </summary>
    Public MustOverride Function IsAccountingSoftwareInstalled() As Boolean
    ''' <summary>
    ''' CreateAccountingInterface calls this on every instance it returns, after the installation
    ''' check passes. Instances obtained again through a shared Instance member are initialized
    ''' again each time they are handed out.
    ''' </summary>
    Public MustOverride Sub InitializeInterface()
    ''' <summary>
    ''' Dispose calls this with forceClose False whenever loggedIn is True. Implementations should
    ''' clear loggedIn so a second Dispose does not log off twice.
    ''' </summary>
    Public MustOverride Sub LogOff(Optional ByVal forceClose As Boolean = False)
    ''' <summary>
    ''' CreateSBMVendor calls this with SBMVendorName and discards the Boolean result, so failures
    ''' must be reported through errTable if callers are to see them.
    ''' </summary>
    Protected MustOverride Function CreateVendor(ByVal vendorName As String) As Boolean
    ''' <summary>
    ''' CreateNeededClasses calls this once for every job row, with the name produced by
    ''' ClassNameFromJob. Repeated job ids produce repeated calls, so implementations must cope with
    ''' a class that already exists.
    ''' </summary>
    Protected MustOverride Function CreateClass(ByVal className As String) As Boolean
    Public MustOverride Function CheckVendorExists(ByVal vendorName As String) As Boolean
    Public MustOverride Sub CreateVendorFromSupplier(ByVal suplId As String)
    ''' <summary>
    ''' CheckTransAccounts calls this once per distinct acctId, with the first account name seen for
    ''' it. Each False result becomes a priority-0 row in errTable.
    ''' </summary>
    Friend MustOverride Function CheckAccountExists(ByVal acctNum As String, ByVal accountName As String) As Boolean
    Friend MustOverride Function CheckItemExists(ByVal sbmItem As String, ByVal salesItem As String) As Boolean
    Friend MustOverride Function GetSalesItem(ByVal itemName As String) As Object
    Protected MustOverride Sub CreateAccount(ByVal acctNum As String, ByVal acctName As String, ByVal sbmAcctType As gGLAcctTypes)
    Public MustOverride Function GetSBMAccountType(ByVal accountingAccountType As String) As gGLAcctTypes
    Public MustOverride Function CreateAccounts(ByVal acctGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByRef useXFC As MIAccountingInterface) As DataTable
    Public MustOverride Sub AddLedgerEntry(ByVal memo As String, ByVal creditAccountName As String, ByVal creditAmount As Decimal, _
                                           ByVal debitAccountName As String, ByVal debitAmount As Decimal, ByVal tranDate As Date)

    ''' <summary>
    ''' Full path of the config file that GetSBMAppSetting reads, not a folder. Because it is
    ''' Shared, a value set through CreateAccountingInterface(type, path) applies to every later
    ''' lookup in the process until replaced. Nothing means the default file beside the executing
    ''' assembly.
    ''' </summary>
    Public Shared physicalPath As String = Nothing

    ''' <summary>
    ''' The resource base name is the assembly name, then ".Res", then the upper-cased three-letter
    ''' ISO language of the current culture. An assembly named X running under an English culture
    ''' gives "X.ResENG". Me.GetType() picks the assembly of the concrete connector, so the
    ''' resources come from that connector's assembly.
    ''' </summary>
    Public Sub New()
        Dim asm As System.Reflection.Assembly = Me.GetType().Assembly
        Dim lang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        rmCommon = New System.Resources.ResourceManager(asm.GetName().Name & ".Res" & lang, asm)
        ' errTable must exist before ClearErrors, UserAbort or any transfer method runs, so it is
        ' built here rather than on first use.
        errTable = buildErrTable()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        ' Disposing an interface that never logged on does nothing. An override should keep this
        ' call so sessions opened by LogOn are still closed.
        If loggedIn Then
            LogOff(False)
        End If
    End Sub

    ''' <summary>
    ''' Provides a way to get the value of a setting from the SBM app.config file at run time without rebooting.  
    ''' </summary>
    ''' <param name="key">The key of the app setting to retrieve</param>
    ''' <returns>Value of the app setting, or nothing if failure</returns>
    ''' <remarks>Reads the setting from the IxviLor.SBM.exe.config file beside this assembly, or from physicalPath if set.
    ''' A value of the form org|value|org|value returns the value for the current organization.</remarks>
    Public Shared Function GetSBMAppSetting(ByVal key As String) As String
        Dim xmlDoc As New System.Xml.XmlDocument
        Dim node As System.Xml.XmlNode
        Dim asmLoc As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim file As New System.IO.FileInfo(asmLoc)

        'Look for the .config file beside the current assembly
        Dim configFileName As String
        ' physicalPath is used unchanged as the complete file name. Without it, the file name is
        ' fixed and looked up in the folder of the executing assembly, which may differ from the
        ' process's main executable folder.
        If Not IsNothing(physicalPath) Then
            configFileName = physicalPath
        Else
            configFileName = file.DirectoryName & "\IxviLor.SBM.exe.config"
        End If

        Dim configFile As New System.IO.FileInfo(configFileName)
        ' Any load failure, such as a missing file or malformed XML, returns Nothing instead of
        ' throwing. Callers therefore cannot tell an unreadable file from a missing key.
        Try
            xmlDoc.Load(configFile.FullName)
        Catch ex As Exception
            Return Nothing
        End Try
        ' Only the presence of appSettings under the configuration root is tested. The first add
        ' element whose key attribute matches ends the search, so later duplicates of the same key
        ' are never read.
        If Not xmlDoc.Item("configuration").Item("appSettings") Is Nothing Then
            For Each node In xmlDoc.Item("configuration").Item("appSettings")
                If node.Name = "add" Then
                    If node.Attributes.GetNamedItem("key").Value = key Then
                        Dim val As String = node.Attributes.GetNamedItem("value").Value
                        Dim nextSubPath As String
                        ' Per-organization values are stored as org|value pairs. With "A|x|B|y"
                        ' and current organization B, the loop reads the pair (A, x) and then (B,
                        ' y), returning "y". With organization C no pair matches and the result is
                        ' an empty string, unlike a missing key, which gives Nothing.
                        If val.Contains("|") Then
                            ' The current session must be an MISession for this cast. It is
                            ' reached only for values containing "|", so plain settings can be
                            ' read without a session.
                            Dim orgId As String = CType(MISession.getCurrentSession(), MISession).sOrgId
                            Dim parts() As String = val.Split("|"c)
                            For i As Integer = 0 To parts.Length - 1 Step 2
                                Dim currOrg As String = parts(i)
                                nextSubPath = parts(i + 1)
                                If currOrg = orgId Then
                                    Return nextSubPath
                                End If
                            Next
                            Return ""
                        Else
                            Return val
                        End If
                    End If
                End If
            Next
            Return Nothing
        End If

        'Didn't see the appSettings section
        Return Nothing

    End Function

    ''' <summary>
    ''' Sets the companyFileName, interfaceUserName, and interfacePassword properties if a user name was added to the
    ''' configuration setting for the company.
    ''' </summary>
    Public Sub ParseCompanyFileAndCredentials(ByVal setting As String)
        ' sets the user interface name and password to an empty string if no user name found
        interfaceUserName = ""
        interfacePassword = ""
        ' A Nothing setting clears the company file as well as the credentials, so values from an
        ' earlier call never survive.
        If setting Is Nothing Then
            companyFileName = ""
            Exit Sub
        End If

        'read the current running company file name and possible user name and password from config file
        Dim atPtr As Integer = setting.IndexOf("@")
        ' Only the first "@" splits the setting, so the company file name must not contain one,
        ' while later "@" signs stay in the credential part. Example: "co.dat@user1:ENC" gives
        ' companyFileName "co.dat" and interfaceUserName "user1", and the password comes from
        ' decrypting "ENC".
        If atPtr >= 0 Then
            companyFileName = setting.Substring(0, atPtr)
            Dim userNamePwd As String = setting.Substring(atPtr + 1)
            Dim colonPtr As Integer = userNamePwd.IndexOf(":")
            ' colonPtr > 0 requires a non-empty user name. "file@:pwd" and "file@user1" both leave
            ' the user name and password empty, though the company file name is still set.
            If colonPtr > 0 Then
                interfaceUserName = userNamePwd.Substring(0, colonPtr)
                ' A colon as the last character means an empty password, which stays "". The
                ' stored text is XML-decoded first and decrypted second, undoing
                ' CombineCompanyFileAndCredentials in reverse order.
                If (colonPtr < (userNamePwd.Length - 1)) Then
                    interfacePassword = IxviLor.Globals.EncDec.PWDecrypt(IxviLor.SharedGlobals.MIEncoding.XMLDecode(userNamePwd.Substring(colonPtr + 1)), Nothing)
                End If
            End If
        Else
            companyFileName = setting
        End If

    End Sub

    Public Shared Function CombineCompanyFileAndCredentials(ByVal fileName As String, ByVal userName As String, ByVal password As String) As String
        ' Builds the string that ParseCompanyFileAndCredentials reads back. With a Nothing, empty
        ' or whitespace-only user name, only the file name is returned and the password is
        ' dropped, so a password saved without a user name is lost on the next parse.
        If (userName IsNot Nothing) AndAlso (userName.Trim().Length > 0) Then
            Return fileName + "@" + userName + ":" + IxviLor.SharedGlobals.MIEncoding.XMLEncode(IxviLor.Globals.EncDec.PWEncrypt(password, Nothing))
        Else
            Return fileName
        End If
    End Function

    ''' <summary>
    ''' Whether the user is currently logged on
    ''' </summary>
    Public ReadOnly Property IsLoggedOn() As Boolean
        Get
            IsLoggedOn = loggedIn
        End Get
    End Property

    ''' <summary>
    ''' Name of the vendor corresponding to IxviLor itself
    ''' </summary>
    Public ReadOnly Property SBMVendorName() As String
        Get
            ' Trim is used only for the blank test. The returned value keeps any surrounding
            ' spaces stored in optStr1, and CreateSBMVendor passes it on unchanged.
            If MIConfigManager.Options("optStr1").Trim().Length > 0 Then
                Return CStr(MIConfigManager.Options("optStr1"))
            Else
                Return INTEGRATION_SBMVENDOR
            End If
        End Get
    End Property

    Public Overridable ReadOnly Property DefaultSalesLoc As String
        Get
            Return defaultSalesLocId
        End Get
    End Property

    Public Overridable ReadOnly Property InvoiceNoMask As String
        Get
            ' With no mask, invoice numbers are not constrained by this class. SalesLocMask below
            ' makes the same choice for sales locations.
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property SalesLocMask As String
        Get
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property InvoiceNumLabel As String
        Get
            ' Comes from rmCommon rather than rmLocal, so this label works even before a derived
            ' connector loads its local resources.
            Return rmCommon.GetString("invoiceNumLabel")
        End Get
    End Property

    ''' <summary>
    ''' A parallel to the GLMode option, this setting lets the user disable the account transfer
    ''' function for technical reasons - typically only having to do with server configuration.
    ''' </summary>
    ''' <value>True if the account transfer capability is disabled on this PC, False otherwise</value>
    ''' <returns>True if the account transfer capability is disabled on this PC, False if enabled</returns>
    Public Shared ReadOnly Property IsAcctXfcDisabledOnThisPC() As Boolean
        Get
            ' Only the exact text "1" disables transfers. If AppSettings is Nothing, the ?.
            ' expression yields Nothing, which does not equal "1", so the result is False. When
            ' this is True, the parameterless CreateAccountingInterface returns Nothing before any
            ' licence check.
            Return (MIConfigManager.AppSettings?.GetAppSetting("DisableAcctXfcOnThisPC") = "1")
        End Get
    End Property

#Region "Informational"
    Public Sub ClearErrors()
        ' Only the rows are removed; the columns and the table object stay. References that
        ' callers kept from earlier returns of errTable see the emptied table.
        errTable.Rows.Clear()
    End Sub

    Public Sub UserAbort()
        ' Replaces all error rows with a single priority-2 row carrying code 5000 and the
        ' actionAbortedByUser message. insertFirst puts it at index 0, which on a freshly cleared
        ' table has the same effect as adding it.
        errTable.Clear()
        MIAccountingInterface.InsertErrRow(errTable, 2,
                          "", rmCommon.GetString("actionAbortedByUser"), 5000, "", "", True)
    End Sub
#End Region

#Region "Accounting Interface creation and capability determination"


#Region "Shared info and constructor"
    ' see if integration supported by this version of the program, further licensing checks will be performed
    ' by the respective interface classes
    Public Shared Function AccountingInterfaceSupported() As Boolean
        ' This module list matches the cases handled in CreateAccountingInterface(type). A module
        ' added to only one of the two places would report support here while
        ' CreateAccountingInterface returns Nothing for it, or the reverse.
        If MIConfigManager.Options("acctModule") = gAcctModules.QuickBooks _
            OrElse MIConfigManager.Options("acctModule") = gAcctModules.Intacct _
            OrElse MIConfigManager.Options("acctModule") = gAcctModules.Sisters _
            OrElse MIConfigManager.Options("acctModule") = gAcctModules.Solution _
            OrElse MIConfigManager.Options("acctModule") = gAcctModules.SolutionAc _
            OrElse MIConfigManager.Options("acctModule") = gAcctModules.QuickBooksOnline _
            OrElse MIConfigManager.Options("acctModule") = gAcctModules.FORTEG5 Then
            Return True
        End If
        Return False
    End Function

    Public Shared Function CreateAccountingInterface(ByVal type As gAcctModules, ByVal path As String) As MIAccountingInterface
        ' Stores the path in the shared physicalPath before creating the connector. Every
        ' GetSBMAppSetting call made during creation or afterwards in the process then reads that
        ' file.
        physicalPath = path
        Return CreateAccountingInterface(type)
    End Function


    Public Shared Function CreateAccountingInterface() As MIAccountingInterface
        ' Every shared helper in this class that builds its connector through this overload falls
        ' back to its no-connector result on a PC where transfers are disabled.
        If IsAcctXfcDisabledOnThisPC() Then
            Return Nothing
        Else
            ' The acctModule option is cast straight to gAcctModules. A value outside the handled
            ' cases reaches Case Else in the overload below and yields Nothing.
            Return CreateAccountingInterface(CType(MIConfigManager.Options("acctModule"), gAcctModules))
        End If
    End Function

    Public Shared Function CreateAccountingInterface(ByVal type As gAcctModules) As MIAccountingInterface
        Dim newXfc As MIAccountingInterface
        Dim customerName As String 'Filled by CheckLicense
        ' first check that the license is correct
        ' and create the correct interface
        Try
            ' Each branch checks the module's licence first, passing True and a ByRef customerName
            ' that CheckLicense fills for the exception message. Only after the check passes is
            ' the connector obtained: through a shared Instance member for most modules, and by
            ' New for Solution and SolutionAc.
            Select Case type
                Case gAcctModules.QuickBooks
                    If Not MIPermissions.CheckLicense( _
                    gLicenseTypes.AcctQuickBooks, _
                    True, customerName) Then
                        Throw New SBMLicenseException(customerName)
                    End If
                    newXfc = MIQBInterface.Instance
                Case gAcctModules.Intacct
                    If Not MIPermissions.CheckLicense( _
                       gLicenseTypes.AcctIntacct, _
                       True, customerName) Then
                        Throw New SBMLicenseException(customerName)
                    End If
                    newXfc = MIIntacctInterface.Instance
                Case gAcctModules.Sisters
                    If Not MIPermissions.CheckLicense( _
                       gLicenseTypes.AcctMicrosoft, _
                       True, customerName) Then
                        Throw New SBMLicenseException(customerName)
                    End If
                    newXfc = MISBAInterface.Instance
                Case gAcctModules.Solution
                    If Not MIPermissions.CheckLicense( _
                       gLicenseTypes.AcctAccpac, _
                       True, customerName) Then
                        Throw New SBMLicenseException(customerName)
                    End If
                    newXfc = New MISAEInterface
                Case gAcctModules.SolutionAc
                    If Not MIPermissions.CheckLicense( _
                       gLicenseTypes.AcctSimply, _
                       True, customerName) Then
                        Throw New SBMLicenseException(customerName)
                    End If
                    newXfc = New LorsaNix
                Case gAcctModules.FORTEG5
                    If Not MIPermissions.CheckLicense( _
                       gLicenseTypes.AcctPeachTree, _
                       True, customerName) Then
                        Throw New SBMLicenseException(customerName)
                    End If
                    newXfc = MISPTInterface.Instance
                Case gAcctModules.QuickBooksOnline
                    If Not MIPermissions.CheckLicense(
                       gLicenseTypes.AcctQBO,
                       True, customerName) Then
                        Throw New SBMLicenseException(customerName)
                    End If
                    newXfc = MIQBOInterface.Instance
                Case Else
                    Return Nothing
            End Select
        Catch ex As SBMLicenseException
            ' Licence failures show a message box only in interactive sessions, so services and
            ' unattended runs just get Nothing. Any other exception during licensing or
            ' construction is also turned into Nothing without a message.
            If Environment.UserInteractive Then
                MessageBox.Show(ex.Message)
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try


        ' Every Case assigns newXfc or returns, but an Instance member may itself give Nothing,
        ' which is passed on here before the installation check runs.
        If newXfc Is Nothing Then
            Return Nothing
        End If

        ' only check whether accounting is installed once, and if so initialize the interface
        ' to use, store in the ContextManager TempSettings dictionary
        If Not ContextManager.TempSettings.ContainsKey("AcctXfcInstalled") Then
            ' The cache key is the same for every module type, so the first installation check
            ' decides for the whole process. If it returned False, every later call returns
            ' Nothing, even after the software is installed, until the key is removed from
            ' TempSettings.
            Dim Xfcinstalled = newXfc.IsAccountingSoftwareInstalled()
            ContextManager.TempSettings.Add("AcctXfcInstalled", Xfcinstalled)
            If Xfcinstalled Then
                newXfc.InitializeInterface()
            Else
                Return Nothing
            End If
        Else
            ' The cached value is read back through ToString and Boolean.Parse, so it must remain
            ' a Boolean or its text form.
            If Not Boolean.Parse(ContextManager.TempSettings("AcctXfcInstalled").ToString) Then
                Return Nothing
            Else
                newXfc.InitializeInterface()
            End If
        End If
        Return newXfc
    End Function

    ''' <summary>
    ''' Creates an interface if the required capability is available, and destroys it before
    ''' returning.
    ''' </summary>
    ''' <param name="type">Capability to test.</param>
    ''' <returns>True if the capability is available, false otherwise.</returns>
    ''' <remarks>Used for testing what kind of capabilities are require during initialization.</remarks>
    Public Shared Function CanDo(ByVal type As gAcctXfcCapability) As Boolean
        ' Builds a fresh connector from configuration, asks the overload below, and disposes the
        ' connector in Finally even if the capability member throws. With no configured, licensed
        ' or installed connector, the answer is False.
        Dim xfc As MIAccountingInterface
        Dim bReturn As Boolean

        xfc = CreateAccountingInterface()
        If xfc Is Nothing Then
            Return False
        End If
        Try
            bReturn = CanDo(type, xfc)
        Finally
            xfc.Dispose()
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Returns true if the class has a certain capability, false otherwise
    ''' </summary>
    Public Shared Function CanDo(ByVal type As gAcctXfcCapability, ByVal xfc As MIAccountingInterface) As Boolean
        ' Maps each capability value to the matching overridable member. A Nothing interface, or a
        ' value without a Case, yields False, so a new member of gAcctXfcCapability also needs a
        ' Case here before SetCapabilitiesInSession can report it.
        If xfc Is Nothing Then
            Return False
        End If
        Select Case type
            Case gAcctXfcCapability.READ_ACCTS
                Return xfc.CanReadAccounts
            Case gAcctXfcCapability.TRANSFER_TO_SALES
                Return xfc.CanTransferToSales()
            Case gAcctXfcCapability.READ_SALES_ORDERS
                Return xfc.CanReadSalesOrders()
            Case gAcctXfcCapability.READ_SALES_INVOICES
                Return xfc.CanReadSalesInvoices()
            Case gAcctXfcCapability.EXPORT_ITEM
                Return xfc.CanExportItem()
            Case gAcctXfcCapability.EXPORT_SUPPLIER
                Return xfc.CanExportSupplier()
            Case gAcctXfcCapability.IMPORT_SUPPLIER
                Return xfc.CanImportSupplier()
            Case gAcctXfcCapability.INVOICE_PO
                Return xfc.CanInvoicePO()
            Case gAcctXfcCapability.READ_SALES_INVENTORY
                Return xfc.CanReadSalesInventory()
            Case gAcctXfcCapability.EXPORT_SUBLEDGER
                Return xfc.CanExportSubledger
            Case gAcctXfcCapability.CREATEJOBCLASSES
                Return xfc.CanCreateJobClasses()
            Case gAcctXfcCapability.UPDATE_SALES_ORDERS
                Return xfc.CanUpdateSalesOrders()
            Case gAcctXfcCapability.EXPORT_ACCOUNTS
                Return xfc.CanExportAccounts
            Case gAcctXfcCapability.READ_INV_MAXLEVELS
                Return xfc.CanReadInventoryMaxLevel
            Case gAcctXfcCapability.READ_INV_MINLEVELS
                Return xfc.CanReadInventoryMinLevel
            Case gAcctXfcCapability.READ_INV_REORDR_LEVELS
                Return xfc.CanReadInventoryReorderLevel
            Case gAcctXfcCapability.READ_INV_ONSO_LEVELS
                Return xfc.CanReadInventoryOnSalesOrderLevel
            Case gAcctXfcCapability.READ_SALES_ORDERS_ON_BACKORDER
                Return xfc.CanReadSalesOrderOnBackOrder
            Case gAcctXfcCapability.SPECIFY_SALES_LOC
                ' Called without arguments, so isWebApp takes its default of False for capability
                ' checks.
                Return xfc.CanSpecifySalesLocation()
            Case gAcctXfcCapability.SPECIFY_SO_ITEM_LOCATIONS
                Return xfc.CanSpecifySalesOrderItemLocations
            Case gAcctXfcCapability.SHOW_NATIVE_SALES_ORDERS
                Return xfc.CanShowNativeSalesOrders
            Case gAcctXfcCapability.SPECIFY_SO_LINES
                Return xfc.CanSpecifySOLines
            Case gAcctXfcCapability.READ_SALES_ESTIMATES
                Return xfc.CanReadSalesEstimates
            Case gAcctXfcCapability.READ_CUSTOMERS
                Return xfc.CanReadCustomers
            Case gAcctXfcCapability.SLT_PREASSIGNMENT
                Return xfc.CanDoSLTPreAssignment
            Case gAcctXfcCapability.ASSIGN_SERIAL_NUMBERS
                Return xfc.CanAssignSerialNumbers
            Case gAcctXfcCapability.ASSIGN_LOT_NUMBERS
                Return xfc.CanAssignLotNumbers
            Case gAcctXfcCapability.CREATE_SALES_ORDER
                Return xfc.CanCreateSalesOrders
            Case gAcctXfcCapability.SYNCH_CURRENCIES
                Return xfc.CanSyncCurrencyRates
            Case gAcctXfcCapability.READ_SALES_RECEIPTS
                Return xfc.CanReadSalesReceipts
            Case Else
                Return False
        End Select

    End Function

    Public Shared Function RefreshCurrencies(ByVal confirm As Boolean) As Boolean
        Dim xfc As MIAccountingInterface

        ' Returns False when no connector can be created, or when the connector does not use
        ' multicurrency or does not auto-synchronize currency. It returns True both after
        ' synchronizing and when the user declines the prompt, so True means the request was
        ' handled, not that rates changed.
        xfc = CreateAccountingInterface()
        If xfc Is Nothing Then
            Return False
        End If
        Try

            If Not xfc.UsingMulticurrency Then
                Return False
            End If

            If Not xfc.AutoSynchCurrency Then
                Return False
            End If

            ' The prompt appears only when confirm is True. Declining returns True without calling
            ' SynchCurrency.
            If confirm AndAlso MessageBox.Show(xfc.rmCommon.GetString("confirmUpdateCCDFromAccting"), "",
                                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return True

            End If

            xfc.SynchCurrency()

        Finally
            ' Finally disposes the connector on every path, including the Return statements inside
            ' the Try block.
            xfc.Dispose()

        End Try

        Return True
    End Function

    Public Shared Function RefreshTaxes(ByVal confirm As Boolean) As Boolean
        Dim xfc As MIAccountingInterface

        ' Follows RefreshCurrencies without the multicurrency test. It returns False for no
        ' connector or no automatic tax synchronization, and True after SynchTaxes or after a
        ' declined prompt.
        xfc = CreateAccountingInterface()
        If xfc Is Nothing Then
            Return False
        End If
        Try

            If Not xfc.AutoSynchTaxes Then
                Return False
            End If

            'When cames from MIHostInfo we should not ask if want to refresh taxes
            If confirm AndAlso MessageBox.Show(xfc.rmCommon.GetString("confirmUpdateTaxesFromAccting"), "",
                                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return True
            End If

            xfc.SynchTaxes()

        Finally
            ' Disposal here also covers the early returns, so the connector never outlives this
            ' call.
            xfc.Dispose()

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sets the capabilities in the session based on the capabilities of the interface
    ''' </summary>
    ''' <remarks>Also resets the sales item unmask if a xfc exists.</remarks>
    Public Shared Sub SetCapabilitiesInSession(ByRef xfc As MIAccountingInterface)
        ' Walks every value of gAcctXfcCapability in enum order and joins the names CanDo accepts
        ' with commas, for example "READ_ACCTS,EXPORT_ITEM". A Nothing interface writes an empty
        ' string, which wipes any capability list stored earlier in the session. The ByRef
        ' parameter is never reassigned.
        Dim capabilities As String = ""
        If Not xfc Is Nothing Then
            For Each cap As gAcctXfcCapability In [Enum].GetValues(GetType(gAcctXfcCapability))
                If CanDo(cap, xfc) Then
                    If capabilities.Length > 0 Then
                        capabilities &= ","
                    End If
                    capabilities &= [Enum].GetName(GetType(gAcctXfcCapability), cap)
                End If
            Next
            ' Runs only when an interface exists. The base SetSalesItemMask does nothing, so only
            ' overriding connectors change a mask here.
            xfc.SetSalesItemMask()
        End If
        CType(MISession.getCurrentSession(), MISession).sAcctXfcCapabilities = capabilities

    End Sub
#End Region

#Region "Type-level 'Can' functions"
    ''' <summary>
    ''' Defaults in this block describe the smallest feature set. A derived connector overrides
    ''' those it supports, and many of them reach the session through CanDo and
    ''' SetCapabilitiesInSession.
    ''' </summary>
    Public Overridable Function CanHaveCaseSensitiveVendors() As Boolean
        Return False
    End Function

    Public Overridable Function CanSpecifySOLines() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns whether or not users can specify a sales location; some integrations use a fixed location
    ''' </summary>
    Public Overridable Function CanSpecifySalesLocation(Optional isWebApp As Boolean = False) As Boolean
        ' isWebApp is ignored here. The False result also makes DisplayableSalesLoc and
        ' DisplayableSalesLocation show the interface display name in place of any location
        ' reference.
        Return False
    End Function

    ''' <summary>
    '''  Returns whether or not users can specify a sales location for each item
    ''' </summary>
    Public Overridable Function CanSpecifySalesOrderItemLocations() As Boolean
        Return False
    End Function

#End Region

#End Region

#Region "User Credentials and Interface configuration"
    Public Overridable Function NeedsCredentials() As Boolean
        ' Along with CanBrowseCompanyFile and CanSelectCompanyFromList, this describes how a
        ' company file is chosen. By default no credentials are requested and browsing is offered.
        Return False
    End Function

    Public Overridable Function CanBrowseCompanyFile() As Boolean
        Return True
    End Function

    Public Overridable Function CanSelectCompanyFromList() As Boolean
        Return False
    End Function

    Public Overridable Function CanReadInventoryProjectedLevel() As Boolean
        Return False
    End Function

    Public Overridable Function CanReadInventoryMinLevel() As Boolean
        Return False
    End Function

    Public Overridable Function CanReadInventoryMaxLevel() As Boolean
        Return False
    End Function

    Public Overridable Function CanReadInventoryReorderLevel() As Boolean
        Return False
    End Function

    Public Overridable Function CanReadInventoryOnSalesOrderLevel() As Boolean
        Return False
    End Function

    Public Overridable Function CanReadSalesOrderOnBackOrder() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Unlike most defaults, this run of members returns True: account reading and export, job
    ''' classes, subledger and item export, sales orders, supplier import and export, transfer to
    ''' sales and PO invoicing. A connector lacking any of them must override it to False, because
    ''' CanDo reports these values directly.
    ''' </summary>
    Public Overridable Function CanReadAccounts() As Boolean
        Return True
    End Function

    Public Overridable Function CanExportAccounts() As Boolean
        Return True
    End Function

    Public Overridable Function CanCreateJobClasses() As Boolean
        Return True
    End Function

    Public Overridable Function CanExportSubledger() As Boolean
        Return True
    End Function

    Public Overridable Function CanExportItem() As Boolean
        Return True
    End Function

    Public Overridable Function CanReadSalesOrders() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' False by default, so CREATE_SALES_ORDER is not in the session capability list, and
    ''' AddSalesOrder below only returns Nothing.
    ''' </summary>
    Public Overridable Function CanCreateSalesOrders() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Whether or not to use the new create sales order options with line items
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Used to send line items when creating a sales order</remarks>
    Public Overridable Function HasNewSalesOrderConfigUI() As Boolean
        Return False
    End Function

    Public Overridable Function CanReadSalesEstimates() As Boolean
        Return False
    End Function

    Public Overridable Function CanReadSalesReceipts() As Boolean
        Return False
    End Function

    Public Overridable Function CanShowNativeSalesOrders() As Boolean
        Return True
    End Function

    Public Overridable Function CanUpdateSalesOrders() As Boolean
        Return True
    End Function

    Public Overridable Function CanUpdateSalesOrderSLTInfo() As Boolean
        Return False
    End Function

    Public Overridable Function CanSyncCurrencyRates() As Boolean
        ' This True value feeds only the SYNCH_CURRENCIES capability. RefreshCurrencies depends on
        ' UsingMulticurrency and AutoSynchCurrency, not on this member.
        Return True
    End Function

    Public Overridable Function CanReadSalesInvoices() As Boolean
        Return True
    End Function

    Public Overridable Function CanReadSalesInventory() As Boolean
        Return True
    End Function

    Public Overridable Function CanImportSupplier() As Boolean
        Return True
    End Function

    Public Overridable Function CanExportSupplier() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Comes from current unclear configuration option. Whether or not the integration can update the iOrdPc table.
    ''' </summary>
    ''' <returns>Whether or not iOrdPc can be updated</returns>
    ''' <remarks>Implemented for FORTE integration only</remarks>
    Public Overridable Function CanTransferToSales() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns whether or not vendor invoicing is enabled in the configuration, and there is a license
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CanInvoicePO() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Where or not an interface has the capability to automatically add taxes based on vendor specifications
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CanInvoiceTaxes() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Whether an interface has the capability to add due date automatically based on vendor custom fields.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CanGetInvoiceDueDate() As Boolean
        Return False
    End Function


#End Region

#Region "GL Synch"
    ''' <summary>
    ''' Whether or not the interface has full multicurrency capabilities, including the ability to look up currency rates.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function CanSynchCurrency() As Boolean
        ' Separate from CanSyncCurrencyRates, which is the member CanDo reads. Nothing in this
        ' class consults CanSynchCurrency.
        Return False
    End Function


    Public Overridable Function CanSynchTaxes() As Boolean
        Return False
    End Function

    Public Overridable Function CanRedirectFiscalPeriod() As Boolean
        Return False
    End Function

    Public Overridable Function AutoSynchCurrency() As Boolean
        ' AutoSynchCurrency and AutoSynchTaxes gate RefreshCurrencies and RefreshTaxes. With these
        ' False defaults, both shared methods return False before any prompt.
        Return False
    End Function

    Public Overridable Function AutoSynchTaxes() As Boolean
        Return False
    End Function

#End Region

    Public Overridable Function CompanyNameLabel() As String
        ' Reads rmLocal, so the derived connector must have loaded its local resources first.
        Return rmLocal.GetString("companyNameLabel")
    End Function


    ''' <summary>
    ''' Returns the name of the interface that will be displayed to the user
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function InterfaceDisplayName() As String
        ' The same resource key also labels the single default entry of GetSalesLocs and the
        ' location text used when locations cannot be chosen.
        Return rmLocal.GetString("interfaceDisplayName")
    End Function

    ''' <summary>
    ''' Heavy refactor designed to allow for Multicurrency
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function SupportsMulticurrency() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Whether the interface needs to look up sales invoices from live data.  Correspondes with add for customers in Quickbooks.
    ''' </summary>
    Public Overridable Function CanReadCustomers() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Whether the interface allows for SLT preassignment in the transfer screen.  Most integrations do not enter serial numbers until 
    ''' the transfer to sales occurs.
    ''' </summary>
    Public Overridable Function CanDoSLTPreAssignment() As Boolean
        Return False
    End Function

    Public Overridable Function VerifySLNumberLength() As Boolean
        Return True
    End Function

    Public Overridable Function CanAssignSerialNumbers() As Boolean
        Return False
    End Function


    Public Overridable Function CanAssignLotNumbers() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns whether or not the interface supports an inactivity timeout which can be specified in the configuration
    ''' </summary>
    ''' <remarks>Needed to set QBSDK interface timeout from user config setting</remarks>
    Public Overridable Function SupportsInactivityTimeout() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns whether the interface can process a certain account type
    ''' </summary>
    ''' <param name="acctType">An account type from miset.xml</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function IsAccountTypeValid(ByVal acctType As gGLAcctTypes) As Boolean
        ' Relies on the numeric order of gGLAcctTypes. Any type whose value is at or above
        ' gglAssets is accepted, and every lower value is rejected.
        Return (acctType >= gGLAcctTypes.gglAssets)
    End Function

    Public Overridable Function LogOn(Optional ByVal multiUser As Boolean = False, _
                                      Optional ByVal doingRelogin As Boolean = False) As Boolean
        ' The base does not connect. It clears errTable and reports the current loggedIn flag,
        ' which stays False unless a derived class sets it, so ParseSalesItem treats a base LogOn
        ' as a failed login.
        ClearErrors()
        Return IsLoggedOn
    End Function

    Public Overridable Function GetCompanies() As ArrayList
        ' GetCompanies, BrowseCompany and BrowseCompanies return Nothing here, so callers must
        ' treat Nothing as "no choice available" rather than as an empty list.
        Return Nothing
    End Function

    Public Overridable Function BrowseCompany() As String
        Return Nothing
    End Function

    Public Overridable Function BrowseCompanies() As ArrayList
        Return Nothing
    End Function

    Public Overridable Function ReadRunningCompanyFile() As Boolean
        ' False by default: no running company file is read, and the company file fields keep
        ' whatever ParseCompanyFileAndCredentials set.
        Return False
    End Function

    Public Overridable Function ConfigFileCompanySettingName() As String
        Return Nothing
    End Function

#Region "QB Transfer to Sales Methods"
    ''' <summary>
    ''' Returns True if the integration always transfers complete quantities and turns off the
    ''' quantity field for the transfer.
    ''' </summary>
    Public Overridable Function RequiresFullSLTAssignment() As Boolean
        ' With False, the transfer keeps its quantity field editable. RequiresSLTRangeFlag below
        ' likewise leaves the SLTRange flag unset by default.
        Return False
    End Function

    ''' <summary>
    ''' Returns True if the J_SOLineItem record created from an inventory transfer transaction will get 
    ''' its SLTRange flag set to Y.  Returns False otherwise.
    ''' </summary>
    Public Overridable Function RequiresSLTRangeFlag() As Boolean
        Return False
    End Function
#End Region

#Region "Item Mask"

    ''' <summary>
    ''' Builds "&gt;" followed by one "C" for each remaining character of the MIITEM sales field, so
    ''' the mask is exactly LENGTH characters long. A LENGTH of 31 gives "&gt;" plus 30 "C"s. LENGTH
    ''' must be at least 1, or the New String count is negative and throws.
    ''' </summary>
    Public Overridable Function GetSalesItemMask() As String
        Dim mask As String
        Dim itemdef As DataRow
        mask = ">"
        itemdef = IxviLor.TblDefManager.MITblDefManager.GetFieldDef("MIITEM", "sales", True)

        mask = mask & (New String("C"c, _
                                  CInt(itemdef.Item("LENGTH") - 1)))

        Return mask

    End Function

    Public Overridable Sub SetSalesItemMask()
        ' by default, do nothing

    End Sub
#End Region

#Region "Create Vendor"
    Public Overridable Function SelectVendor(ByVal vendorRef As String) As String
        ' Returns the reference unchanged, so without an override the caller's vendor reference is
        ' used as is.
        Return vendorRef
    End Function

    ' create a vendor corresponding to the current manufacturer
    Friend Overridable Sub CreateSBMVendor()
        ' Uses SBMVendorName, so the optStr1 option decides which vendor is created. The Boolean
        ' from CreateVendor is discarded.
        CreateVendor(SBMVendorName)

    End Sub
#End Region

#Region "Item Management Methods"
    ' valid only for QB
    Friend Overridable Function GetNonInventoryItem(ByVal itemName As String) As Object
        ' The item lookups in this block return Nothing, 0 or False, so callers must handle "not
        ' found" from connectors that do not override them.
        Return Nothing
    End Function

    Friend Overridable Function GetItemAssembly(ByVal itemName As String) As Object
        Return Nothing
    End Function

    Friend Overridable Function GetItemCost(ByVal salesRef As String) As Decimal
        Return 0D
    End Function

    Friend Overridable Function CheckJobExists(ByVal jobId As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Checks that the item refs in the map table refer to valid sales items.  Breaks up
    ''' errors by type
    ''' </summary>
    ''' <param name="procTable">Map table</param>
    ''' <returns>Error table</returns>
    ''' <remarks>
    ''' This should really return a map table, not an error table.  Right now that map table
    ''' is modified in place to reflect which sales items exist.
    ''' </remarks>
    Public Overridable Function CheckSalesRefs(ByRef procTable As DataTable) As DataTable
        ' Returns the shared errTable without inspecting procTable, so a base connector reports no
        ' missing sales items. Any rows present are left over from earlier operations unless
        ' errors were cleared first.
        Return errTable
    End Function

    ''' <summary>
    ''' Returns an error table containing a list of sales locations invalid per the 
    ''' procTable argument
    ''' </summary>
    ''' <param name="procTable"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' This should return a map table with errors included in an error column
    ''' The error reporting should not be done via a datatable, but a custom object
    ''' </remarks>
    Public Overridable Function CheckSalesLocationRefs(ByRef procTable As DataTable) As DataTable
        ' Like CheckSalesRefs, this returns errTable untouched and leaves procTable unchanged.
        Return errTable
    End Function


    ''' <summary>
    ''' Adds an inventory item to the accounting company file, using a template item if necessary
    ''' to satisfy mandatory field requirements.
    ''' </summary>
    ''' <param name="itemName">Item name in accounting</param>
    ''' <param name="descr">Item description</param>
    ''' <param name="templateItem">Template item name, in cases where there are more properties than
    ''' SBM sends to the accounting company file</param>
    ''' <returns>Item name in accounting (null if error occured on create)</returns>
    ''' <remarks></remarks>
    Public Overridable Function AddInventoryItem( _
                                ByVal itemName As String, _
                                ByVal descr As String, _
                                ByVal cost As Decimal, _
                                ByVal unitOfMeasure As String, _
                                ByVal templateItem As String, _
                                ByVal modifyExisting As Boolean, _
                                Optional ByVal extendedDescription As String = "") As String
        ' Nothing is the failure result described above, so a connector that does not override
        ' this always reports the add as failed.
        Return Nothing
    End Function

    Public Overridable Function AddSalesOrder( _
                                ByVal customer As String, ByVal orderNum As String, _
                                ByVal shipDate As Date, ByVal comment As String, _
                                ByVal salesItem As String, ByVal qty As Decimal, _
                                ByVal itemPrice As Decimal, ByRef newSOConfig As MIAccountingNewSOConfig) As String
        ' Nothing signals that no sales order was created. newSOConfig is left untouched.
        Return Nothing
    End Function

#End Region

#Region "Customer Methods"
    ''' <summary>
    ''' Checks if a customer exists in the accounting package, returns True if successful
    ''' </summary>
    ''' <param name="customerName">Name of the customer in the accounting package.</param>
    ''' <returns>True if the customer exists in the accounting package, false if not</returns>
    ''' <remarks></remarks>
    Public Overridable Function CheckCustomerExists(ByVal customerName As String) As Boolean
        ' False by default, so every customer is reported missing unless the connector overrides
        ' this.
        Return False
    End Function
#End Region

#Region "Session Date Validation"
    ''' <summary>
    ''' Checks to see if a transaction date is allowed given the AccountationDate, YearEndDate, and any
    ''' other interface-specific functionality.  Should be called during the Session_Record_State_Changing
    ''' event.
    ''' </summary>
    ''' <param name="transDate">Transaction being checked.  Usually session datetime.</param>
    ''' <returns>True if valud, false if not.</returns>
    ''' <remarks>Functionality to be added by individually accounting software providers as needed.</remarks>
    Public Overridable Function CheckValidSessionDate(ByVal transDate As Date) As Boolean
        ' Accepts every date, so no session change is blocked by date in the base.
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Returns whether or not the interface is using Multicurrency
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function UsingMulticurrency() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns the home currency as defined in the Accounting interface.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function GetHomeCurrency() As String
        ' A fixed "USD" code is used when the connector does not override this. UsingMulticurrency
        ' above is False by default, so it governs whether other currencies matter.
        Return "USD"
    End Function

#Region "FiscalPeriod Mgmt"

    ' returns null if fiscal period is not supported
    Public Overridable Function GetFiscalPeriods() As DataTable
        ' Returns an empty table with a string fscYear key, a periods count defaulting to 0, and
        ' DateTime start and end columns for periods 1 to 13. A connector can store years of up to
        ' 13 periods, leaving unused period columns DBNull.
        Dim fpTable As New DataTable
        Dim dtCol As DataColumn

        'Set the table name…
        fpTable.TableName = "FiscPds"

        dtCol = New DataColumn
        dtCol.ColumnName = "fscYear"
        dtCol.DataType = System.Type.GetType("System.String")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "periods"
        dtCol.DataType = System.Type.GetType("System.Int32")
        ' A row added without a count reads as 0 periods rather than DBNull.
        dtCol.DefaultValue = 0
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd1Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd2Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd3Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd4Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd5Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd6Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd7Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd8Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd9Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd10Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd11Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd12Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd13Start"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd1End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd2End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd3End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd4End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd5End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd6End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd7End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd8End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd9End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd10End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd11End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd12End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        dtCol = New DataColumn
        dtCol.ColumnName = "pd13End"
        dtCol.DataType = System.Type.GetType("System.DateTime")
        fpTable.Columns.Add(dtCol)

        Dim dcKey(0) As DataColumn
        dcKey(0) = fpTable.Columns("fscYear")
        ' Making fscYear the primary key means a second row for the same year raises a
        ' ConstraintException, so each fiscal year appears once and can be found through
        ' Rows.Find.
        fpTable.PrimaryKey = dcKey

        Return fpTable

    End Function

#End Region

    Public Overridable Function UpdateQuantitiesForTransfer(ByRef procTable As DataTable, _
                                                            ByVal level As Integer, _
                                                            ByVal reverse As Boolean, _
                                                            ByVal salesLoc As Object) As DataTable
        ' Returns errTable without reading procTable, level, reverse or salesLoc. The transfer
        ' defaults below do the same, and leave their ByRef results, such as accountingTxnId,
        ' accountingTxnIds and dtslprc, untouched.
        Return errTable
    End Function

    Public Overridable Function TransferItemToSales(ByVal salesItem As String, _
                                                    ByVal quantity As Decimal, _
                                                    ByVal cost As Decimal, _
                                                    ByVal transDate As Date, _
                                                    ByVal refId As String, _
                                                    ByVal reverse As Boolean, _
                                                    ByVal transAcctId As String, _
                                                    ByVal transAcctName As String, _
                                                    ByRef accountingTxnId As String, _
                                                    ByVal jobId As Object, _
                                                    ByVal jobName As Object, _
                                                    ByVal salesLoc As Object, _
                                                    Optional ByRef dtslprc As DataTable = Nothing _
                                                    ) As DataTable
        Return errTable
    End Function

    Public Overridable Function TransferRangeToSales(ByRef procTable As DataTable, _
                                                     ByVal transDate As Date, _
                                                     ByVal refId As String, _
                                                     ByVal reverse As Boolean, _
                                                     ByRef accountingTxnIds As Hashtable) As DataTable
        Return errTable
    End Function

#Region "Generate SO Info"

    Public Overridable Sub ReadSalesInvoiceInfo( _
                        ByRef soTable As DataTable, _
                        ByVal salesLoc As String, _
                        ByVal qScale As Decimal, _
                        ByVal dateOffset As Integer, _
                        ByVal offsetUnits As String, _
                        ByVal fromDate As Date, _
                        ByVal toDate As Date, _
                        ByVal locId As String, _
                        ByVal fromOrdRef As String, _
                        ByVal toOrdRef As String, _
                        ByVal itemFilter As String, _
                        ByVal readTypes As List(Of readSalesInvoiceTypes), _
                        Optional ByVal locsRows() As DataRow = Nothing)
        ' do nothing by default
    End Sub

#End Region

    Public Overridable Sub ReadSalesInv(ByRef siTable As DataTable)
        ' do nothing by default
    End Sub

    ''' <summary>
    ''' Returns a datatable with an sales item ID, location ID, qty stock, and qty on sales order for an individual
    ''' item, and sets the primary key
    ''' </summary>
    ''' <param name="itemId">SBM Item ID.  Optional.</param>
    ''' <param name="salesItem">Sales or accounting system item ID.  Facultative, will be checked if present.</param>
    ''' <returns>Datatable including columns listed in comments on this function.</returns>
    Public Overridable Function ReadSalesInv(ByVal itemId As String, ByVal salesItem As String) As DataTable
        ' Builds only the schema and ignores itemId and salesItem, so the base returns no rows.
        ' Captions come from rmCommon.
        Dim dt As New DataTable
        Dim dcol As DataColumn

        dt.TableName = "SalesInv"
        dcol = New DataColumn
        dcol.ColumnName = "salesItem"
        dcol.DataType = System.Type.GetType("System.String")
        dcol.Caption = rmCommon.GetString("colCaption.SalesItem")
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "salesItemDesc"
        dcol.DataType = System.Type.GetType("System.String")
        dcol.Caption = rmCommon.GetString("colCaption.SalesItemDesc")
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "salesLocId"
        dcol.DataType = System.Type.GetType("System.String")
        dcol.Caption = rmCommon.GetString("colCaption.SalesLocId")
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "salesLocName"
        dcol.DataType = System.Type.GetType("System.String")
        dcol.Caption = rmCommon.GetString("colCaption.SalesLocName")
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "qStk"
        dcol.DataType = System.Type.GetType("System.Decimal")
        dcol.Caption = rmCommon.GetString("colCaption.SalesQStk")
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "qOnSalesOrder"
        dcol.DataType = System.Type.GetType("System.Decimal")
        dcol.Caption = rmCommon.GetString("colCaption.SalesQOnSO")
        dt.Columns.Add(dcol)

        Dim dc() As DataColumn = {dt.Columns("salesLocId")}
        ' salesLocId is the primary key, so an overriding connector may add at most one row per
        ' sales location for the item.
        dt.PrimaryKey = dc

        Return dt
    End Function

#Region "Generate SO Info-Do not remove needed for build a table definition with new available columns to support older versions"

    ''' <summary>
    ''' Reads in client sales orders and inventory from the sales package.  In the end it adds to the 
    ''' arguments passed by reference.
    ''' </summary>
    ''' <param name="soTable">Ordered line items from the sales order (passed by reference)</param>
    ''' <param name="locsRows">Datarows of plocs and mlocs (passed by reference)</param>
    ''' <param name="itemTable">Items for which sales orders (are being generated) (passed by reference)</param>
    ''' <param name="qScale">What to scale orders that are being quoted to.  Default is 1 (quoted amount)</param>
    ''' <param name="dateOffset">Offset from current works so we can skip past orders that we know will not be shipped - we dont know how they will be marked in scheduling so we use a wild card to match</param>
    ''' <param name="fromDate">Begin Date</param>
    ''' <param name="toDate">End Date</param>
    ''' <param name="locId">Specific Location</param>
    ''' <param name="includeClosed">Whether to include orders that have already been completed (Sales Orders)</param>
    ''' <param name="fromOrdRef">Starting Sales Order Number</param>
    ''' <param name="toOrdRef">Ending Sales Order Number</param>
    ''' <param name="itemFilter">Subset of items to generate</param>
    ''' <param name="considerInvoices">Subtract invoiced amount from the order (maybe the customer's placed</param>
    ''' <remarks>Requires that InitializeCOMLib supports be called before this function as well as 
    ''' GenerateSOInfo.  Because the I/O of the fn uses DataTables that must be accessed via the CallProtocols 
    ''' package to retain data integrity.</remarks>
    Public Overridable Sub ReadSalesOrderInfo( _
                ByRef soTable As DataTable, _
                ByRef locsRows() As DataRow, _
                ByRef itemTable As DataTable, _
                ByVal qScale As Decimal, _
                ByVal dateOffset As Integer, _
                ByVal offsetUnits As String, _
                ByVal fromDate As Date, _
                ByVal toDate As Date, _
                ByVal locId As String, _
                ByVal includeClosed As Boolean, _
                ByVal fromOrdRef As String, _
                ByVal toOrdRef As String, _
                ByVal itemFilter As String, _
                ByVal considerInvoices As Boolean, _
                ByVal readTypes As List(Of ReadSalesOrderType))
        ' Nothing at this time (method not overriden in any specific integration but QB (MIQBInterface class)
    End Sub

#End Region

#Region "Invoicing related methods"
    Public Overridable Function GetInvoiceDueDate(ByVal vendorName As String, ByVal txnDate As Date, ByRef termsDesc As String) As Date
        ' The due date is the transaction date itself, and termsDesc is left as passed. The
        ' overload taking terms does the same.
        Return txnDate
    End Function

    Public Overridable Function GetInvoiceDueDate(ByVal terms As String, ByVal txnDate As Date) As Date
        Return txnDate
    End Function

    Public Overridable Sub CreatePOBill(ByRef drPOH As DataRow, ByRef procTable As DataTable, _
                                        ByVal vendorName As String, ByVal memo As String, _
                                        ByVal txnDate As Date, ByVal dueDate As Date, _
                                        ByVal billRefId As String, _
                                        ByRef acctInvoiceOptsCtl As MIAccountingInvoiceOpts, _
                                        ByVal taxAmount As Decimal)
        ' do nothing
    End Sub

    Public Overridable Sub CreatePOAddCostBill(ByRef drPOH As DataRow, ByRef pocRow As DataRow, _
                                               ByVal amount As Decimal, _
                                               ByVal vendorName As String, ByVal memo As String, _
                                               ByVal txnDate As Date, ByVal dueDate As Date, _
                                               ByVal jobId As Object, ByVal jobName As Object, _
                                               ByVal billRefId As String, _
                                               ByVal taxAmount As Decimal, _
                                               ByVal srcAmount As Decimal, _
                                               ByVal srcTaxAmount As Decimal, _
                                               ByVal rate As Decimal)
        'Do nothing
    End Sub
#End Region

#Region "Account Creation"
    Public MustOverride Function AddLedgerEntriesFromDS(ByVal subledgerDS As DataSet, _
                                                        ByVal consolidation As Integer) As DataTable
#End Region

#Region "Account Feed"
    Public Overridable Sub DisplaySalesOrder(ByVal id As String, Optional ByVal lineNum As Integer = 0)
        ' do nothing by default

    End Sub

    ''' <summary>
    ''' The base UpdateSOSLTInfo overloads and UpdateBillSLTInfo all return didNotRun, which callers
    ''' can tell apart from failed and noDataToUpdate.
    ''' </summary>
    Public Enum updateSOSLTresult
        didNotRun
        completed
        noDataToUpdate
        failed
        notEnabled ' for consistent capability checking on invoke side
    End Enum

    Public Overridable Function UpdateSOSLTInfo(ByVal loghKeys As Object()) As updateSOSLTresult
        Return updateSOSLTresult.didNotRun
    End Function

    Public Overridable Function UpdateSOSLTInfo(ByVal soId As String, _
                                                ByVal cleanFirst As Boolean) As updateSOSLTresult
        Return updateSOSLTresult.didNotRun
    End Function

    Public Overridable Sub CleanSOSLTInfo(ByVal soId As String)
        ' Nothing is cleaned in the base, so UpdateSOSLTInfo with cleanFirst True has no effect
        ' either.
        Exit Sub
    End Sub

    Public Overridable Function UpdateBillSLTInfo(ByVal loghKeys() As Object) As updateSOSLTresult
        Return updateSOSLTresult.didNotRun
    End Function

#End Region

#Region "Display formatting and mapping"
    ' SO ids in SBM have special characters that we need to remove before sending to
    ' accounting; also need method to display to user because of technical user requirements.
    ' This logic is done on a case by case basis for each integration.
    Public Overridable Function DisplayableSalesOrderRef(ByVal soId As String, ByVal soLineNum As Integer, ByVal includeLineNum As Boolean) As String
        Dim SOparts() As String = soId.Split("|"c)

        If Not includeLineNum Then
            Return SOparts(0)
        End If

        If soLineNum = 0 Then
            Return SOparts(0)
        Else
            Return IxviLor.ClientGlobals.MIUtils.MessageReplace(rmCommon, "soRefDisplay", _
                                                                New String() {SOparts(0), soLineNum.ToString()})
        End If
    End Function

    ''' <summary>
    ''' "ITEM|Shown" gives "Shown" and "ITEM" gives "ITEM". With three or more parts, the second
    ''' part is returned and the rest dropped. salesItemRef must not be Nothing.
    ''' </summary>
    Public Overridable Function DisplayableSalesItemRef(ByVal salesItemRef As String) As Object
        ' QBD, ACSTRA, and Intacct interface support the unmask of item name
        Dim parts As String() = salesItemRef.Split("|"c)

        If parts.Length = 1 Then
            Return parts(0)
        Else
            Return parts(1)
        End If
    End Function

    ' To prevent us from separating into datatables, we convert the location names to strings

    Public Overridable Function DisplayableSalesLoc(ByVal salesLocRef As String) As String
        ' With the base CanSpecifySalesLocation returning False, every reference is shown as the
        ' interface display name.
        If CanSpecifySalesLocation() Then
            Return salesLocRef
        Else
            Return rmLocal.GetString("interfaceDisplayName")
        End If

    End Function

    Public Overridable Function ParseSalesItemRef(ByVal itemName As String, _
                                          Optional ByVal displayErrors As Boolean = True) As String
        ' by default do nothing but send back the item name
        Return itemName
    End Function
#End Region

#Region "Location handling"

    Public Overridable Sub FillSalesLocsCombo(ByRef combo As Infragistics.Win.UltraWinEditors.UltraComboEditor, _
                                                    ByVal includeAll As Boolean, _
                                                    Optional ByVal includeNone As Boolean = False)

        ' A Nothing list leaves the combo cleared, enabled and without any value. A non-Nothing
        ' list, even an empty one, still gets the optional None and All entries.
        Dim salesLocs As ArrayList = GetSalesLocs()

        ' if locs are not customizable,  disable user selection
        If salesLocs Is Nothing Then
            combo.Enabled = True  'Enable UD 
            combo.Items.Clear()

            Exit Sub
        End If
        combo.Items.Clear()

        ' Entries go in this order: blank None, All, then the connector's locations. When there is
        ' no default location, the first of these becomes the selection, which is the blank entry
        ' whenever includeNone is True.
        If includeNone Then
            combo.Items.Add(New Infragistics.Win.ValueListItem("", ""))
        End If

        If includeAll Then
            combo.Items.Add(New Infragistics.Win.ValueListItem(allLocsVal, rmCommon.GetString("allLocs")))
        End If

        combo.Enabled = True 'Anything except null salesLocs means we can customize locs

        For Each val As Infragistics.Win.ValueListItem In salesLocs
            combo.Items.Add(val)
        Next

        ' A non-empty DefaultSalesLoc is assigned even when no entry has that value, so the combo
        ' can show a value that is not in its list.
        If Not DefaultSalesLoc Is Nothing AndAlso DefaultSalesLoc.Length > 0 Then
            combo.Value = DefaultSalesLoc
        ElseIf combo.Items.Count > 0 Then
            combo.Value = combo.Items(0).DataValue
        End If

    End Sub

    Public Overridable Function GetSalesLocs() As ArrayList
        ' The base offers a single location with value "0", labelled with the interface display
        ' name.
        Return New ArrayList From {New Infragistics.Win.ValueListItem("0", rmLocal.GetString("interfaceDisplayName"))}
    End Function

    Public Overridable Function SalesLocExists(ByVal salesLocID As Object, Optional ByVal salesLocs As ArrayList = Nothing) As Boolean
        ' DBNull and Nothing are rejected before any lookup. Passing a salesLocs list avoids a
        ' fresh GetSalesLocs call per check, which matters when many rows are validated.
        If IsDBNull(salesLocID) Then
            Return False
        End If
        If salesLocID Is Nothing Then
            Return False
        End If
        If salesLocs Is Nothing Then
            salesLocs = GetSalesLocs()
        End If

        If Not salesLocs Is Nothing Then
            Return salesLocs.OfType(Of Infragistics.Win.ValueListItem).Any(Function(listItem) listItem.DataValue = salesLocID)
        End If
        Return False
    End Function

#End Region

#Region "Dialogs"
    Public Overridable Function CreateAccountingOptionsUI(ByVal acctModule As Integer, ByRef cm As CurrencyManager, ByRef miSrcComponent As MISourceComponent) As MIAccountingOptions
        ' Chooses by the acctModule argument, not by Me or the configuration. Sisters and unknown
        ' modules get the generic options form, and only the online module also receives the
        ' source component and current session.
        Select Case acctModule
            Case gAcctModules.Solution
                Return New MISAEOptions(Me, cm)
            Case gAcctModules.FORTEG5
                Return New MISPTOptions(Me, cm)
            Case gAcctModules.QuickBooks
                Return New MIQBOptions(Me, cm)
            Case gAcctModules.SolutionAc
                Return New MISSAOptions(Me, cm)
            Case gAcctModules.Intacct
                Return New MIIntacctOptions(Me, cm)
            Case gAcctModules.QuickBooksOnline
                Return New MIQBOOptions(Me, cm, miSrcComponent, CType(MISession.getCurrentSession, MISession))
            Case Else
                Return New MIAccountingOptions(Me, cm)
        End Select

    End Function

    Public Overridable Function CreateInvoiceOptionsUI() As MIAccountingInvoiceOpts

        ' Reads the configured module rather than the type of Me, so the form follows
        ' configuration even when Me is a different connector.
        If MIConfigManager.Options("acctModule") = gAcctModules.Solution Then
            Return New MISAEInvoiceOpts(Me)
        ElseIf MIConfigManager.Options("acctModule") = gAcctModules.QuickBooks Then
            Return New MIQBInvoiceOpts(Me)
        Else
            Return New MIAccountingInvoiceOpts(Me)
        End If
    End Function

#End Region

#Region "Currency Synch"
    'No implementation here.
    Public Overridable Sub SynchCurrency()
    End Sub
#End Region

    ''' <summary>
    ''' No taxes are read in the base. RefreshTaxes reaches this only when AutoSynchTaxes is True.
    ''' </summary>
    Public Overridable Sub SynchTaxes()
    End Sub

#Region "SLT Assignments"
    Public Overridable Function AssignSalesSLT(ByRef drvSLTH As DataRowView, ByRef dtSLPRC As DataTable, ByVal bUndo As Boolean) As DataTable
        ' nothing at this time - not in AcctXfcOverride class
        Return Nothing
    End Function

    Public Overridable Function CheckSalesItemSLTMode(ByVal sbmItemId As String, ByVal sbmItemTrack As IxviLor.Globals.gItemTrack, _
                              ByVal salesItem As String, Optional ByVal showErrors As Boolean = True) As Boolean
        ' Accepts every item's tracking mode. ParseSalesItem and FindSalesItem call this only when
        ' the connector can assign serial or lot numbers, which the base cannot.
        Return True 'nothing in base class
    End Function
#End Region
    Public Overridable Function ClassNameFromJob(ByVal jobId As Object, _
                                                  ByVal jobName As Object) As String
        ' A Nothing or DBNull jobId gives "". A blank name returns the jobId untruncated.
        ' Otherwise "J12" and "Frame assembly" become "J12 Frame assembly", which is passed
        ' through MIUtils.CleanPKString and then cut to its first 31 characters, so the
        ' 31-character cap applies only to this combined form.
        If jobId Is Nothing OrElse IsDBNull(jobId) Then
            Return ""
        End If

        If jobName Is Nothing OrElse IsDBNull(jobName) OrElse CStr(jobName).Trim().Length = 0 Then
            Return CStr(jobId)
        End If
        Return Truncate(MIUtils.CleanPKString( _
                                CStr(jobId & " " & jobName), True, False, True), 31)

    End Function

#Region "Static Account Synch Methods"

    Public Shared Function CheckMatchingGLAccounts() As MICheckMatchingGLAccounts
        Dim frmCMGLA As MICheckMatchingGLAccounts 'form for checking matching GL accounts

        Try

            ' A Nothing option maps to gAcctModules.none, which matches no Case. The form then
            ' stays Nothing and the method returns Nothing.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    frmCMGLA = New MIQBCheckMatchingGLAccounts()
                Case gAcctModules.Intacct
                    frmCMGLA = New MIIntacctCheckMatchingGLAccounts()
                Case gAcctModules.Sisters
                    frmCMGLA = New MISBACheckMatchingGLAccounts()
                Case gAcctModules.Solution
                    frmCMGLA = New MISAECheckMatchingGLAccounts()
                Case gAcctModules.SolutionAc
                    frmCMGLA = New MISSACheckMatchingGLAccounts()
                Case gAcctModules.FORTEG5
                    frmCMGLA = New MISPTCheckMatchingGLAccounts()
                Case gAcctModules.QuickBooksOnline
                    ' For the online module, a temporary interface is created only to test the
                    ' connection through IsQBOConnected(True, True), and Using disposes it before
                    ' the form is used. A missing interface or a failed connection returns Nothing
                    ' without showing anything.
                    Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                        If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                            frmCMGLA = New MIQBOCheckMatchingGLAccounts()
                        Else
                            Return Nothing
                        End If
                    End Using
            End Select

            If frmCMGLA Is Nothing Then
                Return Nothing
            End If
            ' The dialog appears only when accounts are missing. The form is returned either way,
            ' and the caller owns it.
            If frmCMGLA.missingAccountsCount > 0 Then
                frmCMGLA.ShowDialog()
            End If

            Return frmCMGLA

        Catch ex As SBMLicenseException
            Return Nothing
        End Try

    End Function

    Public Shared Function CheckMatchingGLAccounts(ByRef subledgerDS As DataSet, Optional ByRef useXFC As MIAccountingInterface = Nothing) As MICheckMatchingGLAccounts
        Dim frmCMGLA As MICheckMatchingGLAccounts 'form for checking matching GL accounts

        Try

            ' Same module selection as the parameterless overload, with subledgerDS and useXFC
            ' passed to each form constructor. Licence exceptions from those constructors return
            ' Nothing.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    frmCMGLA = New MIQBCheckMatchingGLAccounts(subledgerDS, useXFC)
                Case gAcctModules.Intacct
                    frmCMGLA = New MIIntacctCheckMatchingGLAccounts(subledgerDS, useXFC)
                Case gAcctModules.Sisters
                    frmCMGLA = New MISBACheckMatchingGLAccounts(subledgerDS, useXFC)
                Case gAcctModules.Solution
                    frmCMGLA = New MISAECheckMatchingGLAccounts(subledgerDS, useXFC)
                Case gAcctModules.SolutionAc
                    frmCMGLA = New MISSACheckMatchingGLAccounts(subledgerDS, useXFC)
                Case gAcctModules.FORTEG5
                    frmCMGLA = New MISPTCheckMatchingGLAccounts(subledgerDS, useXFC)
                Case gAcctModules.QuickBooksOnline
                    Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                        If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                            frmCMGLA = New MIQBOCheckMatchingGLAccounts(subledgerDS, useXFC)
                        Else
                            Return Nothing
                        End If
                    End Using
            End Select

            If frmCMGLA Is Nothing Then
                Return Nothing
            End If
            If frmCMGLA.missingAccountsCount > 0 Then
                frmCMGLA.ShowDialog()
            End If

            Return frmCMGLA

        Catch ex As SBMLicenseException
            Return Nothing
        End Try

    End Function

    Public Shared Function CheckMatchingGLAccounts(ByRef procTbl As DataTable, Optional ByRef useXFC As MIAccountingInterface = Nothing) As MICheckMatchingGLAccounts
        Dim frmCMGLA As MICheckMatchingGLAccounts 'form for checking matching GL accounts

        Try

            ' Same selection again, passing procTbl and useXFC to the form constructors, with the
            ' same connection test for the online module.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    frmCMGLA = New MIQBCheckMatchingGLAccounts(procTbl, useXFC)
                Case gAcctModules.Intacct
                    frmCMGLA = New MIIntacctCheckMatchingGLAccounts(procTbl, useXFC)
                Case gAcctModules.Sisters
                    frmCMGLA = New MISBACheckMatchingGLAccounts(procTbl, useXFC)
                Case gAcctModules.Solution
                    frmCMGLA = New MISAECheckMatchingGLAccounts(procTbl, useXFC)
                Case gAcctModules.SolutionAc
                    frmCMGLA = New MISSACheckMatchingGLAccounts(procTbl, useXFC)
                Case gAcctModules.FORTEG5
                    frmCMGLA = New MISPTCheckMatchingGLAccounts(procTbl, useXFC)
                Case gAcctModules.QuickBooksOnline
                    Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                        If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                            frmCMGLA = New MIQBOCheckMatchingGLAccounts(procTbl, useXFC)
                        Else
                            Return Nothing
                        End If
                    End Using
            End Select

            If frmCMGLA Is Nothing Then
                Return Nothing
            End If
            If frmCMGLA.missingAccountsCount > 0 Then
                frmCMGLA.ShowDialog()
            End If

            Return frmCMGLA

        Catch ex As SBMLicenseException
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' First version takes in individual account ID and name
    ''' </summary>
    ''' <param name="acctId">Account ID to check</param>
    ''' <param name="acctName">Account name for the ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckMatchingGLAccounts(ByVal acctId As String, ByVal acctName As String, Optional ByRef useXFC As MIAccountingInterface = Nothing) As MICheckMatchingGLAccounts
        Dim frmCMGLA As MICheckMatchingGLAccounts 'form for checking matching GL accounts

        Try
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    frmCMGLA = New MIQBCheckMatchingGLAccounts(acctId, acctName, useXFC)
                Case gAcctModules.Intacct
                    frmCMGLA = New MIIntacctCheckMatchingGLAccounts(acctId, acctName, useXFC)
                Case gAcctModules.Sisters
                    frmCMGLA = New MISBACheckMatchingGLAccounts(acctId, acctName, useXFC)
                Case gAcctModules.Solution
                    frmCMGLA = New MISAECheckMatchingGLAccounts(acctId, acctName, useXFC)
                Case gAcctModules.SolutionAc
                    frmCMGLA = New MISSACheckMatchingGLAccounts(acctId, acctName, useXFC)
                Case gAcctModules.FORTEG5
                    frmCMGLA = New MISPTCheckMatchingGLAccounts(acctId, acctName, useXFC)
                Case gAcctModules.QuickBooksOnline
                    ' This branch shows and returns the form inside the Using block. When the
                    ' connection test fails, it falls through with the form still Nothing, so the
                    ' method returns Nothing.
                    Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                        If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                            frmCMGLA = New MIQBOCheckMatchingGLAccounts(acctId, acctName, useXFC)
                            If frmCMGLA.missingAccountsCount > 0 Then
                                frmCMGLA.ShowDialog()
                            End If
                            Return frmCMGLA
                        End If
                    End Using
            End Select

            If frmCMGLA Is Nothing Then
                Return Nothing
            End If

            ' When no accounts are missing, the form is disposed here without being shown, whereas
            ' the other overloads return an unshown form undisposed.
            If frmCMGLA.missingAccountsCount > 0 Then
                frmCMGLA.ShowDialog()
            Else
                frmCMGLA?.Dispose()
            End If

            Return frmCMGLA

        Catch ex As SBMLicenseException
            Return Nothing
        End Try

    End Function
#End Region

#Region "Find Account Tie"


    ' finds a sales order in the accounting package
    Public Shared Function FindSalesOrder(ByRef cmHeader As CurrencyManager, ByRef cmDetails As CurrencyManager,
                                        Optional singleLine As Boolean = False,
                                        Optional findMode As MIAccountingSOFinder.soFindMode = MIAccountingSOFinder.soFindMode.linkWO,
                                        Optional salesRef As String = Nothing) As MIAccountingSOFinder

        Dim frmFnd As MIAccountingSOFinder
        Try
            ' A finder is returned only after an OK result. On any other result it is disposed
            ' here and Nothing is returned, so the caller owns, and must dispose, any finder it
            ' receives. An unconnected online module leaves the finder Nothing.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    frmFnd = New MIQBSOFinder(cmHeader, cmDetails, singleLine, findMode, salesRef)
                Case gAcctModules.Sisters
                    frmFnd = New MISBASOFinder(cmHeader, cmDetails, singleLine, findMode, salesRef)
                Case gAcctModules.Solution
                    frmFnd = New MISAESOFinder(cmHeader, cmDetails, singleLine, findMode, salesRef)
                Case gAcctModules.SolutionAc
                    frmFnd = New MISSASOFinder(cmHeader, cmDetails, singleLine, findMode, salesRef)
                Case gAcctModules.FORTEG5
                    frmFnd = New MISPTSOFinder(cmHeader, cmDetails, singleLine, findMode, salesRef)
                Case gAcctModules.Intacct
                    frmFnd = New MIIntacctSOFinder(cmHeader, cmDetails, singleLine, findMode, salesRef)
                Case gAcctModules.QuickBooksOnline
                    Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                        If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                            frmFnd = New MIQBOSOFinder(cmHeader, cmDetails, singleLine, findMode, salesRef)
                        End If
                    End Using
            End Select

        Catch ex As SBMLicenseException
            Return Nothing
        End Try

        If frmFnd Is Nothing Then
            Return Nothing
        End If
        If frmFnd.ShowDialog() = DialogResult.OK Then
            Return frmFnd
        Else
            frmFnd.Dispose()
            Return Nothing
        End If


    End Function

#End Region

#Region "Formatting"
    ''' <summary>
    ''' Does overridable formatting on an unbound grid cell
    ''' </summary>
    ''' <param name="grid">Grid containing cell to format</param>
    ''' <param name="gridrow">UltraGridRow containing cell to format</param>
    ''' <remarks>Does not format the second instance of the sales item in both the receipts
    ''' and products grid on the output screen. This is because in some specialized cases,
    ''' the sales item unbound may need to be changed to blank; therefore this function
    ''' is not ideal as only required formatting should be added to this method.</remarks>
    Public Shared Sub FormatUnboundGridCells(ByRef grid As Infragistics.Win.UltraWinGrid.UltraGrid, _
                                             ByRef gridrow As Infragistics.Win.UltraWinGrid.UltraGridRow)

        ' Only grids with a DataMember are formatted. For each known table, the raw sales item or
        ' sales-order column is copied to its "_unbound" twin in display form, and columns missing
        ' from band 0 are skipped. Each helper builds and disposes its own connector, so the
        ' licence and initialization steps run once per formatted cell.
        If Not grid.DataMember Is Nothing Then
            Select Case grid.DataMember
                Case "MIITEM"
                    If grid.DisplayLayout.Bands(0).Columns.IndexOf("sales_unbound") >= 0 Then
                        gridrow.Cells("sales_unbound").Value = DisplayableSalesItem(CStr(gridrow.Cells("sales").Value))
                    End If
                Case "MIMOH", "MIWOD"
                    If Not IsDBNull(gridrow.Cells("oeOrdNo").Value) Then
                        If grid.DisplayLayout.Bands(0).Columns.IndexOf("oeOrdNo_unbound") >= 0 Then
                            gridrow.Cells("oeOrdNo_unbound").Value = DisplayableSORef(CStr(gridrow.Cells("oeOrdNo").Value), CInt(gridrow.Cells("oeOrdDtLn").Value))
                        End If
                    End If
                    'Check if we have prod sales item added to the grid
                    If grid.DisplayLayout.Bands(0).Columns.Exists("buildSales_unbound") Then
                        gridrow.Cells("buildSales_unbound").Value = DisplayableSalesItem(CStr(gridrow.Cells("buildSales").Value))
                    End If
                Case "MIWOH"
                    If Not IsDBNull(gridrow.Cells("oeOrdNo").Value) Then
                        If grid.DisplayLayout.Bands(0).Columns.IndexOf("oeOrdNo_unbound") >= 0 Then
                            ' Work order headers have no line column, so -1 is passed as the line
                            ' number.
                            gridrow.Cells("oeOrdNo_unbound").Value = DisplayableSORef(CStr(gridrow.Cells("oeOrdNo").Value), -1)
                        End If
                    End If
                Case "MISLHIST", "MISLTH", "MILOGH"
                    If Not IsDBNull(gridrow.Cells("xvarSOId").Value) Then
                        If grid.DisplayLayout.Bands(0).Columns.IndexOf("xvarSOId_unbound") >= 0 Then
                            gridrow.Cells("xvarSOId_unbound").Value = DisplayableSORef(CStr(gridrow.Cells("xvarSOId").Value), CInt(gridrow.Cells("xvarSOLn").Value))
                        End If
                    End If
                Case "MIILOC"
                    'itemid mapped from miiloc (not miitem) is the only item id from miiloc that shows up on a grid detachedfromwo.vb
                    If grid.DisplayLayout.Bands(0).Columns.IndexOf("itemId@MIITEM>sales_unbound") >= 0 Then
                        gridrow.Cells("itemId@MIITEM>sales_unbound").Value = DisplayableSalesItem(CStr(gridrow.Cells("itemId@MIITEM>sales").Value))
                    End If
                Case "MISCHAUT"
                    If Not IsDBNull(gridrow.Cells("SOId").Value) Then
                        If grid.DisplayLayout.Bands(0).Columns.IndexOf("SOId_unbound") >= 0 Then
                            gridrow.Cells("SOId_unbound").Value = DisplayableSORef(CStr(gridrow.Cells("SOId").Value), CInt(gridrow.Cells("Detail").Value))
                        End If
                    End If
                Case "MIMTBD"
                    If grid.DisplayLayout.Bands(0).Columns.IndexOf("xvarICId_unbound") >= 0 Then
                        ' A DBNull source becomes an empty string here. The other tables leave the
                        ' unbound cell unchanged when their source is DBNull.
                        If IsDBNull(gridrow.Cells("xvarICId").Value) Then
                            gridrow.Cells("xvarICId_unbound").Value = ""
                        Else
                            gridrow.Cells("xvarICId_unbound").Value = DisplayableSalesItem(CStr(gridrow.Cells("xvarICId").Value))
                        End If
                    End If
            End Select
        End If

    End Sub
#End Region

#Region "Generic interface commands"
    Public Shared Function DisplayableSORef(ByVal soId As String, ByVal soLine As Integer, Optional ByVal includeLineNum As Boolean = True) As String
        ' With no connector the result is "", so grids show blank references when accounting is
        ' unavailable. Otherwise the connector's DisplayableSalesOrderRef decides the text.
        Using xfc As MIAccountingInterface = CreateAccountingInterface()
            If xfc Is Nothing Then
                Return ""
            End If
            Return xfc.DisplayableSalesOrderRef(soId, soLine, includeLineNum)
        End Using
    End Function

    Public Shared Function DisplayableSalesItem(ByVal salesItem As String) As String
        Using xfc As MIAccountingInterface = CreateAccountingInterface()
            ' Unlike DisplayableSORef, this falls back to the raw item reference when no connector
            ' exists.
            If xfc Is Nothing Then
                Return salesItem
            End If
            Return CStr(xfc.DisplayableSalesItemRef(salesItem))
        End Using
    End Function

    Public Shared Function DisplayableSalesLocation(ByVal salesLocRef As String) As String
        Using xfc As MIAccountingInterface = CreateAccountingInterface()
            If xfc Is Nothing Then
                Return ""
            End If
            ' This test repeats the one inside the base DisplayableSalesLoc, so even a connector
            ' overriding DisplayableSalesLoc is bypassed while it cannot specify locations.
            If Not xfc.CanSpecifySalesLocation() Then
                Return xfc.rmLocal.GetString("interfaceDisplayName")
            Else
                Return xfc.DisplayableSalesLoc(salesLocRef)
            End If
        End Using

    End Function

    Public Shared Function ParseSalesItem(ByVal salesItem As String, _
                                ByVal sbmItem As Object, _
                                ByVal sbmItemTrack As IxviLor.Globals.gItemTrack) As String


        Using xfc As MIAccountingInterface = CreateAccountingInterface()
            If xfc Is Nothing Then
                Return salesItem
            End If

            ' A DBNull SBM item skips the serial and lot check and goes straight to
            ' ParseSalesItemRef. Otherwise, for connectors that assign serial or lot numbers, a
            ' failed LogOn returns the raw item unparsed, and a tracking-mode mismatch returns "".
            If Not IsDBNull(sbmItem) Then
                If xfc.CanAssignSerialNumbers() OrElse xfc.CanAssignLotNumbers() Then
                    If xfc.LogOn() Then
                        If xfc.CheckSalesItemSLTMode(CStr(sbmItem), sbmItemTrack, salesItem) Then
                            Return xfc.ParseSalesItemRef(salesItem)
                        Else
                            Return ""
                        End If
                    Else
                        Return salesItem
                    End If
                End If
            End If
            Return xfc.ParseSalesItemRef(salesItem)
        End Using

    End Function

    Public Shared Function FindSalesItem(ByVal sbmItemId As Object, _
                                        ByVal sbmItemTrack As IxviLor.Globals.gItemTrack, _
                                         Optional ByVal dialogTitle As String = Nothing, _
                                         Optional ByVal isTemplate As Boolean = False) As String
        Dim finder As MIAccountingItemFinder

        ' The outer Finally disposes the finder on every path. The string returned is read from
        ' selectedItemId before disposal, so it survives.
        Try
            Try
                Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                    Case gAcctModules.QuickBooks
                        finder = New MIQBItemFinder(0, dialogTitle)
                    Case gAcctModules.Intacct
                        finder = New MIIntacctItemFinder(0, dialogTitle, isTemplate)
                    Case gAcctModules.Sisters
                        finder = New MISBAItemFinder(0, dialogTitle)
                    Case gAcctModules.Solution
                        finder = New MISAEItemFinder(0, dialogTitle)
                    Case gAcctModules.SolutionAc
                        finder = New MISSAItemFinder(0, dialogTitle)
                    Case gAcctModules.FORTEG5
                        finder = New MISPTItemFinder(0, dialogTitle)
                    Case gAcctModules.QuickBooksOnline
                        Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                            If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                                finder = New MIQBOItemFinder(0, dialogTitle)
                            End If
                        End Using
                End Select
            Catch ex As SBMLicenseException
                ' Only licence exceptions raised while constructing a finder are caught. Other
                ' exceptions, including those from the dialog, propagate after the finder is
                ' disposed.
                Return Nothing
            End Try

            If finder Is Nothing Then
                Return Nothing
            Else
                ' When the dialog is not OK, or no serial or lot check applies, the method returns
                ' whatever selectedItemId holds.
                If finder.ShowDialog() = DialogResult.OK Then
                    If finder.selectedItemId Is Nothing Then
                        Return Nothing
                    End If
                    ' make sure that the item mode matches for both incoming and outgoing
                    If Not IsDBNull(sbmItemId) Then
                        ' The check uses a fresh connector and, unlike ParseSalesItem, does not
                        ' call LogOn before CheckSalesItemSLTMode. A mismatch makes the selection
                        ' come back as Nothing.
                        Using xfc As MIAccountingInterface = CreateAccountingInterface()
                            If xfc IsNot Nothing Then
                                If xfc.CanAssignSerialNumbers() OrElse xfc.CanAssignLotNumbers() Then
                                    If xfc.CheckSalesItemSLTMode(CStr(sbmItemId), sbmItemTrack, finder.selectedItemId) Then
                                        Return finder.selectedItemId
                                    Else
                                        Return Nothing
                                    End If
                                End If
                            End If
                        End Using
                    End If
                End If
                Return finder.selectedItemId
            End If
        Finally
            finder?.Dispose()
        End Try
    End Function

    ' finds an existing or created Location corresponding to a SL ID
    Public Shared Function FindSalesLocation() As String
        Dim finder As MIAccountingLocFinder

        Try
            ' Only Solution, SolutionAc, QuickBooks, Intacct and the online module have a location
            ' finder. Sisters and FORTEG5 reach Case Else and return Nothing, and selectedLocId is
            ' returned only after an OK.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.Solution
                    finder = New MISAELocFinder
                Case gAcctModules.SolutionAc
                    finder = New MISSALocFinder
                Case gAcctModules.QuickBooks
                    finder = New MIQBLocFinder
                Case gAcctModules.Intacct
                    finder = New MIIntacctLocFinder
                Case gAcctModules.QuickBooksOnline
                    Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                        If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                            finder = New MIQBOLocFinder
                        End If
                    End Using
                Case Else
                    Return Nothing
            End Select
            If Not finder Is Nothing Then
                If finder.ShowDialog() = DialogResult.OK Then
                    Return finder.selectedLocId
                End If
            End If
        Catch ex As SBMLicenseException
            Return Nothing
        Finally
            finder?.Dispose()
        End Try

        Return Nothing

    End Function

    ' finds an existing or created customer corresponding to an AR transaction
    Public Shared Function FindCustomer(Optional ByVal dialogTitle As String = Nothing) As String
        Dim finder As MIAccountingCustomerFinder
        ' cust stays Nothing unless the dialog ends with OK. Sisters and SolutionAc have no
        ' customer finder and return Nothing.
        Dim cust As String = Nothing


        Try
            Try
                Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                    Case gAcctModules.QuickBooks
                        finder = New MIQBCustomerFinder(dialogTitle)
                    Case gAcctModules.FORTEG5
                        finder = New MISPTCustomerFinder(dialogTitle)
                    Case gAcctModules.Solution
                        finder = New MISAECustomerFinder(dialogTitle)
                    Case gAcctModules.Intacct
                        finder = New MIIntacctCustomerFinder(dialogTitle)
                    Case gAcctModules.QuickBooksOnline
                        Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                            If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                                finder = New MIQBOCustomerFinder(dialogTitle)
                            End If
                        End Using
                    Case Else
                        Return Nothing
                End Select

            Catch ex As SBMLicenseException
                Return Nothing
            End Try

            If Not finder Is Nothing Then
                If finder.ShowDialog() = DialogResult.OK Then
                    cust = finder.selectedCustomerName
                End If
            End If
        Finally
            finder?.Dispose()
        End Try

        Return cust

    End Function

    Public Shared Function ImportItems() As Boolean
        ' finds an existing or created Item corresponding to an SKU
        Dim finder As MIAccountingItemFinder = Nothing

        Try
            ' Uses the same finder classes as FindSalesItem, but passes 1 where FindSalesItem
            ' passes 0. Any dialog result except Cancel counts as success, while licence
            ' exceptions and unmatched modules give False.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    finder = New MIQBItemFinder(1, Nothing)
                Case gAcctModules.Intacct
                    finder = New MIIntacctItemFinder(1, Nothing, False)
                Case gAcctModules.Sisters
                    finder = New MISBAItemFinder(1, Nothing)
                Case gAcctModules.Solution
                    finder = New MISAEItemFinder(1, Nothing)
                Case gAcctModules.SolutionAc
                    finder = New MISSAItemFinder(1, Nothing)
                Case gAcctModules.FORTEG5
                    finder = New MISPTItemFinder(1, Nothing)
                Case gAcctModules.QuickBooksOnline
                    Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                        If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                            finder = New MIQBOItemFinder(1, Nothing)
                        End If
                    End Using
            End Select
            If Not finder Is Nothing Then
                Return (finder.ShowDialog() <> DialogResult.Cancel)
            End If
        Catch ex As SBMLicenseException
        Finally
            finder?.Dispose()
        End Try

        Return False

    End Function

    Public Shared Function FindAccountingAccount() As Form
        Dim finder As MIAccountingAccountFinder
        Try
            ' Unlike the other lookups, the online module is not connection-tested here. The
            ' finder is returned to the caller only after an OK and is not disposed in this
            ' method.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    finder = New MIQBAccountFinder()
                Case gAcctModules.Intacct
                    finder = New MIIntacctAccountFinder(0)
                Case gAcctModules.Sisters
                    finder = New MISBAAccountFinder(0)
                Case gAcctModules.Solution
                    finder = New MISAEAccountFinder(0)
                Case gAcctModules.SolutionAc
                    finder = New MISSAAccountFinder()
                Case gAcctModules.FORTEG5
                    finder = New MISPTAccountFinder()
                Case gAcctModules.QuickBooksOnline
                    finder = New MIQBOAccountFinder(0)
                Case Else
                    Return Nothing
            End Select
        Catch ex As SBMLicenseException
            Return Nothing
        End Try

        If finder.ShowDialog() = DialogResult.OK Then
            Return finder
        Else
            Return Nothing
        End If

    End Function

    Public Shared Function ImportAccounts() As Boolean
        Dim finder As MIAccountingAccountFinder = Nothing
        Try
            ' Passes 1 to each account finder constructor, where FindAccountingAccount passes 0 or
            ' nothing. Any dialog result except Cancel returns True, and a licence exception gives
            ' False.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    finder = New MIQBAccountFinder(1)
                Case gAcctModules.Intacct
                    finder = New MIIntacctAccountFinder(1)
                Case gAcctModules.Sisters
                    finder = New MISBAAccountFinder(1)
                Case gAcctModules.Solution
                    finder = New MISAEAccountFinder(1)
                Case gAcctModules.SolutionAc
                    finder = New MISSAAccountFinder(1)
                Case gAcctModules.FORTEG5
                    finder = New MISPTAccountFinder(1)
                Case gAcctModules.QuickBooksOnline
                    finder = New MIQBOAccountFinder(1)
            End Select
            If Not finder Is Nothing Then
                Return (finder.ShowDialog() <> DialogResult.Cancel)
            End If
        Catch ex As SBMLicenseException
        Finally
            ' appears we control lifetime
            finder?.Dispose()
        End Try

        Return False

    End Function

    ' finds an existing or created Vendor corresponding to a sub ledger entry
    Public Shared Function FindAccountingVendor() As Form

        Dim finder As MIAccountingVendorFinder
        Try
            ' Passes True to the vendor finder constructors, where ImportVendors passes False. The
            ' finder is returned to the caller only after an OK.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    finder = New MIQBVendorFinder(True)
                Case gAcctModules.Sisters
                    finder = New MISBAVendorFinder(True)
                Case gAcctModules.Solution
                    finder = New MISAEVendorFinder(True)
                Case gAcctModules.SolutionAc
                    finder = New MISSAVendorFinder(True)
                Case gAcctModules.FORTEG5
                    finder = New MISPTVendorFinder(True)
                Case gAcctModules.Intacct
                    finder = New MIIntacctVendorFinder(True)
                Case gAcctModules.QuickBooksOnline
                    Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                        If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                            finder = New MIQBOVendorFinder(True)
                        End If
                    End Using
                Case Else
                    Return Nothing
            End Select
        Catch ex As SBMLicenseException
            Return Nothing
        End Try
        If Not finder Is Nothing Then
            If finder.ShowDialog() = DialogResult.OK Then
                Return finder
            End If
        End If
        Return Nothing

    End Function

    ' import additional vendors
    Public Shared Function ImportVendors() As Boolean
        Dim finder As MIAccountingVendorFinder = Nothing

        Try
            ' Any dialog result except Cancel returns True. Licence exceptions and modules with no
            ' vendor finder return False, and Finally always disposes the finder.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    finder = New MIQBVendorFinder(False)
                Case gAcctModules.Sisters
                    finder = New MISBAVendorFinder(False)
                Case gAcctModules.Solution
                    finder = New MISAEVendorFinder(False)
                Case gAcctModules.SolutionAc
                    finder = New MISSAVendorFinder(False)
                Case gAcctModules.FORTEG5
                    finder = New MISPTVendorFinder(False)
                Case gAcctModules.Intacct
                    finder = New MIIntacctVendorFinder(False)
                Case gAcctModules.QuickBooksOnline
                    Using qboXfc As MIQBOInterface = CType(CreateAccountingInterface(), MIQBOInterface)
                        If qboXfc IsNot Nothing AndAlso qboXfc.IsQBOConnected(True, True) Then
                            finder = New MIQBOVendorFinder(False)
                        End If
                    End Using
            End Select
            If Not finder Is Nothing Then
                Return (finder.ShowDialog() <> DialogResult.Cancel)
            End If
        Catch ex As SBMLicenseException
        Finally
            ' appears we control lifetime
            finder?.Dispose()
        End Try

        Return False

    End Function

    Public Shared Function CreateProcessSalesOrdersUI() As MIProcessSalesOrders
        Try
            ' Each Case returns a new, unshown form that the caller owns. A licence exception from
            ' a constructor, or an unmatched module, gives Nothing.
            Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
                Case gAcctModules.QuickBooks
                    Return New MIQBProcessSalesOrders
                Case gAcctModules.Sisters
                    Return New MISBAProcessSalesOrders
                Case gAcctModules.Solution
                    Return New MISAEProcessSalesOrders
                Case gAcctModules.SolutionAc
                    Return New MISSAProcessSalesOrders
                Case gAcctModules.FORTEG5
                    Return New MISPTProcessSalesOrders
                Case gAcctModules.Intacct
                    Return New MIIntacctProcessSalesOrders
                Case gAcctModules.QuickBooksOnline
                    Return New MIQBOProcessSalesOrders
                Case Else
            End Select
        Catch ex As SBMLicenseException
        End Try

        Return Nothing

    End Function

    ' just processes SO's
    Public Shared Function ProcessSalesOrdersTypeName() As String
        ' Gives the full type name of the configured module's process-sales-orders form without
        ' constructing it, so no licence check runs here.
        Select Case CType(IIf(MIConfigManager.Options("acctModule") Is Nothing, gAcctModules.none, MIConfigManager.Options("acctModule")), gAcctModules)
            Case gAcctModules.QuickBooks
                Return GetType(MIQBProcessSalesOrders).ToString
            Case gAcctModules.Sisters
                Return GetType(MISBAProcessSalesOrders).ToString
            Case gAcctModules.Solution
                Return GetType(MISAEProcessSalesOrders).ToString
            Case gAcctModules.SolutionAc
                Return GetType(MISSAProcessSalesOrders).ToString
            Case gAcctModules.FORTEG5
                Return GetType(MISPTProcessSalesOrders).ToString
            Case gAcctModules.Intacct
                Return GetType(MIIntacctProcessSalesOrders).ToString
            Case gAcctModules.QuickBooksOnline
                Return GetType(MIQBOProcessSalesOrders).ToString
            Case Else
        End Select

        Return False

    End Function

#End Region

    ' check that the procTbl's accounts exist in accounting
    Protected Sub CheckTransAccounts(ByRef procTable As DataTable)

        ' Collects distinct acctId values, and the first acctName seen for each id wins. Rows
        ' (100, Sales), (100, Revenue) and (200, COGS) check 100 with "Sales" and 200 with "COGS",
        ' so each account is queried only once.
        Dim ht As New Hashtable

        For Each dr As DataRow In procTable.Rows
            If Not ht.Contains(dr("acctId")) Then
                ht.Add(dr("acctId"), dr("acctName"))
            End If
        Next
        For Each acct As String In ht.Keys

            ' Each missing account adds a priority-0 row whose message is transAccountMissing
            ' filled with the account name. TABLE is left empty.
            If Not CheckAccountExists(acct, CStr(ht.Item(acct))) Then
                Dim args(0) As String
                Dim msg As String

                args(0) = CStr(ht.Item(acct))
                msg = MIUtils.MessageReplace(rmLocal, "transAccountMissing", args)
                MIAccountingInterface.InsertErrRow(errTable, 0, _
                      "", msg)
            End If


        Next


    End Sub

    Public Shared Function Truncate(ByVal inStr As String, ByVal maxLen As Integer) As String

        ' Truncate("ABCDEF", 4) gives "ABCD", and strings of maxLen characters or fewer come back
        ' unchanged. inStr must not be Nothing, since its Length is read first.
        If inStr.Length <= maxLen Then
            Return inStr
        Else
            Return inStr.Substring(0, maxLen)
        End If

    End Function

    Protected Overridable Sub CreateNeededClasses(ByRef procTbl0 As DataTable, _
                    Optional ByRef frm As MIConnectStatus = Nothing)
        Dim closeStatusOnExit As Boolean = False
        Dim curBetweenRows As Integer = 0
        Dim curPercent As Double
        Dim statusMsg As String

        ' The filter keeps rows whose jobId is not empty. The inner test repeats the DBNull and
        ' empty checks before CreateClass is called.
        Dim jobRows() As DataRow = procTbl0.Select("jobId <> ''")
        statusMsg = rmLocal.GetString("creatingJobClasses")
        ' When the caller passes Nothing, a status form is created, shown and closed at the end,
        ' and the caller's variable is left pointing at that closed form. A form supplied by the
        ' caller stays open.
        If frm Is Nothing Then
            closeStatusOnExit = True
            frm = New MIConnectStatus()
            frm.Show()
        End If
        For Each dr1 As DataRow In jobRows

            ' The percentage is measured against every row of procTbl0 and computed before
            ' counting the current row. With 10 rows of which 4 have jobs, the status shows 0, 10,
            ' 20 and 30 percent.
            curPercent = (curBetweenRows / procTbl0.Rows.Count) * 100
            curBetweenRows += 1
            frm.UpdateStatus(statusMsg, CInt(curPercent))

            If Not IsDBNull(dr1("jobId")) _
                AndAlso dr1("jobId").Length > 0 Then

                ' Every matching row calls CreateClass, so a job id shared by several rows is sent
                ' once per row.
                CreateClass(ClassNameFromJob(dr1("jobId"), dr1("jobName")))

            End If
        Next
        If closeStatusOnExit Then
            frm.Close()
        End If


    End Sub

    ''' <summary>
    ''' PRIORITY and ERRCODE are Int32 and the rest are strings. FRIENDLY_KEY defaults to DBNull,
    ''' and because InsertErrRow never sets it, only code writing that column directly fills it.
    ''' </summary>
    Protected Function buildErrTable() As DataTable
        Dim dt As New DataTable
        Dim dcol As DataColumn
        dt.TableName = "Errors"

        dcol = New DataColumn
        dcol.ColumnName = "PRIORITY"
        dcol.DataType = System.Type.GetType("System.Int32")
        dcol.Caption = "Priority"
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "TABLE"
        dcol.DataType = System.Type.GetType("System.String")
        dcol.Caption = "Table w/Error"
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "ERRMSG"
        dcol.DataType = System.Type.GetType("System.String")
        dcol.Caption = "Error Message"
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "ERRCODE"
        dcol.DataType = System.Type.GetType("System.Int32")
        dcol.Caption = "Error Code"
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "EXCEPTION_MSG"
        dcol.DataType = System.Type.GetType("System.String")
        dcol.Caption = "Exception Message"
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "FRIENDLY_NAME"
        dcol.DataType = System.Type.GetType("System.String")
        dcol.Caption = "Table Name"
        dt.Columns.Add(dcol)

        dcol = New DataColumn
        dcol.ColumnName = "FRIENDLY_KEY"
        dcol.DataType = System.Type.GetType("System.String")
        dcol.Caption = "ID"
        dcol.DefaultValue = DBNull.Value
        dt.Columns.Add(dcol)

        Return dt
    End Function

    Friend Shared Sub InsertErrRow(ByRef ErrorTable As DataTable, _
          ByVal Priority As Integer, _
          ByVal tbl As String, ByVal errMsg As String, _
          Optional ByVal errCode As Integer = 0, _
          Optional ByVal ExMsg As String = "", _
          Optional ByVal tbl_Friend As String = "", _
          Optional ByVal insertFirst As Boolean = False)

        'insert a new record
        Dim dr As DataRow = ErrorTable.NewRow
        dr("PRIORITY") = Priority
        dr("TABLE") = tbl
        dr("ERRMSG") = errMsg
        dr("ERRCODE") = errCode
        dr("EXCEPTION_MSG") = ExMsg
        dr("FRIENDLY_NAME") = tbl_Friend
        If insertFirst Then
            ErrorTable.Rows.InsertAt(dr, 0)
        Else
            ErrorTable.Rows.Add(dr)
        End If

    End Sub

    ''' <summary>
    ''' Explicit values keep each member's integer fixed even if members are reordered.
    ''' ReadSalesOrderInfo receives a list of these in readTypes.
    ''' </summary>
    Public Enum ReadSalesOrderType
        orders = 0
        quotes = 1
        receipts = 2
    End Enum

    ''' <summary>
    ''' ReadSalesInvoiceInfo receives a list of these in readTypes. As above, the explicit values
    ''' keep each integer stable.
    ''' </summary>
    Public Enum readSalesInvoiceTypes
        salesInvoices = 0
        estimates = 1
        salesReceipts = 2
    End Enum

End Class
