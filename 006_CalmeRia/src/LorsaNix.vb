Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports CalmeRia.MIAccountingInterface
Imports IxviLor.ClientGlobals

Partial Public Class LorsaNix
    Inherits MIAccountingInterface

#Region "Database API Calls and Constants"
    ' FUNCTION DECLARATIONS
    ' These are the types of all the Simply subroutines and functions
    ' They will be called from the code as you would any normal fuinction call
    ' only these functions are written in C not in Visual Basic. All the subroutine arguments
    'ided into three categories: types which may pass data to the function from your Visual Basic code,
    ' those which may return data from the function to the Visual Basic code (enclosed in parenthesis)
    ' and those which do both (enclosed in four parenthesis). Note that the function's parentheses MUST
    ' be included for this to work.

    ' the name comes before the equals sing and the address of the function is after the equal sign
    ' both these types of args are optional.
    ' Example:
    '       Declare wSDBOpenDatabase=Lib "SimplyAccounting_dblyr.dll"
    '       (pDBLinkNo as Int16, szFileName as String, 
    '               wFlags as Int16, szAppID as String, szUserId as String, sPwd as String) as Int16
    ' An example of a disk function call is as follows:
    ' iRet = wSDBOpenDatabase(iDBLink, sCompFile, FLG_SHARED, "test","simply","") 
    ' Notice how szUserID and szPwd are being passed as empty strings. There is no need to pass empty
    ' strings, so they may simply be skipped. Here is the same call without the unused empty string.
    ' iRet = wSDBOpenDatabase(iDBLink, sCompFile, FLG_SHARED, "test","simply")

    ' This DLL allows for the opening, closing and liniting of access to databases.

    ' NOTE : key and access options can be ORed together to give you the correct option.

    Private Declare Function wSDBOpenDatabaseOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBOpenDatabase" (ByVal pszFileName As String, ByRef pDBLinkNo As Short, ByVal wFlags As Short, ByVal pszAppID As String, ByVal pszUserID As String, ByVal pSZPWD As String, ByVal szHost As String, ByVal szCompId As String, ByVal szPort As String) As Short
    ''' <summary>
    ''' Closes the link that wSDBOpenDatabaseOld returned in iDBLink; LogOn and LogOff call it,
    ''' and each call is followed by vSDBUnloadDAOOld.
    ''' </summary>
    Private Declare Function wSDBCloseDatabaseOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBCloseDatabase" (ByVal wDBLinkNo As Short) As Short
    ''' <summary>
    ''' Takes the link as UInt16, so callers convert iDBLink with CType; the file version,
    ''' country code, database code and accountant's-copy flag come back through the ByRef
    ''' arguments, and a return of 0 means the values were filled.
    ''' </summary>
    Private Declare Function wSDBGetDBVerOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBGetDBVer" (ByVal wDBLinkNo As UInt16, ByRef pnFileVer As Short, ByRef pnCtyCode As Short, ByRef pnDBCode As Short, ByRef pnIsAcctCopy As Boolean) As Short

    ''' <summary>
    ''' Each Old declaration pairs with a New declaration that has the same alias but loads from
    ''' Sage_SA_dblyr.dll, and SSAVersion decides which set is called.
    ''' </summary>
    Private Declare Function wSDBOpenTableOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBOpenTable" (ByVal wDBLinkNo As Short, ByVal pszTableName As String, ByVal wFlags As Short, ByRef pTBLinkNo As Short) As Short
    Private Declare Function wSDBCloseTableOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBCloseTable" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short) As Short

    Private Declare Function wSDBGetNumRecsOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBGetNumRecs" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByRef pNumRecs As Int32) As Short
    ''' <summary>
    ''' The record routines fill or read a caller-supplied byte buffer, such as the pRecord
    ''' field, for the table link returned by wSDBOpenTableOld.
    ''' </summary>
    Private Declare Function wSDBGetRecordOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBGetRecord" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal wKey As Short, ByVal pRecord() As Byte) As Short

    ''' <summary>
    ''' The table link must come from a successful open table call on the same database link.
    ''' </summary>
    Private Declare Function wSDBGetSetFWDOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBGetSetFWD" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal wKey As Short, ByVal pRecord() As Byte, ByVal wFilterSeg As Short, ByVal wExpRecs As Short, ByVal bLock As Boolean) As Short
    Private Declare Function wSDBGetNextRecordOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBGetNextRecord" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte, ByVal bLock As Boolean) As Short

    ''' <summary>
    ''' Insert and update write from the byte buffer passed in.
    ''' </summary>
    Private Declare Function wSDBInsertRecordOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBInsertRecord" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte) As Short
    Private Declare Function wSDBGetLockOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBGetLock" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal wKey As Short, ByVal pRecord() As Byte, ByVal bConcCheck As Boolean) As Short
    Private Declare Function wSDBUpdateRecordOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBUpdateRecord" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte) As Short

    ''' <summary>
    ''' A filtered select, or a SQL statement whose result comes back as a table link, prepares
    ''' rows that are then read with the fetch call.
    ''' </summary>
    Private Declare Function wSDBSelectRecordsOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBSelectRecords" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pszFilter As String, ByVal wKey As Short, ByVal bAscending As Boolean) As Short
    Private Declare Function wSDBExecSelectSQLOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBExecSelectSQL" (ByVal wDBLinkNo As Short, ByVal pszSqlSmt As String, ByRef wTBLinkNo As Short) As Short
    Private Declare Function wSDBFetchRecordOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBFetchRecord" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte, ByVal wFetch As Short, ByRef pFetched As Short) As Short

    ''' <summary>
    ''' Begin, commit and rollback act on the whole database link, not on one table.
    ''' </summary>
    Private Declare Function wSDBTransBeginOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBTransBegin" (ByVal wDBLinkNo As Short) As Short
    Private Declare Function wSDBTransCommitOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBTransCommit" (ByVal wDBLinkNo As Short) As Short
    Private Declare Function wSDBTransRollbackOld Lib "SimplyAccounting_dblyr.dll" Alias "wSDBTransRollback" (ByVal wDBLinkNo As Short) As Short

    ''' <summary>
    ''' Called after closing the database in both LogOn and LogOff, so that each close is paired
    ''' with an unload of the same library.
    ''' </summary>
    Private Declare Sub vSDBUnloadDAOOld Lib "SimplyAccounting_dblyr.dll" Alias "vSDBUnloadDAO" ()

    ''' <summary>
    ''' Unlike wSDBOpenDatabaseOld, this version takes no file name; it finds the company only
    ''' through the host, company id and port arguments.
    ''' </summary>
    Private Declare Function wSDBOpenDatabaseNew Lib "Sage_SA_dblyr.dll" Alias "wSDBOpenDatabase" (ByRef pDBLinkNo As Short, ByVal wFlags As Short, ByVal pszAppID As String, ByVal pszUserID As String, ByVal pSZPWD As String, ByVal szHost As String, ByVal szCompId As String, ByVal szPort As String) As Short
    Private Declare Function wSDBCloseDatabaseNew Lib "Sage_SA_dblyr.dll" Alias "wSDBCloseDatabase" (ByVal wDBLinkNo As Short) As Short
    ''' <summary>
    ''' Has the same signature as wSDBGetDBVerOld, but LogOn applies a higher minimum file
    ''' version when using it.
    ''' </summary>
    Private Declare Function wSDBGetDBVerNew Lib "Sage_SA_dblyr.dll" Alias "wSDBGetDBVer" (ByVal wDBLinkNo As UInt16, ByRef pnFileVer As Short, ByRef pnCtyCode As Short, ByRef pnDBCode As Short, ByRef pnIsAcctCopy As Boolean) As Short

    Private Declare Function wSDBOpenTableNew Lib "Sage_SA_dblyr.dll" Alias "wSDBOpenTable" (ByVal wDBLinkNo As Short, ByVal pszTableName As String, ByVal wFlags As Short, ByRef pTBLinkNo As Short) As Short
    Private Declare Function wSDBCloseTableNew Lib "Sage_SA_dblyr.dll" Alias "wSDBCloseTable" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short) As Short

    Private Declare Function wSDBGetNumRecsNew Lib "Sage_SA_dblyr.dll" Alias "wSDBGetNumRecs" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByRef pNumRecs As Int32) As Short
    Private Declare Function wSDBGetRecordNew Lib "Sage_SA_dblyr.dll" Alias "wSDBGetRecord" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal wKey As Short, ByVal pRecord() As Byte) As Short

    Private Declare Function wSDBGetSetFWDNew Lib "Sage_SA_dblyr.dll" Alias "wSDBGetSetFWD" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal wKey As Short, ByVal pRecord() As Byte, ByVal wFilterSeg As Short, ByVal wExpRecs As Short, ByVal bLock As Boolean) As Short
    Private Declare Function wSDBGetNextRecordNew Lib "Sage_SA_dblyr.dll" Alias "wSDBGetNextRecord" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte, ByVal bLock As Boolean) As Short

    Private Declare Function wSDBInsertRecordNew Lib "Sage_SA_dblyr.dll" Alias "wSDBInsertRecord" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte) As Short
    Private Declare Function wSDBGetLockNew Lib "Sage_SA_dblyr.dll" Alias "wSDBGetLock" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal wKey As Short, ByVal pRecord() As Byte, ByVal bConcCheck As Boolean) As Short
    Private Declare Function wSDBUpdateRecordNew Lib "Sage_SA_dblyr.dll" Alias "wSDBUpdateRecord" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte) As Short

    Private Declare Function wSDBSelectRecordsNew Lib "Sage_SA_dblyr.dll" Alias "wSDBSelectRecords" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pszFilter As String, ByVal wKey As Short, ByVal bAscending As Boolean) As Short
    Private Declare Function wSDBExecSelectSQLNew Lib "Sage_SA_dblyr.dll" Alias "wSDBExecSelectSQL" (ByVal wDBLinkNo As Short, ByVal pszSqlSmt As String, ByRef wTBLinkNo As Short) As Short
    Private Declare Function wSDBFetchRecordNew Lib "Sage_SA_dblyr.dll" Alias "wSDBFetchRecord" (ByVal wDBLinkNo As Short, ByVal wTBLinkNo As Short, ByVal pRecord() As Byte, ByVal wFetch As Short, ByRef pFetched As Short) As Short

    Private Declare Function wSDBTransBeginNew Lib "Sage_SA_dblyr.dll" Alias "wSDBTransBegin" (ByVal wDBLinkNo As Short) As Short
    Private Declare Function wSDBTransCommitNew Lib "Sage_SA_dblyr.dll" Alias "wSDBTransCommit" (ByVal wDBLinkNo As Short) As Short
    Private Declare Function wSDBTransRollbackNew Lib "Sage_SA_dblyr.dll" Alias "wSDBTransRollback" (ByVal wDBLinkNo As Short) As Short

    ''' <summary>
    ''' Paired with wSDBCloseDatabaseNew in LogOn and LogOff.
    ''' </summary>
    Private Declare Sub vSDBUnloadDAONew Lib "Sage_SA_dblyr.dll" Alias "vSDBUnloadDAO" ()

    ' this constant is for checking the return code for the success or
    ' failure of a library function call. Usually the return type is called "ret"
    ' by convention. If ret = 0 then the call succeeded. If ret is not  0 then the
    ' call failed.
    ' To check for an error, use the following code:
    ' if ret <> DBS_SUCCESS then error_handler.

    Public Const DBS_SUCCESS As Short = 0

    ' for opening or closing a database or table, these flags are used for specifying
    ' the sharing/locking modes of the database or table.
    ' FLG_SHARED      : all applications share the database, each application sees
    '                   the changes made by other applications immediatly.
    ' FLG_READONLY    : other applications also have read access, any attempt to insert, modify
    '                   locking a single record will result in DBS_LOCKED and failure of the
    '                   underlying function
    ' FLG_READWRITE   : other application do not have access this database

    Public Const FLG_SHARED As Short = &H0
    ''' <summary>
    ''' Passed as the wFlags argument of the open calls; LogOn passes a literal 0 instead.
    ''' </summary>
    Public Const FLG_READONLY As Short = &H1                                ' readPwd
    Public Const FLG_READWRITE As Short = &H0                               ' superPwd

    ' Key Flags
    ' These flags may be used as the Key parameter to indicate that the default key
    ' should be used when a key has not been specified.
    '       Key 1 - used to display the contents of tables or queries in the query builder (display list).
    '       Key 0 - used when the query builder needs to sort a table by key.

    Public Const FLG_KEY0 As Short = &H0
    ''' <summary>
    ''' Chooses which index the record calls read by when passed as wKey.
    ''' </summary>
    Public Const FLG_KEY1 As Short = &H1

    ''' <summary>
    ''' Shared, so every instance sees the same value and each InitializeInterface call
    ''' overwrites it; the value "2008-2012" selects the SimplyAccounting_dblyr.dll calls and
    ''' any other value selects the Sage_SA_dblyr.dll calls, so it must not change between LogOn
    ''' and LogOff.
    ''' </summary>
    Public Shared SSAVersion As String
#End Region

#Region "File Structures"

#End Region

#Region "Variables"
    ''' <summary>
    ''' Filled by the ByRef link argument of the open call in LogOn and passed to every later
    ''' close and version call; it is only meaningful while loggedIn is True.
    ''' </summary>
    Public iDBLink As Short
    ''' <summary>
    ''' Holds the return code of the most recent open call, compared against DBS_SUCCESS.
    ''' </summary>
    Public iRet As Short
    Private iFileVer As Short
    Private iCtyCode As Short
    Private iDBCode As Short
    Private bIsAcctCopy As Boolean

    ''' <summary>
    ''' A 4000-byte record buffer, indices 0 through 3999, sized for the record routines that
    ''' take pRecord().
    ''' </summary>
    Dim pRecord(3999) As Byte ' this variable stores field information
    Public dataDS As New DataSet
    Dim fieldInfo As New Hashtable
    Private ssaVendorId As Integer
    Private dtTaxDist As DataTable

