Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports Microsoft.BusinessSolutions.SmallBusinessAccounting
Imports Microsoft.BusinessSolutions.SmallBusinessAccounting.Loader
Imports MIUIBase
Imports System.Reflection
Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32


''' <summary>
''' Wraps one Small Business Accounting company file as a lazily created singleton that the
''' inventory side drives through the base accounting interface. Most public methods follow one
''' pattern: open a session if none is open, work through the SDK instance, and log off only if they
''' opened the session. Problems become rows in the shared errTable, which is either shown at once
''' or returned. Name lookups go through two DataView helpers that keep the most recently modified
''' match. Sales-order lot and serial notes are rebuilt from history rows keyed by a display|guid
''' order id.
''' </summary>
Public Class MISBAInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Lazy with a factory runs in thread-safe execution-and-publication mode, so the constructor
    ''' runs at most once. If the constructor throws, for example on a failed license check, Lazy
    ''' caches that exception and every later Instance access rethrows it instead of retrying.
    ''' </summary>
    Private Shared ReadOnly _instance As New Lazy(Of MISBAInterface)(Function() New MISBAInterface())

    ''' <summary>
    ''' Private so that Instance is the only way to obtain the object.
    ''' </summary>
    Private Sub New()
        Dim returnMessage As String = ""
        ' The license check must pass before anything else happens; its returned message becomes
        ' the exception text that Instance callers see.
        If Not MIPermissions.CheckLicense(8, False, returnMessage) Then Throw New Exception(returnMessage)

        Dim thisAssembly As Assembly = Me.GetType().Assembly
        ' The resource base name is the assembly name plus .SBARes plus the upper-case
        ' three-letter language code of the current culture, so an English culture looks up
        ' <assembly>.SBAResENG. Every localized message in the class comes from rmLocal, so that
        ' resource set must exist for the user's language.
        Dim loc As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(thisAssembly.GetName.Name & ".SBARes" & loc, thisAssembly)

        ' Reads the configured company at construction, so companyFileName is ready before the
        ' first LogOn.
        InitializeInterface()
    End Sub

    Public Shared ReadOnly Property Instance() As MISBAInterface
        Get
            Return _instance.Value
        End Get
    End Property

    Public Overrides Sub InitializeInterface()
        ClearErrors()
        ' Clears errTable and reloads the company file setting under the same key that
        ' ConfigFileCompanySettingName returns. A changed setting only takes effect once LogOff
        ' has dropped the current instance, because LogOn reuses any non-null
        ' smallBusinessInstance without looking at companyFileName again.
        ParseCompanyFileAndCredentials(CStr(MIConfigManager.AppSettings.GetAppSetting("MSSBACompanyName", Nothing)))
    End Sub

    ''' <summary>
    ''' Releases sbaLicense only when called with disposing True, and nulls the field so a second
    ''' call does nothing.
    ''' </summary>
    Protected Sub dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not sbaLicense Is Nothing) Then
                sbaLicense.Dispose()
                sbaLicense = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports the software as installed only when the primary registry key exists under HKLM and
    ''' its InstallPath value is non-empty. Unlike GetSbaInstallPath, it does not consult the second
    ''' key or the fixed default.
    ''' </summary>
    Public Overrides Function IsAccountingSoftwareInstalled() As Boolean
        Dim sbaKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft Small Business")

        If (sbaKey Is Nothing) Then
            Return False
        End If

        ' we have the key - let's see if it's got a valid InstallPath entry
        Dim installPath As Object = sbaKey.GetValue("InstallPath")
        sbaKey.Close()
        Return (installPath IsNot Nothing AndAlso installPath.ToString.Length > 0)

    End Function

    ''' <summary>
    ''' Builds the folder that DisplaySalesOrder loads SBAUI.DLL from. The primary key's InstallPath
    ''' is used as it is; otherwise a second key's InstallPath gets Small Business Accounting\
    ''' appended; if neither yields text, a fixed default under Program Files is returned.
    ''' DisplaySalesOrder appends the DLL name with no separator, so a value read from either key
    ''' must end in a backslash.
    ''' </summary>
    Private Shared Function GetSbaInstallPath() As String

        Dim installPath As New StringBuilder()
        Dim sbaKey As RegistryKey
        sbaKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft Small Business")

        If (sbaKey Is Nothing) Then
            ' no version of sbastart registered, so try elite instead

            sbaKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Business Solutions eCRM")

            If (Not sbaKey Is Nothing) Then
                Dim elitePath As Object = sbaKey.GetValue("InstallPath")

                If (Not elitePath Is Nothing) Then

                    installPath.Append(elitePath.ToString())

                    ' Appended directly to the second key's value, so that value must itself end
                    ' with a backslash for the joined folder to be valid.
                    installPath.Append("Small Business Accounting\")
                End If
            End If

        Else
            installPath.Append(sbaKey.GetValue("InstallPath"))
        End If

        ' Closes whichever key ended up open; when the primary key was missing, sbaKey now holds
        ' the second lookup, which may also be Nothing.
        If Not (sbaKey Is Nothing) Then
            sbaKey.Close()
        End If

        ' Empty here means neither key supplied a path.
        If installPath.Length() = 0 Then
            installPath.Append("C:\Program Files\Microsoft Small Business\Small Business Accounting\")
        End If

        Return installPath.ToString()

    End Function


    ''' <summary>
    ''' Nothing until LogOn opens the company file, and reset to Nothing by LogOff and by a failed
    ''' first open. Every SDK call in the class goes through it via SbaInstance, so callers must be
    ''' logged on first.
    ''' </summary>
    Private smallBusinessInstance As ISmallBusinessInstanceV2 = Nothing
    ''' <summary>
    ''' Exposes the open SDK instance, or Nothing when no company file is open. Methods that use it
    ''' without logging on, such as CheckVendorExists, CreateVendor and CreateVendorFromSupplier,
    ''' depend on a session already being open.
    ''' </summary>
    Public ReadOnly Property SbaInstance() As ISmallBusinessInstanceV2
        Get
            Return smallBusinessInstance
        End Get
    End Property

    ''' <summary>
    ''' The reconnect branch of LogOn needs this to be non-null before it calls the SDK LogOn.
    ''' </summary>
    Private sbaServerName As String = Nothing

    ''' <summary>
    ''' Held for dispose, which disposes and clears it.
    ''' </summary>
    Private sbaLicense As License

    ''' <summary>
    ''' Strong display name of the loader assembly; Assembly.Load resolves it by that name, so the
    ''' version and public key token must match an installed assembly.
    ''' </summary>
    Private Const loaderFULLNAME As String = "Loader, Version=2.0.5201.0, Culture=neutral,  PublicKeyToken=31bf3856ad364e35"
    Private Const loaderNAMESPACE As String = "Microsoft.BusinessSolutions.SmallBusinessAccounting.Loader.Loader"

    ''' <summary>
    ''' Creates the SDK loader by name at run time. Assembly.CreateInstance returns Nothing when the
    ''' type is absent, and DirectCast passes Nothing through, so that case only fails inside
    ''' LogOn's open block. Load and cast failures are wrapped in a TypeLoadException that carries
    ''' the original as InnerException.
    ''' </summary>
    Public Shared Function InstantiateLoader() As ILoader

        Try
            Return DirectCast(Assembly.Load(loaderFULLNAME).CreateInstance(loaderNAMESPACE), ILoader)
        Catch e As Exception
            Throw New TypeLoadException("Unable to instantiate Microsoft Office Accounting Loader object.", e)
        End Try

    End Function

    ''' <summary>
    ''' Opens the configured company file on the first call and reuses the SDK instance afterwards.
    ''' The first call opens the .sbc file through the loader and checks the database version; later
    ''' calls only reconnect a disconnected instance. Returns True and sets loggedIn on success.
    ''' Failures show a message box or the error dialog and return False, leaving
    ''' smallBusinessInstance Nothing when the first open failed. The base call always receives
    ''' False for doingRelogin.
    ''' </summary>
    Public Overrides Function LogOn(Optional multiUser As Boolean = False, Optional doingRelogin As Boolean = False) As Boolean

        ' When the base class reports the logon as already handled, this class does no work of its
        ' own.
        If (MyBase.LogOn(multiUser, False)) Then
            Return True
        End If

        Try
            If (smallBusinessInstance Is Nothing) Then

                ' first, check to see if the company name (variable companyName) has been 
                ' configured in MIAppSettings.xml
                If companyFileName Is Nothing OrElse companyFileName.Trim().Length() = 0 Then

                    ' Nothing has been opened at this point, so the instance stays Nothing and the
                    ' next call checks the setting again.
                    MessageBox.Show(rmLocal.GetString("companyFileNameNotSpecified"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False

                End If

                Dim sbaLoader As ILoader

                Dim versionInfo As IVersionInfo
                Try
                    sbaLoader = InstantiateLoader()
                    Dim fileName As String
                    Dim sbaObjects As ISbaObjects
                    ' A backslash marks a full path. It is used as given, with .sbc appended
                    ' unless the extension already matches case-insensitively, so D:\Books\Shop
                    ' and D:\Books\Shop.SBC both open a .sbc file. BrowseCompanies returns paths
                    ' of this form without the extension.
                    If (companyFileName.IndexOf("\") > -1) Then
                        fileName = companyFileName
                        Dim fi As New FileInfo(fileName)
                        If (fi.Extension.ToLower <> ".sbc") Then
                            fileName &= ".sbc"
                        End If
                        sbaObjects = sbaLoader.GetSbaObjects(fileName)
                    Else
                        ' A bare name is resolved in the user's Documents folder, so Shop opens
                        ' <Documents>\Small Business Accounting\Companies\Shop.sbc, the same
                        ' folder GetCompanies lists. On this path the extension is appended
                        ' unconditionally.
                        Dim companyFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Small Business Accounting\Companies\"
                        fileName = companyFolder
                        sbaObjects = sbaLoader.GetSbaObjects(companyFolder & companyFileName & ".sbc")
                    End If

                    ' The version information is read inside the same Try, so an unreadable
                    ' database is reported with the not-found message rather than as a version
                    ' problem.
                    smallBusinessInstance = sbaObjects.SmallBusinessInstance
                    versionInfo = smallBusinessInstance.GetDatabaseVersionInformation
                Catch ex As Exception

                    ' Any failure while loading or opening is reported with one generic localized
                    ' message; the exception text itself is not shown.
                    MessageBox.Show(rmLocal.GetString("SBAnotFound"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    smallBusinessInstance = Nothing
                    Return False
                End Try

                ' Databases whose major build number is below 2 are rejected and the instance is
                ' dropped, so the next LogOn starts over with the loader.
                If (versionInfo.BuildNumberMajor < 2) Then
                    MessageBox.Show(rmLocal.GetString("invalidSBAVersion"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    smallBusinessInstance = Nothing
                    Return False
                End If

            Else
                ' VB And evaluates all three operands, which is harmless here because each is a
                ' property read or a null test. Reconnection happens only when both the server
                ' name and the company file name are known; otherwise the existing instance is
                ' kept as it is and loggedIn is still set.
                If Not smallBusinessInstance.IsConnected _
                   And Not sbaServerName Is Nothing _
                   And Not companyFileName Is Nothing Then
                    smallBusinessInstance.LogOn(companyFileName, sbaServerName)
                End If
            End If

            ' Set on both the first-open path and the reuse path, including when an existing
            ' instance was left disconnected.
            loggedIn = True

            Return True

        Catch ex As Exception
            ' Exceptions outside the inner open block, such as one from a reconnect, are logged to
            ' errTable and shown at once. smallBusinessInstance is not cleared here, so a later
            ' call takes the reconnect path again.
            InsertErrRow(errTable, 0, "", ex.Message, 0, "", "", False)
            MIShowErrors.CheckForErrors(errTable, "", True, False, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Logs the SDK off only when it is connected, but always drops the instance. The next LogOn
    ''' therefore reopens the company file through the loader instead of reconnecting.
    ''' </summary>
    Public Overrides Sub LogOff(Optional forceClose As Boolean = False)
        If Not smallBusinessInstance Is Nothing Then
            If smallBusinessInstance.IsConnected Then
                smallBusinessInstance.LogOff()
            End If
            smallBusinessInstance = Nothing
        End If
        loggedIn = False
    End Sub

    Public Overrides Function ConfigFileCompanySettingName() As String
        ' Returns the same key that InitializeInterface reads the company name from; the two must
        ' change together.
        Return "MSSBACompanyName"
    End Function

    Public Overrides Function CanReadInventoryReorderLevel() As Boolean
        ' Backs the level 4 branch of UpdateQuantitiesForTransfer, which reads the item's
        ' ReorderPoint.
        Return True ' Return False for systems that re-order all items below zero, for instance.
    End Function

    Public Overrides Function CanReadInventoryOnSalesOrderLevel() As Boolean
        ' QuantityOnSalesOrder is read by the level 2 branch of UpdateQuantitiesForTransfer and by
        ' the single-item ReadSalesInv.
        Return True ' Return False for systems that don't track inventory on sales orders
    End Function

    Public Overrides Function CanReadSalesOrderOnBackOrder() As Boolean
        ' Backed by ReadSalesOrderInfo, which reads sales orders and skips those whose status is
        ' Invoiced.
        Return True
    End Function

    Public Overrides Function CanReadSalesEstimates() As Boolean
        ' Estimates are read as sales quotes, by ReadSalesEstimateInfo and by
        ' ReadSalesInvoiceInfo.
        Return True
    End Function

    ''' <summary>
    ''' Replaces all collected errors with a single abort message inserted at the top. The
    ''' long-running loops call it when the user closes the progress window, which they detect as
    ''' Visible turning False.
    ''' </summary>
    Public Sub UserAbort()

        errTable.Clear()
        InsertErrRow(errTable, 2, "", rmLocal.GetString("actionAbortedByUser"), 5000, "", "", True)

    End Sub

    ''' <summary>
    ''' Returns the row whose Name equals name exactly, or Nothing for a null view or no match.
    ''' Single quotes are doubled for DataView filter syntax, so Bolt 1/4' hex becomes Name='Bolt
    ''' 1/4'' hex', and a null name is matched as an empty string. The filter and sort are set on
    ''' the DataView object the view returns and are left in place afterwards.
    ''' </summary>
    Private Shared Function GetDataRowByName(view As IBaseView, name As String) As DataRow
        Dim foundRow As DataRow = Nothing
        If view IsNot Nothing Then
            Dim dv As DataView = view.DataView
            dv.RowFilter = String.Format("Name='{0}'", If(name, "").Replace("'", "''"))
            ' Descending modification time makes the newest record win when several share a name.
            dv.Sort = "ModifiedDateTime DESC"
            If dv.Count > 0 Then
                foundRow = dv.Item(0).Row
            End If
        End If
        Return foundRow
    End Function

    ''' <summary>
    ''' Same lookup keyed on DocumentDisplayNumber, which DisplaySalesOrder uses to find a sales
    ''' order from the number the user sees.
    ''' </summary>
    Private Shared Function GetDataRowByDocId(view As IBaseView, refNum As String) As DataRow
        Dim foundRow As DataRow = Nothing
        If view IsNot Nothing Then
            Dim dv As DataView = view.DataView
            dv.RowFilter = String.Format("DocumentDisplayNumber='{0}'", If(refNum, "").Replace("'", "''"))
            dv.Sort = "ModifiedDateTime DESC"
            If dv.Count > 0 Then
                foundRow = dv.Item(0).Row
            End If
        End If
        Return foundRow
    End Function

    ''' <summary>
    ''' Works for any master view whose objects can be cast to IAccount. AddLedgerEntriesFromDS and
    ''' the transfer offsets use it for both financial and vendor accounts, and callers cast the
    ''' result to the concrete account type they expect.
    ''' </summary>
    Public Shared Function GetAccountByName(view As IBaseMasterView, name As String) As IAccount
        Dim acct As IAccount = Nothing
        Dim foundRow As DataRow = GetDataRowByName(view, name)
        If foundRow IsNot Nothing Then
            acct = DirectCast(view.GetByDataRow(foundRow), IAccount)
        End If
        Return acct
    End Function

    ''' <summary>
    ''' Maps a sales item name to the SDK item account, newest first on duplicate names, or returns
    ''' Nothing when absent. The object is returned as an IItemAccount, so callers cast it to the
    ''' item kind they expect.
    ''' </summary>
    Friend Overrides Function GetSalesItem(itemName As String) As Object
        Dim item As IItemAccount = Nothing
        Dim foundRow As DataRow = GetDataRowByName(SbaInstance.ItemAccounts, itemName)
        If foundRow IsNot Nothing Then
            item = DirectCast(SbaInstance.ItemAccounts.GetByDataRow(foundRow), IItemAccount)
        End If
        Return item
    End Function

    ''' <summary>
    ''' Errors here are caught, logged and shown at once, and Nothing is returned, so a failed
    ''' lookup also reads as a missing vendor to callers.
    ''' </summary>
    Public Function GetVendor(name As String) As IVendorAccount
        Dim acct As IVendorAccount = Nothing
        Try
            Dim foundRow As DataRow = GetDataRowByName(SbaInstance.VendorAccounts, name)
            If foundRow IsNot Nothing Then
                acct = DirectCast(SbaInstance.VendorAccounts.GetByDataRow(foundRow), IVendorAccount)
            End If
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sbaErrPrefix") & ex.Message, 0, "", "", False)
            MIShowErrors.CheckForErrors(errTable, "", True, False, "")
        End Try
        Return acct
    End Function

    ''' <summary>
    ''' Copies one supplier record from the local MISUPL table into a new vendor account. The
    ''' supplier is read through a one-row read-only MISourceComponent query. An unknown suplId, or
    ''' an existing vendor with the same name, returns without changes. Exceptions while building
    ''' the vendor are added to errTable but not shown, so callers must check errTable.
    ''' </summary>
    Public Overrides Sub CreateVendorFromSupplier(ByVal suplId As String)
        Dim suplRow As DataRow
        Dim vendorName As String
        Using cmp As New MISourceComponent
            Dim msc1 As New MyStructureClass
            With msc1
                .TableName = "MISUPL"
                .IsReadOnly = True
                .PageSize = 1
                .ImplicitList = ""
                ' Quotes in suplId are doubled so the id can sit inside the quoted filter literal.
                .TableFilter = String.Format("suplId = '{0}'", If(suplId, "").Replace("'", "''"))
            End With
            cmp.ListCollection.Add(msc1)
            cmp.CreateDataSet(False, False)
            ' Returns before any vendor work when the supplier id matches nothing; no error is
            ' recorded.
            If cmp.DS.Tables("MISUPL").Rows.Count = 0 Then Exit Sub
            suplRow = cmp.DS.Tables("MISUPL").Rows(0)
        End Using
        ' Read before the Try, so a conversion failure on the name propagates to the caller
        ' instead of reaching errTable.
        vendorName = CStr(suplRow("name"))

        Try
            ' check to see if vendor exists
            Dim existingCustomer As DataRow = GetDataRowByName(SbaInstance.VendorAccounts, vendorName)
            ' Existing vendors are left untouched; none of their fields are refreshed from the
            ' supplier record.
            If existingCustomer IsNot Nothing Then Exit Sub

            Dim iVend As IVendorAccount = SbaInstance.CreateVendorAccount()
            iVend.Name = Truncate(vendorName, 40)

            Dim iCvd As ICustomerVendorAddress = iVend.CustomerVendorAddresses.GetByType(CustomerVendorAddressType.Mailing)
            iCvd.Address1 = If(IsDBNull(suplRow("adr1")), "", CStr(suplRow("adr1")))
            iCvd.Address2 = If(IsDBNull(suplRow("adr2")), "", CStr(suplRow("adr2")))
            iCvd.City = If(IsDBNull(suplRow("city")), "", CStr(suplRow("city")))
            iCvd.State = If(IsDBNull(suplRow("state")), "", CStr(suplRow("state")))
            iCvd.ZipCode = If(IsDBNull(suplRow("zip")), "", CStr(suplRow("zip")))
            iVend.CustomerVendorPhones.GetByType(CustomerVendorPhoneType.Business).PhoneNumber = If(IsDBNull(suplRow("phone")), "", CStr(suplRow("phone")))
            iVend.CustomerVendorFaxes.GetByType(CustomerVendorFaxType.Primary).FaxNumber = If(IsDBNull(suplRow("fax")), "", CStr(suplRow("fax")))
            iVend.CustomerVendorEmails.GetByType(CustomerVendorEmailType.Primary).EmailAddress = If(IsDBNull(suplRow("email1")), "", CStr(suplRow("email1")))


            Dim ctact As IContact = iVend.CreateContact
            Dim wkName As String = If(IsDBNull(suplRow("contact")), "", CStr(suplRow("contact")))
            Dim title As String = ""
            ' A leading courtesy title is split off case-insensitively together with its trailing
            ' space. Mr. A. Buyer gives title Mr. and name A. Buyer; MRS. A. Buyer gives Mrs. and
            ' A. Buyer. Any other text leaves the title empty and the whole string as the name.
            If wkName.ToLower.StartsWith("mr. ") Then
                title = "Mr."
                wkName = wkName.Substring(4)
            ElseIf wkName.ToLower.StartsWith("mrs. ") Then
                title = "Mrs."
                wkName = wkName.Substring(5)
            ElseIf wkName.ToLower.StartsWith("ms. ") Then
                title = "Ms."
                wkName = wkName.Substring(4)
            End If
            ctact.Name = wkName
            ctact.Title = title

            ' Save is called once, after the address, phone, fax, email and contact have all been
            ' filled in.
            iVend.Save()

        Catch ex As Exception

            InsertErrRow(errTable, 0, "", rmLocal.GetString("sbaErrPrefix") & ex.Message, 0, "", "", False)

        End Try

    End Sub

    ''' <summary>
    ''' Confirms that a mapped sales item exists, reporting sbaItemNotFound with the sales item and
    ''' the local item id when it does not. It opens a session only if none is open and closes only
    ''' a session it opened, the pattern most public methods here follow. The error is shown at
    ''' once. The result is False on logon failure, on a missing item or on an exception.
    ''' </summary>
    Friend Overrides Function CheckItemExists(sbmItem As String, sbaItem As String) As Boolean
        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return False
            End If
            didLogOn = True
        End If

        Dim ok As Boolean = False
        Try
            Dim item As Object = GetSalesItem(sbaItem)
            If item Is Nothing Then
                Dim msg As String = MIUtils.MessageReplace(rmLocal, "sbaItemNotFound", {sbaItem, sbmItem})
                InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
                MIShowErrors.CheckForErrors(errTable, "", True, False, "")
            Else
                ok = True
            End If
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sbaErrPrefix") & ex.Message, 0, "", "", False)
            MIShowErrors.CheckForErrors(errTable, "", True, False, "")
        End Try
        If didLogOn Then
            LogOff()
        End If
        Return ok
    End Function

    ''' <summary>
    ''' Relies on an already open session. GetVendor reports its own exceptions and returns Nothing,
    ''' so a failed lookup reads as a missing vendor.
    ''' </summary>
    Public Overrides Function CheckVendorExists(suplName As String) As Boolean
        Dim ok As Boolean = False
        Try
            Dim acct As Object = GetVendor(suplName)
            If acct Is Nothing Then
                ok = False
            Else
                ok = True
            End If
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sbaErrPrefix") & ex.Message, 0, "", "", False)
            MIShowErrors.CheckForErrors(errTable, "", True, False, "")
        End Try
        Return ok
    End Function

    ''' <summary>
    ''' Existence is checked by account name only, through CheckAccountExists, which logs on and off
    ''' as needed. accountId becomes the display number of the new account, the base type is
    ''' translated with GetSBAAccountType, and the account is saved active. Exceptions propagate to
    ''' the caller, which CreateAccounts turns into one message box per row.
    ''' </summary>
    Protected Overrides Sub CreateAccount(accountId As String, accountName As String, type As gGLAcctTypes)
        If CheckAccountExists(accountId, accountName) Then Exit Sub
        Dim newFinancialAccount As IFinancialAccount = SbaInstance.CreateFinancialAccount(GetSBAAccountType(type))
        newFinancialAccount.Name = accountName
        newFinancialAccount.DisplayNumber = accountId
        newFinancialAccount.Active = True
        newFinancialAccount.Save()
    End Sub

    ''' <summary>
    ''' Creates an account for each selected grid row whose issue cell shows the localized
    ''' accountMissing text; other selected rows are ignored. A failure on one row shows a message
    ''' box and the loop continues with the next row. Creation errors are shown rather than logged,
    ''' so the returned errTable holds only what was already there.
    ''' </summary>
    Public Overrides Function CreateAccounts(ByVal acctGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByRef useQBXFC As MIAccountingInterface) As DataTable
        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return errTable
            End If
            didLogOn = True
        End If

        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
        For Each row In acctGrid.Selected.Rows
            ' The comparison is against the localized string, so the grid must have been filled
            ' with text from the same rmLocal resources.
            If row.Cells("issue").Value = rmLocal.GetString("accountMissing") Then
                Try
                    CreateAccount(CStr(row.Cells("acctId").Value), CStr(row.Cells("name").Value), CType(row.Cells("type").Value, gGLAcctTypes))
                Catch ex As Exception
                    MessageBox.Show(MIUtils.MessageReplace(rmLocal, "errorAddingAccount", {CStr(row.Cells("acctId").Value & " " & row.Cells("name").Value), ex.Message}), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Next row

        If didLogOn Then
            LogOff(False)
        End If

        Return errTable
    End Function


    ''' <summary>
    ''' Creates or updates an inventory item from a template item and returns its name. It returns
    ''' Nothing when logon fails or an exception occurs, and the exception text is shown in a
    ''' message box. An existing item is an error unless modifyExisting is True, in which case only
    ''' its sales description and purchase price change.
    ''' </summary>
    Public Overrides Function AddInventoryItem(itemName As String, itemDesc As String, itemCost As Decimal, unitOfMeasure As String, templateItemName As String, modifyExisting As Boolean, Optional extendedDescription As String = "") As String
        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return Nothing
            End If
            didLogOn = True
        End If

        Try
            ' Looked up before the existence check, but only dereferenced when a new item is
            ' created, so the template must exist for that path.
            Dim iTemplItem As IInventoryItemAccount = DirectCast(GetSalesItem(templateItemName), IInventoryItemAccount)

            Dim iItem As IInventoryItemAccount = DirectCast(GetSalesItem(itemName), IInventoryItemAccount)
            If Not modifyExisting AndAlso iItem IsNot Nothing Then
                Throw New Exception(MIUtils.MessageReplace(rmLocal, "sbaItemAlreadyExists", {itemName}))
            End If

            ' Update path: the template's settings are not reapplied to an existing item.
            If iItem IsNot Nothing Then
                iItem.SalesDescription = itemDesc
                iItem.PurchasePrice = itemCost
                iItem.Save()
                Return itemName
            End If

            iItem = SbaInstance.CreateInventoryItemAccount

            iItem.Name = itemName
            iItem.SalesDescription = itemDesc
            iItem.Active = True
            iItem.PurchasePrice = itemCost
            ' A new item takes its item group, COGS, sales and purchase accounts and reorder point
            ' from the template.
            iItem.ItemGroup = iTemplItem.ItemGroup
            iItem.CogsFinancialAccount = iTemplItem.CogsFinancialAccount
            iItem.ReorderPoint = iTemplItem.ReorderPoint
            iItem.SalesFinancialAccount = iTemplItem.SalesFinancialAccount
            iItem.PurchaseFinancialAccount = iTemplItem.PurchaseFinancialAccount
            iItem.Save()

            Return itemName

        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally runs on both Return paths, so a session opened here is closed whether the
            ' item was created, updated or rejected.
            If didLogOn Then
                LogOff(False)
            End If
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Posts one two-line journal entry: creditAmount on creditAccountName and debitAmount on
    ''' debitAccountName, both looked up by name among financial accounts. The amounts are not
    ''' compared here; any imbalance is left to the SDK's Save. A missing account throws
    ''' ArgumentException with accountNotFound, and that or any SDK error is shown in a message box
    ''' rather than logged.
    ''' </summary>
    Public Overrides Sub AddLedgerEntry(memo As String, creditAccountName As String, creditAmount As Decimal, debitAccountName As String, debitAmount As Decimal, tranDate As Date)

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Exit Sub
            End If
            didLogOn = True
        End If

        ' One-slot argument array, reused for whichever account name is missing first.
        Dim msgArgs(0) As String

        Try
            ' The credit account is resolved first, so when both names are missing only the credit
            ' one is reported.
            Dim caAccount As IFinancialAccount = DirectCast(GetAccountByName(SbaInstance.FinancialAccounts, creditAccountName), IFinancialAccount)
            If caAccount Is Nothing Then
                msgArgs(0) = creditAccountName
                Throw New ArgumentException(MIUtils.MessageReplace(rmLocal, "accountNotFound", msgArgs))
            End If

            Dim daAccount As IFinancialAccount = DirectCast(GetAccountByName(SbaInstance.FinancialAccounts, debitAccountName), IFinancialAccount)
            If daAccount Is Nothing Then
                msgArgs(0) = debitAccountName
                Throw New ArgumentException(MIUtils.MessageReplace(rmLocal, "accountNotFound", msgArgs))
            End If

            Dim newJournalEntry As IJournalEntry = SbaInstance.CreateJournalEntry()
            newJournalEntry.Memo = memo
            newJournalEntry.FinancialDateTime = tranDate

            ' create and update the journal entry credit and debit lines
            Dim newJournalEntryLine As IJournalEntryLine = DirectCast(newJournalEntry.CreateJournalEntryLine(DocumentLineType.JournalEntryLine), IJournalEntryLine)
            newJournalEntryLine.Credit = creditAmount
            newJournalEntryLine.Account = caAccount

            newJournalEntryLine = DirectCast(newJournalEntry.CreateJournalEntryLine(DocumentLineType.JournalEntryLine), IJournalEntryLine)
            newJournalEntryLine.Debit = debitAmount
            newJournalEntryLine.Account = daAccount

            newJournalEntry.Save()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        If didLogOn Then LogOff(False)

    End Sub

    ''' <summary>
    ''' Builds the class name used to tag journal lines with a job. A Nothing or DBNull id gives an
    ''' empty string, a blank or missing name gives the id alone, and otherwise the id and name are
    ''' joined by one space, so J100 with Pump rebuild gives J100 Pump rebuild.
    ''' AddLedgerEntriesFromDS uses it both to create classes and to look them up, so the two sides
    ''' always agree on the name.
    ''' </summary>
    Public Overrides Function ClassNameFromJob(jobId As Object, jobName As Object) As String
        If jobId Is Nothing OrElse IsDBNull(jobId) Then
            Return ""
        ElseIf jobName Is Nothing OrElse IsDBNull(jobName) OrElse CStr(jobName).Trim.Length = 0 Then
            Return CStr(jobId)
        Else
            Return jobId & " " & jobName
        End If
    End Function

    ''' <summary>
    ''' Returns False without changes when a class of that name exists, and True after creating one.
    ''' </summary>
    Protected Overrides Function CreateClass(name As String) As Boolean
        Dim foundRow As DataRow = GetDataRowByName(SbaInstance.Classes, name)
        If foundRow IsNot Nothing Then
            Return False
        End If
        Dim newClass As IClass = SbaInstance.CreateClass()
        newClass.Name = name
        newClass.Save()
        Return True
    End Function

    ''' <summary>
    ''' Posts the subledger DataSet as journal entries. ProcTbl0 holds one header row per entry and
    ''' ProcTbl1 its detail lines, joined on the entry column. consolidation 0 is the separate mode:
    ''' it first creates a class per job, then writes detailed memos on each entry and line and tags
    ''' lines with the job's class. Values 1 to 3 write one localized heading memo per entry. The
    ''' first exception stops all remaining entries and is logged to errTable, which is returned
    ''' without being shown.
    ''' </summary>
    Public Overrides Function AddLedgerEntriesFromDS(subledgerDS As DataSet, consolidation As Integer) As DataTable

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return errTable
            End If
            didLogOn = True
        End If

        Dim connStatus As New MIConnectStatus(InterfaceDisplayName)
        Try
            connStatus.Show()
            Dim rowsProcessed As Integer
            Dim percentDone As Double
            Dim status As String

            ' in separate mode, we'll need to check for the presense of classes corresponding
            ' to jobs.  Create ones that we need.
            If consolidation = 0 Then
                rowsProcessed = 0
                status = rmLocal.GetString("creatingJobClasses")
                ' Class creation errors are shown per row and do not stop this pass. CreateClass
                ' skips existing names, so a job that appears on many headers gets one class.
                For Each hRow As DataRow In subledgerDS.Tables("ProcTbl0").Select("jobId <> ''")
                    ' update the percent done
                    percentDone = rowsProcessed / subledgerDS.Tables("ProcTbl0").Rows.Count * 100
                    rowsProcessed += 1

                    connStatus.UpdateStatus(status, CInt(Math.Round(percentDone)))

                    If Not IsDBNull(hRow("jobId")) AndAlso hRow("jobId").Length > 0 Then
                        Try
                            CreateClass(ClassNameFromJob(hRow("jobId"), hRow("jobName")))
                        Catch ex As Exception
                            MessageBox.Show(rmLocal.GetString("sbaErrorPrefix") & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                Next hRow
            End If

            status = MIUtils.MessageReplace(rmLocal, "preparingTransactionsToSend", {subledgerDS.Tables("ProcTbl0").Rows.Count.ToString})
            rowsProcessed = 0

            For Each hRow As DataRow In subledgerDS.Tables("ProcTbl0").Rows
                ' update the percent done
                percentDone = rowsProcessed / subledgerDS.Tables("ProcTbl0").Rows.Count * 100
                rowsProcessed += 1

                connStatus.UpdateStatus(status, CInt(Math.Round(percentDone)))

                ' get the detail rows for each hist row
                Dim filter As Object = "entry = " & CDbl(hRow("entry")).ToString
                Dim dRows() As DataRow = subledgerDS.Tables("ProcTbl1").Select(filter)

                ' Headers with no detail rows produce no journal entry at all.
                If dRows.Length <> 0 Then

                    Dim iJournalEntry As IJournalEntry = SbaInstance.CreateJournalEntry()
                    ' jrnlNo feeds both the memo and every line's voucher number.
                    Dim journalNum As Integer = CInt(hRow("jrnlNo"))
                    iJournalEntry.FinancialDateTime = CDate(hRow("tranDt"))

                    ' Any consolidation value other than 0 to 3 leaves the entry memo empty while
                    ' the lines are still posted.
                    Select Case consolidation
                        Case 0
                            Dim msg As String = ""
                            If hRow("type") = gTransTypes.PurchaseOrder Then
                                msg = msg & "PO: " & hRow("poId") & ", "
                                msg = msg & "SUPPLIER: " & hRow("suplName") & " (" & hRow("suplId") & "), "
                            ElseIf hRow("type") = gTransTypes.APBill Then
                                msg = msg & "SUPPLIER: " & hRow("suplName") & " (" & hRow("suplId") & "), "
                            End If
                            ' The header memo takes its ENTRY value from the first slash-separated
                            ' token of the first detail line's desc, converted with CInt. A desc
                            ' of 12/ADMIN/Receipt yields ENTRY: 12; a non-numeric first token
                            ' throws and ends the whole run.
                            Dim token() As String = CStr(dRows(0)("desc")).Split(CChar("/"))
                            iJournalEntry.Memo = msg & "USER: " & hRow("userId") & ", DATE: " & CDate(hRow("tranDt")).ToShortDateString & ", ENTRY: " & CInt(token(0)).ToString & ", JOURNAL: " & journalNum.ToString & ", COMMENT: " & hRow("comment")
                        Case 1
                            iJournalEntry.Memo = rmLocal.GetString("consolidation1") & ", DATE: " & CDate(hRow("tranDt")).ToShortDateString & ", JOURNAL: " & journalNum.ToString & ", COMMENT: " + hRow("comment")
                        Case 2
                            iJournalEntry.Memo = rmLocal.GetString("consolidation2") & ", DATE: " & CDate(hRow("tranDt")).ToShortDateString & ", JOURNAL: " & journalNum.ToString & ", COMMENT: " + hRow("comment")
                        Case 3
                            iJournalEntry.Memo = rmLocal.GetString("consolidation3") & ", DATE: " & CDate(hRow("tranDt")).ToShortDateString & ", JOURNAL: " & journalNum.ToString & ", COMMENT: " + hRow("comment")
                    End Select

                    For Each dRow As DataRow In dRows

                        Dim iJournalEntryLine As IJournalEntryLine = DirectCast(iJournalEntry.CreateJournalEntryLine(DocumentLineType.JournalEntryLine), IJournalEntryLine)

                        Dim acct As IAccount
                        Dim acctName As String
                        ' Accounts payable and receivable lines post against a vendor account
                        ' rather than a financial account. The vendor is the supplier on purchase
                        ' order and AP bill headers, and the SBMVendorName vendor otherwise. Every
                        ' other line uses the financial account named in the detail row. A missing
                        ' account throws accountNotFound, which ends the run.
                        If dRow("AcctType") = gGLAcctTypes.AccountsPayable Or dRow("AcctType") = gGLAcctTypes.AccountsReceivable Then
                            If hRow("type") = gTransTypes.PurchaseOrder Or hRow("type") = gTransTypes.APBill Then
                                acctName = hRow("suplName")
                            Else
                                acctName = SBMVendorName
                            End If
                            acct = DirectCast(GetAccountByName(SbaInstance.VendorAccounts, acctName), IVendorAccount)
                            If acct Is Nothing Then
                                Dim v As IVendorAccount = SbaInstance.CreateVendorAccount()
                                v.Name = acctName
                                v.Save()
                                acct = v

                            End If
                        Else
                            acctName = CStr(dRow("name"))
                            acct = DirectCast(GetAccountByName(SbaInstance.FinancialAccounts, acctName), IFinancialAccount)
                        End If
                        If acct Is Nothing Then
                            Dim msgArgs(0) As String
                            msgArgs(0) = acctName
                            Throw New ArgumentException(MIUtils.MessageReplace(rmLocal, "accountNotFound", msgArgs))
                        End If
                        iJournalEntryLine.Account = acct
                        ' Voucher numbers combine journal and entry, so journal 42 entry 7 puts
                        ' 42-7 on every line of that entry.
                        iJournalEntryLine.VoucherNumber = journalNum.ToString & "-" & CInt(hRow("entry")).ToString

                        If consolidation = 0 Then
                            Dim detail As String = ""
                            If hRow("type") = gTransTypes.PurchaseOrder Then
                                detail &= "PO: " & hRow("poId") & ", "
                                If Not IsDBNull(hRow("suplName")) Then
                                    detail &= "SUPPLIER: " & hRow("suplName") & " (" & hRow("suplId") & "), "
                                End If
                            ElseIf hRow("type") = gTransTypes.APBill Then
                                If Not IsDBNull(hRow("suplName")) Then
                                    detail &= "SUPPLIER: " & hRow("suplName") & " (" & hRow("suplId") & "), "
                                End If
                            End If
                            ' Line memos read desc as entry/user/detail. USER, ENTRY and DETAIL
                            ' are added only when there are exactly three tokens, so
                            ' 12/ADMIN/Receipt adds all three, while a desc without two slashes
                            ' adds only DATE and JOURNAL.
                            Dim token() As String = CStr(dRow("desc")).Split(CChar("/"))
                            detail &= "DATE: " & CDate(hRow("tranDt")).ToShortDateString
                            If token.Length = 3 Then
                                detail &= ", USER: " & token(1)
                                detail &= ", ENTRY: " & token(0)
                                detail &= ", DETAIL: " & token(2)
                            End If
                            detail &= ", JOURNAL: " & journalNum.ToString
                            iJournalEntryLine.Memo = detail
                        End If

                        ' transfer the amount
                        Dim amount As Decimal = CDec(dRow("Amnt"))
                        ' The sign chooses the side: -125.50 posts a credit of 125.50, 125.50
                        ' posts a debit, and zero posts a zero debit.
                        If amount < 0 Then
                            iJournalEntryLine.Credit = Math.Abs(amount)
                        Else
                            iJournalEntryLine.Debit = amount
                        End If

                        ' Separate mode only. The class is looked up under the same name
                        ' ClassNameFromJob built in the first pass; if creating it failed there,
                        ' the line is posted without a class.
                        If consolidation = 0 AndAlso Not IsDBNull(hRow("jobId")) AndAlso hRow("jobId").Length > 0 Then
                            Dim className As String = ClassNameFromJob(hRow("jobId"), hRow("jobName"))
                            Dim classRow As DataRow = GetDataRowByName(SbaInstance.Classes, className)
                            If classRow IsNot Nothing Then
                                iJournalEntryLine.Class = DirectCast(SbaInstance.Classes.GetByDataRow(classRow), IClass)
                            End If
                        End If
                    Next dRow

                    ' Each entry is saved as soon as its lines are built; nothing here checks for
                    ' entries posted by an earlier run.
                    iJournalEntry.Save()

                End If

            Next hRow

        Catch ex As Exception

            InsertErrRow(errTable, 0, "", rmLocal.GetString("sbaErrPrefix") & ex.Message, 0, "", "", False)

        Finally

            If didLogOn Then
                LogOff(False)
            End If

            ' Closed in Finally so the progress window goes away even after an exception.
            connStatus.Close()

        End Try
        Return errTable

    End Function

    ''' <summary>
    ''' Returns the financial accounts DataView for display; SbaInstance must be non-null, so a
    ''' session has to be open.
    ''' </summary>
    Public Function AccountsView() As DataView
        Dim view As IBaseView = SbaInstance.FinancialAccounts
        Return view.DataView
    End Function

    ''' <summary>
    ''' Returns the item accounts DataView under the same open-session requirement.
    ''' </summary>
    Public Function ItemsView() As DataView
        Dim view As IBaseView = SbaInstance.ItemAccounts
        Return view.DataView
    End Function

    Public Overrides Function CanSelectCompanyFromList() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Lists company names as bare file names without .sbc, which LogOn resolves against this same
    ''' Documents folder. A missing folder yields an empty list. A folder with no files at all, or
    ''' any exception while reading it, falls back to BrowseCompanies. The extension test is an
    ''' exact string comparison, so Shop.SBC is not listed.
    ''' </summary>
    Public Overrides Function GetCompanies() As System.Collections.ArrayList

        Dim companyList As New System.Collections.ArrayList
        Dim scanFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Small Business Accounting\Companies"

        Try
            If Directory.Exists(scanFolder) Then
                Dim folderInfo As DirectoryInfo = New DirectoryInfo(scanFolder)
                Dim fileList() As FileInfo = folderInfo.GetFiles()
                If Not fileList Is Nothing AndAlso fileList.Length > 0 Then
                    For Each fileItem As FileInfo In fileList
                        If fileItem.Extension = ".sbc" Then
                            companyList.Add(fileItem.Name.Substring(0, (fileItem.Name.Length - fileItem.Extension.Length)))
                        End If
                    Next fileItem
                Else
                    ' Thrown only to reach the Catch below, which turns an empty folder into a
                    ' browse prompt.
                    Throw New Exception
                End If
            Else
                Return companyList
            End If
        Catch
            Return BrowseCompanies()
        End Try

        Return companyList
    End Function

    ''' <summary>
    ''' Lets the user pick any folder and returns the full paths of its .sbc files with the
    ''' extension removed. LogOn recognizes these by their backslash and appends .sbc again. Cancel
    ''' returns Nothing rather than an empty list, so callers must handle both.
    ''' </summary>
    Public Overrides Function BrowseCompanies() As System.Collections.ArrayList

        Dim browser As New FolderBrowserDialog
        browser.Description = rmLocal.GetString("selectSBADirectoryTitle")
        If browser.ShowDialog() = DialogResult.Cancel Then Return Nothing

        Dim companyList As New System.Collections.ArrayList
        Dim getFolder As String = browser.SelectedPath

        If Directory.Exists(getFolder) Then
            Dim folderInfo As DirectoryInfo = New DirectoryInfo(getFolder)
            Dim fileList() As FileInfo = folderInfo.GetFiles()
            If Not fileList Is Nothing AndAlso fileList.Length > 0 Then
                For Each fileItem As FileInfo In fileList
                    If fileItem.Extension = ".sbc" Then
                        companyList.Add(fileItem.FullName.Substring(0, (fileItem.FullName.Length - fileItem.Extension.Length)))
                    End If
                Next fileItem
            End If
        End If

        Return companyList

    End Function

    ''' <summary>
    ''' Translates an account type given as text into the base GL type by exact string match; any
    ''' unlisted text gives None.
    ''' </summary>
    Public Overrides Function GetSBMAccountType(sbaAccountType As String) As gGLAcctTypes
        Select Case sbaAccountType
            Case "Cash Account" : Return gGLAcctTypes.CashInBank
            Case "Income" : Return gGLAcctTypes.Income
            Case "Cost of Goods Sold" : Return gGLAcctTypes.COGS
            Case "Expense" : Return gGLAcctTypes.Expense
            Case "Other Income" : Return gGLAcctTypes.OtherIncome
            Case "Other Expense" : Return gGLAcctTypes.OtherExpense
            Case "Bank" : Return gGLAcctTypes.Bank
            Case "Other Current Asset" : Return gGLAcctTypes.OtherCurrentAsset
            Case "Inventory Asset" : Return gGLAcctTypes.InventoryAsset
            Case "Other Asset" : Return gGLAcctTypes.OtherNonCurrentAsset
            Case "Fixed Asset" : Return gGLAcctTypes.FixedAsset
            Case "Credit Card" : Return gGLAcctTypes.EquityOtherCreditCardAsset
            Case "Current Liability" : Return gGLAcctTypes.OtherCurrentLiability
            Case "Long-Term Liability" : Return gGLAcctTypes.OtherNonCurrentLiability
            Case "Accounts Payable" : Return gGLAcctTypes.AccountsPayable
            Case "Accounts Receivable" : Return gGLAcctTypes.AccountsReceivable
            Case "Equity" : Return gGLAcctTypes.SharedWithQB
            Case Else : Return gGLAcctTypes.None
        End Select
    End Function

    ''' <summary>
    ''' Translates a base GL type into the SDK FinancialAccountType that CreateAccount creates. The
    ''' targets are numeric values cast directly, so they must line up with the SDK's enumeration.
    ''' Several source types share a target, and any unlisted type falls to the same value as
    ''' Income.
    ''' </summary>
    Public Shared Function GetSBAAccountType(sbmType As Integer) As FinancialAccountType
        Select Case sbmType
            Case gGLAcctTypes.Income
                Return CType(1, FinancialAccountType)
            Case gGLAcctTypes.CashInBank
                Return CType(13, FinancialAccountType)
            Case gGLAcctTypes.COGS
                Return CType(10, FinancialAccountType)
            Case gGLAcctTypes.EquityOtherCreditCardAsset
                Return CType(3, FinancialAccountType)
            Case gGLAcctTypes.SharedWithQB
                Return CType(17, FinancialAccountType)
            Case gGLAcctTypes.Expense
                Return CType(3, FinancialAccountType)
            Case gGLAcctTypes.FixedAsset
                Return CType(5, FinancialAccountType)
            Case gGLAcctTypes.InventoryAsset
                Return CType(7, FinancialAccountType)
            Case gGLAcctTypes.OtherNonCurrentLiability
                Return CType(9, FinancialAccountType)
            Case gGLAcctTypes.OtherNonCurrentAsset
                Return CType(6, FinancialAccountType)
            Case gGLAcctTypes.OtherCurrentAsset
                Return CType(21, FinancialAccountType)
            Case gGLAcctTypes.OtherCurrentLiability
                Return CType(9, FinancialAccountType)
            Case gGLAcctTypes.OtherExpense
                Return CType(4, FinancialAccountType)
            Case gGLAcctTypes.OtherIncome
                Return CType(2, FinancialAccountType)
            Case gGLAcctTypes.Payable_N_A
                Return CType(17, FinancialAccountType)
            Case gGLAcctTypes.AccountsReceivable
                Return CType(11, FinancialAccountType)
            Case gGLAcctTypes.AccountsPayable
                Return CType(12, FinancialAccountType)
            Case Else
                Return CType(1, FinancialAccountType)
        End Select
    End Function

    ''' <summary>
    ''' Returns the item's purchase price, or 0 when logon fails or the item does not exist. The
    ''' value passes through Double before the implicit conversion back to Decimal, so its precision
    ''' is that of Double.
    ''' </summary>
    Friend Overrides Function GetItemCost(salesRef As String) As Decimal

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return 0
            Else
                didLogOn = True
            End If
        End If

        Dim item As IInventoryItemAccount = DirectCast(GetSalesItem(salesRef), IInventoryItemAccount)
        Dim cost As Double = 0.0

        If item IsNot Nothing Then
            cost = Convert.ToDouble(item.PurchasePrice)
        End If

        If didLogOn Then
            LogOff()
        End If

        Return cost

    End Function

    ''' <summary>
    ''' Decides how much of each sales item to transfer by filling the qty column of procTable.
    ''' Every row's qty is reset to 0 first. For each distinct sales ref a target is computed from
    ''' the SDK item: level 1 brings negative on-hand up to zero, level 2 covers the quantity on
    ''' sales orders, and level 4 refills to the reorder point. reverse computes the excess instead,
    ''' as a negative target. The target is then spread over that ref's rows.
    ''' </summary>
    Public Overrides Function UpdateQuantitiesForTransfer(ByRef procTable As DataTable, level As Integer, reverse As Boolean, salesLoc As Object) As DataTable

        If procTable.Rows.Count = 0 Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("qbTransferListEmpty"), 0, "", "", False)
            Return errTable
        End If

        ' Only levels 1, 2 and 4 are handled; any other level is reported before logging on.
        If level <> 1 And level <> 4 And level <> 2 Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("qbUnsupportedLevel"), 0, "", "", False)
            Return errTable
        End If

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return errTable
            Else
                didLogOn = True
            End If
        End If

        Dim connStatus As New MIConnectStatus(InterfaceDisplayName)
        connStatus.Show()

        Try
            Dim rowsProcessed As Integer = 0
            Dim percentDone As Double
            Dim row As DataRow = Nothing

            Dim salesRefs As New ArrayList
            For Each dRow As DataRow In procTable.Rows
                ' ArrayList.Contains compares the cell objects with Equals, so each sales value is
                ' collected once, in first-seen order.
                If Not salesRefs.Contains(dRow("sales")) Then
                    salesRefs.Add(dRow("sales"))
                End If
                ' Reset so that rows for missing items, skipped refs and rows beyond the needed
                ' quantity all end with 0.
                dRow("qty") = 0
            Next dRow

            For Each salesRef As String In salesRefs
                Dim str As String() = {salesRef}
                rowsProcessed += 1
                percentDone = rowsProcessed / salesRefs.Count * 100
                connStatus.UpdateStatus(MIUtils.MessageReplace(rmLocal, "checkingNeededQuantities", str), CInt(Math.Round(percentDone)))

                Dim rows() As DataRow = procTable.Select("sales = '" & If(salesRef, "").Replace("'", "''") & "'")
                Dim item As IInventoryItemAccount = DirectCast(GetSalesItem(salesRef), IInventoryItemAccount)

                Dim adjQty As Double = 0.0
                If item IsNot Nothing Then

                    Select Case level
                        Case 1
                            ' Level 1 worked: on-hand -3 gives +3 forward and 0 reversed; on-hand
                            ' 5 gives 0 forward and -5 reversed.
                            adjQty = item.OnHandQuantity
                            If Not reverse Then
                                If adjQty < 0 Then
                                    adjQty = -(adjQty)
                                Else
                                    adjQty = 0.0
                                End If
                            Else
                                If adjQty < 0 Then adjQty = 0.0
                                adjQty = -(adjQty)
                            End If
                        Case 2
                            ' Continue For here continues the sales-ref loop, so an item with
                            ' nothing on sales orders keeps qty 0 on all its rows and skips the
                            ' distribution step.
                            If item.QuantityOnSalesOrder = 0 Then Continue For
                            ' Level 2 worked: on-hand 5 with 12 on sales orders gives +7 forward;
                            ' on-hand 15 with 12 gives -3 reversed; every other case gives 0.
                            If Not reverse Then
                                If item.OnHandQuantity < item.QuantityOnSalesOrder Then
                                    adjQty = item.QuantityOnSalesOrder - item.OnHandQuantity
                                End If
                            Else
                                If item.OnHandQuantity > item.QuantityOnSalesOrder Then
                                    adjQty = item.OnHandQuantity - item.QuantityOnSalesOrder
                                    adjQty = -(adjQty)
                                End If
                            End If
                        Case 4
                            Dim reorderPoint As Double = 0.0
                            ' A null reorder point counts as 0, so forward mode only adds stock
                            ' when on-hand is negative.
                            If Not item.ReorderPoint.IsNull Then reorderPoint = item.ReorderPoint.ToDouble()
                            If Not reverse Then
                                If item.OnHandQuantity < reorderPoint Then
                                    adjQty = reorderPoint - item.OnHandQuantity
                                End If
                            Else
                                If item.OnHandQuantity > reorderPoint Then
                                    adjQty = item.OnHandQuantity - reorderPoint
                                    adjQty = -(adjQty)
                                End If
                            End If
                    End Select

                End If
                ' Distribution: a negative target goes wholly onto the first row, and a positive
                ' target fills rows in table order up to each row's qStk, skipping rows with no
                ' stock. Target 7 over qStk 4 then 10 gives 4 and 3. If the rows run out first,
                ' the line after the loop adds the remainder to the last row, so target 7 over
                ' qStk 2 and 3 gives 2 and 5.
                For Each row In rows
                    If item Is Nothing Then
                        Dim msgArgs(1) As String
                        msgArgs(0) = salesRef
                        msgArgs(1) = CStr(row("itemId"))
                        Dim msg As String = MIUtils.MessageReplace(rmLocal, "sbaItemNotFound", msgArgs)
                        InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
                        row("qty") = 0
                    Else
                        If adjQty < 0 Then
                            row("qty") = adjQty
                            adjQty = 0.0
                            Exit For
                        ElseIf row("qStk") >= adjQty Then
                            row("qty") = adjQty
                            adjQty = 0.0
                            Exit For
                        ElseIf row("qStk") > 0 Then
                            row("qty") = row("qStk")
                            adjQty -= row("qStk")
                        End If
                    End If

                    If Not connStatus.Visible Then
                        UserAbort()
                        Exit For
                    End If
                Next row

                ' row still refers to the last row visited for this ref. After an early exit
                ' adjQty is 0, so this adds nothing; otherwise it tops up the last row with what
                ' no row's stock covered.
                If Not connStatus.Visible Then Exit For
                If row IsNot Nothing Then row("qty") += adjQty
            Next salesRef

        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sbaErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            If didLogOn Then
                LogOff()
            End If
            connStatus.Close()
        End Try

        Return errTable

    End Function

    ''' <summary>
    ''' Only accountName is matched and accountNum plays no part, so an account with the same number
    ''' under another name counts as missing.
    ''' </summary>
    Friend Overrides Function CheckAccountExists(accountNum As String, accountName As String) As Boolean
        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return False
            End If
            didLogOn = True
        End If
        Dim foundRow As DataRow = GetDataRowByName(SbaInstance.FinancialAccounts, accountName)
        If didLogOn Then
            LogOff()
        End If
        Return foundRow IsNot Nothing
    End Function


    ''' <summary>
    ''' Checks that every row's sales ref exists in the company file. Each missing row gets an
    ''' sbaItemNotFound entry and its qty zeroed, so TransferRangeToSales, which skips zero-quantity
    ''' rows, leaves it out. Errors are returned, not shown.
    ''' </summary>
    Public Overrides Function CheckSalesRefs(ByRef procTable As DataTable) As DataTable

        If procTable.Rows.Count = 0 Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sbaTransferListEmpty"), 0, "", "", False)
            Return errTable
        End If

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return errTable
            Else
                didLogOn = True
            End If
        End If

        ' check that all sales refs exist
        Try
            For Each tRow As DataRow In procTable.Rows
                Dim item As IInventoryItemAccount = DirectCast(GetSalesItem(CStr(tRow("sales"))), IInventoryItemAccount)
                If item Is Nothing Then
                    Dim str(1) As String
                    str(0) = CStr(tRow("sales"))
                    str(1) = CStr(tRow("itemId"))
                    Dim msg As String = MIUtils.MessageReplace(rmLocal, "sbaItemNotFound", str)
                    InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
                    tRow("qty") = 0
                End If
            Next
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sbaErrPrefix") & ex.Message, 0, "", "", False)
        End Try

        If didLogOn Then
            LogOff()
        End If

        Return errTable


    End Function

    ''' <summary>
    ''' Creates a vendor with only a name when none exists and returns True. When the vendor already
    ''' exists the function reaches End Function without a Return and yields the Boolean default,
    ''' False. Requires an open session.
    ''' </summary>
    Protected Overrides Function CreateVendor(vendorName As String) As Boolean
        Dim foundRow As DataRow = GetDataRowByName(SbaInstance.VendorAccounts, vendorName)
        If foundRow Is Nothing Then
            Dim iVendor As IVendorAccount = SbaInstance.CreateVendorAccount()
            iVendor.Name = vendorName
            iVendor.Save()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Transfers one sales item quantity into sales stock as an SDK purchase document. After logon
    ''' and CheckMatchingGLAccounts it confirms that the transfer account exists by name and calls
    ''' CreateSBMVendor. It then delegates to TransferToSales, which sets SBATxnId. Problems go to
    ''' errTable. The Finally closes the progress window and any session opened here, including on
    ''' the early Return.
    ''' </summary>
    Public Overrides Function TransferItemToSales(salesItem As String, quantity As Decimal, cost As Decimal, transDate As Date, refId As String, reverse As Boolean, transAcctId As String, transAcctName As String, ByRef SBATxnId As String, jobId As Object, jobName As Object, salesLoc As Object, Optional ByRef dtslprc As DataTable = Nothing) As DataTable

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return errTable
            Else
                didLogOn = True
            End If
        End If

        CheckMatchingGLAccounts(transAcctId, transAcctName, Me)

        ' create a MIConnectStatus style window
        Dim connStatus As New MIConnectStatus(InterfaceDisplayName)
        connStatus.Show()
        connStatus.UpdateStatus(rmLocal.GetString("status.TransferringToSales"), 0)

        Try
            ' Checked before any document is created, so a missing offset account stops the
            ' transfer with nothing posted.
            If (GetDataRowByName(SbaInstance.FinancialAccounts, transAcctName) Is Nothing) Then
                Dim msg As String = MIUtils.MessageReplace(rmLocal, "sbaTransAccountMissing", {transAcctName})
                InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
                Return errTable
            End If

            CreateSBMVendor()
            TransferToSales(salesItem, CDbl(quantity), CDbl(cost), transDate, refId, reverse, transAcctName, SBATxnId)
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sbaErrPrefix") & ex.Message, 0, "", "", False)
        Finally
            connStatus.Close()
            If didLogOn Then
                LogOff()
            End If
        End Try

        Return errTable


    End Function

    ''' <summary>
    ''' Posts the transfer for one item. A negative quantity flips reverse, so -4 with reverse False
    ''' becomes a credit memo for 4. cost is the total for the quantity and is divided into a unit
    ''' price. Reverse posts a vendor credit memo plus an offsetting journal entry. Forward posts a
    ''' vendor bill and pays it through a pay-bills worksheet whose cash discount is the bill total,
    ''' charged to transAcctName.
    ''' </summary>
    Private Sub TransferToSales(salesItem As String, quantity As Double, cost As Double, transDate As Date, refId As String, reverse As Boolean, transAcctName As String, ByRef SBATxnId As String)
        Dim iItem As IItemAccount = DirectCast(GetSalesItem(salesItem), IItemAccount)
        ' A missing item is logged and nothing is posted; SBATxnId is left unchanged.
        If iItem Is Nothing Then
            Dim msgArgs(0) As String
            msgArgs(0) = salesItem

            Dim msg As String = MIUtils.MessageReplace(rmLocal, "sbaItemNotFound2", msgArgs)
            InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
            Return
        End If

        If quantity < 0 Then
            reverse = Not reverse
            quantity = Math.Abs(quantity)
        End If

        If reverse Then

            Dim iVendorCreditMemoV2 As IVendorCreditMemo = SbaInstance.CreateVendorCreditMemo(False)

            ' The credit memo is issued against the SBMVendorName vendor, for which
            ' TransferItemToSales calls CreateSBMVendor before calling in.
            iVendorCreditMemoV2.VendorAccount = DirectCast(SbaInstance.VendorAccounts.GetByDataRow(GetDataRowByName(SbaInstance.VendorAccounts, SBMVendorName)), IVendorAccount)
            iVendorCreditMemoV2.DeliveryDate = transDate
            iVendorCreditMemoV2.FinancialDateTime = transDate
            iVendorCreditMemoV2.ReferenceNumber = "SBMTRANSFER"
            iVendorCreditMemoV2.InternalComments = refId
            Dim newline As IItemLine = DirectCast(iVendorCreditMemoV2.CreateVendorCreditMemoLine(DocumentLineType.ItemLine), IItemLine)
            newline.LineItem = iItem
            newline.Quantity = quantity
            Dim unitCost As Double = cost
            ' If converts a nonzero Double to True, so the division is skipped only for zero,
            ' where cost itself becomes the unit price.
            If quantity Then
                unitCost /= Math.Abs(quantity)
            End If
            ' The unit cost is rounded to five places before multiplying and the product to two:
            ' cost 10 over quantity 3 gives 3.33333 × 3 = 9.99999, which rounds to 10.00. The line
            ' itself keeps the unrounded unit price.
            Dim amount As Double = Math.Abs(Math.Round(Math.Round(unitCost, 5) * Math.Abs(quantity), 2))
            newline.UnitPrice = Math.Abs(unitCost)
            iVendorCreditMemoV2.Save()
            ' SBATxnId is VendorCredit: plus the memo's Guid, and is set only after Save returns.
            SBATxnId = "VendorCredit:" & iVendorCreditMemoV2.Guid.ToString()

            ' The offset entry debits transAcctName and credits the SBMVendorName vendor, both
            ' with the same rounded amount.
            Dim journalEntry As IJournalEntry = SbaInstance.CreateJournalEntry()
            journalEntry.FinancialDateTime = transDate
            journalEntry.Memo = "SBMOFFSET"
            Dim debitLine As IJournalEntryLine = DirectCast(journalEntry.CreateJournalEntryLine(DocumentLineType.JournalEntryLine), IJournalEntryLine)
            debitLine.Account = DirectCast(GetAccountByName(SbaInstance.FinancialAccounts, transAcctName), IFinancialAccount)
            debitLine.Debit = Math.Abs(Math.Round(amount, 2))
            debitLine.Memo = "SBM Sales Transfer Offset"
            Dim creditLine As IJournalEntryLine = DirectCast(journalEntry.CreateJournalEntryLine(DocumentLineType.JournalEntryLine), IJournalEntryLine)
            creditLine.Credit = Math.Abs(Math.Round(amount, 2))
            creditLine.Account = DirectCast(GetAccountByName(SbaInstance.VendorAccounts, SBMVendorName), IVendorAccount)
            creditLine.Memo = "SBM Sales Transfer Offset"
            journalEntry.Save()

        Else

            ' Forward mode: the bill is payable to the SBMVendorName vendor through the account
            ' named Accounts Payable, which must exist under exactly that name.
            Dim iVend As IVendorBill = SbaInstance.CreateVendorBill(False, False)
            iVend.VendorAccount = DirectCast(SbaInstance.VendorAccounts.GetByDataRow(GetDataRowByName(SbaInstance.VendorAccounts, SBMVendorName)), IVendorAccount)
            iVend.DueDate = transDate
            iVend.DeliveryDate = transDate
            iVend.FinancialAccount = DirectCast(SbaInstance.FinancialAccounts.GetByDataRow(GetDataRowByName(SbaInstance.FinancialAccounts, "Accounts Payable")), IFinancialAccount)
            iVend.FinancialDateTime = transDate
            iVend.ReferenceNumber = "SBMTRANSFER"
            iVend.InternalComments = refId

            Dim newline As IItemLine = DirectCast(iVend.CreateVendorBillLine(DocumentLineType.ItemLine), IItemLine)
            newline.LineItem = iItem
            newline.Quantity = quantity
            If quantity Then
                cost /= Math.Abs(quantity)
            End If
            ' Same rounding as the reverse branch; this total becomes the cash discount applied
            ' when the bill is paid below.
            Dim discount As Double = Math.Abs(Math.Round(Math.Round(cost, 5) * Math.Abs(quantity), 2))
            newline.UnitPrice = Math.Abs(cost)
            iVend.Save()
            ' The document id is read after Save and used to find this bill among the worksheet's
            ' open postings.
            Dim docId As Integer = iVend.DocumentID
            ' Set after the bill is saved but before payment, so a failure in the payment steps
            ' still leaves SBATxnId pointing at the saved bill.
            SBATxnId = "Bill:" & iVend.Guid.ToString()

            Dim payBills As IPayBillsWorkSheet = SbaInstance.CreatePayBillsWorkSheet()
            ' Payment uses the Cash method, paid from the account named Undeposited Funds; both
            ' must exist under those names.
            payBills.PaymentMethod = SbaInstance.PaymentMethods.GetByName("Cash")
            payBills.FinancialAccount = DirectCast(SbaInstance.FinancialAccounts.GetByDataRow(GetDataRowByName(SbaInstance.FinancialAccounts, "Undeposited Funds")), IFinancialAccount)
            Dim myList As ArrayList = payBills.OpenVendorPostings.ChildList
            Dim somethingSelected As Boolean = False
            ' Only the matching bill is selected and given the discount, posted to transAcctName;
            ' if the bill is not among the open postings, no payment is posted.
            For Each iOvp As IOpenVendorPostingV2 In myList
                If iOvp.DocumentID = docId Then
                    iOvp.BillSelected = True
                    iOvp.CashDiscountAmount = discount
                    iOvp.DiscountFinancialAccount = DirectCast(SbaInstance.FinancialAccounts.GetByDataRow(GetDataRowByName(SbaInstance.FinancialAccounts, transAcctName)), IFinancialAccount)
                    somethingSelected = True
                    Exit For
                End If
            Next iOvp
            If somethingSelected Then
                payBills.PerformPosting()
            End If
        End If


    End Sub


    ''' <summary>
    ''' Batch form of TransferToSales over procTable: one bill or credit memo per distinct acctId,
    ''' with one line per row whose qty is nonzero. A per-account total, rounded like
    ''' TransferToSales, is paid off as a cash discount in forward mode or offset by a journal entry
    ''' in reverse mode. Unlike TransferToSales, a negative qty does not flip direction; Math.Abs
    ''' makes every line positive and reverse alone decides.
    ''' </summary>
    Public Overrides Function TransferRangeToSales(ByRef procTable As DataTable, transDate As Date, refId As String, reverse As Boolean, ByRef sbaTxnIds As Hashtable) As DataTable

        If procTable.Rows.Count = 0 Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sbaTransferListEmpty"), 0, "", "", False)
            Return errTable
        End If

        Dim anyQty As Boolean = False
        For Each tRow As DataRow In procTable.Rows
            ' Checked before logging on, so an all-zero table returns without touching the company
            ' file.
            If tRow("qty") <> 0.0 Then
                anyQty = True
                Exit For
            End If
        Next
        If Not anyQty Then
            ' nothing to transfer
            Return errTable
        End If

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return errTable
            Else
                didLogOn = True
            End If
        End If

        CheckMatchingGLAccounts(procTable, Me)

        ' create a MIConnectStatus style window
        Dim connStatus As New MIConnectStatus(InterfaceDisplayName)
        connStatus.Show()
        connStatus.UpdateStatus(rmLocal.GetString("status.TransferringToSales"), 0)
        Dim rowsProcessed As Integer = 0

        ' get list of acct ids of accrued purchases to be created or updated
        Dim acctIdList As New ArrayList

        Try
            CheckTransAccounts(procTable)

            ' Any row in errTable at this point, whether from CheckTransAccounts or from earlier
            ' work, stops the run before documents are created; Exit Try still runs the Finally.
            If errTable.Rows.Count > 0 Then
                Exit Try
            End If

            CreateSBMVendor()
            Dim descRef As New Hashtable
            Dim iItemV As IItemAccount = Nothing
            For Each row As DataRow In procTable.Rows
                ' acctIdList is filled from every row, zero-quantity ones included, in first-seen
                ' order, and the documents are created in that order.
                If Not acctIdList.Contains(row("acctId")) Then acctIdList.Add(row("acctId"))
                If row("qty") <> 0.0 Then
                    Dim status() As String = {CStr(row("sales"))}
                    Dim msg As String = MIUtils.MessageReplace(rmLocal, "creatingBillForTransfer", status)
                    Dim percentDone As Double = rowsProcessed / procTable.Rows.Count * 100
                    connStatus.UpdateStatus(msg, CInt(Math.Round(percentDone)))
                    iItemV = DirectCast(GetSalesItem(CStr(row("sales"))), IItemAccount)
                    If Not iItemV Is Nothing Then
                        If Not descRef.ContainsKey(row("sales")) Then
                            Dim salesDesc As String = iItemV.SalesDescription
                            descRef.Add(row("sales"), salesDesc)
                        End If
                    End If
                End If
                rowsProcessed += 1
            Next row

            ' Assigned a new Hashtable rather than cleared, so the object the caller passed in is
            ' left as it was.
            sbaTxnIds = New Hashtable
            For Each acctId As String In acctIdList

                ' Quotes are doubled for the DataTable filter literal, as in the lookup helpers.
                Dim rows() As DataRow = procTable.Select("acctId = '" & If(acctId, "").Replace("'", "''") & "'")
                If rows.Length() = 0 Then
                    ' should never happen, but just in case
                    Continue For
                End If

                ' The offset account name comes from the first row for the acctId, so all rows
                ' sharing an acctId are expected to share acctName.
                Dim acctName As String = CStr(rows(0)("acctName"))
                Dim iVendorCreditMemoV2 As IVendorCreditMemo = Nothing
                Dim iVend As IVendorBill = Nothing
                If reverse Then
                    iVendorCreditMemoV2 = SbaInstance.CreateVendorCreditMemo(False)
                    iVendorCreditMemoV2.VendorAccount = DirectCast(SbaInstance.VendorAccounts.GetByDataRow(GetDataRowByName(SbaInstance.VendorAccounts, SBMVendorName)), IVendorAccount)
                    iVendorCreditMemoV2.DeliveryDate = transDate
                    iVendorCreditMemoV2.FinancialDateTime = transDate
                    iVendorCreditMemoV2.ReferenceNumber = "SBMTRANSFER"
                    iVendorCreditMemoV2.InternalComments = refId
                Else
                    iVend = SbaInstance.CreateVendorBill(False, False)

                    iVend.VendorAccount = DirectCast(SbaInstance.VendorAccounts.GetByDataRow(GetDataRowByName(SbaInstance.VendorAccounts, SBMVendorName)), IVendorAccount)
                    iVend.DueDate = transDate
                    iVend.DeliveryDate = transDate
                    iVend.FinancialAccount = DirectCast(SbaInstance.FinancialAccounts.GetByDataRow(GetDataRowByName(SbaInstance.FinancialAccounts, "Accounts Payable")), IFinancialAccount)
                    iVend.FinancialDateTime = transDate
                    iVend.ReferenceNumber = "SBMTRANSFER"
                    iVend.InternalComments = refId
                End If

                Dim discount As Double = 0.0

                For Each row As DataRow In rows

                    ' Zero rows are skipped, including rows that CheckSalesRefs or
                    ' UpdateQuantitiesForTransfer set to 0.
                    If row("qty") = 0.0 Then Continue For

                    Dim iItem As IItemAccount = DirectCast(GetSalesItem(CStr(row("sales"))), IItemAccount)
                    If iItem Is Nothing Then
                        Dim msgArgs(1) As String
                        msgArgs(0) = CStr(row("sales"))
                        msgArgs(1) = CStr(row("itemId"))
                        Dim msg As String = MIUtils.MessageReplace(rmLocal, "sbaItemNotFound", msgArgs)
                        ' A missing item is logged and its row left out, but the account's
                        ' document is still saved with the remaining lines.
                        InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
                        Continue For
                    End If

                    Dim newline As IItemLine
                    If reverse Then
                        newline = DirectCast(iVendorCreditMemoV2.CreateVendorCreditMemoLine(DocumentLineType.ItemLine), IItemLine)
                    Else
                        newline = DirectCast(iVend.CreateVendorBillLine(DocumentLineType.ItemLine), IItemLine)
                    End If
                    newline.LineItem = iItem
                    newline.Quantity = Math.Abs(row("qty"))

                    ' Calculate the amount to be used in the Journal Entry
                    Dim unitCost As Double = CDbl(row("cost"))
                    If row("qty") <> 0.0 Then
                        unitCost = unitCost / Math.Abs(row("qty"))
                    End If
                    discount += Math.Abs(Math.Round(Math.Round(unitCost, 5) * Math.Abs(row("qty")), 2))
                    newline.UnitPrice = Math.Abs(unitCost)

                Next row

                If reverse Then

                    iVendorCreditMemoV2.Save()
                    ' Hashtable.Add throws on a duplicate key, but acctIdList holds each acctId
                    ' once, so each account adds exactly one entry.
                    sbaTxnIds.Add(acctId, "VendorCredit:" & iVendorCreditMemoV2.Guid.ToString())

                    Dim journalEntry As IJournalEntry = SbaInstance.CreateJournalEntry()
                    journalEntry.FinancialDateTime = transDate
                    journalEntry.Memo = "SBMOFFSET"
                    Dim debitLine As IJournalEntryLine = DirectCast(journalEntry.CreateJournalEntryLine(DocumentLineType.JournalEntryLine), IJournalEntryLine)
                    debitLine.Account = DirectCast(GetAccountByName(SbaInstance.FinancialAccounts, acctName), IFinancialAccount)
                    ' Debit and credit both use the account's accumulated rounded total, so the
                    ' two lines carry equal amounts.
                    debitLine.Debit = CDec(Math.Abs(Math.Round(discount, 2)))
                    debitLine.Memo = "SBM Sales Transfer Offset"
                    Dim creditLine As IJournalEntryLine = DirectCast(journalEntry.CreateJournalEntryLine(DocumentLineType.JournalEntryLine), IJournalEntryLine)
                    creditLine.Credit = CDec(Math.Abs(Math.Round(discount, 2)))
                    creditLine.Account = DirectCast(GetAccountByName(SbaInstance.VendorAccounts, SBMVendorName), IVendorAccount)
                    creditLine.Memo = "SBM Sales Transfer Offset"
                    journalEntry.Save()

                Else

                    iVend.Save()
                    sbaTxnIds.Add(acctId, "Bill:" & iVend.Guid.ToString())

                    Dim docId As Integer = iVend.DocumentID

                    Dim payBills As IPayBillsWorkSheet = SbaInstance.CreatePayBillsWorkSheet()
                    payBills.PaymentMethod = SbaInstance.PaymentMethods.GetByName("Cash")
                    payBills.FinancialAccount = DirectCast(SbaInstance.FinancialAccounts.GetByDataRow(GetDataRowByName(SbaInstance.FinancialAccounts, "Undeposited Funds")), IFinancialAccount)
                    Dim myList As ArrayList = payBills.OpenVendorPostings.ChildList
                    Dim somethingSelected As Boolean = False
                    For Each iOvp As IOpenVendorPostingV2 In myList
                        If iOvp.DocumentID = docId Then
                            iOvp.BillSelected = True
                            ' The whole accumulated total becomes the cash discount, charged to
                            ' this account group's acctName account.
                            iOvp.CashDiscountAmount = discount
                            iOvp.DiscountFinancialAccount = DirectCast(SbaInstance.FinancialAccounts.GetByDataRow(GetDataRowByName(SbaInstance.FinancialAccounts, acctName)), IFinancialAccount)
                            somethingSelected = True
                            Exit For
                        End If
                    Next iOvp
                    If somethingSelected Then
                        payBills.PerformPosting()
                    End If

                End If

                ' Checked after each account's documents are saved; closing the window stops
                ' before the next account, and documents already posted remain.
                If Not connStatus.Visible Then
                    UserAbort()
                    Exit For
                End If

            Next acctId

        Catch ex As Exception

            ' Unlike most methods here, the message is logged without the sbaErrPrefix text.
            InsertErrRow(errTable, 0, "", ex.Message, 0, "", "", False)

        Finally
            If didLogOn Then
                LogOff()
            End If
            connStatus.Close()
        End Try

        Return errTable
    End Function

    ''' <summary>
    ''' Reads sales invoices and, when requested, sales quotes whose delivery date lies between
    ''' fromDate and toDate, adding one soTable row per local item per document. Each item line's
    ''' SDK item name is mapped to a local item through the sales column of MIITEM; unmapped lines
    ''' are dropped silently. Quantities are scaled by qScale and summed per local item, and soLine
    ''' is always 0 because lines are merged. Rows follow Hashtable key order, not the document's
    ''' line order.
    ''' </summary>
    Public Overrides Sub ReadSalesInvoiceInfo(ByRef soTable As DataTable, salesLoc As String, qScale As Decimal, dateOffset As Integer, offsetUnits As String, fromDate As Date, toDate As Date, locId As String, fromOrdRef As String, toOrdRef As String, itemFilter As String, readTypes As System.Collections.Generic.List(Of MIAccountingInterface.readSalesInvoiceTypes), Optional locsRows() As DataRow = Nothing)

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Exit Sub
            End If
            didLogOn = True
        End If

        Using cmp As New MISourceComponent
            Dim msc1 As New MyStructureClass
            With msc1
                .TableName = "MIITEM"
                .IsReadOnly = True
                .PageSize = 1
                .ImplicitList = ""
            End With
            cmp.ListCollection.Add(msc1)
            ' The MIITEM component is built once and reused by FindByRecSearch for every line;
            ' after each search the first MIITEM row is taken as the match.
            cmp.CreateDataSet(False, False)

            Using connStatus As New MIConnectStatus(InterfaceDisplayName)
                connStatus.Show()

                If readTypes.Contains(ReadSalesInvoiceTypes.salesInvoices) Then
                    Dim dView As DataView = SbaInstance.SalesInvoices.DataView
                    dView.RowFilter = String.Format("DeliveryDate >= '{0}' AND DeliveryDate <= '{1}'", fromDate, toDate)
                    If dView.Count > 0 Then
                        For rowIndex As Integer = 0 To dView.Count - 1
                            Dim invView As DataRowView = dView.Item(rowIndex)
                            Dim sInv As ISalesInvoice = DirectCast(SbaInstance.SalesInvoices.GetByDataRow(invView.Row), ISalesInvoice)
                            Dim statusMsg As String() = {sInv.ReferenceNumber}
                            connStatus.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingInvoicesStatus", statusMsg), 0)
                            Dim itemsRead As New Hashtable
                            Dim salesItems As New Hashtable

                            For i As Integer = 0 To sInv.SalesInvoiceLines.Count - 1
                                If TypeOf (sInv.SalesInvoiceLines(i)) Is IItemLine Then
                                    Dim iline As IItemLine = DirectCast(sInv.SalesInvoiceLines(i), IItemLine)
                                    Dim readQty As Double = Convert.ToDouble(iline.Quantity)
                                    Dim itemName As String = iline.LineItem.Name
                                    Dim filter As String = "sales = '" & If(itemName, "").Replace("'", "''") & "'"
                                    cmp.FindByRecSearch("MIITEM", filter, 0, Nothing, Nothing, False, 5, True, False)
                                    If cmp.DS.Tables("MIITEM").Rows.Count > 0 Then
                                        Dim mappedItem As String = CStr(cmp.DS.Tables("MIITEM").Rows(0)("itemId"))
                                        ' Worked: lines of 2 and 3 for SDK items that both map to
                                        ' local item A-100, with qScale 1.5, give one row with
                                        ' qOrd 7.5.
                                        Dim adjustedQty As Double = readQty * qScale
                                        If itemsRead.ContainsKey(mappedItem) Then
                                            itemsRead(mappedItem) += adjustedQty
                                        Else
                                            itemsRead.Add(mappedItem, adjustedQty)
                                            ' salesItems keeps the sales ref of the first line
                                            ' that mapped to each local item, for the salesId
                                            ' column.
                                            salesItems.Add(mappedItem, cmp.DS.Tables("MIITEM").Rows(0)("sales"))
                                        End If
                                    End If
                                End If
                            Next i

                            ' now we have the summarrized amounts for each item #, we can create new
                            ' rows for the soTable datatable

                            For Each keyValue As String In itemsRead.Keys
                                Dim procRow As DataRow = soTable.NewRow()
                                procRow("soId") = sInv.ReferenceNumber
                                procRow("soLine") = 0
                                procRow("itemId") = keyValue
                                procRow("salesId") = salesItems(keyValue)
                                procRow("qOrd") = itemsRead(keyValue)
                                ' Documents that passed the DeliveryDate range filter have a
                                ' delivery date, so Value is read directly.
                                procRow("ordDate") = sInv.DeliveryDate.Value
                                If Not locId Is Nothing Then
                                    procRow("locId") = locId
                                End If
                                procRow("extraData") = ""
                                soTable.Rows.Add(procRow)
                            Next keyValue

                            ' Closing the progress window stops after the current document; rows
                            ' already added stay in soTable.
                            If Not connStatus.Visible Then
                                UserAbort()
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' Quotes go through the same merge as invoices. Unlike ReadSalesEstimateInfo, this
                ' pass filters by delivery date rather than expiration date and does not set an
                ' estimate flag.
                If readTypes.Contains(MIAccountingInterface.ReadSalesInvoiceTypes.estimates) Then
                    Dim dView As DataView = SbaInstance.SalesQuotes.DataView
                    dView.RowFilter = String.Format("DeliveryDate >= '{0}' AND DeliveryDate <= '{1}'", fromDate, toDate)
                    If dView.Count > 0 Then
                        For rowIndex As Integer = 0 To dView.Count - 1
                            Dim invView As DataRowView = dView.Item(rowIndex)
                            Dim sInv As ISalesQuote = DirectCast(SbaInstance.SalesQuotes.GetByDataRow(invView.Row), ISalesQuote)
                            Dim statusMsg As String() = {sInv.ReferenceNumber}
                            connStatus.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingQuoteStatus", statusMsg), 0)
                            Dim itemsRead As New Hashtable
                            Dim salesItems As New Hashtable

                            For i As Integer = 0 To sInv.SalesQuoteLines.Count - 1
                                If TypeOf (sInv.SalesQuoteLines(i)) Is IItemLine Then
                                    Dim iline As IItemLine = DirectCast(sInv.SalesQuoteLines(i), IItemLine)
                                    Dim readQty As Double = Convert.ToDouble(iline.Quantity)
                                    Dim itemName As String = iline.LineItem.Name
                                    Dim filter As String = "sales = '" & If(itemName, "").Replace("'", "''") & "'"
                                    cmp.FindByRecSearch("MIITEM", filter, 0, Nothing, Nothing, False, 5, True, False)
                                    If cmp.DS.Tables("MIITEM").Rows.Count > 0 Then
                                        Dim mappedItem As String = CStr(cmp.DS.Tables("MIITEM").Rows(0)("itemId"))
                                        Dim adjustedQty As Double = readQty * qScale
                                        If itemsRead.ContainsKey(mappedItem) Then
                                            itemsRead(mappedItem) += adjustedQty
                                        Else
                                            itemsRead.Add(mappedItem, adjustedQty)
                                            salesItems.Add(mappedItem, cmp.DS.Tables("MIITEM").Rows(0)("sales"))
                                        End If
                                    End If
                                End If
                            Next i

                            ' now we have the summarrized amounts for each item #, we can create new
                            ' rows for the soTable datatable

                            For Each keyValue As String In itemsRead.Keys
                                Dim procRow As DataRow = soTable.NewRow()
                                procRow("soId") = sInv.ReferenceNumber
                                procRow("soLine") = 0
                                procRow("itemId") = keyValue
                                procRow("salesId") = salesItems(keyValue)
                                procRow("qOrd") = itemsRead(keyValue)
                                procRow("ordDate") = sInv.DeliveryDate.Value
                                If Not locId Is Nothing Then
                                    procRow("locId") = locId
                                End If
                                procRow("extraData") = ""
                                soTable.Rows.Add(procRow)
                            Next keyValue

                            If Not connStatus.Visible Then
                                UserAbort()
                                Exit For
                            End If
                        Next
                    End If

                End If

                ' Logged off inside the Using blocks, before the status window and the component
                ' are disposed.
                If didLogOn Then
                    LogOff()
                End If

            End Using

        End Using

        ' Errors collected anywhere in the read, an abort message included, are shown once at the
        ' end.
        MIShowErrors.CheckForErrors(errTable, "", True, False, "")

    End Sub

    ''' <summary>
    ''' Fills qStk for each row from the SDK item's on-hand quantity. It is set to 0 first, so a
    ''' missing item leaves 0 and adds a qbItemNotFound error. Rows are looked up by salesId; itemId
    ''' appears only in status and error text.
    ''' </summary>
    Public Overrides Sub ReadSalesInv(ByRef siTable As DataTable)

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Exit Sub
            End If
            didLogOn = True
        End If

        Using connStatus As New MIConnectStatus(InterfaceDisplayName)
            connStatus.Show()
            For Each tRow As DataRow In siTable.Rows
                Dim rStr(0) As String
                rStr(0) = CStr(tRow("itemId"))
                connStatus.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSIstatus", rStr), 0)

                Dim qbItem As Object = GetSalesItem(CStr(tRow("salesId")))
                tRow("qStk") = 0
                If qbItem Is Nothing Then
                    Dim msgArgs(1) As String
                    msgArgs(0) = CStr(tRow("salesId"))
                    msgArgs(1) = CStr(tRow("itemId"))
                    Dim msg As String = MIUtils.MessageReplace(rmLocal, "qbItemNotFound", msgArgs)
                    InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
                ElseIf TypeOf (qbItem) Is IInventoryItemAccount Then
                    tRow("qStk") = DirectCast(qbItem, IInventoryItemAccount).OnHandQuantity
                End If
                If Not connStatus.Visible Then
                    UserAbort()
                    Exit For
                End If
            Next tRow

            If didLogOn Then
                LogOff()
            End If

        End Using

        MIShowErrors.CheckForErrors(errTable, "", True, False, "")

    End Sub


    ''' <summary>
    ''' Adds one availability row for a single sales item to the table the base class returns. The
    ''' company file is treated as one location, so salesLocId is empty and salesLocName is the
    ''' localized interface display name. qStk and qOnSalesOrder come straight from the item.
    ''' </summary>
    Public Overrides Function ReadSalesInv(itemId As String, salesItem As String) As DataTable

        Dim msgs As DataTable = MyBase.ReadSalesInv(itemId, salesItem)

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Return msgs
            End If
            didLogOn = True
        End If

        Dim item As IInventoryItemAccount = DirectCast(GetSalesItem(salesItem), IInventoryItemAccount)

        If (Not item Is Nothing) Then
            ' Create envelope for processing QB values.
            Dim row As DataRow
            row = msgs.NewRow
            row("salesItem") = salesItem
            row("salesItemDesc") = item.SalesDescription
            row("salesLocId") = ""
            row("salesLocName") = rmLocal.GetString("interfaceDisplayName")
            row("qStk") = item.OnHandQuantity
            row("qOnSalesOrder") = item.QuantityOnSalesOrder
            msgs.Rows.Add(row)
        Else
            Dim msgArgs(1) As String
            ' For the message only, the text after the first | is taken as the item name, so
            ' A|Widget reports Widget; the lookup itself used the whole string.
            Dim vals() As String = salesItem.Split(CChar("|"))
            If vals.Length > 1 Then
                msgArgs(0) = vals(1)
            Else
                msgArgs(0) = vals(0)
            End If
            msgArgs(1) = itemId
            Dim msg As String = MIUtils.MessageReplace(rmLocal, "sbaItemNotFound", msgArgs)
            InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
        End If

        If didLogOn Then
            LogOff()
        End If

        MIShowErrors.CheckForErrors(errTable, "", True, False, "")

        Return msgs

    End Function

    ''' <summary>
    ''' Reads sales orders, when requested, into soTable with one row per item line, then adds
    ''' quotes through ReadSalesEstimateInfo if asked. Unlike ReadSalesInvoiceInfo, lines are not
    ''' merged. soLine is the line's 1-based position among all order lines, description lines
    ''' included. ordDate is the delivery date, or the order's financial date when none is set, and
    ''' extraData records the financial date as SODate=yyyyMMdd.
    ''' </summary>
    Public Overrides Sub ReadSalesOrderInfo(ByRef soTable As DataTable, ByRef locsRows() As DataRow, ByRef itemTable As DataTable, qScale As Decimal, dateOffset As Integer, offsetUnits As String, fromDate As Date, toDate As Date, locId As String, includeClosed As Boolean, fromOrdRef As String, toOrdRef As String, itemFilter As String, considerInvoices As Boolean, readTypes As System.Collections.Generic.List(Of MIAccountingInterface.ReadSalesOrderType))

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Exit Sub
            End If
            didLogOn = True
        End If

        If readTypes.Contains(MIAccountingInterface.ReadSalesOrderType.orders) Then

            Using cmp As New MISourceComponent
                Dim msc1 As New MyStructureClass
                With msc1
                    .TableName = "MIITEM"
                    .IsReadOnly = True
                    .PageSize = 1
                    .ImplicitList = ""
                End With
                cmp.ListCollection.Add(msc1)
                cmp.CreateDataSet(False, False)

                'iterate through list of (not closed) sales orders, creating output row for each SO line
                Using connStatus As New MIConnectStatus(InterfaceDisplayName)
                    connStatus.Show()
                    Dim dView As DataView = SbaInstance.SalesOrders.DataView
                    ' The row filter on InvoicedStatus is applied first; the enum test inside the
                    ' loop then excludes Invoiced orders from whatever the filter lets through.
                    dView.RowFilter = "InvoicedStatus < 3"
                    For rowIndex As Integer = 0 To dView.Count - 1
                        Dim invView As DataRowView = dView.Item(rowIndex)
                        Dim sOrder As ISalesOrder = DirectCast(SbaInstance.SalesOrders.GetByDataRow(invView.Row), ISalesOrder)
                        ' The percentage is computed before each order is processed, so the bar
                        ' shows 0 for the first order.
                        Dim percentDone As Double = rowIndex / dView.Count * 100
                        Dim statusMsg As String() = {sOrder.DocumentDisplayNumber}
                        connStatus.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSOsstatus", statusMsg), CInt(Math.Round(percentDone)))
                        Dim displayableSOID As String = sOrder.DocumentDisplayNumber
                        If sOrder.InvoicedStatus <> InvoicedStatus.Invoiced Then
                            For i As Integer = 0 To sOrder.SalesOrderLines.Count - 1
                                If TypeOf sOrder.SalesOrderLines(i) Is IItemLine Then
                                    Dim oLine As IItemLine = DirectCast(sOrder.SalesOrderLines(i), IItemLine)
                                    Dim itemName As String = oLine.LineItem.Name
                                    Dim filter As String = "sales = '" & If(itemName, "").Replace("'", "''") & "'"
                                    cmp.FindByRecSearch("MIITEM", filter, 0, Nothing, Nothing, False, 5, True, False)

                                    ' Only lines with a mapped item and a positive quantity
                                    ' produce rows, so zero or negative quantities on an order add
                                    ' no demand.
                                    If cmp.DS.Tables("MIITEM").Rows.Count > 0 AndAlso oLine.Quantity > 0 Then
                                        ' Create envelope for processing QB values.
                                        Dim readQty As Double = Convert.ToDouble(oLine.Quantity)

                                        Dim procRow As DataRow = soTable.NewRow()
                                        procRow("soId") = displayableSOID
                                        procRow("soLine") = i + 1
                                        procRow("itemId") = cmp.DS.Tables("MIITEM").Rows(0)("itemId")
                                        procRow("salesId") = cmp.DS.Tables("MIITEM").Rows(0)("sales")
                                        procRow("qOrd") = readQty
                                        If Not sOrder.DeliveryDate.IsNull Then
                                            procRow("ordDate") = sOrder.DeliveryDate.Value
                                        Else
                                            procRow("ordDate") = sOrder.FinancialDateTime
                                        End If
                                        procRow("extraData") = String.Format("SODate={0}", sOrder.FinancialDateTime.ToString("yyyyMMdd"))
                                        If Not locId Is Nothing Then procRow("locId") = locId
                                        soTable.Rows.Add(procRow)
                                    End If
                                End If
                            Next i
                        End If

                        If Not connStatus.Visible Then
                            UserAbort()
                            Exit For
                        End If
                    Next rowIndex
                End Using
            End Using

        End If

        If readTypes.Contains(MIAccountingInterface.ReadSalesOrderType.quotes) Then
            ' Called while a session is open, so ReadSalesEstimateInfo neither logs on nor logs
            ' off on this path.
            ReadSalesEstimateInfo(soTable, locId)
        End If

        If didLogOn Then
            LogOff()
        End If

        MIShowErrors.CheckForErrors(errTable, "", True, False, "")

    End Sub

    ''' <summary>
    ''' Adds one soTable row per mapped, positive-quantity item line of every quote whose expiration
    ''' date is now or later; there is no date-range filter. Rows carry estimate True and extraData
    ''' SODate=yyyyMMdd|Estimate, and soLine and ordDate follow the same rules as for sales orders.
    ''' </summary>
    Private Sub ReadSalesEstimateInfo(ByRef soTable As DataTable, Optional locId As String = Nothing)

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Exit Sub
            End If
            didLogOn = True
        End If

        Using cmp As New MISourceComponent
            With cmp.ListCollection
                Dim msc1 As New MyStructureClass
                With msc1
                    .TableName = "MIITEM"
                    .IsReadOnly = True
                    .PageSize = 1
                    .ImplicitList = ""
                End With
                .Add(msc1)
            End With
            cmp.CreateDataSet(False, False)

            'iterate through list of sales quotes, creating output row for each quote line
            Using connStatus As New MIConnectStatus(InterfaceDisplayName)
                connStatus.Show()
                Dim dView As DataView = SbaInstance.SalesQuotes.DataView
                For rowIndex As Integer = 0 To dView.Count - 1
                    Dim invView As DataRowView = dView.Item(rowIndex)
                    Dim sQuote As ISalesQuote = DirectCast(SbaInstance.SalesQuotes.GetByDataRow(invView.Row), ISalesQuote)
                    Dim percentDone As Double = rowIndex / dView.Count * 100
                    Dim statusMsg As String() = {sQuote.DocumentDisplayNumber}
                    connStatus.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingQuoteStatus", statusMsg), CInt(Math.Round(percentDone)))
                    Dim displayableSOID As String = sQuote.DocumentDisplayNumber
                    ' Expired quotes add no rows but still count toward progress and the abort
                    ' check.
                    If sQuote.ExpirationDate >= DateTime.Now Then
                        For i As Integer = 0 To sQuote.SalesQuoteLines.Count - 1
                            If TypeOf sQuote.SalesQuoteLines(i) Is IItemLine Then
                                Dim oLine As IItemLine = DirectCast(sQuote.SalesQuoteLines(i), IItemLine)
                                Dim itemName As String = oLine.LineItem.Name
                                Dim filter As String = "sales = '" & If(itemName, "").Replace("'", "''") & "'"
                                cmp.FindByRecSearch("MIITEM", filter, 0, Nothing, Nothing, False, 5, True, False)

                                If cmp.DS.Tables("MIITEM").Rows.Count > 0 AndAlso oLine.Quantity > 0 Then
                                    ' Create envelope for processing QB values.
                                    Dim readQty As Double = Convert.ToDouble(oLine.Quantity)

                                    Dim procRow As DataRow = soTable.NewRow()
                                    procRow("soId") = displayableSOID
                                    procRow("soLine") = i + 1
                                    procRow("itemId") = cmp.DS.Tables("MIITEM").Rows(0)("itemId")
                                    procRow("salesId") = cmp.DS.Tables("MIITEM").Rows(0)("sales")
                                    procRow("qOrd") = readQty
                                    If Not sQuote.DeliveryDate.IsNull Then
                                        procRow("ordDate") = sQuote.DeliveryDate.Value
                                    Else
                                        procRow("ordDate") = sQuote.FinancialDateTime
                                    End If
                                    procRow("extraData") = String.Format("SODate={0}|Estimate", sQuote.FinancialDateTime.ToString("yyyyMMdd"))
                                    If Not locId Is Nothing Then procRow("locId") = locId
                                    procRow("estimate") = True
                                    soTable.Rows.Add(procRow)
                                End If
                            End If
                        Next i
                    End If

                    If Not connStatus.Visible Then
                        UserAbort()
                        Exit For
                    End If
                Next rowIndex

                If didLogOn Then
                    LogOff()
                End If

            End Using
        End Using

        MIShowErrors.CheckForErrors(errTable, "", True, False, "")

    End Sub

    ''' <summary>
    ''' Turns PO lines into a vendor bill and, for negative lines, a vendor credit memo for
    ''' vendorName. Rows whose amount rounds to 0.00 are skipped. Rows with positive quantity or
    ''' positive amount become bill expense lines on their acctName account at unit price |amount| /
    ''' quantity, so 10.00 for 4 units gives 2.50. The remaining negative rows go onto a credit memo
    ''' referenced SBMPO-poId, with absolute values. Exceptions are logged, not shown. The vendor
    ''' and all named accounts must already exist.
    ''' </summary>
    Public Overrides Sub CreatePOBill(ByRef drPOH As DataRow, ByRef procTable As DataTable, vendorName As String, memo As String, txnDate As Date, dueDate As Date, billRefId As String, ByRef acctInvoiceOptsCtl As MIAccountingInvoiceOpts, taxAmount As Decimal)

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Exit Sub
            End If
            didLogOn = True
        End If

        Dim poId As String = CStr(drPOH("pohId"))

        CheckMatchingGLAccounts(procTable, Me)

        Dim posCount As Integer = 0
        Dim negCount As Integer = 0
        Dim acctNames As New ArrayList
        For Each prow As DataRow In procTable.Rows
            If Not acctNames.Contains(prow("acctName")) Then
                acctNames.Add(prow("acctName"))
            End If
        Next

        Try
            Dim iVend As IVendorBill = SbaInstance.CreateVendorBill(False, False)
            iVend.VendorAccount = DirectCast(SbaInstance.VendorAccounts.GetByDataRow(GetDataRowByName(SbaInstance.VendorAccounts, vendorName)), IVendorAccount)
            iVend.DueDate = dueDate
            iVend.DeliveryDate = Date.Today
            iVend.FinancialDateTime = txnDate
            iVend.ReferenceNumber = billRefId
            iVend.InternalComments = memo

            For Each pVRow As DataRow In procTable.Rows
                If Math.Round(pVRow("amount"), 2) = 0 Then
                    Continue For
                ElseIf pVRow("qtyPOUnits") > 0 OrElse Math.Round(pVRow("amount"), 2) > 0 Then
                    posCount += 1
                    Dim memo1 As String = "PO Line " & pVRow("poLine") & " for " & pVRow("qtyPOUnits") & " " & pVRow("uOfM") & " " & pVRow("itemId") & " (" & pVRow("descr") & ")"
                    If Not IsDBNull(pVRow("comment")) AndAlso pVRow("comment").Trim().Length > 0 Then
                        memo1 &= " " & pVRow("comment")
                    End If
                    Dim newline As IExpenseLine = DirectCast(iVend.CreateVendorBillLine(DocumentLineType.ExpenseLine), IExpenseLine)
                    newline.FinancialAccount = DirectCast(SbaInstance.FinancialAccounts.GetByDataRow(GetDataRowByName(SbaInstance.FinancialAccounts, CStr(pVRow("acctName")))), IFinancialAccount)
                    If pVRow("qtyPOUnits") <> 0 Then
                        newline.UnitPrice = Math.Abs(Math.Round(pVRow("amount"), 2)) / pVRow("qtyPOUnits")
                        newline.Quantity = pVRow("qtyPOUnits")
                    Else
                        newline.UnitPrice = Math.Abs(Math.Round(pVRow("amount"), 2))
                        newline.Quantity = 1
                    End If
                    newline.Description = memo1
                ElseIf pVRow("qtyPOUnits") < 0 OrElse Math.Round(pVRow("amount"), 2) < 0 Then
                    negCount += 1
                    Continue For
                End If
            Next pVRow

            ' The bill is saved only when at least one positive line was added, so an all-negative
            ' PO produces just a credit memo.
            If posCount > 0 Then
                iVend.Save()
            End If

            ' With no negative rows the method ends here and logs off itself, because the logoff
            ' at the end is skipped.
            If negCount = 0 Then
                ' nothing left to report - get out
                If didLogOn Then
                    LogOff()
                End If
                Exit Sub
            End If

            Dim iVCM As IVendorCreditMemo = SbaInstance.CreateVendorCreditMemo(False)
            iVCM.VendorAccount = DirectCast(SbaInstance.VendorAccounts.GetByDataRow(GetDataRowByName(SbaInstance.VendorAccounts, vendorName)), IVendorAccount)
            iVCM.DeliveryDate = Date.Today
            iVCM.FinancialDateTime = txnDate
            iVCM.ReferenceNumber = "SBMPO-" & poId
            iVCM.InternalComments = memo

            For Each pVRow As DataRow In procTable.Rows
                If Math.Round(pVRow("amount"), 2) = 0 Then
                    Continue For
                ElseIf pVRow("qtyPOUnits") < 0 OrElse Math.Round(pVRow("amount"), 2) < 0 Then
                    Dim memo1 As String = "PO Line " & pVRow("poLine") & " for " & Math.Abs(pVRow("qtyPOUnits")) & " " & pVRow("uOfM") & " " & pVRow("itemId") & " (" & pVRow("descr") & ")"
                    Dim newline As IExpenseLine = DirectCast(iVCM.CreateVendorCreditMemoLine(DocumentLineType.ExpenseLine), IExpenseLine)
                    newline.FinancialAccount = DirectCast(SbaInstance.FinancialAccounts.GetByDataRow(GetDataRowByName(SbaInstance.FinancialAccounts, CStr(pVRow("acctName")))), IFinancialAccount)
                    If pVRow("qtyPOUnits") <> 0 Then
                        newline.UnitPrice = Math.Abs(Math.Round(pVRow("amount"), 2)) / Math.Abs(pVRow("qtyPOUnits"))
                        newline.Quantity = Math.Abs(pVRow("qtyPOUnits"))
                    Else
                        newline.UnitPrice = Math.Abs(Math.Round(pVRow("amount"), 2))
                        newline.Quantity = 1
                    End If
                    newline.Description = memo1
                End If
            Next pVRow

            iVCM.Save()

        Catch ex As Exception
            InsertErrRow(errTable, 0, "", ex.Message, 0, "", "", False)
        End Try

        If didLogOn Then
            LogOff()
        End If

    End Sub

    ''' <summary>
    ''' Posts one PO additional cost. A positive amount becomes a one-unit bill line for |amount|
    ''' rounded to cents, a negative amount a one-unit credit memo line referenced SBMPO-poId, and
    ''' zero posts nothing. The GL account is the name in pocRow's glAcct@MIGLACCT&gt;name column,
    ''' and the vendor must already exist.
    ''' </summary>
    Public Overrides Sub CreatePOAddCostBill(ByRef drPOH As DataRow, ByRef pocRow As DataRow, amount As Decimal, vendorName As String, memo As String, txnDate As Date, dueDate As Date, jobId As Object, jobName As Object, billRefId As String, taxAmount As Decimal, srcAmount As Decimal, srcTaxAmount As Decimal, rate As Decimal)

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Exit Sub
            End If
            didLogOn = True
        End If

        Dim poId As String = CStr(drPOH("pohId"))

        CheckMatchingGLAccounts(CStr(pocRow("glAcct")), CStr(pocRow("glAcct@MIGLACCT>name")), Me)

        Dim posCount As Integer = 0
        Dim negCount As Integer = 0

        Try
            Dim iVend As IVendorBill = SbaInstance.CreateVendorBill(False, False)
            iVend.VendorAccount = DirectCast(SbaInstance.VendorAccounts.GetByDataRow(GetDataRowByName(SbaInstance.VendorAccounts, vendorName)), IVendorAccount)
            iVend.DueDate = dueDate
            iVend.DeliveryDate = Date.Today
            iVend.FinancialDateTime = txnDate
            iVend.ReferenceNumber = billRefId
            iVend.InternalComments = memo

            If amount > 0 Then
                posCount += 1
                Dim memo1 As String = "PO Additional Cost " & pocRow("addCostId")
                Dim newline As IExpenseLine = DirectCast(iVend.CreateVendorBillLine(DocumentLineType.ExpenseLine), IExpenseLine)
                newline.FinancialAccount = DirectCast(SbaInstance.FinancialAccounts.GetByDataRow(GetDataRowByName(SbaInstance.FinancialAccounts, CStr(pocRow("glAcct@MIGLACCT>name")))), IFinancialAccount)
                newline.UnitPrice = Math.Abs(Math.Round(amount, 2))
                newline.Quantity = 1
                newline.Description = memo1
            ElseIf amount < 0 Then
                negCount += 1
            End If

            If posCount > 0 Then
                iVend.Save()
            End If

            ' Zero and positive amounts both end here; only a negative amount goes on to the
            ' credit memo.
            If negCount = 0 Then
                ' nothing left to report - get out
                If didLogOn Then
                    LogOff()
                End If
                Exit Sub
            End If


            Dim iVCM As IVendorCreditMemo = SbaInstance.CreateVendorCreditMemo(False)
            iVCM.VendorAccount = DirectCast(SbaInstance.VendorAccounts.GetByDataRow(GetDataRowByName(SbaInstance.VendorAccounts, vendorName)), IVendorAccount)
            iVCM.DeliveryDate = Date.Today
            iVCM.FinancialDateTime = txnDate
            iVCM.ReferenceNumber = "SBMPO-" & poId
            iVCM.InternalComments = memo


            If amount < 0 Then
                Dim memo1 As String = "PO Additional Cost " & pocRow("addCostId")
                Dim newline As IExpenseLine = DirectCast(iVCM.CreateVendorCreditMemoLine(DocumentLineType.ExpenseLine), IExpenseLine)
                newline.FinancialAccount = DirectCast(SbaInstance.FinancialAccounts.GetByDataRow(GetDataRowByName(SbaInstance.FinancialAccounts, CStr(pocRow("glAcct@MIGLACCT>name")))), IFinancialAccount)
                newline.UnitPrice = Math.Abs(Math.Round(amount, 2))
                newline.Quantity = 1
                newline.Description = memo1
            End If
            iVCM.Save()

        Catch ex As Exception
            InsertErrRow(errTable, 0, "", ex.Message, 0, "", "", False)
        End Try

        If didLogOn Then
            LogOff()
        End If

    End Sub


    ''' <summary>
    ''' Opens the SDK's own sales order form modally for the order whose display number is id. The
    ''' UI assembly is loaded from the folder GetSbaInstallPath finds, and the forms factory is
    ''' bound to the open instance. UnInitialize is called afterwards even when no order matched.
    ''' Errors are logged and shown.
    ''' </summary>
    Public Overrides Sub DisplaySalesOrder(id As String, Optional linenum As Integer = 0)

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Exit Sub
            End If
            didLogOn = True
        End If

        Try
            Dim sbaPath As New StringBuilder
            sbaPath.Append(GetSbaInstallPath)
            sbaPath.Append("SBAUI.DLL")
            ' LoadFrom needs the full file path, built from the install folder plus the DLL name.
            Dim formsFactory As Microsoft.BusinessSolutions.SmallBusinessAccounting.UI.IFormsFactory = DirectCast(System.Reflection.Assembly.LoadFrom( _
             sbaPath.ToString()).CreateInstance("Microsoft.BusinessSolutions.SmallBusinessAccounting.UI.FormsFactory"),  _
             Microsoft.BusinessSolutions.SmallBusinessAccounting.UI.IFormsFactory)

            formsFactory.Initialize(SbaInstance)
            Dim sOrder As ISalesOrder
            Dim myRow As DataRow = GetDataRowByDocId(SbaInstance.SalesOrders, id)
            If Not myRow Is Nothing Then
                sOrder = DirectCast(SbaInstance.SalesOrders.GetByDataRow(myRow), ISalesOrder)
                formsFactory.CreateForm(sOrder).ShowDialog()
            End If
            formsFactory.UnInitialize(False)
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", ex.Message, 0, "", "", False)
            MIShowErrors.CheckForErrors(errTable, "", True, False, "")
        End Try

        If didLogOn Then
            LogOff()
        End If


    End Sub

    ''' <summary>
    ''' Appends a row to an error table using the columns PRIORITY, TABLE, ERRMSG, ERRCODE,
    ''' EXCEPTION_MSG and FRIENDLY_NAME, which the table must already define. insertFirst puts the
    ''' row at index 0; UserAbort uses it so its message leads the list. Being Shared, it works on
    ''' any table passed in.
    ''' </summary>
    Friend Shared Sub InsertErrRow(ByRef ErrorTable As DataTable, ByVal Priority As Integer, ByVal tbl As String, ByVal errMsg As String, ByVal errCode As Integer, ByVal ExMsg As String, ByVal tbl_Friend As String, Optional ByVal insertFirst As Boolean = False)
        Dim errRow As DataRow
        errRow = ErrorTable.NewRow
        errRow("PRIORITY") = Priority
        errRow("TABLE") = tbl
        errRow("ERRMSG") = errMsg
        errRow("ERRCODE") = errCode
        errRow("EXCEPTION_MSG") = ExMsg
        errRow("FRIENDLY_NAME") = tbl_Friend
        If insertFirst Then
            ErrorTable.Rows.InsertAt(errRow, 0)
        Else
            ErrorTable.Rows.Add(errRow)
        End If
    End Sub


    ''' <summary>
    ''' Writes lot and serial notes onto every sales order touched by one history log entry, which
    ''' loghKeys gives as transaction date, user id and entry number. Nothing is done unless the
    ''' sltSOSw option is 1. The history is queried with the item's track and sales columns joined
    ''' in, and no matching rows returns noDataToUpdate before any logon. Each distinct xvarSOId is
    ''' then handed to the private overload.
    ''' </summary>
    Public Overrides Function UpdateSOSLTInfo(loghKeys() As Object) As updateSOSLTresult

        ' check whether this is implemented
        If MIConfigManager.GetOptionXML("sltSOSw") <> "1" Then
            Return updateSOSLTresult.notEnabled
        End If

        Using cmp As New MISourceComponent
            Dim msc1 As New MyStructureClass
            With msc1
                .TableName = "MISLHIST"
                .IsReadOnly = True
                .PageSize = -1
                .ImplicitList = "itemId@MIITEM>track;itemId@MIITEM>sales"
            End With
            ' loghKeys(0) must convert with CDate and is matched as yyyyMMdd text, so only the day
            ' of the date takes part.
            Dim filter As String = String.Format("MISLHIST.tranDt = '{0}' AND MISLHIST.userId = '{1}' " & vbLf & _
                                                 "                                     AND MISLHIST.entry = {2} AND MISLHIST.type = 8 AND MISLHIST.xvarSOId IS NOT NULL", CDate(loghKeys(0)).ToString("yyyyMMdd"), loghKeys(1), loghKeys(2))
            msc1.TableFilter = filter
            cmp.ListCollection.Add(msc1)
            cmp.CreateDataSet(False, False)
            If cmp.DS.Tables("MISLHIST").Rows.Count = 0 Then Return updateSOSLTresult.noDataToUpdate
            Dim didLogOn As Boolean = False
            If Not IsLoggedOn Then
                If Not LogOn() Then
                    Return updateSOSLTresult.failed
                Else
                    didLogOn = True
                End If
            End If
            Using connStatus As New MIConnectStatus(InterfaceDisplayName)
                connStatus.Show()
                Dim soIds As New ArrayList
                For Each hRow As DataRow In cmp.DS.Tables("MISLHIST").Rows
                    ' Distinct order ids are kept in first-seen order.
                    If Not IsDBNull(hRow("xvarSOId")) AndAlso Not soIds.Contains(hRow("xvarSOId")) Then
                        soIds.Add(hRow("xvarSOId"))
                    End If
                Next hRow
                For Each soId As String In soIds
                    filter = String.Format("MISLHIST.xvarSOId = '{0}' AND MISLHIST.type = 8 AND MISLHIST.xvarSOId IS NOT NULL", soId)
                    ' Reloads history for this order across all entries, so the notes written
                    ' reflect the order's whole history rather than only this log entry; the
                    ' Select then keeps only this order's rows.
                    cmp.FindByRecSearch("MISLHIST", filter, -1, Nothing, Nothing, False, 5, True, False)
                    Dim slhistRows() As DataRow = cmp.DS.Tables("MISLHIST").Select(String.Format("xvarSOId = '{0}'", soId))
                    UpdateSOSLTInfo(slhistRows, soId, connStatus)
                Next soId
            End Using
            If didLogOn Then
                LogOff()
            End If
        End Using

        Return updateSOSLTresult.completed
    End Function

    ''' <summary>
    ''' Rebuilds the lot and serial notes for one sales order from all its history, optionally
    ''' removing every existing note first with CleanSOSLTInfo. Returns notEnabled, noDataToUpdate,
    ''' failed on logon failure, or completed.
    ''' </summary>
    Public Overrides Function UpdateSOSLTInfo(soId As String, cleanFirst As Boolean) As updateSOSLTresult

        ' check whether this is implemented
        If MIConfigManager.GetOptionXML("sltSOSw") <> "1" Then
            Return updateSOSLTresult.notEnabled
        End If

        Using cmp As New MISourceComponent
            Dim msc1 As New MyStructureClass
            With msc1
                .TableName = "MISLHIST"
                .IsReadOnly = True
                .PageSize = -1
                .ImplicitList = "itemId@MIITEM>track;itemId@MIITEM>sales"
            End With
            msc1.TableFilter = String.Format("MISLHIST.xvarSOId = '{0}' AND MISLHIST.type = 8 AND MISLHIST.xvarSOId IS NOT NULL", soId)
            cmp.ListCollection.Add(msc1)
            cmp.CreateDataSet(False, False)
            If cmp.DS.Tables("MISLHIST").Rows.Count = 0 Then Return updateSOSLTresult.noDataToUpdate
            Dim didLogOn As Boolean = False
            If Not IsLoggedOn Then
                If Not LogOn() Then
                    Return updateSOSLTresult.failed
                Else
                    didLogOn = True
                End If
            End If
            Using connStatus As New MIConnectStatus(InterfaceDisplayName)
                connStatus.Show()
                ' Cleaning first also removes notes for lots that are no longer in the history;
                ' without it, only notes whose head matches a rebuilt description are replaced.
                If cleanFirst Then
                    CleanSOSLTInfo(soId, connStatus)
                End If

                Dim slhistRows() As DataRow = cmp.DS.Tables("MISLHIST").Select(String.Format("xvarSOId = '{0}'", soId))
                UpdateSOSLTInfo(slhistRows, soId, connStatus)
            End Using
            If didLogOn Then
                LogOff()
            End If
        End Using

        Return updateSOSLTresult.completed
    End Function

    ''' <summary>
    ''' Rewrites the notes for one order. soId must be display|guid; a value without | is ignored.
    ''' History rows are merged per item, lot, tracking mode and sales ref, summing quantities, and
    ''' each merged entry gets a localized description. Existing description lines starting with one
    ''' of the new heads are deleted, then new lines are added in sorted order for sales items
    ''' present on the order. The order is saved only if something changed.
    ''' </summary>
    Private Overloads Sub UpdateSOSLTInfo(ByRef slhistRows() As DataRow, soId As String, ByRef stat As MIConnectStatus)

        ' check whether this is implemented
        If MIConfigManager.GetOptionXML("sltSOSw") <> "1" Then
            Exit Sub
        End If

        Dim soString() As String = soId.Split(CChar("|"))
        If soString.Length < 2 Then
            ' bad soId format
            Exit Sub
        End If

        Dim id As String = soString(0)
        Dim soGuid As String = soString(1)

        Dim stemp(0) As String
        stemp(0) = id
        Dim status As String = MIUtils.MessageReplace(rmLocal, "readingSOsstatus", stemp)
        stat.UpdateStatus(status, 0)

        ' we need to southbound both lots and serial #s into the same hash table
        Dim lots As New Hashtable

        For Each dRow As DataRow In slhistRows
            ' key format = itemId|lotId|track#
            Dim key As String = dRow("itemId") & "|" & dRow("lotId") & "|" & dRow("itemId@MIITEM>track").ToString() & "|"
            ' xvarSalesId, when present, overrides the item's sales ref both in the key and in
            ' salesItem, so the note is matched against the order line by that name.
            If Not IsDBNull(dRow("xvarSalesId")) Then
                key &= dRow("xvarSalesId")
            ElseIf Not IsDBNull(dRow("itemId@MIITEM>sales")) Then
                key &= dRow("itemId@MIITEM>sales")
            End If
            If lots.ContainsKey(key) Then
                DirectCast(lots.Item(key), sltHistInfo).qty += dRow("qty")
            Else
                Dim salesItem As String = ""
                If Not IsDBNull(dRow("xvarSalesId")) Then
                    salesItem &= dRow("xvarSalesId")
                ElseIf Not IsDBNull(dRow("itemId@MIITEM>sales")) Then
                    salesItem = CStr(dRow("itemId@MIITEM>sales"))
                End If

                lots.Add(key, New sltHistInfo(CStr(dRow("itemId")), CStr(dRow("lotId")), salesItem, CType(CInt(dRow("itemId@MIITEM>track")), gItemTrack), "", CDec(dRow("qty"))))

            End If
        Next dRow

        Dim sabKeys As New Hashtable

        ' calculate the descriptions for each qty
        For Each key As String In lots.Keys
            Dim histRow As sltHistInfo = DirectCast(lots.Item(key), sltHistInfo)
            Dim tokens(1) As String
            tokens(0) = histRow.salesItem
            Dim serNum As String
            ' Lot notes add a formatted quantity after the head text; serial notes are the head
            ' alone. The head, serNum, keys sabKeys and is what existing lines are matched
            ' against, so a lot whose quantity changed still replaces its old line.
            If histRow.track = gItemTrack.LotTracking Then
                tokens(1) = MIUtils.FormatString(CStr(MIConfigManager.Options("lotFmt")), histRow.lotId)
                serNum = rmLocal.GetString("LotTrackInfoPrefix") & MIUtils.MessageReplace(rmLocal, "LotTrackInfoLine", tokens)
                tokens(0) = MIUtils.FormatValue("qdec", histRow.qty)
                histRow.descr = serNum & MIUtils.MessageReplace(rmLocal, "SLTInfoLineQty", tokens)
            Else
                tokens(1) = MIUtils.FormatString(CStr(MIConfigManager.Options("srlFmt")), histRow.lotId)
                serNum = rmLocal.GetString("SerialTrackInfoPrefix") & MIUtils.MessageReplace(rmLocal, "SerialTrackInfoLine", tokens)
                histRow.descr = serNum
            End If

            ' Hashtable.Add throws when two entries produce the same head text; that exception is
            ' outside the Try below and reaches the caller.
            sabKeys.Add(serNum, histRow)
        Next key

        Dim sabs(sabKeys.Keys.Count - 1) As String
        sabKeys.Keys.CopyTo(sabs, 0)
        ' Sorting the heads fixes the order in which new note lines are added.
        Array.Sort(sabs)

        ' More than 10 notes need the user's confirmation; answering No leaves the order
        ' untouched.
        If sabKeys.Keys.Count > 10 Then
            Dim msgTokens(1) As String
            msgTokens(0) = sabKeys.Keys.Count.ToString()
            msgTokens(1) = id
            If MessageBox.Show(MIUtils.MessageReplace(rmLocal, "confirmAddSLTInfoToSO", msgTokens), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
        End If

        Try
            Dim changesMade As Boolean = False
            ' The second part of soId must parse as a Guid; a malformed value throws inside the
            ' Try and is logged and shown.
            Dim iSO As ISalesOrder = SbaInstance.SalesOrders.GetByGuid(New Guid(soGuid))

            ' first, delete existing slt msgs on so

            Dim slhistItems As New ArrayList
            For i As Integer = 0 To iSO.SalesOrderLines.Count - 1
                If TypeOf (iSO.SalesOrderLines(i)) Is IItemLine Then
                    Dim iLine As IItemLine = DirectCast(iSO.SalesOrderLines(i), IItemLine)
                    ' Item line names collected here decide which notes are added: a note whose
                    ' sales item is not on the order is dropped.
                    slhistItems.Add(iLine.LineItem.Name)
                ElseIf TypeOf (iSO.SalesOrderLines(i)) Is IDescriptionLine Then
                    Dim iDline As IDescriptionLine = DirectCast(iSO.SalesOrderLines(i), IDescriptionLine)
                    ' Lines already flagged as deleted are skipped, and a line is marked by the
                    ' first head it starts with.
                    If Not iDline.HasBeenDeleted Then
                        For Each keyval As String In sabKeys.Keys
                            If iDline.Description.StartsWith(keyval.Trim()) Then
                                iDline.IsDelete = True
                                changesMade = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next i

            ' now add the new ones

            ReDim stemp(0)
            stemp(0) = soString(0)
            status = MIUtils.MessageReplace(rmLocal, "updatingSO", stemp)
            stat.UpdateStatus(status, 0)

            For Each key As String In sabs

                If Not slhistItems.Contains(DirectCast(sabKeys(key), sltHistInfo).salesItem) Then Continue For

                Dim newline As IDescriptionLine = DirectCast(iSO.CreateSalesOrderLine(DocumentLineType.DescriptionLine), IDescriptionLine)
                newline.Description = DirectCast(sabKeys(key), sltHistInfo).descr
                changesMade = True

            Next key

            If changesMade Then
                ' Saved only when a line was deleted or added, so an order with no matching notes
                ' or items is not rewritten.
                iSO.Save()
            End If

        Catch ex As Exception
            InsertErrRow(errTable, 0, "", ex.Message, 0, "", "", False)
            MIShowErrors.CheckForErrors(errTable, "", True, False, "")
        End Try

    End Sub

    ''' <summary>
    ''' Marks every undeleted description line that starts with the localized lot or serial prefix
    ''' for deletion, and saves the order if any were marked; other description lines are left
    ''' alone. soId has the same display|guid form as in UpdateSOSLTInfo, and a value without | is
    ''' ignored.
    ''' </summary>
    Private Overloads Sub CleanSOSLTInfo(soId As String, ByRef stat As MIConnectStatus)

        ' check whether this is implemented
        If MIConfigManager.GetOptionXML("sltSOSw") <> "1" Then
            Exit Sub
        End If

        Dim soString() As String = soId.Split(CChar("|"))
        If soString.Length < 2 Then
            ' bad soId format
            Exit Sub
        End If

        Dim id As String = soString(0)
        Dim soGuid As String = soString(1)

        Dim stemp(0) As String
        stemp(0) = id
        Dim status As String = MIUtils.MessageReplace(rmLocal, "readingSOsstatus", stemp)
        stat.UpdateStatus(status, 0)

        Try
            Dim iSO As ISalesOrder = SbaInstance.SalesOrders.GetByGuid(New Guid(soGuid))
            Dim changesMade As Boolean = False
            For i As Integer = 0 To iSO.SalesOrderLines.Count - 1
                If TypeOf (iSO.SalesOrderLines(i)) Is IDescriptionLine Then
                    Dim iDline As IDescriptionLine = DirectCast(iSO.SalesOrderLines(i), IDescriptionLine)
                    If Not iDline.HasBeenDeleted Then
                        If iDline.Description.StartsWith(rmLocal.GetString("SerialTrackInfoPrefix")) OrElse iDline.Description.StartsWith(rmLocal.GetString("LotTrackInfoPrefix")) Then
                            iDline.IsDelete = True
                            changesMade = True
                        End If
                    End If
                End If
            Next i

            stemp(0) = soString(0)
            status = MIUtils.MessageReplace(rmLocal, "updatingSO", stemp)
            stat.UpdateStatus(status, 0)
            If changesMade Then
                iSO.Save()
            End If

        Catch ex As Exception
            InsertErrRow(errTable, 0, "", ex.Message, 0, "", "", False)
            MIShowErrors.CheckForErrors(errTable, "", True, False, "")
        End Try

    End Sub

    ''' <summary>
    ''' Public entry point for clearing notes: it opens a session if needed and a progress window,
    ''' then delegates; the feature switch is checked inside the private overload.
    ''' </summary>
    Public Overrides Sub CleanSOSLTInfo(soId As String)

        Dim didLogOn As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                Exit Sub
            End If
            didLogOn = True
        End If

        Using connStatus As New MIConnectStatus(InterfaceDisplayName)
            connStatus.Show()
            CleanSOSLTInfo(soId, connStatus)
        End Using

        If didLogOn Then
            LogOff()
        End If

    End Sub

    ''' <summary>
    ''' Drops everything from the first | onward, so 1042|&lt;guid&gt; gives 1042 and an id without
    ''' | comes back whole; the line-number arguments do not affect the result.
    ''' </summary>
    Public Overrides Function DisplayableSalesOrderRef(soId As String, soLineNum As Integer, includeLineNum As Boolean) As String

        Dim vals() As String = soId.Split(CChar("|"))
        Return vals(0)

    End Function

    ''' <summary>
    ''' Checks a sales item name against the company file and returns it unchanged when found, or an
    ''' empty string otherwise. sbaItemNotFound2 is shown only when displayErrors is True. It logs
    ''' on in multi-user mode when needed and does not log off afterwards.
    ''' </summary>
    Public Overrides Function ParseSalesItemRef(itemName As String, Optional displayErrors As Boolean = True) As String
        If Not IsLoggedOn Then
            If Not LogOn(True) Then Return ""
        End If
        If GetSalesItem(itemName) Is Nothing Then
            If Not displayErrors Then
                Return ""
            End If
            Dim msgArgs(0) As String
            msgArgs(0) = itemName
            MessageBox.Show(MIUtils.MessageReplace(rmLocal, "sbaItemNotFound2", msgArgs), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        Else
            Return itemName
        End If
    End Function

End Class
