Imports System.Data
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Text
Imports System.Windows.Forms
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports Microsoft.Win32
Imports System.Threading
Imports ZenveNor.Client

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Version number read from configuration as text, such as "17". It decides which interop
    ''' assembly and which LoginClass are used. An empty value means no version was configured, and
    ''' no bundled library is then loaded by InitializeInterface.
    ''' </summary>
    Private sptVersion As String = ""

    ' Peachtree Vendor Name
    Public Const SPT_VendorName As String = "IXVILOR INC"
    ''' <summary>
    ''' Credential passed to GetApplication on every connection attempt. It is built once in the
    ''' constructor, held as a SecureString, and turned back into plain text only at the call.
    ''' </summary>
    Private ReadOnly _peachTreeP As Security.SecureString

    ' Peachtree row limit
    Public Const SPT_RowLimit As Integer = 500

    '---- Required for Peachtree Vista Partner
    Private needsCredentialsInternal As Boolean = False

    ''' <summary>
    ''' Decimal places for totals, unit prices and quantities. Each defaults to 2 and is overwritten
    ''' from the glTotalDec, glUnitDec and glQtyDec options in InitializeInterface.
    ''' </summary>
    Public glTotalDec As Integer = 2
    Public glUnitDec As Integer = 2
    Public glQtyDec As Integer = 2

    ''' <summary>
    ''' Late-bound application object returned by GetApplication, and Nothing while not connected.
    ''' LogOn and openSPTnoCompany assign it. is2011SR2orLater and GetSOLineItemRemInfo call members
    ''' on it directly, so they need a prior connection.
    ''' </summary>
    Private PeachtreeInstance As Object = Nothing
    Dim DiscountDate As Date
    Dim DiscountRate As Decimal
    ''' <summary>
    ''' asmSPT is the loaded interop assembly that FetchSPTClass creates LoginClass from by
    ''' reflection. Once set, openSPTnoCompany reuses it without loading another.
    ''' </summary>
    Public asmSPT, asmSPTNET As Assembly

    ''' <summary>
    ''' ANSI entry point in mpr.dll that resolves a local drive name to its network path, writing
    ''' into the StringBuilder up to the size given in cbRemoteName.
    ''' </summary>
    Public Declare Ansi Function WNetGetConnection Lib "mpr.dll" Alias "WNetGetConnectionA" (ByRef localName As String, ByVal remoteName As StringBuilder, ByRef cbRemoteName As Integer) As Integer

    ''' <summary>
    ''' Lazy wrapper, so the private constructor runs once, on the first read of Instance. With the
    ''' default Lazy mode, an exception thrown by the constructor is cached and rethrown on every
    ''' later read.
    ''' </summary>
    Private Shared ReadOnly mInstance = New Lazy(Of MISPTInterface)(Function() New MISPTInterface())

    ''' <summary>
    ''' Looks up the type by its full name in the given assembly; throwOnError True makes a missing
    ''' name raise instead of returning Nothing. a holds constructor arguments, and Nothing selects
    ''' the parameterless constructor.
    ''' </summary>
    Friend Function FetchSPTClass(ByRef asm As Assembly, ByVal clsnam As String, Optional ByVal a() As Object = Nothing) As Object
        Return Activator.CreateInstance(asm.GetType(clsnam, True), a)
    End Function

    'This ensures a shared instance of the class
    Private Sub New()


        Dim ErrorSuggestion As String = ""
        ' The license check comes before any other setup, so without the integration feature no
        ' instance is built and the suggestion text becomes the exception message.
        If Not ClientGlobals.MIPermissions.CheckLicense(gLicenseTypes.AcctPeachTree, , ErrorSuggestion) Then
            Throw New Exception(ErrorSuggestion)
        End If

        ' determine the appropriate resource name
        Dim TempAssembly = Me.GetType().Assembly
        ' The culture is taken as its uppercase three-letter ISO code, so an English culture gives
        ' "ENG" and the resource name "<assembly name>.SPTResENG". rmLocal must be ready before
        ' any error or dialog text is read.
        Dim cultureInfo = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Dim resourceName = TempAssembly.GetName().Name & ".SPTRes" & cultureInfo
        rmLocal = New ResourceManager(resourceName, TempAssembly)

        Dim upgradekey As String = String.Empty
        Using client As New MISourceComponent()

            client.AdminService("", IxviLor.Globals.gAdminOps.GetSysInfo, True)
            ' upgradekey is taken from the baseLicense column only when the admin call reported no
            ' errors and returned at least one row; otherwise it stays empty.
            If client.ErrorTable.Rows.Count = 0 AndAlso client.AdminDS IsNot Nothing AndAlso client.AdminDS.Tables.Count > 0 AndAlso client.AdminDS.Tables(0).Rows.Count > 0 Then
                upgradekey = CType(client.AdminDS.Tables(0).Rows(0)("baseLicense"), String)
            End If
        End Using

        ' The key manager returns Base64 text. The first 32 decoded bytes are read as UTF-8 and
        ' wrapped in a SecureString, so the decoded value must hold at least 32 bytes or GetString
        ' throws.
        _peachTreeP = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(ZenveNorClient.GetValue(ZenveNorClient.ReqKey.SRN_PeachtreeP, upgradekey)), 0, 32).ToSecureString
        ' Called last, because it reads rmLocal and the settings, and it may load the interop
        ' assembly that LogOn needs.
        InitializeInterface()
    End Sub

    'Shared instance of the class
    Public Shared ReadOnly Property Instance() As MISPTInterface
        Get
            Return mInstance.Value
        End Get
    End Property

    ''' <summary>
    ''' Chooses and loads the interop assembly, sets the credentials flag and reads decimal
    ''' settings. It runs from the constructor, so its state is in place before LogOn or
    ''' GetCompanies can be called.
    ''' </summary>
    Public Overrides Sub InitializeInterface()

        'call property that forces load of company file
        ClearErrors()

        ' Parsed first because the assembly selection below only uses the installed product folder
        ' when companyFileName is not empty.
        ParseCompanyFileAndCredentials(GetSBMAppSetting(ConfigFileCompanySettingName))

        Dim fiSPT As New IO.FileInfo(Reflection.Assembly.GetExecutingAssembly.Location)

        Dim dir = fiSPT.DirectoryName
        ' Points the object directory at this assembly's folder, the same folder the bundled
        ' interop libraries are loaded from below.
        Obmanager.Objectdirectory = fiSPT.DirectoryName

        sptVersion = ClientGlobals.MIConfigManager.GetOptionXML("SPTVersionNumber")
        ' For version 17 or later with a company configured, the interop library shipped in the
        ' installed product folder is preferred. That folder is found through the registry for
        ' this exact version.
        If companyFileName <> "" And sptVersion <> "" Then
            If CInt(sptVersion) >= 17 Then
                Dim sptPath = GetSptInstallPath(sptVersion)
                If sptPath.Length > 0 Then
                    asmSPT = Reflection.Assembly.LoadFrom(sptPath & "\Interop.PeachwServer.dll")

                End If
            End If
        End If
        ' Fallback to a bundled copy beside this assembly, chosen by exact version text. Any other
        ' value, including empty, leaves asmSPT Nothing.
        If asmSPT Is Nothing Then
            If sptVersion = "18" Then
                asmSPT = System.Reflection.Assembly.LoadFrom(dir & "\Interop.PeachwServer18.dll")
            ElseIf sptVersion = "17" Then
                asmSPT = System.Reflection.Assembly.LoadFrom(dir & "\Interop.PeachwServer.dll")
            ElseIf sptVersion = "16" Then
                asmSPT = System.Reflection.Assembly.LoadFrom(dir & "\Interop.PeachtreeAccounting.dll")

            End If
        End If
        ' Reset first so a failed parse below leaves the flag False. A non-numeric version makes
        ' CInt throw, and the empty Catch keeps that default. A zero Length counts as False, so an
        ' empty version skips the parse.
        SetNeedsCredentials(False)

        Try
            If sptVersion.Length Then
                SetNeedsCredentials(CInt(sptVersion) > 16)
            End If
        Catch ex As Exception

        End Try

        ' Base-class switches that enable past-session-date warnings and vendor IDs for this
        ' product.
        useWarnPastSessionDate = True
        useVendorId = True

        Dim dr As DataRowView = Nothing
        ' An empty option means not set and gives 2. Otherwise the text is converted implicitly to
        ' Integer, so non-numeric text throws out of InitializeInterface. dr is reset before each
        ' lookup so no row carries over.
        If ClientGlobals.MIConfigManager.GetOptionXML(dr, "glTotalDec") = "" Then
            glTotalDec = 2
        Else
            glTotalDec = ClientGlobals.MIConfigManager.GetOptionXML(dr, "glTotalDec")
        End If
        dr = Nothing
        If ClientGlobals.MIConfigManager.GetOptionXML(dr, "glQtyDec") = "" Then
            glQtyDec = 2
        Else
            glQtyDec = ClientGlobals.MIConfigManager.GetOptionXML(dr, "glQtyDec")
        End If
        dr = Nothing
        If ClientGlobals.MIConfigManager.GetOptionXML(dr, "glUnitDec") = "" Then
            glUnitDec = 2
        Else
            glUnitDec = ClientGlobals.MIConfigManager.GetOptionXML(dr, "glUnitDec")
        End If

    End Sub

    ''' <summary>
    ''' An empty version makes GetSptInstallPath search every configured version. When no path is
    ''' found, the Try falls through and the function returns its default, False.
    ''' </summary>
    Public Overrides Function IsAccountingSoftwareInstalled() As Boolean
        Try
            Dim instPath = GetSptInstallPath("")
            If instPath.Length > 0 Then
                Return True
            End If
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
            Return False
        End Try
    End Function

    Private Sub UpdatePTConfigInfo(ByVal InputKey As String, ByVal InputVal As String)
        ' Writes InputVal only when at least one of its comma-space entries is missing from the
        ' current setting, compared trimmed and case-insensitively. Example: a setting of "PTX,
        ' PCW" checked against "PTX, PCW, PAW" does not find PAW, so the whole setting becomes the
        ' full input. A setting that already has every entry is kept as is, including any extra
        ' entries and its own order.
        Dim AppSEtting() As String = Split(GetSBMAppSetting(InputKey), ", ")
        Dim ArrToChk() As String = Split(InputVal, ", ")
        Dim FlagUpdate As Boolean
        FlagUpdate = True

        For Each U In ArrToChk
            FlagUpdate = True
            For Each A In AppSEtting
                If LCase(U.Trim) = LCase(A.Trim) Then
                    FlagUpdate = False
                End If
            Next
            If FlagUpdate Then Exit For
        Next
        If FlagUpdate Then
            ClientGlobals.MIConfigManager.AppSettings.SetAppsetting(InputKey, InputVal)
        End If

    End Sub

    Private Function GetSptInstallPath(ByVal CurrentVer As String) As String

        ' Ensures the default product prefixes and versions, newest version first, are in settings
        ' before they are read, so the search below always has a list to walk.
        UpdatePTConfigInfo("SPTAppNameString", "PTXA, PTMK, PTX, PPAA, PPAM, PPAC, PPA, PPAD, PCW, PAW, PFA, PPAN")
        UpdatePTConfigInfo("SPTVersionString", "31, 30, 29, 28, 27, 26, 25, 24, 23, 22, 21, 20, 19, 18, 17, 16")

        Dim PtApp() As String = Split(GetSBMAppSetting("SPTAppNameString"), ", ")

        Dim SPTVersion As String
        Dim PTVer() As String
        ' A given version limits the search to that one version. An empty one searches every
        ' configured version in order.
        If CurrentVer <> "" Then
            SPTVersion = CurrentVer
        Else
            SPTVersion = GetSBMAppSetting("SPTVersionString")
        End If
        PTVer = Split(SPTVersion, ", ")

        Dim InstallPath As New StringBuilder()

        Try
            ' Tries each version, and within it each product prefix, opening HKLM
            ' "SOFTWARE\Peachtree\Applications\<prefix> <version>". The first key found wins: Exit
            ' For leaves only the inner loop, and the Length check skips the remaining versions.
            ' Any registry error ends the search, and the empty Catch returns what was built so
            ' far.
            For Each v In PTVer
                If InstallPath.Length = 0 Then
                    For Each Ptapps As String In PtApp
                        Dim regPathName As String = "SOFTWARE\Peachtree\Applications\" & Ptapps & " " & v

                        Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(regPathName)
                        If regKey IsNot Nothing Then
                            Dim productPath As Object = regKey.GetValue("Product Path")
                            regKey.Close()
                            If productPath IsNot Nothing Then
                                InstallPath.Append(productPath.ToString)
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception

        End Try

        Return InstallPath.ToString()
    End Function

    ''' <summary>
    ''' Connects to the accounting application, reusing a live connection when its company is
    ''' already open. It then verifies the company and returns True only when verification passes,
    ''' leaving loggedIn equal to the result.
    ''' </summary>
    Public Overrides Function LogOn(Optional ByVal multiUser As Boolean = False, Optional ByVal doingRelogin As Boolean = False) As Boolean

        ' Only multiUser is passed to the base class; doingRelogin is not used here.
        MyBase.LogOn(multiUser)
        Dim connectStatus As CalmeRia.MIConnectStatus
        connectStatus = New MIConnectStatus

        ' In silent mode the status object is created but never shown, so the Dispose calls below
        ' work on every path.
        If Not silent Then
            connectStatus = New MIConnectStatus(InterfaceDisplayName)
            connectStatus.Show()
        End If

        'Need DoEvents or the dialog won't display
        Application.DoEvents()
        System.Threading.Thread.Sleep(100)

        ' Captured before connecting, so the application's own company path is adopted only when
        ' none was configured.
        Dim nullconame As Boolean = companyFileName.Length = 0

        Try
            ' Reuse path: if the existing application still reports an open company, only
            ' verification runs. An exception from the COM object discards the instance and falls
            ' through to a fresh connection.
            If Not (PeachtreeInstance Is Nothing) AndAlso LoggedIn Then
                Try
                    If PeachtreeInstance.CompanyIsOpen Then
                        Dim verified = VerifyCompany(True)
                        MIShowErrors.CheckForErrors(errTable)
                        connectStatus.Dispose()
                        Return verified
                    End If
                Catch ex2 As Exception
                    PeachtreeInstance = Nothing
                    loggedIn = False
                End Try
            End If
        Catch ex As Exception
            Debug.Print(ex.ToString)
        End Try

        Try

            Dim SPTinstance As Object
            ' Version 17 and later use the PeachwServer login class; older versions use the
            ' PeachtreeAccounting one.
            If sptVersion >= "17" Then SPTinstance = FetchSPTClass(asmSPT, "Interop.PeachwServer.LoginClass")
            If sptVersion < "17" Then SPTinstance = FetchSPTClass(asmSPT, "PeachtreeAccounting.LoginClass")


            'Try 5 times
            Dim RetryCount As Integer = 5
            ' Up to five attempts, each preceded by a one-second wait. The last failure is
            ' rethrown to the outer Catch, which shows SPTnotFound unless silent and returns
            ' False.
            Do While (RetryCount > 0)
                System.Threading.Thread.Sleep(1000)
                RetryCount -= 1
                Try
                    PeachtreeInstance = SPTinstance.GetApplication(SPT_VendorName, _peachTreeP.ToUnSecureString())
                    Exit Do
                Catch ex As Exception
                    If RetryCount <= 0 Then
                        Throw ex
                    End If
                End Try
            Loop

        Catch ex As Exception
            If Not silent Then
                MessageBox.Show(rmLocal.GetString("SPTnotFound"))
            End If
            connectStatus.Dispose()
            PeachtreeInstance = Nothing
            Return False
        End Try
        'Need to call this to wait for above to complete
        Try
            If Not (PeachtreeInstance Is Nothing) Then
                loggedIn = True
                If nullconame Then
                    ' With no configured company, the application's current CompanyPath is taken
                    ' and saved to settings for later sessions.
                    companyFileName = PeachtreeInstance.CompanyPath
                    ClientGlobals.MIConfigManager.AppSettings.SetAppsetting(ConfigFileCompanySettingName, companyFileName)
                End If
                ' The first check runs with errors on, so the user may be asked to retry. Errors
                ' are then reported and cleared, and a failed check is repeated once without
                ' prompts.
                Dim verified = VerifyCompany(True)
                MIShowErrors.CheckForErrors(errTable)
                errTable.Clear()
                If Not verified Then
                    verified = VerifyCompany(False)
                End If

                loggedIn = verified


                Return verified
            Else
                Return False
            End If

        Catch ex As System.Runtime.InteropServices.COMException
            Return False
        Finally
            ' Disposes the status dialog on every exit from this block, including the Return
            ' statements.
            connectStatus.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Connects to the application without verifying any company, for GetCompanies. It returns at
    ''' once if an instance already exists. Unlike InitializeInterface, its fallback loads the older
    ''' library for any version other than 17 or 18, including an empty one.
    ''' </summary>
    Private Sub openSPTnoCompany()
        Using connectStatus As New MIConnectStatus(InterfaceDisplayName)
            connectStatus.Show()

            'Need DoEvents or the dialog won't display
            Application.DoEvents()
            System.Threading.Thread.Sleep(100)
            Try
                If Not (PeachtreeInstance Is Nothing) Then
                    MIShowErrors.CheckForErrors(errTable)

                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            If asmSPT Is Nothing Then
                If companyFileName <> "" And sptVersion <> "" Then
                    If CInt(sptVersion) >= 17 Then
                        Dim sptPath = GetSptInstallPath(sptVersion)
                        If sptPath.Length > 0 Then
                            asmSPT = Reflection.Assembly.LoadFrom(String.Format("{0}\Interop.PeachwServer.dll", sptPath))
                        End If
                    End If
                End If

                If asmSPT Is Nothing Then
                    Dim theApp As String = Assembly.GetExecutingAssembly.Location
                    Dim fiSPT As New IO.FileInfo(theApp)

                    Dim dir = fiSPT.DirectoryName
                    Obmanager.Objectdirectory = fiSPT.DirectoryName
                    If sptVersion = "18" Then
                        asmSPT = System.Reflection.Assembly.LoadFrom(String.Format("{0}\Interop.PeachwServer18.dll", dir))
                    ElseIf sptVersion = "17" Then
                        asmSPT = System.Reflection.Assembly.LoadFrom(String.Format("{0}\Interop.PeachwServer.dll", dir))
                    Else
                        asmSPT = System.Reflection.Assembly.LoadFrom(String.Format("{0}\Interop.PeachtreeAccounting.dll", dir))
                    End If

                End If
            End If

            ' Leaves without connecting when no assembly could be loaded, so PeachtreeInstance
            ' stays Nothing.
            If asmSPT Is Nothing Then
                Exit Sub
            End If

            Try
                Dim SPTinstance As Object
                If sptVersion >= "17" Then SPTinstance = FetchSPTClass(asmSPT, "Interop.PeachwServer.LoginClass")
                If sptVersion < "17" Then SPTinstance = FetchSPTClass(asmSPT, "PeachtreeAccounting.LoginClass")

                'Try 5 times
                Dim RetryCount As Integer = 5
                Do While (RetryCount > 0)
                    System.Threading.Thread.Sleep(1000)
                    RetryCount -= 1
                    Try
                        PeachtreeInstance = SPTinstance.GetApplication(SPT_VendorName, _peachTreeP.ToUnSecureString())
                        Exit Do
                    Catch ex As Exception
                        If RetryCount <= 0 Then
                            Throw ex
                        End If
                    End Try
                Loop


            Catch ex As Exception
                ' Unlike LogOn, this message is shown regardless of silent mode.
                MessageBox.Show(rmLocal.GetString("SPTnotFound"))
                PeachtreeInstance = Nothing
            End Try

        End Using
    End Sub

    Public Overrides Sub LogOff(Optional ByVal forceClose As Boolean = False)

    End Sub

#Region "Capabilities"

    ''' <summary>
    ''' Depends on the connected product version, so PeachtreeInstance must be set before calling.
    ''' </summary>
    Public Function canCheckSOShipped() As Boolean
        Return (is2011SR2orLater())
    End Function

    Public Function is2011SR2orLater() As Boolean
        ' ProductNumber is split on dots, and fewer than three parts gives False. Example:
        ' "2011.0.2" gives True, "2011.1.1" gives False and "2012.0.0" gives True. Non-numeric
        ' parts make CInt throw, which is caught and gives False.
        Dim spt As Array = Split(PeachtreeInstance.ProductNumber, ".")
        If spt.Length < 3 Then
            Return False
        End If
        Try
            If CInt(spt(0)) > 2011 Then
                Return True
            ElseIf CInt(spt(0)) = 2011 AndAlso CInt(spt(2)) >= 2 Then
                Return True
            End If
        Catch

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Passes the arrays and GUID straight to the application, which fills the ByRef arrays. Guard
    ''' the call with is2011SR2orLater.
    ''' </summary>
    Public Sub GetSOLineItemRemInfo(ByRef PODistNum() As Integer, ByRef QtyRemaining() As Double, ByRef qtyShipped() As Double, ByRef SOGUID As String)

        'Only 2011R2 or later
        PeachtreeInstance.GetSOLineItemRemInfo(PODistNum, QtyRemaining, qtyShipped, SOGUID)

    End Sub

    ''' <summary>
    ''' These capability functions return fixed answers and do not query the connected product.
    ''' Callers use them to decide which features to offer for this integration.
    ''' </summary>
    Public Overrides Function CanSpecifySOLines() As Boolean
        Return True
    End Function

    Public Overrides Function CanSpecifySalesLocation(Optional ByVal isWebApp As Boolean = False) As Boolean
        Return False
    End Function

    Public Overrides Function CanSpecifySalesOrderItemLocations() As Boolean
        Return False
    End Function

    Public Overrides Function NeedsCredentials() As Boolean
        Return needsCredentialsInternal
    End Function

    Public Overrides Function CanBrowseCompanyFile() As Boolean
        Return True
    End Function
    Public Overrides Function CanSelectCompanyFromList() As Boolean
        Return False
    End Function

    Public Overrides Function CanReadInventoryProjectedLevel() As Boolean
        Return False
    End Function

    Public Overrides Function CanReadInventoryMinLevel() As Boolean
        Return True
        ' Not sure which products support minimum level reads
    End Function

    Public Overrides Function CanReadInventoryMaxLevel() As Boolean
        Return False ' Not sure which products support maximum level reads
    End Function

    Public Overrides Function CanReadInventoryReorderLevel() As Boolean
        Return False ' Not sure which products support reorder level reads
    End Function

    Public Overrides Function CanReadInventoryOnSalesOrderLevel() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadSalesOrderOnBackOrder() As Boolean
        Return False
    End Function

    Public Overrides Function CanReadAccounts() As Boolean
        Return True
    End Function

    Public Overrides Function CanExportAccounts() As Boolean
        Return True
    End Function

    Public Overrides Function CanCreateJobClasses() As Boolean
        Return True
    End Function

    Public Overrides Function CanExportSubledger() As Boolean
        Return True
    End Function

    Public Overrides Function CanExportItem() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadSalesEstimates() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadSalesOrders() As Boolean
        Return True
    End Function

    Public Overrides Function HasNewSalesOrderConfigUI() As Boolean
        Return True
    End Function

    Public Overrides Function CanShowNativeSalesOrders() As Boolean
        Return False
    End Function

    Public Overrides Function CanUpdateSalesOrders() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadSalesInvoices() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadSalesInventory() As Boolean
        Return True
    End Function

    Public Overrides Function CanImportSupplier() As Boolean
        Return True
    End Function

    Public Overrides Function CanExportSupplier() As Boolean
        Return True
    End Function

    Public Overrides Function CanTransferToSales() As Boolean
        Return True
    End Function

    Public Overrides Function CanInvoicePO() As Boolean
        Return True
    End Function

    Public Overrides Function CanInvoiceTaxes() As Boolean
        Return True
    End Function

    Public Overrides Function CanSynchCurrency() As Boolean
        Return False
    End Function

    Public Overrides Function AutoSynchCurrency() As Boolean
        Return False
    End Function

    Public Overrides Function CanReadCustomers() As Boolean
        Return True
    End Function
    Public Overrides Function CanDoSLTPreAssignment() As Boolean
        Return True
    End Function
    Public Overrides Function CanAssignSerialNumbers() As Boolean
        Return True
    End Function
    Public Overrides Function CanCreateSalesOrders() As Boolean
        Return True
    End Function

    Public Overrides Function CanGetInvoiceDueDate() As Boolean
        Return True
    End Function
    Public Overrides Function RequiresSLTRangeFlag() As Boolean
        Return True
    End Function