#End Region

#Region "Constants"


#End Region

#Region "UserIntegration"

#Region "Misc validation aspect"
    ''' <summary>
    ''' Checks the license before anything else, so an unlicensed install fails in the
    ''' constructor with the license error text, and no resources or settings are loaded.
    ''' </summary>
    Public Sub New()
        Dim errString As String = ""
        If Not MIPermissions.CheckLicense(gLicenseTypes.AcctSimply, False, errString) Then
            Throw New Exception(errString)
        End If
        'set up intl resource manager
        Dim thisAssembly As System.Reflection.Assembly = Me.GetType().Assembly
        ' Example: under an English culture ThreeLetterISOLanguageName is "eng", giving "ENG",
        ' so an assembly named X looks for resources named "X.SSAResENG".
        Dim currentCultureStr As String = System.Globalization.CultureInfo.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(thisAssembly.GetName().Name & ".SSARes" & currentCultureStr, thisAssembly)
        ' Runs last because InitializeInterface reads messages through rmLocal via ClearErrors
        ' and later calls.
        InitializeInterface()
    End Sub
#End Region
#Region "Initialization for user"

    ''' <summary>
    ''' Resets errors, loads the saved company file and credentials, and sets the transfer
    ''' defaults; it can be called again to reload settings.
    ''' </summary>
    Public Overrides Sub InitializeInterface()
        ClearErrors()
        ' Uses the same setting key that ConfigFileCompanySettingName returns, so a file saved
        ' through that setting is read back here.
        ParseCompanyFileAndCredentials(GetSBMAppSetting("SSACompanyFile"))
        defaultSalesLocId = "1"
        useInvoiceNoReference = True
        useWarnPastSessionDate = True
        lookupDisplayedSalesLoc = True
        ' An empty option falls back to "2008-2012", so the SimplyAccounting_dblyr.dll calls
        ' are the default unless the option names another value.
        SSAVersion = MIConfigManager.GetOptionXML("SSAVersion")
        If SSAVersion = "" Then
            SSAVersion = "2008-2012"
        End If
    End Sub
