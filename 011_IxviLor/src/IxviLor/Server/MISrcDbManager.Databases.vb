Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading
Imports IxviLor.Globals
Imports IxviLor.Globals.Utilities
Imports IxviLor.SharedGlobals.AzureUtilities
Imports System.Reflection
Imports IxviLor.DB
Imports System.Data.SqlClient

Namespace IxviLor.Server
Partial Public Class MISrcDbManager

#Region "Private Members"
#End Region

#Region "Events"
#End Region

#Region "Methods"

#Region "Company functions"
    ''' <summary> 
    ''' Empty the company tables, except the super views and the tables that should be skipped.
    ''' </summary>
    ''' <param name="params">dbName|skipTables(comma separated list)|micodCurId</param>
    ''' <returns>dataset</returns>
    Private Function EmptyCompany(ByVal params As String) As DataSet
        Dim wrkDs = New DataSet
        ' Fewer than two parts returns an empty DataSet with no error rows; for example
        ' "DB1|T1,T2" empties DB1 except T1 and T2, and keeps the USD rows in MICCD.
        Dim param = params.Split("|")
        If param.Length < 2 Then
            Return wrkDs
        End If
        Dim dbName = param(0)
        Dim skipTbls = param(1).Split(",") 'list of tables that should not be emptied
        Dim micodCurId As String = "USD"
        If param.Length >= 3 Then
            micodCurId = param(2)
        End If

        ' The process name org|user|AdminService26 lets MIProcessManager refuse a second run by
        ' the same user of the same org while one is still registered.
        Dim pi As String = "AdminService" & 26.ToString()
        Dim processName As String = MISession.getCurrentSession.sOrgId.Trim _
                + "|" + MISession.getCurrentSession.sUserId.Trim _
                + "|" + pi.Trim

        ' Clears earlier error rows so they are not returned again with this call's result.
        MIError.getmError.errTable.Clear()
        'Make sure the process does not exist already
        If Not MIProcessManager.AddName(processName) Then
            mErr.InsertErrRow(0, "MISrcDbManager", "DoAdminService", "", "err.cannotStartNewProcess")
            wrkDs.Merge(mErr.errTable)
            Return wrkDs
        End If

        ' Progress is measured against all gTables names, so whenever any name is excluded the
        ' counter never reaches that total and the last percentage stays under 100.
        Dim tbls As Array = [Enum].GetNames(GetType(gTables))
        Dim svs() = [Enum].GetNames(GetType(gSuperViews))
        Dim percentCompleted As Integer
        Dim action As String
        Dim tblCtr As Integer = 0
        Dim notEmptied = New List(Of String)()
        ' Walks the names from last to first, so the DELETE statements run in reverse enum order.
        For iter = tbls.Length - 1 To 0 Step -1
            Dim tblName = CStr(tbls(iter))
            If Array.IndexOf(svs, tblName) < 0 AndAlso Array.IndexOf(skipTbls, tblName) < 0 Then 'table iter is not a super view or in the list of tables that should be skipped
                tblCtr += 1
                ' Worked example: with 200 table names, the 3rd queued table gives Ceiling(300 /
                ' 200) = Ceiling(1.5) = 2 percent.
                percentCompleted = CInt(Math.Ceiling(tblCtr * 100.0 / tbls.Length))
                action = GetTableDesc(tblName, False)
                'Raise Event if client is listening
                RaiseEvent progressUpdate(action, percentCompleted)
                ' A False return from UpdateStatus is treated as a cancellation; no DELETE has run
                ' yet at that point, because statements are only collected in this loop.
                If Not MIProcessManager.UpdateStatus(processName, percentCompleted, action) Then
                    mErr.InsertErrRow(0, "MISrcDbManager", "DoAdminService", "", "err.initCompanyCanceled")
                    wrkDs.Merge(mErr.errTable)
                    Return wrkDs
                End If
                If tblName = "MICCD" Then 'Do not delete default currency so this table is filtered
                    ' Keeps the rows whose curId matches the given currency, which is USD when the
                    ' third part is absent; single quotes are doubled so the value stays inside
                    ' the literal.
                    notEmptied.Add(String.Format("DELETE {0} WHERE curId <> '{1}'; ", tblName, micodCurId.Replace("'", "''")))
                ElseIf tblName = "MIACCT" Then
                    ' Keeps only the MIACCT rows whose setId is six spaces.
                    notEmptied.Add(String.Format("DELETE {0} WHERE setId <> '      '; ", tblName))
                Else
                    notEmptied.Add(String.Format("DELETE {0}; ", tblName))
                End If
            End If
        Next

        'exec all the commands
        Try
            ' All statements go to the company database in one ExecuteNonQuery call after the
            ' loop, so the progress events describe queuing, not deletion.
            Me(dbName, Nothing, "").ExecuteNonQuery(notEmptied, False, Nothing, 360, True, True, True)
        Catch ex As Exception
            ' A failure is logged with the database name, and the process cleanup below still
            ' runs.
            Dim cParam = "Database: " & dbName
            mErr.InsertErrRow(1, "MISrcDbManager", "EmptyCompany", cParam, "", 0, ex.Message)
        End Try
        'all done
        'remove process from MIProcessManager
        MIProcessManager.SetProcessCanceled(processName)
        ' The process is marked canceled and removed even after an error, so the same user can
        ' start the operation again.
        MIProcessManager.DeleteName(processName)
        wrkDs.Merge(mErr.errTable)
        Return wrkDs
    End Function

#End Region

#Region "Database functions"
    ''' <summary>
    ''' Drops the database named in the first part, using the second part as the connection string
    ''' when given and the configured alternate one otherwise. Push alerts are paused for the
    ''' duration and resumed only if StopPushAlerts reported pausing them.
    ''' </summary>
    Private Function DeleteDB(ByVal params As String) As DataSet
        Dim wrkDs As New DataSet
        Dim param = params.Split("|")
        Dim dbname = param(0)
        Dim alertsPaused = StopPushAlerts()
        Dim mErr = MIError.getmError()
        Dim singleUserMode = "SINGLE_USER"
        ' Azure SQL Database is switched to RESTRICTED_USER rather than SINGLE_USER; in either
        ' mode ROLLBACK IMMEDIATE rolls back and disconnects other sessions, so their connections
        ' do not block the DROP.
        If IxviLor.DB.IxviLorDBConn.getDbConn("master", True, Nothing, "").mConfig.IsAzureServer Then singleUserMode = "RESTRICTED_USER"
        Try
            Dim alternateConnectionString As String = If(param.Length > 1,
                        param(1),
                        IxviLorDBConfig.GetAlternateConnectionString(dbname))
            ' Closing brackets are doubled so that a name containing ] stays one quoted
            ' identifier; for example a]b becomes [a]]b].
            Dim cmd = String.Format("ALTER DATABASE [{0}] SET {1} WITH ROLLBACK IMMEDIATE;", dbname.Replace("]", "]]"), singleUserMode)
            Me("master", alternateConnectionString, "").ExecuteNonQuery(cmd, CommandType.Text, Nothing, 360, False, True, True)
            cmd = String.Format("DROP DATABASE [{0}];", dbname.Replace("]", "]]"))
            Me("master", alternateConnectionString, "").ExecuteNonQuery(cmd, CommandType.Text, Nothing, 360, True, True, True)
            ' RemoveDBClass runs only after the DROP succeeds; if either statement throws, the
            ' error is logged at level 2 and this call is skipped.
            RemoveDBClass(dbname)
        Catch ex As Exception
            Dim cParam = String.Format("db: {0}", "master")
            mErr.InsertErrRow(2, "MISrcDbManager", "DeleteDB", cParam, "", 0, ex.Message)
        End Try
        wrkDs.Merge(mErr.errTable)
        ' Alerts resume after the error table is merged, on both the success path and the failure
        ' path.
        If alertsPaused Then StartPushAlerts()
        Return wrkDs
    End Function

    ''' <summary>
    ''' Parameters are dbName|context|connectionString; context becomes the method name in the
    ''' not-found error row, and more than three parts returns an empty DataSet.
    ''' </summary>
    Private Function DBExists(params As String) As DataSet
        Dim wrkDs As New DataSet
        Dim param = params.Split("|")
        If param.Length < 1 OrElse param.Length > 3 Then
            Return wrkDs
        End If
        Dim dbname = param(0)
        Dim context As String = If(param.Length > 1, param(1), "")

        Try
            Dim alternateConnectionString As String = If(param.Length > 2,
                param(2),
                IxviLorDBConfig.GetAlternateConnectionString(dbname))
            ' A failed query inside the Boolean overload also returns False, so in that case the
            ' caller adds both the logged error and a DatabaseDoesNotExist row.
            If Not DBExists(dbname, alternateConnectionString) Then
                Dim cn As String = alternateConnectionString
                ' When no connection string was supplied or configured, the decrypted main
                ' connection string setting is used only to name the server in the error message.
                If String.IsNullOrEmpty(cn) Then
                    cn = IxviLor.Globals.MIGlobalUtils.GetDecryptedConnectionString(IxviLor.Globals.MISettings.GetValue(IxviLor.Globals.MISettings.SettingName.gAutoConnectString, Nothing))
                End If
                Dim server As String = IxviLorDBConfig.GetServerNameFromConnectionString(cn)
                'Database does not exist
                mErr.InsertErrRow(0, "MISrcDbManager", context, "", "err.DatabaseDoesNotExist", {dbname, server}, 0, Nothing)
            End If
        Catch ex As Exception
            Dim cParam = String.Format("db: {0}", "master")
            mErr.InsertErrRow(0, "MISrcDbManager", "DBExists", cParam, "", 0, ex.Message)
        End Try
        wrkDs.Merge(mErr.errTable)
        Return wrkDs
    End Function

    ''' <summary>
    ''' Returns whether sys.databases on the given server lists the name; the name is passed as an
    ''' NVARCHAR(128) parameter, the length of a sysname, so it needs no escaping.
    ''' </summary>
    Private Function DBExists(dbName As String, decryptedConnectionString As String) As Boolean
        Dim strSQL As String = "SELECT CASE WHEN EXISTS (SELECT TOP 1 NULL FROM sys.databases WHERE [name] = @dbName) THEN 1 ELSE 0 END AS DBExists; "
        Dim params As New List(Of SqlClient.SqlParameter) From {New SqlClient.SqlParameter("@dbName", SqlDbType.NVarChar, 128) With {.Value = dbName}}
        Try
            ' The 1 or 0 produced by the CASE is converted with CBool.
            Return CBool(Me("master", decryptedConnectionString, "").ExecuteQuery(gReturnType.cval, strSQL, CommandType.Text, "DBExists", params.ToArray(), False, 5.0, 360, Nothing, Nothing, Nothing))
        Catch ex As Exception
            Dim cParam = String.Format("db: {0}", "master")
            mErr.InsertErrRow(0, "MISrcDbManager", "DBExists", cParam, "", 0, ex.Message)
            Return False
        End Try
    End Function