#End Region

#Region "Production Code"

    ''' <summary>
    ''' Public, so callers can override the value InitializeInterface derived from the version.
    ''' </summary>
    Public Sub SetNeedsCredentials(ByVal needs As Boolean)
        needsCredentialsInternal = needs
    End Sub

    ''' <summary>
    ''' Connects without a company, then builds the list. Any failure while listing is swallowed, so
    ''' the result is an empty list rather than an exception.
    ''' </summary>
    Public Overrides Function GetCompanies() As ArrayList
        Dim companies As ArrayList = New ArrayList

        openSPTnoCompany()

        Try
            companies = CompanyArrayFromFileLocation()
        Catch ex As Exception

        End Try

        Return companies
    End Function

    ''' <summary>
    ''' Shows the SPTnotFound message before asking for a folder. Cancel returns Nothing. A missing
    ''' folder or a failed listing returns an empty list.
    ''' </summary>
    Public Overrides Function BrowseCompanies() As ArrayList
        Dim browseDlg As New FolderBrowserDialog
        MessageBox.Show(rmLocal.GetString("SPTnotFound"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        browseDlg.Description = rmLocal.GetString("selectBrowseDirectory")
        If (browseDlg.ShowDialog() = DialogResult.Cancel) Then Return Nothing

        Dim companies As ArrayList = New ArrayList
        If (Directory.Exists(browseDlg.SelectedPath)) Then
            Try
                companies = CompanyArrayFromFileLocation(browseDlg.SelectedPath)
            Catch ex As Exception

            End Try

        End If

        Return companies

    End Function

    ''' <summary>
    ''' The dialog starts at the current company path. If ShowDialog throws with that preset, the
    ''' path is cleared and the dialog is shown once more. Cancel returns Nothing.
    ''' </summary>
    Public Overrides Function BrowseCompany() As String
        Dim browseDlg As New FolderBrowserDialog
        browseDlg.Description = rmLocal.GetString("selectBrowseDirectory")
        browseDlg.ShowNewFolderButton = False
        browseDlg.SelectedPath = companyFileName
        Try
            If (browseDlg.ShowDialog() = DialogResult.Cancel) Then Return Nothing
        Catch ex As Exception
            browseDlg.SelectedPath = ""
            If (browseDlg.ShowDialog() = DialogResult.Cancel) Then Return Nothing
        End Try

        Return browseDlg.SelectedPath

    End Function


    ''' <summary>
    ''' Probes the open company by checking that account "2000" (Accounts Payable) exists. With
    ''' ErrorsOn, Retry calls this again until the check passes or the user cancels. Without it, a
    ''' failed check returns False at once, and any exception also returns False.
    ''' </summary>
    Private Function verifynomodalwindow(ByRef ErrorsOn As Boolean) As Boolean


        Try

            CheckAccountExists("2000", "Accounts Payable")
            If MIShowErrors.CheckForErrors(errTable) Then
                errTable.Clear()
                If ErrorsOn Then
                    If MsgBox(rmLocal.GetString("PlsCheckSPTCompanyContinue"), MsgBoxStyle.RetryCancel, "Login to  Peachtree") = MsgBoxResult.Cancel Then
                        Return False
                    Else
                        Return verifynomodalwindow(ErrorsOn)
                    End If
                Else
                    Return False
                End If
            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function


#End Region

End Class