#End Region

#Region "Capability check for user"
    ''' <summary>
    ''' The Can... functions return fixed answers, so the shared transfer code takes the same
    ''' branches for every company file.
    ''' </summary>
    Public Overrides Function CanSpecifySOLines() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' True makes callers supply interfaceUserName and interfacePassword, which LogOn passes to
    ''' the open call.
    ''' </summary>
    Public Overrides Function NeedsCredentials() As Boolean
        Return True
    End Function
    Public Overrides Function CanReadSalesInventory() As Boolean
        Return True
    End Function
    Public Overrides Function CanReadInventoryOnSalesOrderLevel() As Boolean
        Return True
    End Function
    Public Overrides Function CanReadInventoryReorderLevel() As Boolean
        Return True
    End Function
    Public Overrides Function CanCreateJobClasses() As Boolean
        Return False
    End Function
    Public Overrides Function CanExportItem() As Boolean
        Return True
    End Function

    Public Overrides Function CanReadSalesOrders() As Boolean
        Return True
    End Function
    Public Overrides Function CanReadSalesEstimates() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' False for showing and updating sales orders in the accounting package, while reading
    ''' them is still allowed.
    ''' </summary>
    Public Overrides Function CanShowNativeSalesOrders() As Boolean
        Return False
    End Function
    Public Overrides Function CanUpdateSalesOrders() As Boolean
        Return False
    End Function
    Public Overrides Function CanReadSalesInvoices() As Boolean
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
    ''' <summary>
    ''' Always True; LogOn checks instead that the company file exists.
    ''' </summary>
    Public Overrides Function IsAccountingSoftwareInstalled() As Boolean
        Return True
    End Function

    Public Overrides Function CanSpecifySalesLocation(Optional ByVal isWebApp As Boolean = False) As Boolean
        Return True
    End Function
    Public Overrides Function CanInvoiceTaxes() As Boolean
        Return True
    End Function

    Public Overrides Function CanGetInvoiceDueDate() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Read from the multiCurSw option each call; CBool raises InvalidCastException if the
    ''' stored text is not a Boolean or number.
    ''' </summary>
    Public Overrides Function UsingMulticurrency() As Boolean
        Return CBool(MIConfigManager.Options("multiCurSw"))
    End Function
#End Region
#Region "Check for login, logoff"
    ''' <summary>
    ''' Returns True without opening anything when the base LogOn reports success; otherwise it
    ''' checks the company file, asks the connection manager for server and port, opens the
    ''' database and checks its version, setting loggedIn only when all steps pass.
    ''' </summary>
    Public Overrides Function LogOn(Optional ByVal multiUser As Boolean = False, Optional ByVal doingRelogin As Boolean = False) As Boolean
        'unused
        If MyBase.LogOn(multiUser, False) Then
            Return True
        End If
        ' Built even when silent so that the Finally block can always dispose it.
        Dim connectSt As New MIConnectStatus
        Try

            If Not silent Then
                connectSt = New MIConnectStatus(InterfaceDisplayName)
                connectSt.Show()
            End If
            ' DoEvents lets the status window paint before the blocking connection-manager and
            ' DLL calls, and the short sleep gives it time to appear.
            System.Windows.Forms.Application.DoEvents()

            Threading.Thread.Sleep(100)
            Dim connMgr As New Simply.ConnectionManagerServiceClient.ConnectionManagerServiceClient
            Dim server As String = ""
            Dim port As String = ""
            ' An empty or blank file name fails before any connection attempt, with the error
            ' shown through MIShowErrors and False returned.
            If companyFileName.Trim.Length = 0 Then
                InsertErrRow(errTable, 0, "", rmLocal.GetString("noCompanyFile"))
                If Not silent Then
                    connectSt.Hide()
                End If
                MIShowErrors.CheckForErrors(errTable)
                Return False
            End If
            ' Reports the missing path in the message, e.g. a deleted company file gives
            ' companyFileNotFound with that path.
            If Not File.Exists(Me.companyFileName) Then
                Dim s As String = MIUtils.MessageReplace(rmLocal, "companyFileNotFound", (New String() {Me.companyFileName}))
                InsertErrRow(errTable, 0, "", s)
                connectSt.Hide()
                MIShowErrors.CheckForErrors(errTable)
                Return False
            End If
            ' Replaces the last four characters with ".saj", assuming a four-character
            ' extension such as ".SAI"; e.g. "C:\Data\Co.SAI" becomes "C:\Data\Co.saj", which
            ' the connection manager is asked about.
            Dim ajhFileName As String = companyFileName.Substring(0, companyFileName.Length - 4) + ".saj"
            ' Fills server and port through its ByRef arguments; any result other than
            ' Connection_Error_Success leads to the noDbConnect error below.
            Dim connErr As Simply.ConnectionManagerService.ConnectionManagerError = connMgr.GetConnectionInfo(ajhFileName, server, port)
            CType(connMgr, IDisposable).Dispose()
            ' 0 is the same value as FLG_SHARED.
            Dim iDBOpenMode As Short = 0
            If connErr = Simply.ConnectionManagerService.ConnectionManagerError.Connection_Error_Success Then
                If SSAVersion = "2008-2012" Then
                    ' The old library takes the company file path as well as the server and
                    ' port found above; the company id is passed empty.
                    iRet = wSDBOpenDatabaseOld(companyFileName, iDBLink, iDBOpenMode, "IxviLor SBM", interfaceUserName, interfacePassword, server, "", port)
                    If iRet <> DBS_SUCCESS Then
                        InsertErrRow(errTable, 0, "", rmLocal.GetString("cannotOpenDB"))
                        If Not silent Then
                            connectSt.Hide()
                        End If
                        MIShowErrors.CheckForErrors(errTable)
                        Return False
                    End If

                    ' The version is checked only when wSDBGetDBVerOld returns 0; on any other
                    ' return the database stays open and the login goes on.
                    Dim filever, ctycode, dbcode As Int16
                    Dim acctcopy As Boolean
                    If wSDBGetDBVerOld(CType(iDBLink, UInt16), filever, ctycode, dbcode, acctcopy) = DBS_SUCCESS Then
                        ' Accepts only a file version of at least 13001, a database code of at
                        ' least 4, and a file that is not an accountant's copy; e.g. version
                        ' 12000 or an accountant's copy closes the database and fails.
                        If (filever >= 13001 AndAlso dbcode >= 4 AndAlso Not acctcopy) = False Then
                            InsertErrRow(errTable, 0, "", rmLocal.GetString("wrongSimplyVersion"))
                            wSDBCloseDatabaseOld(iDBLink)
                            vSDBUnloadDAOOld()
                            MIShowErrors.CheckForErrors(errTable)
                            Return False
                        End If
                    End If
                Else
                    ' The new library locates the company only through server and port, so
                    ' companyFileName serves here only for the existence check and the .saj
                    ' lookup.
                    iRet = wSDBOpenDatabaseNew(iDBLink, iDBOpenMode, "IxviLor SBM", interfaceUserName, interfacePassword, server, "", port)
                    If iRet <> DBS_SUCCESS Then
                        InsertErrRow(errTable, 0, "", rmLocal.GetString("cannotOpenDB"))
                        If Not silent Then
                            connectSt.Hide()
                        End If
                        MIShowErrors.CheckForErrors(errTable)
                        Return False
                    End If

                    Dim filever, ctycode, dbcode As Int16
                    Dim acctcopy As Boolean
                    If wSDBGetDBVerNew(CType(iDBLink, UInt16), filever, ctycode, dbcode, acctcopy) = DBS_SUCCESS Then
                        ' Same test as the old branch but with a minimum file version of
                        ' 20001, so a file accepted by the old check can be refused here.
                        If (filever >= 20001 AndAlso dbcode >= 4 AndAlso Not acctcopy) = False Then
                            InsertErrRow(errTable, 0, "", rmLocal.GetString("wrongSimplyVersion"))
                            wSDBCloseDatabaseNew(iDBLink)
                            vSDBUnloadDAONew()
                            MIShowErrors.CheckForErrors(errTable)
                            Return False
                        End If
                    End If
                End If
            Else
                ' Reached when the connection manager gives no connection info for the .saj
                ' path.
                InsertErrRow(errTable, 0, "", rmLocal.GetString("noDbConnect"))
                If Not silent Then
                    connectSt.Hide()
                End If
                MIShowErrors.CheckForErrors(errTable)
                Return False
            End If
            ' Set only after the open and version checks pass; LogOff and CheckSalesRefs rely
            ' on it to know whether a link is open.
            loggedIn = True
            If Not silent Then
                connectSt.Hide()
            End If
            Return True
        Finally
            connectSt.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Does nothing unless loggedIn, so calling it twice or before LogOn is harmless; it closes
    ''' through the same library that SSAVersion selected at LogOn.
    ''' </summary>
    Public Overrides Sub LogOff(Optional ByVal forceClose As Boolean = False)
        If loggedIn Then
            If SSAVersion = "2008-2012" Then
                wSDBCloseDatabaseOld(iDBLink)
                vSDBUnloadDAOOld()
            Else
                wSDBCloseDatabaseNew(iDBLink)
                vSDBUnloadDAONew()
            End If
            ' Cleared so that a later LogOff does not close iDBLink again.
            loggedIn = False
        End If
    End Sub

    ''' <summary>
    ''' Must match the key InitializeInterface reads, so the chosen file is stored and reloaded
    ''' under one name.
    ''' </summary>
    Public Overrides Function ConfigFileCompanySettingName() As String
        Return "SSACompanyFile"
    End Function

    ''' <summary>
    ''' Starts from the current company file and returns the chosen path, or Nothing on Cancel;
    ''' it does not change companyFileName itself.
    ''' </summary>
    Public Overrides Function BrowseCompany() As String
        Dim dialogUI As New OpenFileDialog
        dialogUI.FileName = Me.companyFileName
        dialogUI.Filter = rmLocal.GetString("companyFileFilter")
        dialogUI.DefaultExt = ".SAI"
        ' Makes the dialog itself refuse a path that does not exist.
        dialogUI.CheckFileExists = True
        If dialogUI.ShowDialog = DialogResult.Cancel Then
            Return Nothing
        End If
        Return dialogUI.FileName
    End Function
