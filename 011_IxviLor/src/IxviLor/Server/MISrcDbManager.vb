' Handles database administration requests: creating databases, building the system and company
' schemas, running single-table scripts, and dispatching many other admin operations.
' SrcLocalDbAdminService rebuilds the thread principal from a pipe-delimited client string and
' then calls SrcDbAdminService. SrcDbAdminService picks the password, checks the organization for
' most operations, and restores mDbConn.mConfig.dbName after DoAdminService routes the request by
' opType. Database handles come from the default GetDBClass property, which caches DBBaseClass
' instances per connection ID; RemoveDBClass purges them. Errors collect in the shared MIError
' table and are merged into each returned DataSet, so an empty DataSet signals success.
Imports System.Text
Imports System.Threading

Imports IxviLor.DB
Imports IxviLor.Globals
Imports IxviLor.Globals.MIProcessManager
Imports IxviLor.Security
Imports IxviLor.SharedGlobals.AzureUtilities

Imports DBScripts


Namespace IxviLor.Server
Partial Public Class MISrcDbManager
    ''' <summary>
    ''' Registration service endpoint; the constructor sets it according to whether the debug
    ''' license configuration is active.
    ''' </summary>
    Private SBMRegServiceUrl As String
    ''' <summary>
    ''' Captured once when the object is built, so later changes to the current session are not seen
    ''' through this field.
    ''' </summary>
    Private mSession As IxviLor.Globals.MISession = Globals.MISession.getCurrentSession
    Private mDbConn As IxviLor.DB.IxviLorDBConn = IxviLor.DB.IxviLorDBConn.getDbConn
    ''' <summary>
    ''' Shared error object whose errTable every operation merges into its result; it can be
    ''' replaced per request by SrcLocalDbAdminService.
    ''' </summary>
    Private mErr As MIError = MIError.getmError
    Private mLangDll As String
    Private ReadOnly _backupRestore As BackupRestore = BackupRestore.Instance
    ''' <summary>
    ''' Cache of database handles keyed by a session connection ID plus a numeric suffix; GetDBClass
    ''' creates it lazily and RemoveDBClass rebuilds it.
    ''' </summary>
    Private _dbClasses As Dictionary(Of String, DB.DBBaseClass)

    ''' <summary>
    ''' Raised by InitSystem and InitCompany with the current table's description and a completion
    ''' percentage.
    ''' </summary>
    Public Event progressUpdate As progressUpdateEventHandler
    Sub New()
        If MIGlobalUtils.RunningInDebugLicenseConfiguration Then
            SBMRegServiceUrl = "http://localhost/sbmregservice/sbmregservice.asmx"
        Else
            SBMRegServiceUrl = "http://registration.example/regservice/regservice.asmx"
        End If
        mLangDll = mSession.sLangDll
        ' If no shared error object exists yet, create and register one, so DoAdminService's later
        ' MIError.getmError calls find an instance instead of Nothing.
        mErr = MIError.getmError
        If mErr Is Nothing Then
            mErr = New MIError
            MIError.setmError(mErr)
        End If
        PostClass.SetPost(False)
        _backupRestore = BackupRestore.Instance
    End Sub

    ''' <summary>
    ''' Clears the pooled connection for dbName, then drops every cached handle for that database in
    ''' this session, so the next GetDBClass call builds a fresh DBBaseClass.
    ''' </summary>
    Private Sub RemoveDBClass(dbName As String)
        ' Runs before the guard, so the connection is cleared even when nothing was ever cached.
        IxviLor.DB.IxviLorDBConn.ClearConnection(dbName)
        If dbName Is Nothing OrElse _dbClasses Is Nothing Then
            Exit Sub
        End If
        If mSession IsNot Nothing AndAlso mSession.ClientMAC IsNot Nothing Then
            Dim conId As String = IxviLorDBConfig.GetConnectionID(dbName, mSession.sUserId, mSession.ClientMAC, mSession.IDWithoutHyphens)
            ' A prefix match covers the numbered keys (conId1, conId2, ...) that GetDBClass
            ' appends. The dictionary is rebuilt rather than edited in place, which avoids
            ' removing entries while enumerating it.
            _dbClasses = (From kv In _dbClasses
                          Where Not kv.Key.StartsWith(conId, StringComparison.Ordinal)
                          Select kv).ToDictionary(Function(kv As KeyValuePair(Of String, DBBaseClass)) kv.Key,
                                                  Function(kv As KeyValuePair(Of String, DBBaseClass)) kv.Value)
        End If
    End Sub

    ''' <summary>
    ''' Default property, so callers can write GetDBClass("db") or index the manager directly. It
    ''' returns an uncached handle when the session lacks a MAC or ID, or when a valid alternate
    ''' connection string is given. Otherwise it walks the keys conId1, conId2, ..., creating
    ''' handles as needed. Under web services it returns the first handle whose connection is ready;
    ''' otherwise it always returns conId1.
    ''' </summary>
    Default Friend ReadOnly Property GetDBClass(ByVal dbName As String, Optional alternateConnectionString As String = Nothing,
                             Optional processName As String = "") As DBBaseClass
        Get
            ' A valid alternate connection string bypasses the cache entirely, so each such call
            ' yields a new DBBaseClass.
            If mSession Is Nothing OrElse mSession.ClientMAC Is Nothing OrElse mSession.ID Is Nothing OrElse IxviLorDBConfig.IsConnectionStringValid(alternateConnectionString) Then
                Dim onAzure = IxviLorDBConfig.ConnectionIsToAzureServer(alternateConnectionString, mSession)
                Return New DBBaseClass(dbName, onAzure, alternateConnectionString, processName)
            End If
            If _dbClasses Is Nothing Then _dbClasses = New Dictionary(Of String, DBBaseClass)
            Dim conId As String = IxviLorDBConfig.GetConnectionID(dbName, mSession.sUserId, mSession.ClientMAC, mSession.IDWithoutHyphens, processName, Nothing)
            Dim i As Integer = 1
            Dim connectionId As String
            ' In the cached path, the Azure flag comes from the decrypted auto-connect setting,
            ' because the alternate string is not a valid connection string here.
            Dim onAzure1 As Boolean = IxviLorDBConfig.ConnectionIsToAzureServer(MIGlobalUtils.GetDecryptedConnectionString(MISettings.GetValue(MISettings.SettingName.gAutoConnectString)), mSession)
            Dim isWebServices As Boolean = mSession IsNot Nothing AndAlso mSession.UseWS
            ' Example under web services: conId1 exists but is not ready, so i moves to 2; conId2
            ' is created and, if ready, returned. Without web services the loop body runs exactly
            ' once.
            Do
                connectionId = $"{conId}{i}"
                If Not _dbClasses.ContainsKey(connectionId) Then _dbClasses(connectionId) = New DBBaseClass(dbName, onAzure1, alternateConnectionString, processName)
                i += 1
            Loop While isWebServices AndAlso Not _dbClasses(connectionId).ConnectionIsReady
            Return _dbClasses(connectionId)
        End Get
    End Property

    ''' <summary>
    ''' When strInfo is given, the request is treated as a local client call. The caller's principal
    ''' and a fresh error object are set up before delegating to SrcDbAdminService.
    ''' </summary>
    Public Function SrcLocalDbAdminService(ByVal param As String, ByVal opType As Integer, _
                                           Optional ByVal pwd As String = Nothing, _
                                           Optional ByVal strInfo As String = Nothing) As DataSet
        ' Checks if db request comes from the client
        If Not strInfo Is Nothing Then
            ' strInfo must hold at least nine pipe-separated fields, because index 8 is read.
            ' Fewer fields raise an exception that this method does not catch.
            Dim strParam() As String = strInfo.Split("|"c)
            ' The info string keeps fields 0 to 3, 5 and 8, in that order, and drops the others.
            Dim info As String = String.Format("{0}|{1}|{2}|{3}|{4}|{5}",
                                               strParam(0), strParam(1), strParam(2),
                                               strParam(3),
                                               strParam(5), strParam(8))  'CustomOptions
            ' 1-userid, 2-full name, 3-domain, 4-password, 
            ' 5-client mac, 6-client IP address, 7-language, 
            ' 8-grouid, 9-licenseid, 
            Thread.CurrentPrincipal = New MIPrincipal(New MIIdentity(strParam(0)),
                                                      strParam(4), info, "[LOCAL]")
            ' set user language
            mLangDll = mSession.sLangDll
            ' Call the method dependent on the opType, strInfo supplied if local call
            mErr = New MIError
            ' A fresh error object per local request keeps error rows from earlier requests out of
            ' this call's result.
            MIError.setmError(mErr)
            PostClass.SetPost(False)
        End If

        Return SrcDbAdminService(param, opType, pwd)
    End Function

    ''' <summary>
    ''' Without pwd, the configured database password is passed through, so DoAdminService's
    ''' password check succeeds once the organization check passes. With pwd, there is no
    ''' organization check and the supplied password must equal the configured one. mConfig.dbName
    ''' is saved and restored around the call so operations that switch databases leave the
    ''' configuration as they found it.
    ''' </summary>
    Public Function SrcDbAdminService(ByVal param As String, ByVal opType As Integer,
                                            Optional ByVal pwd As String = Nothing) As DataSet

        Dim sParam() As String

        Dim ds As New DataSet

        Try
            ' Verify if src admin permissions are MISBMM64
            If pwd Is Nothing Then
                ' Operations in the first three Case branches skip the organization check; every
                ' other opType requires the session's sOrgId to be "MISBMM64".
                Select Case opType
                    Case MIAdminAction.AdminBackupDB, MIAdminAction.AdminGetBackups, MIAdminAction.AdminSetNewExpDates, MIAdminAction.AdminUpdateCompanyInfo, MIAdminAction.AdminGetSysInfo,
                         MIAdminAction.AdminGetIxviLorAlerts, MIAdminAction.AdminGetFedCurrencyRates, MIAdminAction.AdminEmptyCompany,
                         MIAdminAction.AdminPushAlertServiceStatus, MIAdminAction.AdminGetSHAZAMLicenses, MIAdminAction.AdminUpdateSHAZAMLicense
                    ' do nothing
                    Case MIAdminAction.AzureGetBackups, MIAdminAction.DBExists
                    ' do nothing
                    Case MIAdminAction.GetRestoreStatus
                    Case Else
                        If mSession.sOrgId <> "MISBMM64" Then
                            mErr.InsertErrRow(1, "MISrcDbManager", "MISrcDbManager class", "", "err.invalidsrcperm", sParam, 0)
                            ds.Merge(mErr.errTable)
                            Return ds
                        End If
                End Select
                ' pt is the configured password itself, so comparing it with dbPwd in
                ' DoAdminService succeeds unless dbPwd is Nothing.
                Dim pt, master As String

                pt = mDbConn.mConfig.dbPwd
                master = mDbConn.mConfig.dbName
                ds = DoAdminService(pt, param, opType)
                mDbConn.mConfig.dbName = master
            Else
                Dim master As String = mDbConn.mConfig.dbName
                ds = DoAdminService(pwd, param, opType)
                mDbConn.mConfig.dbName = master
            End If
        Catch ex As Exception
            mErr.InsertErrRow(1, "MISrcDbManager", "MISrcDbManager class", "", _
                              "err.unknown", Nothing, 0, ex.Message)
            ds.Merge(mErr.errTable)
        End Try
        Return ds

    End Function

    ''' <summary>
    ''' Verifies the password, clears earlier errors, and routes opType to the matching operation.
    ''' Each branch returns its own DataSet, and an unrecognized opType gets an err.invalidsrcperm
    ''' row.
    ''' </summary>
    Private Function DoAdminService(ByVal pwd As String, ByVal param As String, ByVal opType As Integer) As DataSet

        Dim sParam() As String
        Dim invalidPwd As Boolean

        ' With no configured password, every request is rejected, whatever pwd is.
        If mDbConn.mConfig.dbPwd Is Nothing Then
            invalidPwd = True
        Else
            invalidPwd = mDbConn.mConfig.dbPwd <> pwd
        End If
        ' Cleared before the password test, so a rejected call returns only its own permission
        ' error.
        mErr.ClearErrTable()

        If invalidPwd Then
            mErr = MIError.getmError
            Dim errDs = New DataSet
            mErr.InsertErrRow(1, "MISrcDbManager", "DoAdminService",
                              "", "err.invalidsrcperm", sParam, 0)
            errDs.Merge(mErr.errTable)
            Return errDs
        End If

        Select Case opType
            Case MIAdminAction.AdminCreateDB
                Return CreateDB(param)
            Case MIAdminAction.AdminInitSystem
                Return InitSystem(param)

            Case MIAdminAction.AdminInitCompany 'InitSystem/InitCompany
                Return InitCompany(param)

            Case MIAdminAction.AdminInitTable
                Return InitTable(param)

            Case MIAdminAction.AdminDeleteDB
                Return DeleteDB(param)

            Case MIAdminAction.AdminBackupDB
                Return BackupDB(param)

            Case MIAdminAction.AdminRestoreBackup
                Return RestoreBackup(param)

            Case MIAdminAction.AdminGetDBList
                Return GetDBList()

            Case MIAdminAction.AdminGetLoggedInUsers
                Return GetLoggedInUsers(param)

            Case MIAdminAction.AdminLoadSampleData
                Return LoadSampleData(param)

            Case MIAdminAction.AdminGetBackups
                Return GetBackups(param)

            Case MIAdminAction.AdminResetWebServices
                Return ResetWebServices()

            Case MIAdminAction.AdminSetLicenses
                Return SetLicenses(param)

            Case MIAdminAction.AdminRawReadTable
                Return RawReadTable(param)

            Case MIAdminAction.AdminUpdateUserLicenses
                Return UpdateUserLicenses()

            Case MIAdminAction.AdminExecuteSQLScript
                Return SQLExecute(param)

            Case MIAdminAction.AdminSetNewExpDates
                Return RenewLicenses(param)

            Case MIAdminAction.AdminActivateServer
                Return ActivateServer()

            Case MIAdminAction.AdminUpdateCompanyInfo
                Return UpdateCompanyInfo(param)

            Case MIAdminAction.MigrateDB
                Return MigrateDB(param)

            Case MIAdminAction.Downgrade
                Return DowngradeDB(param)

            Case MIAdminAction.AdminDropTable
                Return DropTable(param)

            Case MIAdminAction.AdminGetSysInfo
                Return GetSysInfo()

            Case MIAdminAction.AdminGetDefaultBackupFolder
                Return GetDefaultBackupDir()

            Case MIAdminAction.AdminResetUserLogin
                Return ResetUserLogin(param)

            Case MIAdminAction.AdminGetIxviLorAlerts
                Return GetIxviLorAlert()

            Case MIAdminAction.AdminGetFedCurrencyRates
                Return GetFedCurrencyRates(param)

            Case MIAdminAction.AdminEmptyCompany
                Return EmptyCompany(param)

            Case MIAdminAction.AdminPushAlertServiceStatus
                Return PushAlertServiceStatus()

            Case MIAdminAction.AdminGetSHAZAMLicenses
                Return GetSFQLicenses(param)

            Case MIAdminAction.AdminUpdateSHAZAMLicense
                Return UpdateSFQLicense(param)

            Case MIAdminAction.AzureGetBackups
                Return GetAzureBackups(param)

            Case MIAdminAction.DBExists
                Return DBExists(param)

            Case MIAdminAction.GetRestoreStatus
                Return GetBackupRestoreStatus(param)

            ' The param is orgId with an optional location after a pipe. A found row is merged
            ' wrapped in an array, and any error rows are appended to the same DataSet.
            Case MIAdminAction.GetOptionRecord
                'Expected params:
                '   [orgId]|[sLocation]
                Dim p = param.Split("|"c)
                Dim ds = New DataSet
                If p.Length < 1 Then Return ds
                Dim row = GetOptionRecord(p(0), If(p.Length > 1, p(1), Nothing))
                If row IsNot Nothing Then ds.Merge({row})
                ds.Merge(mErr.errTable)
                Return ds

            Case MIAdminAction.SaveOptionRecord
                Return SaveOptionRecord(param)
            ' An opType with no handler is reported with the same permission error as a bad
            ' password.
            Case Else
                mErr = MIError.getmError
                Dim ds = New DataSet
                mErr.InsertErrRow(1, "MISrcDbManager", "DoAdminService",
                                  "", "err.invalidsrcperm", sParam, 0)
                ds.Merge(mErr.errTable)
                Return ds

        End Select

    End Function
#Region "System DB Functions"

    ''' <summary>
    ''' Creates a new database
    ''' </summary>
    ''' <param name="params">Params strings separated by |:
    ''' [dbName]|[connection string][|[edition]|[size]</param>
    ''' <returns>Empty dataset on success, error dataset on error</returns>
    ''' <remarks>
    ''' </remarks>
    ''' 
    Private Function CreateDB(ByVal params As String) As DataSet

        Dim sParam As String() = params.Split("|"c)
        ' edition  = sParam(2)
        ' size = sParam(3)
        Dim azureEditionSettings As  _
            AzureDatabaseEditionSettings = Nothing
        If sParam.Length > 2 Then
            azureEditionSettings =  _
                (From edition As AzureDatabaseEditionSettings In AzureDefaultDatabaseEditionSettings.List Where edition.Equals(Parse(sParam(2))) Select edition).SingleOrDefault
        End If
        Return CreateDB(params, azureEditionSettings)
    End Function
    ''' <summary>
    ''' Issues CREATE DATABASE against master, using the second field as the connection string when
    ''' it is valid. For Azure targets it appends the edition, max size and service objective.
    ''' Failures are recorded as error rows rather than thrown.
    ''' </summary>
    Private Function CreateDB(ByVal params As String, ByVal azureEditionSettings As AzureDatabaseEditionSettings) As DataSet
        Dim ds = New DataSet
        Dim sParam As String() = params.Split("|"c)
        Dim dbName = sParam(0)

        Try
            ' Cached handles for an earlier database with the same name are discarded first, so
            ' later calls do not reuse stale connections.
            RemoveDBClass(dbName)
            Dim ba As String = If(sParam.Length > 1, sParam(1), String.Empty)
            Dim q As New StringBuilder()

            ' Doubling "]" keeps the name inside the bracketed identifier; for example, a]b
            ' becomes [a]]b].
            q.Append(String.Format("CREATE DATABASE [{0}]", dbName.Replace("]", "]]")))

            ' Azure detection uses the second field when it is a valid connection string, and the
            ' decrypted auto-connect setting otherwise.
            Dim onAzure As Boolean = IxviLorDBConfig.ConnectionIsToAzureServer(If(IxviLorDBConfig.IsConnectionStringValid(ba), ba, MIGlobalUtils.GetDecryptedConnectionString(MISettings.GetValue(MISettings.SettingName.gAutoConnectString))), mSession)
            If onAzure Then
                If azureEditionSettings Is Nothing Then
                    azureEditionSettings = AzureDefaultDatabaseEditionSettings.Basic
                End If
                ' For an elastic pool named P, the clause ends with SERVICE_OBJECTIVE =
                ' ELASTIC_POOL (name = [P]). Otherwise the service objective is emitted as a
                ' quoted string.
                q.Append(String.Format(" 
                        (EDITION = '{0}', 
                        MAXSIZE = {1} GB, 
                        SERVICE_OBJECTIVE = {2}); ",
                                azureEditionSettings.Edition,
                                azureEditionSettings.MaxSizeInWholeGB.ToString,
                                If(azureEditionSettings.ServiceObjectiveIsElasticPool,
                                            String.Format("ELASTIC_POOL (name = [{0}])", azureEditionSettings.ElasticPoolName),
                                            String.Format("'{0}'", azureEditionSettings.ServiceObjective))))
            End If
            ' A valid ba makes GetDBClass return an uncached handle, so the command runs on that
            ' server's master database.
            Dim dbClass = GetDBClass("master", ba)

            dbClass.ExecuteNonQuery(q.ToString, CommandType.Text)
        Catch ex As Exception
            Dim comment As String = String.Format("db: {0}", "master")
            mErr.InsertErrRow(1, "MISrcDbManager", "CreateDB", comment, "", 0,
                              ex.Message)
        End Try
        ds.Merge(mErr.errTable)
        Return ds

    End Function
    ''' <summary>
    ''' Initializes the system database
    ''' </summary>
    ''' <param name="baseLicense">Parameter string
    ''' [license]</param>
    ''' <returns>Empty dataset on success, error dataset on error</returns>
    ''' <remarks></remarks>
    Private Function InitSystem(ByVal baseLicense As String) As DataSet

        Dim tables As Array
        Dim ds As New DataSet
        Dim perc, i As Integer

        i = 0


        tables = System.Enum.GetNames(GetType(gSysTables))

        For Each table As String In tables
            i = i + 1
            ' Example with 7 tables: the first reports ceil(100/7) = 15, and the seventh reports
            ' 100.
            perc = CInt(Math.Ceiling((i * 100.0 / tables.Length)))
            Dim desc = GetTableDesc(table, False)
            RaiseEvent progressUpdate(desc, perc)

            Try
                Dim commands = DBScripts.Utils.GetCommands(table)
                If commands Is Nothing Then
                    Throw New Exception("Script missing for table " & table)
                End If
                ' A missing script throws inside the Try, so it is logged as an error row for this
                ' table rather than aborting the loop.
                GetDBClass("MISBMM64").ExecuteNonQuery(commands.ToList)
            Catch ex As Exception
                Dim comment As String = String.Format("db: {0}", "MISBMM64")
                mErr.InsertErrRow(1, "MISrcDbManager", "InitSystem", comment, "", 0,
                                  ex.Message)
            End Try
        Next
        Try
            '' run the manual.sql script for the MSBMM64 database
            Dim commands = DBScripts.Utils.GetCommands("sysmanual")
            If commands Is Nothing Then
                Throw New Exception("Script missing for MANUAL.SQL")
            End If
            ' Single quotes are doubled so the license text stays one SQL literal; a Nothing
            ' license becomes an empty string.
            Dim sqlLicense As String = If(baseLicense, "").Replace("'", "''")
            Dim scriptList = New List(Of String)
            scriptList.AddRange(commands)
            scriptList.Add($"INSERT dbo.MIORGS (orgId, orgType) VALUES ('MISBMM64', 1); ")
            scriptList.Add($"INSERT dbo.MISYSTEM (sysId, baseLicense, sbmVersion) VALUES ('MISBMM64', '{sqlLicense}', '6.4'); ")
            scriptList.Add($"INSERT dbo.MIOPTN (orgId, homeCur, telFmt, faxFmt, versVer) 
                                      VALUES ('MISBMM64', 'USD', 'CCCCCCCCCCCCCCCCCCCC', 'CCCCCCCCCCCCCCCCCCCC', '{VERSIONS.GetCurrentMigrationDBVersion}'); ")
            scriptList.Add($"INSERT dbo.MIUSER (userId, userName, userPwd, config, domainName, acctType, acctStatus, groupId, uiProfileId, lang, licenseId) 
                                      VALUES ('ADMIN', 'Administrator', '{MIPwdManager.HashPwd("ADMIN", "password")}', '', 'IXVILOR02', 1, 0, 'ADMIN', 'All', 'ENG', '999999'); ")
            ' The manual commands and the seed inserts are sent in one list, after all table
            ' scripts have been attempted.
            GetDBClass("MISBMM64").ExecuteNonQuery(scriptList, False)

        Catch ex As Exception
            Dim comment As String = String.Format("db: {0}", "MISBMM64")
            mErr.InsertErrRow(1, "MISrcDbManager", "InitSystem", comment, "", 0,
                              ex.Message)
        End Try

        ds.Merge(mErr.errTable)
        Return ds

    End Function
    ''' <summary>
    ''' Expects dbName|tableName with an optional third field holding an alternate connection
    ''' string. With fewer than two fields it returns an empty DataSet, which callers read as
    ''' success.
    ''' </summary>
    Private Function InitTable(ByVal params As String) As DataSet
        Dim sParam = params.Split("|"c)
        If sParam.Length < 2 Then Return New DataSet
        Dim dbName As String = sParam(0)
        Dim alternateConnectionString = If(sParam.Length > 2, sParam(2), Nothing)
        Dim db = GetDBClass(dbName, alternateConnectionString)
        Return InitTable(db, params)
    End Function
    ''' <summary>
    ''' Runs one table's script on the given handle, registered with MIProcessManager under an
    ''' org|user|task key. A failed registration returns an err.cannotStartNewProcess row before any
    ''' SQL runs.
    ''' </summary>
    Private Function InitTable(ByVal dbClass As DBBaseClass, ByVal params As String) As DataSet

        Dim ds As New DataSet
        Dim sParam As String() = params.Split("|"c)
        If sParam.Length < 2 Then Return ds
        Dim dbName As String = sParam(0)
        Dim tableName As String = sParam(1)
        Dim adminTask As String

        Dim sParameters As String()
        Dim comment As String
        Dim errCode As Integer

        adminTask = "AdminService" & (MIAdminAction.AdminInitTable).ToString

        comment = mSession.sOrgId.Trim & "|" & _
                  mSession.sUserId.Trim & "|" & _
                  adminTask.Trim

        '' clean up existing error messages
        mErr.errTable.Clear()


        If MIProcessManager.AddName(comment) = False Then

            mErr.InsertErrRow(0, "MISrcDbManager", "DoAdminService", _
                "", "err.cannotStartNewProcess", sParameters, errCode)
            ds.Merge(mErr.errTable)
            Return ds
        End If


        Try
            Dim commands = DBScripts.Utils.GetCommands(tableName)
            If commands Is Nothing Then
                Throw New Exception("Script missing for table " & tableName)
            End If
            dbClass.ExecuteNonQuery(commands.ToList)
        Catch ex As Exception
            Dim errComment As String = "Database: " & dbName
            mErr.InsertErrRow(1, "MISrcDbManager", "InitCompany", errComment, "", 0,
                              ex.Message)
        End Try

        ' Registration is released after the script whether it succeeded or logged an error,
        ' because the Try catches every exception.
        MIProcessManager.SetProcessCanceled(comment)
        MIProcessManager.DeleteName(comment)

        ds.Merge(mErr.errTable)
        Return ds
    End Function
    ''' <summary>
    ''' Builds a company database. It runs the script for each gTables name not listed in
    ''' gSuperViews, then the manual script and seed inserts for the organization, options and
    ''' administrator user. Progress goes to both the event and MIProcessManager, and a False status
    ''' stops the run with err.initCompanyCanceled.
    ''' </summary>
    Private Function InitCompany(ByVal params As String) As DataSet
        Dim ds As New DataSet
        Dim tables As Array
        Dim perc, i As Integer
        Dim tableName As String
        Dim adminTask As String
        Dim sParameters As String()
        Dim comment As String
        Dim errCode As Integer

        adminTask = "AdminService" & (MIAdminAction.AdminInitCompany).ToString

        comment = mSession.sOrgId.Trim & "|" & _
                  mSession.sUserId.Trim & "|" & _
                  adminTask.Trim

        '' clean up existing error messages
        mErr.errTable.Clear()


        If MIProcessManager.AddName(comment) = False Then

            mErr.InsertErrRow(0, "MISrcDbManager", "DoAdminService", _
                "", "err.cannotStartNewProcess", sParameters, errCode)
            ds.Merge(mErr.errTable)
            Return ds
        End If

        Dim sParam() As String
        Dim dbName As String
        Dim alternateConnectionString As String

        sParam = params.Split("|"c)
        dbName = sParam(0)
        ' Here the alternate connection string is the second field, whereas InitTable reads it
        ' from the third.
        alternateConnectionString = If(sParam.Length > 1, sParam(1), Nothing)
        tables = System.Enum.GetNames(GetType(gTables))
        Dim isSuperView As Boolean
        i = 0
        For Each tableName In tables
            ' The flag ends True only for names absent from gSuperViews, and only those names are
            ' processed.
            isSuperView = True
            For Each viewItem In [Enum].GetNames(GetType(gSuperViews))
                If viewItem = tableName Then
                    isSuperView = False
                End If
            Next
            If isSuperView = True Then
                i = i + 1
                ' The denominator counts skipped names too, so with 10 names of which 2 are
                ' skipped, the last processed table reports 80 rather than 100.
                perc = CInt(Math.Ceiling((i * 100.0 / tables.Length)))
                Dim desc = GetTableDesc(tableName, False)
                RaiseEvent progressUpdate(desc, perc)

                If MIProcessManager.UpdateStatus(comment, perc, desc) = False Then
                    mErr.InsertErrRow(0, "MISrcDbManager", "DoAdminService", _
                        "", "err.initCompanyCanceled", sParameters, errCode)

                    ds.Merge(mErr.errTable)
                    Return ds
                End If

                Try
                    Dim commands = DBScripts.Utils.GetCommands(tableName)
                    If commands Is Nothing Then
                        Throw New Exception("Script missing for table " & tableName)
                    End If
                    ' Table failures are logged and the loop continues; each call goes through
                    ' GetDBClass, so the cached handle is reused when the session is complete.
                    GetDBClass(dbName, alternateConnectionString).ExecuteNonQuery(commands.ToList)
                Catch ex As Exception
                    Dim errComment As String = "Database: " & dbName
                    mErr.InsertErrRow(1, "MISrcDbManager", "InitCompany", errComment, "", 0,
                                      ex.Message)
                End Try
            End If
        Next

        Try
            '' run the manual.sql script for the database
            Dim commands = DBScripts.Utils.GetCommands("manual")
            If commands Is Nothing Then
                Throw New Exception("Script missing for MANUAL.SQL")
            End If

            ' Quotes in the database name are doubled because the name is also used as the orgId
            ' literal in the seed inserts.
            Dim sqlDbName As String = dbName.Replace("'", "''")
            Dim scriptList = New List(Of String)
            scriptList.AddRange(commands)
            scriptList.Add($"INSERT dbo.MIORGS (orgId) VALUES ('{sqlDbName}'); ")
            scriptList.Add($"INSERT dbo.MIOPTN (orgId, homeCur, versVer, workWeek) VALUES ('{sqlDbName}', 'USD', '{VERSIONS.GetCurrentMigrationDBVersion}', 65); ")
            scriptList.Add($"INSERT dbo.MIUSER (userId, userName, userPwd, config, domainName, acctType, acctStatus, groupId, uiProfileId, lang, licenseId, userTimeout) 
                                      VALUES ('ADMIN', 'Administrator', '{MIPwdManager.HashPwd("ADMIN", "password")}', '', 'IXVILOR02', 1, 0, 'ADMIN', 'All', 'ENG', '999999', 0); ")
            GetDBClass(dbName, alternateConnectionString).ExecuteNonQuery(scriptList)


        Catch ex As Exception
            Dim errComment As String = "Database: " & dbName
            mErr.InsertErrRow(1, "MISrcDbManager", "InitCompany", errComment, "", 0,
                              ex.Message)
        End Try


        MIProcessManager.SetProcessCanceled(comment)
        MIProcessManager.DeleteName(comment)

        ds.Merge(mErr.errTable)
        Return ds
    End Function
#End Region

End Class
End Namespace