#End Region

#Region "Backup/restore functions"
    ''' <summary>
    ''' The status key must have at least two pipe parts: the second part is the InProgress key,
    ''' which RestoreBackup fills with the database name, while the whole key is used for Errors.
    ''' For example, "x|DB1" reports DB1's flag and the errors stored under "x|DB1".
    ''' </summary>
    Private Function GetBackupRestoreStatus(ByVal statusKey As String) As DataSet
        Dim params = statusKey.Split("|")
        Dim wrkDs As New DataSet
        Dim ipTbl As New DataTable("BackupRestoreStatus")
        ipTbl.Columns.Add("InProgress", GetType(Boolean))
        Dim row As DataRow = ipTbl.NewRow()
        Dim opInProgress As Boolean
        ' A missing key reports False, so a name that was never restored reads as idle.
        If _backupRestore.InProgress.TryGetValue(params(1), opInProgress) Then
            row.SetField(Of Boolean)("InProgress", opInProgress)
        Else
            row.SetField(Of Boolean)("InProgress", False)
        End If
        ipTbl.Rows.Add(row)
        wrkDs.Tables.Add(ipTbl)

        Dim erorTbl = New DataTable("Errors")
        ' TryGetValue replaces the freshly created table; when nothing is stored, an empty Errors
        ' table is added so callers always find one.
        If _backupRestore.Errors.TryGetValue(statusKey, erorTbl) Then
            wrkDs.Merge(erorTbl)
        Else
            wrkDs.Tables.Add(New DataTable("Errors"))
        End If
        Return wrkDs
    End Function

    ''' <summary>
    ''' Returns a one-row DefaultBackupPath table whose path column holds the backup directory that
    ''' GetDBInstanceDir reports for the main connection.
    ''' </summary>
    Private Function GetDefaultBackupDir() As DataSet
        Dim wrkDs As New DataSet
        Dim pathTbl As New DataTable("DefaultBackupPath")
        Dim strType As String = ""
        pathTbl.Columns.Add(New DataColumn("path", strType.GetType()))
        wrkDs.Tables.Add(pathTbl)
        Dim backupDir As String = GetDBInstanceDir(True, Nothing)
        Dim row As DataRow = wrkDs.Tables("DefaultBackupPath").NewRow()
        row("path") = backupDir
        wrkDs.Tables("DefaultBackupPath").Rows.Add(row)
        Return wrkDs
    End Function

    ''' <summary>
    ''' Returns the instance backup directory when returnBackupPath is True and the default data
    ''' directory otherwise; any exception is swallowed, leaving Nothing or whatever value was
    ''' reached before the failure.
    ''' </summary>
    Private Function GetDBInstanceDir(Optional returnBackupPath As Boolean = False, Optional alternateConnectionString As String = Nothing) As String
        Dim conn As IxviLorDBConn = IxviLorDBConn.getDbConn("master", True, alternateConnectionString, "")
        Dim instanceDir As String = Nothing
        Try
            If conn.mConfig.IsAzureServer Then
                ' Azure exposes no instance paths, so the folder is built beside the configured
                ' data directory. Trailing separators and spaces are trimmed first so that
                ' GetDirectoryName returns the parent; for example C:\App\Data\ gives C:\App, and
                ' the fixed subfolders are then appended.
                Dim baseDir As String = Path.GetDirectoryName(MISettings.GetValue(MISettings.SettingName.DataDir, Nothing).TrimEnd("\"c, "/"c, " "c))
                instanceDir = String.Format("{0}\IxviLor SBM {1} Server\Server backup\", baseDir, "6.4")
            Else
                Dim propName, strSQL As String
                If returnBackupPath Then
                    propName = "InstanceDefaultBackupPath"
                    ' When InstanceDefaultBackupPath is NULL, the data path is reused with \Data\
                    ' replaced by \Backup\; for example D:\SQL\Data\ becomes D:\SQL\Backup\.
                    strSQL = String.Format("SELECT {0} = ISNULL(SERVERPROPERTY('{1}'), REPLACE(CAST(SERVERPROPERTY('InstanceDefaultDataPath') AS nvarchar(512)), '\Data\', '\Backup\')); ", propName, propName)
                Else
                    propName = "InstanceDefaultDataPath"
                    strSQL = String.Format("SELECT {0} = SERVERPROPERTY('{1}'); ", propName, propName)
                End If
                instanceDir = Me("master", alternateConnectionString, "").ExecuteQuery(gReturnType.cval, strSQL, CommandType.Text, "DB: GetDBInstanceDir", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing).ToString()
                ' An empty result falls back to the location of master's own data file, listed in
                ' sys.database_files.
                If String.IsNullOrEmpty(instanceDir) Then
                    Dim fallbackSQL As String
                    If returnBackupPath Then
                        ' Strips master.mdf from master's physical path, so D:\SQL\Data\master.mdf
                        ' gives D:\SQL\Data\; for the backup case it also replaces \Data\ with
                        ' \Backup\.
                        fallbackSQL = "SELECT REPLACE(CAST(REPLACE(physical_name, name + '.mdf', '') AS nvarchar(512)), '\Data\', '\Backup\') dataPath from sys.database_files where name = 'master'; "
                    Else
                        fallbackSQL = "select REPLACE(physical_name, name + '.mdf', '') dataPath from sys.database_files where name = 'master'; "
                    End If
                    instanceDir = Me("master", alternateConnectionString, "").ExecuteQuery(gReturnType.cval, fallbackSQL, CommandType.Text, "DB: GetDBInstanceDir", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing).ToString()
                End If
            End If
        Catch ex As Exception
        Finally
            ' Closes the master connection that was opened for the Azure test, whether or not a
            ' query failed.
            conn.closeCn()
        End Try
        Return instanceDir
    End Function

    ''' <summary>
    ''' Parameters are dbName|backupFile|fromAzure|connectionString, and fewer than two parts
    ''' returns an empty DataSet. Native .dat backups are restored before the method returns,
    ''' .bacpac restores are handed to a new thread, and any other extension is rejected.
    ''' </summary>
    Private Function RestoreBackup(ByVal params As String) As DataSet
        Dim wrkDs As New DataSet
        Dim param = params.Split("|")
        If param.Length < 2 Then
            Return wrkDs
        End If
        Dim dbName = param(0)
        Dim backupFile As String = param(1)
        Dim fromAzure As Boolean = False
        If param.Length > 2 Then
            Boolean.TryParse(param(2), fromAzure)
        End If
        Dim alternateConnectionString As String = If(param.Length > 3, param(3), IxviLorDBConfig.GetAlternateConnectionString(dbName))
        Dim conn As IxviLorDBConn = IxviLorDBConn.getDbConn("master", True, alternateConnectionString, "")
        Dim backupDir As String = MISettings.GetValue(MISettings.SettingName.BackupDir, Nothing)
        Dim backupPath As String
        ' Resolves the file: with no BackupDir setting it goes in the instance backup folder; with
        ' one, a bare name is placed in it (E:\Bk and co.dat give E:\Bk\co.dat), and a name
        ' containing a backslash is used as given.
        If String.IsNullOrWhiteSpace(backupDir) Then
            backupPath = Path.Combine(GetDBInstanceDir(True, alternateConnectionString), backupFile)
        ElseIf Not backupFile.Contains("\") Then
            backupPath = String.Format("{0}\{1}", backupDir, backupFile)
        Else
            backupPath = backupFile
        End If
        ' Push alerts stay paused from here until the Finally block, which also runs on every
        ' early Return below.
        Dim alertsPaused = StopPushAlerts()
        Dim dbMaster = "master"
        Dim restoreClaimed As Boolean = False
        Try
            Dim dirName As String = Path.GetDirectoryName(New FileInfo(backupPath).ToString())
            If MIGlobalUtils.IsValidDir(dirName, False) AndAlso Not Directory.Exists(dirName) Then
                Directory.CreateDirectory(dirName)
            End If
            Dim strSQL As String
            Dim ext As String = Path.GetExtension(backupPath).ToLower()
            Dim changingOrgId As Boolean = False
            Select Case ext
                Case ".dat"
                    ' Lazy defers both version lookups, so they run only if the Azure and
                    ' remote-server checks below pass.
                    Dim backupVersion As New Lazy(Of SqlServerVersion)(Function() GetSQLVersionFromBackupFile(backupPath, alternateConnectionString))
                    Dim serverVersion As New Lazy(Of SqlServerVersion)(Function() GetCurrentSQLServerVersion(alternateConnectionString))
                    If conn.mConfig.IsAzureServer Then
                        Dim cParam = String.Format("db: {0}", dbMaster)
                        mErr.InsertErrRow(1, "MISrcDbManager", "RestoreBackup", cParam, "Restoring DAT files is not supported while connected to Azure!", 0, Nothing)
                    ElseIf Not String.IsNullOrWhiteSpace(alternateConnectionString) AndAlso IxviLorDBConfig.GetServerTypeFromConnectionString(alternateConnectionString) <> gDatabaseServerType.Local Then
                        Dim cParam = String.Format("db: {0}", dbMaster)
                        mErr.InsertErrRow(1, "MISrcDbManager", "RestoreBackup", cParam, "Restoring DAT files is not supported for company databases on a remote server!", 0, Nothing)
                    ElseIf backupVersion.Value.EarliestInternalVersion > serverVersion.Value.EarliestInternalVersion Then
                        Dim fileName = Path.GetFileName(backupPath)
                        mErr.InsertErrRow(1, "MISrcDbManager", "RestoreBackup", fileName, String.Format("This backup file cannot be restored on this server, because it was created using {0},", backupVersion.Value.Name) & String.Format(" and this server is using {0}.", serverVersion.Value.Name), 0, Nothing)
                    Else
                        ' FILELISTONLY returns one row for each file in the backup; columns 0 and
                        ' 1 hold its logical and physical names, which feed the MOVE clauses
                        ' below.
                        strSQL = String.Format("RESTORE FILELISTONLY FROM DISK='{0}'", backupPath.Replace("'", "''"))
                        Dim fileList As New Hashtable
                        Dim physicalName, dataDir As String
                        Using reader As SqlDataReader = Me("master", alternateConnectionString, "").ExecuteQuery(gReturnType.DR, strSQL, CommandType.Text, "DB: RestoreBackup", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing)
                            While reader.Read()
                                fileList.Add(CStr(reader.GetValue(0)), CStr(reader.GetValue(1)))
                            End While
                        End Using
                        ' Closes the master connection before the long-running restore.
                        conn.closeCn()
                        ' Taking the database offline with ROLLBACK IMMEDIATE ends other sessions
                        ' so that RESTORE with REPLACE can overwrite it.
                        strSQL = String.Format("IF DB_ID(@dbName) IS NOT NULL ALTER DATABASE [{0}] SET OFFLINE WITH ROLLBACK IMMEDIATE; 
                                       RESTORE DATABASE [{1}] FROM DISK='{2}' WITH", dbName.Replace("]", "]]"), dbName.Replace("]", "]]"), backupPath.Replace("'", "''"))
                        dataDir = GetDBInstanceDir(False, alternateConnectionString)
                        Dim logicalName, fileExt, newFilePath As String
                        For Each logicalName In fileList.Keys
                            physicalName = CStr(fileList(logicalName))
                            fileExt = Path.GetExtension(physicalName)
                            ' changingOrgId is set when the backup's data file name differs from
                            ' the target name; this tells UpdateOrgIds to rewrite the org id rows.
                            If fileExt.ToUpper() = ".MDF" AndAlso Path.GetFileNameWithoutExtension(physicalName).ToUpper() <> dbName.ToUpper() Then
                                changingOrgId = True
                            End If
                            ' Every file is moved into the instance data folder under the target
                            ' database name with its own extension; for example logical Co_Data
                            ' with physical ...\OLD.mdf and dbName NEW becomes MOVE 'Co_Data' TO
                            ' '<data dir>\NEW.mdf',.
                            newFilePath = Path.Combine(dataDir, Path.ChangeExtension(dbName, fileExt))
                            strSQL &= String.Format(" MOVE '{0}' TO '{1}',", logicalName.Replace("'", "''"), newFilePath.Replace("'", "''"))
                        Next
                        ' Each MOVE clause ends with a comma, so REPLACE follows as the last
                        ' option; with no files at all the statement ends in WITH REPLACE.
                        strSQL &= " REPLACE"
                        strSQL = strSQL.TrimEnd(",".ToCharArray())
                        Dim dbNameParam() As SqlParameter = {New SqlParameter("@dbName", SqlDbType.NVarChar, 128) With {.Value = dbName}}
                        Me("master", alternateConnectionString, "").ExecuteNonQuery(strSQL, CommandType.Text, dbNameParam, 3600, True, True, True)
                        ' Runs against the newly restored database, only after the restore
                        ' statement has succeeded.
                        UpdateOrgIds(changingOrgId, dbName)
                    End If
                Case ".bacpac"
                    ' Only one bacpac restore may run for each database name: this claims the
                    ' InProgress flag in one atomic step, and the early Return still runs
                    ' the Finally block.
                    Dim restoreInProgress As Boolean = False
                    restoreClaimed = _backupRestore.InProgress.TryAdd(dbName, True) OrElse _backupRestore.InProgress.TryUpdate(dbName, True, False)
                    restoreInProgress = Not restoreClaimed
                    If restoreInProgress Then
                        mErr.InsertErrRow(1, "MISrcDbManager", "RestoreBackup", "", "A database restore is already in progress.", 0, Nothing)
                        wrkDs.Merge(mErr.errTable)
                        Return wrkDs
                    End If
                    Dim downloadFailed As Boolean = False
                    If fromAzure Then
                        ' The share is searched by the original file name, while the local copy
                        ' goes to the path GetUniqueFilepath returns, and that path is what gets
                        ' passed to RestoreBacpac.
                        Dim fileName = Path.GetFileName(backupPath)
                        backupPath = GetUniqueFilepath(backupPath)
                        ' Storage account settings come from the optXml of the company option
                        ' record; the null-conditional operator passes Nothing when that record is
                        ' missing.
                        Dim azureSettings As AzureSettings = GetSettings(CStr(GetOptionRecord(dbName, Nothing)?("optXml")))
                        If azureSettings.UseAzureFileStorageAccount Then
                            Try
                                DownloadFileFromAzureStorage(fileName, backupPath, azureSettings.AzureFileStorageAccountName, azureSettings.AzureFileStorageAccountKey, azureSettings.AzureFileStorageAccountShareName)
                            Catch ex As Exception
                                mErr.InsertErrRow(1, "MISrcDbManager", "RestoreBackup", "", "There was an error while downloading the backup from Azure file storage.", 0, ex.Message)
                                downloadFailed = True
                            End Try
                        End If
                    End If
                    If Not downloadFailed Then
                        Dim editionSettings As AzureDatabaseEditionSettings = Nothing
                        If conn.mConfig.IsAzureServer Then
                            editionSettings = GetAzureDatabaseEditionSettings(dbName, alternateConnectionString)
                            ' Any row already in the error table, including one logged by
                            ' GetAzureDatabaseEditionSettings, forces the Basic edition and adds a
                            ' level-2 warning.
                            If editionSettings Is Nothing OrElse mErr.errTable.Rows.Count > 0 Then
                                editionSettings = AzureDefaultDatabaseEditionSettings.Basic
                                mErr.InsertErrRow(2, "MISrcDbManager", "RestoreBackup", "", "While restoring the database, there was an error while attempting to retrieve the Azure database edition settings, so the edition has been set to Basic.", 0, "")
                            End If
                        End If
                        ' The flag is set before the thread starts, so status polls and repeated
                        ' requests see the restore as running straight away.
                        _backupRestore.InProgress.AddOrUpdate(dbName, True, Function(oldKey, oldValue) True)
                        Dim restoreThread As New Thread(Sub() RestoreFromBacpac(backupPath, dbName, alternateConnectionString, conn.mConfig.connStr, editionSettings, fromAzure))
                        restoreThread.Start()
                        ' Returns while the thread is still running; the Finally block resumes
                        ' push alerts and closes the connection at this point, not when the
                        ' restore ends.
                        wrkDs.Merge(mErr.errTable)
                        Return wrkDs
                    Else
                        _backupRestore.InProgress.TryUpdate(dbName, False, True)
                    End If
                Case Else
                    Dim cParam = String.Format("db: {0}", dbMaster)
                    mErr.InsertErrRow(1, "MISrcDbManager", "RestoreBackup", cParam, "Database File is not a supported type!", 0, Nothing)
                    ' An unknown extension records an idle InProgress flag only when none is stored yet.
                    _backupRestore.InProgress.TryAdd(dbName, False)
            End Select
        Catch ex As Exception
            ' An exception at any stage is logged at level 1 against master, and the merged error
            ' table is returned.
            Dim cParam = String.Format("db: {0}", dbMaster)
            mErr.InsertErrRow(1, "MISrcDbManager", "RestoreBackup", cParam, "", 0, ex.Message)
            If restoreClaimed Then _backupRestore.InProgress.TryUpdate(dbName, False, True)
        Finally
            conn.closeCn()
            If alertsPaused Then StartPushAlerts()
        End Try
        wrkDs.Merge(mErr.errTable)
        Return wrkDs
    End Function

    ''' <summary>
    ''' Runs against the restored company database. When the backup came from a differently named
    ''' database, MIRESTRT is emptied and every orgId in MIOPTN and MIORGS is set to the database
    ''' name; in every case it then checks that MIORGS has a row for that name.
    ''' </summary>
    Private Sub UpdateOrgIds(changingOrgId As Boolean, dbName As String)
        Dim strSQL As String
        If changingOrgId Then
            strSQL = "DELETE MIRESTRT"
            Me(dbName, Nothing, "").ExecuteNonQuery(strSQL, CommandType.Text, Nothing, 360, True, True, True)
            ' Constraints on both tables are suspended while orgId changes first in one table and
            ' then the other, so no foreign key or check constraint can reject rows between the
            ' two updates.
            strSQL = "ALTER TABLE MIOPTN NOCHECK CONSTRAINT ALL; "
            Me(dbName, Nothing, "").ExecuteNonQuery(strSQL, CommandType.Text, Nothing, 360, True, True, True)
            strSQL = "ALTER TABLE MIORGS NOCHECK CONSTRAINT ALL; "
            Me(dbName, Nothing, "").ExecuteNonQuery(strSQL, CommandType.Text, Nothing, 360, True, True, True)
            strSQL = String.Format("UPDATE MIOPTN SET orgId = '{0}'; 
                                   UPDATE MIORGS SET orgId = '{1}'; ", dbName.Replace("'", "''"), dbName.Replace("'", "''"))
            Me(dbName, Nothing, "").ExecuteNonQuery(strSQL, CommandType.Text, Nothing, 360, True, True, True)
            ' Constraints are re-enabled only after both updates have run.
            strSQL = "ALTER TABLE MIOPTN CHECK CONSTRAINT ALL; "
            Me(dbName, Nothing, "").ExecuteNonQuery(strSQL, CommandType.Text, Nothing, 360, True, True, True)
            strSQL = "ALTER TABLE MIORGS CHECK CONSTRAINT ALL; "
            Me(dbName, Nothing, "").ExecuteNonQuery(strSQL, CommandType.Text, Nothing, 360, True, True, True)
        End If
        ' This check runs whether or not the ids were rewritten, so a same-named restore that
        ' lacks its MIORGS row is reported too.
        strSQL = String.Format("SELECT orgId FROM MIORGS WHERE orgId = '{0}'", dbName.Replace("'", "''"))
        Dim orgTbl As DataTable = Me(dbName, Nothing, "").ExecuteQuery(gReturnType.DS, strSQL, CommandType.Text, "MIORGS", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing)
        If orgTbl Is Nothing OrElse orgTbl.Rows.Count = 0 Then
            Dim cParam = String.Format("db: {0}", dbName)
            mErr.InsertErrRow(1, "MISrcDbManager", "RestoreBackup", cParam, "Missing MIORGS record for this company!", 0, Nothing)
        End If
        GetOptionRecord(dbName, Nothing)
    End Sub

#End Region

#Region "Azure utilities"

    ''' <summary>
    ''' Reads the database's edition properties, including the elastic pool name, which exists only
    ''' on Azure.
    ''' </summary>
    Private Function GetAzureDatabaseEditionSettings(dbName As String, decryptedConnectionString As String) As AzureDatabaseEditionSettings
        Return GetAzureDatabaseEditionSettings(GetDatabaseProperties(dbName, decryptedConnectionString, True))
    End Function

    ''' <summary>
    ''' Builds the settings from the first row, turning DBNull into an empty string or 0 and
    ''' treating a missing ElasticPoolName column as empty. Returns Nothing for a null or empty
    ''' table, or after logging an exception; RestoreBackup treats either case as a reason to fall
    ''' back to Basic.
    ''' </summary>
    Private Function GetAzureDatabaseEditionSettings(dtDatabaseProperties As DataTable) As AzureDatabaseEditionSettings
        Try
            If dtDatabaseProperties IsNot Nothing AndAlso dtDatabaseProperties.Rows.Count > 0 Then
                Dim objEdition As Object = dtDatabaseProperties.Rows(0)("Edition")
                Dim objServiceObjective As Object = dtDatabaseProperties.Rows(0)("ServiceObjective")
                Dim objMaxSizeInBytes As Object = dtDatabaseProperties.Rows(0)("MaxSizeInBytes")
                Dim objElasticPoolName As Object = If(dtDatabaseProperties.Columns.Contains("ElasticPoolName"), dtDatabaseProperties.Rows(0)("ElasticPoolName"), Nothing)

                Return New AzureDatabaseEditionSettings() With {.Edition = If(IsDBNull(objEdition), "", objEdition.ToString), _
                                                                .ServiceObjective = If(IsDBNull(objServiceObjective), "", objServiceObjective.ToString), _
                                                                .MaxSizeInBytes = If(IsDBNull(objMaxSizeInBytes), 0, CLng(objMaxSizeInBytes)), _
                                                                .ElasticPoolName = If(objElasticPoolName Is Nothing OrElse IsDBNull(objElasticPoolName), "", objElasticPoolName.ToString())}
            End If
        Catch ex As Exception
            mErr.InsertErrRow(0, "MISrcDbManager", "GetAzureDatabaseEditionSettings", "", "", 0, ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs inside the named database, so DB_NAME() and sys.database_files describe that database;
    ''' size counts 8 KB pages, so 1280 pages give a SizeInKB of 10240. The ElasticPoolName subquery
    ''' is added only on request, because sys.database_service_objectives exists only on Azure SQL
    ''' Database.
    ''' </summary>
    Private Function GetDatabaseProperties(dbName As String, decryptedConnectionString As String, Optional includeFieldsFromAzureTables As Boolean = False) As DataTable
        Dim strAzureFields As String = If(includeFieldsFromAzureTables, ", ElasticPoolName = (SELECT elastic_pool_name FROM sys.database_service_objectives)", "")
        Dim strSQL As String = String.Format("
                SELECT
                    DB_NAME() AS [Name],
                    SUM(size * 8.0) AS SizeInKB,
                    Edition = DATABASEPROPERTYEX(@dbName, 'EDITION'),
                    ServiceObjective = DATABASEPROPERTYEX(@dbName, 'ServiceObjective'),
                    MaxSizeInBytes =  DATABASEPROPERTYEX(@dbName, 'MaxSizeInBytes') 
                    {0}
                FROM sys.database_files;", strAzureFields)
        Dim params As New List(Of SqlClient.SqlParameter) From {New SqlClient.SqlParameter("@dbName", SqlDbType.NVarChar, 128) With {.Value = dbName}}
        Return Me(dbName, decryptedConnectionString, "").ExecuteQuery(gReturnType.DS, strSQL, CommandType.Text, "GetDatabaseProperties", params.ToArray(), False, 5.0, 360, Nothing, Nothing, Nothing)
    End Function

#End Region
#End Region
End Class
End Namespace