#End Region
#Region "Check sales refs (lots of work done)"

    ''' <summary>
    ''' Checks every row of procTable against the accounting items, and for each sales id with
    ''' no item it adds a warning and sets qty to 0 so the row is not transferred; the changed
    ''' rows stay in the caller's table.
    ''' </summary>
    Public Overrides Function CheckSalesRefs(ByRef procTable As DataTable) As DataTable
        ' we encountered a problem with SO transfer where users erronous delete inventory
        ' with transfer information in the import table. Find any of those and delete the
        ' erroneous row.
        If procTable.Rows.Count = 0 Then
            ' An empty list returns at once, which also keeps the percentage below from
            ' dividing by zero.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("transferListEmpty"))
            Return errTable
        End If

        ' Records whether this call opened the connection, so that only a login made here is
        ' closed in the Finally block.
        Dim localLogin As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn() Then
                ' LogOn has already added its error to errTable, so that table is returned as
                ' it is.
                Return errTable
            End If
            localLogin = True
        End If
        'flag if we auto logged in, so we can log back off

        Dim checkStatus As New MIConnectStatus
        If Not silent Then
            checkStatus = New MIConnectStatus(InterfaceDisplayName)
            checkStatus.Show()
        End If
        Try
            ' count is raised after the percentage is computed, so with 4 rows the status
            ' reads 0, 25, 50 and 75 percent and never 100.
            Dim count As Integer = 0
            For Each tblRow As DataRow In procTable.Rows
                Dim msgParams(1) As String
                msgParams(0) = CStr(tblRow("sales"))
                msgParams(1) = CStr(tblRow("itemId"))
                Dim statusMsg As String = MIUtils.MessageReplace(rmLocal, "checkingSIExists", msgParams)
                Dim statusMsgPercent As Double = CType(count, Double) / CType(procTable.Rows.Count, Double) * 100
                count += 1
                checkStatus.UpdateStatus(statusMsg, CInt(statusMsgPercent))
                ' A Nothing result from GetSalesItem for the row's sales id is taken to mean
                ' the item is missing from the company file.
                If GetSalesItem(CStr(tblRow("sales"))) Is Nothing Then
                    statusMsg = MIUtils.MessageReplace(rmLocal, "ssaItemNotFound", msgParams)
                    ' Logged with level 3, unlike the level 0 used for connection and
                    ' exception errors.
                    InsertErrRow(errTable, 3, "", statusMsg)
                    'set qty = 0 because we don't want to transfer this row
                    tblRow.Item("qty") = 0
                End If
                ' Closing the status window counts as a cancel: UserAbort is called and the
                ' remaining rows are left unchecked.
                If Not silent AndAlso Not checkStatus.Visible Then
                    UserAbort()
                    Exit For
                End If
            Next
        Catch e As Exception
            ' Any exception stops the loop and becomes one error row with the ssaErrPrefix
            ' text in front; rows already checked keep their qty changes.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("ssaErrPrefix") + e.Message)
        Finally
            ' Logs off only if this call logged on, so a connection the caller opened stays
            ' open.
            If localLogin Then
                LogOff()
            End If
            checkStatus.Dispose()
        End Try
        Return errTable
    End Function
#End Region
#End Region

End Class
