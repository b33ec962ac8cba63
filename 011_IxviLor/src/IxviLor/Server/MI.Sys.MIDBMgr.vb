Option Strict Off
Imports System.IO
Imports IxviLor.Globals
Imports IxviLor.Server.Shared.BackupRestore
Imports IxviLor.SharedGlobals

Imports IxviLor.SharedGlobals.AzureUtilities
Imports System.Collections.Concurrent
Imports IxviLor.Server.Shared


Namespace IxviLor.Server
Partial Public Class MISrcDbManager

#Region "Backup and Restore Bacpac"

#Region "Export Bacpac"
    Private Sub BackupToBacpac(ByVal fileName As String, ByVal databaseName As String, masterConnectionString As String, azureSettings As AzureSettings)
        Dim dt As DataTable = Nothing
        ' Clears any earlier error entry for this session and database, so a stale entry is not
        ' read as this run's result; on success no entry is written.
        _backupRestore.Errors.TryRemove(String.Format("{0}|{1}", mSession.ID, databaseName), dt)
        Try
            DacUtilities.ExportBacpac(masterConnectionString, fileName, databaseName)
            If azureSettings.UseAzureFileStorageAccount Then
                UploadFileToAzureStorage(fileName, azureSettings.AzureFileStorageAccountName, azureSettings.AzureFileStorageAccountKey, azureSettings.AzureFileStorageAccountShareName, False)
            End If
        Catch ex As Exception

            ' Builds a separate one-row table with the same schema as mErr.errTable, so a backup
            ' failure is reported only through the Errors dictionary and leaves mErr untouched.
            Dim errTable As DataTable = mErr.errTable.Clone
            Dim row As DataRow = errTable.NewRow
            row.Item("PRIORITY") = gErrLevels.Error
            row.Item("TABLE") = "MISrcDbManager"
            row.Item("ERRMSG") = String.Format("An error occurred while attempting to backup the {0} database.", databaseName)
            row.Item("ERRCODE") = 0
            row.Item("EXCEPTION_MSG") = ex.Message
            row.Item("FRIENDLY_NAME") = "BackupDB"
            errTable.Rows.Add(row)

            ' The update function returns the new table, so any entry already under this key is
            ' replaced rather than merged.
            _backupRestore.Errors.AddOrUpdate(String.Format("{0}|{1}", mSession.ID, databaseName), errTable, Function(key, currentDt)
                                                                                                                  Return errTable
                                                                                                              End Function)
        Finally
            ' Runs whether the export succeeded or failed, so the in-progress flag for this
            ' database is always cleared to False.
            _backupRestore.InProgress.AddOrUpdate(databaseName, False, Function(oldKey, oldValue)
                                                                           Return False
                                                                       End Function)
            ' With cloud storage the local bacpac is only a staging copy, and it is deleted even
            ' when the export or upload failed.
            If azureSettings.UseAzureFileStorageAccount Then
                File.Delete(fileName)
            End If
        End Try
    End Sub
#End Region

#Region "Import Bacpac"
    Private Function DatabaseIsOnAzureServer(alternateServerConnectionString As String) As Boolean
        ' AndAlso binds tighter than OrElse: true when no alternate string is given and the
        ' configured server is Azure, or when the alternate string's server type is Azure; a null
        ' mDbConn makes the first part False.
        Return If(mDbConn?.mConfig.IsAzureServer, False) AndAlso String.IsNullOrWhiteSpace(alternateServerConnectionString) OrElse IxviLor.DB.IxviLorDBConfig.GetServerTypeFromConnectionString(alternateServerConnectionString) = gDatabaseServerType.AzureCloudServerDatabase
    End Function
    ''' <summary>
    ''' Deletes the target database, recreates it, imports the bacpac, then updates org IDs; each
    ''' step runs only if mErr.errTable is still empty, so the first logged error stops the rest.
    ''' </summary>
    Private Sub RestoreFromBacpac(fileName As String, databaseName As String, alternateConnectionString As String, masterConnectionString As String, azureEditionSettings As AzureDatabaseEditionSettings, Optional fromCloudFileStorage As Boolean = False)
        Dim dt As DataTable = Nothing
        _backupRestore.Errors.TryRemove(String.Format("{0}|{1}", mSession.ID, databaseName), dt)
        ' DeleteDB and CreateDB take the database name and alternate connection string joined as
        ' one "name|connection" string.
        Dim name As String = String.Format("{0}|{1}", databaseName, alternateConnectionString)
        Try
            DeleteDB(name)
            ' If the delete logged errors but the database no longer exists, those errors are
            ' cleared and creation proceeds; if it still exists, creation and import are skipped
            ' and the error stays.
            If (mErr.errTable.Rows.Count = 0 OrElse Not DBExists(databaseName, alternateConnectionString)) Then
                mErr.ClearErrTable()
                CreateDB(name, azureEditionSettings)
            End If
            If mErr.errTable.Rows.Count = 0 Then
                DacUtilities.ImportBacpac(masterConnectionString, fileName, databaseName)
            End If
            If mErr.errTable.Rows.Count = 0 Then
                UpdateOrgIds(True, databaseName)
            End If
        Catch ex As Exception
            mErr.InsertErrRow(IxviLor.Globals.gErrLevels.Error, "MISrcDbManager", "RestoreBackup", "", String.Format("An error has occured while restoring the database. {0}", ex.Message), 0, "")
        Finally
            _backupRestore.InProgress.AddOrUpdate(databaseName, False, Function(oldKey, oldValue)
                                                                          Return False
                                                                      End Function)

            ' Only a file fetched from cloud storage is deleted; a local bacpac supplied by the
            ' caller is kept.
            If fromCloudFileStorage Then
                File.Delete(fileName)
            End If
        End Try
        ' Unlike the backup, the restore always writes an entry, storing mErr.errTable itself, so
        ' a successful restore leaves a table with zero rows.
        _backupRestore.Errors.AddOrUpdate(String.Format("{0}|{1}", mSession.ID, databaseName), mErr.errTable, Function(oldKey, oldValue)
                                                                                                                   Return mErr.errTable
                                                                                                               End Function)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Returns UndefinedVersion for an empty path, but Nothing with a logged error when the header
    ''' cannot be read, so callers must handle both results.
    ''' </summary>
    Private Function GetSQLVersionFromBackupFile(dbBackupFilepath As String, Optional alternateConnectionString As String = Nothing) As SqlServerVersion
        Const metaDataDB As String = "master"

        If String.IsNullOrEmpty(dbBackupFilepath) Then Return SqlServerVersions.UndefinedVersion

        Dim dr As DataRow
        Dim dt As DataTable
        ' Single quotes are doubled so a path such as C:\O'Neil\db.bak becomes C:\O''Neil\db.bak
        ' inside the SQL literal.
        Dim cmdText As String = String.Format("RESTORE HEADERONLY FROM DISK ='{0}'; ", dbBackupFilepath.Replace("'", "''"))
        dt = CType(Me(metaDataDB, alternateConnectionString, "").ExecuteQuery(gReturnType.DataTable,
            cmdText,
            CommandType.Text,
            "BackupFileHeaderOnly", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing), DataTable)
        If dt Is Nothing OrElse dt.Rows.Count = 0 OrElse Not dt.Columns.Contains("DatabaseVersion") Then
            Dim subjString As String = String.Format("db: {0}", metaDataDB)
            mErr.InsertErrRow(gErrLevels.Error, "MISrcDbManager", "GetSQLVersionFromBackupFile", subjString, "Error retrieving header from backup file!", 0, Nothing)
            Return Nothing
        Else
            ' Only the first header row is used, which is the first backup set in the file.
            dr = dt.Rows(0)
        End If

        ' DatabaseVersion is the integer version from the backup header, mapped to a version
        ' through the integer overload.
        Return SqlServerVersions.GetVersion(CInt(dr("DatabaseVersion")))

    End Function

    Private Function GetCurrentSQLServerVersion(Optional alternateConnectionString As String = Nothing) As SqlServerVersion
        Const metaDataDB As String = "master"

        ' SERVERPROPERTY('productversion') returns a dotted string such as "15.0.2000.5", which
        ' the string overload of GetVersion maps.
        Dim cmdText As String = "SELECT SERVERPROPERTY('productversion') ProductVersion; "
        Dim dbProductVersion As String = CStr(Me(metaDataDB, alternateConnectionString, "").ExecuteQuery(gReturnType.SingleValue,
            cmdText,
            CommandType.Text,
            "SQLProductVersion", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing))
        If dbProductVersion Is Nothing Then
            Dim subjString As String = String.Format("db: {0}", metaDataDB)
            mErr.InsertErrRow(gErrLevels.Error, "MISrcDbManager", "GetCurrentSQLServerVersion", subjString, "Error retrieving SQL Server product version!", 0, Nothing)
            Return Nothing
        End If

        Return SqlServerVersions.GetVersion(dbProductVersion)

    End Function

    Private Function GetOptionRecord(ByVal dbName As String, Optional alternateConnectionString As String = Nothing) As DataRow
        'Gets the company option record from MIOPTN for this DB

        Const DefaultDBName As String = "MISBMM64"
        ' An empty name falls back to the default database, which is then used both as the
        ' database to query and as the orgId filter.
        If String.IsNullOrEmpty(dbName) Then dbName = DefaultDBName

        Dim dr As DataRow
        Dim dt As DataTable
        ' The option row is the one whose orgId equals the database name; quotes are doubled to
        ' keep the name inside the literal.
        Dim cmdText As String = String.Format("SELECT * FROM MIOPTN WHERE orgId = '{0}'", dbName.Replace("'", "''"))
        dt = CType(Me(dbName, alternateConnectionString, "").ExecuteQuery(gReturnType.DataTable,
            cmdText,
            CommandType.Text,
            "MIOPTN", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing), DataTable)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Dim subjString As String = String.Format("db: {0}", dbName)
            ' A missing row is logged and Nothing is returned; if several rows match, only the
            ' first is returned.
            mErr.InsertErrRow(gErrLevels.Error, "MISrcDbManager", "GetOptionRecord", subjString, "Missing MIOPTN record for this company!", 0, Nothing)
            Return Nothing
        Else
            dr = dt.Rows(0)
        End If

        Return dr

    End Function

    Private Function SaveOptionRecord(ByVal params As String) As DataSet
        ' Parameters are joined by "*~~*": "DB1*~~*<opts/>" gives dbName DB1, the XML, and no
        ' alternate connection; parts beyond the third are ignored.
        Dim arParams() As String = params.Split({"*~~*"}, StringSplitOptions.None)
        ' Fewer than two parts returns an empty DataSet without logging an error.
        If (arParams.Length < 2) Then Return New DataSet

        Dim dbName As String = arParams(0)
        Dim optionXml As String = arParams(1)
        Dim alternateConnectionString As String = If(arParams.Length > 2, arParams(2), Nothing)

        Return SaveOptionRecord(dbName, optionXml, alternateConnectionString)
    End Function

    Private Function SaveOptionRecord(ByVal dbName As String, ByVal optionXml As String, Optional alternateConnectionString As String = Nothing) As DataSet
        'Save Company Option XMLS to MIOPTN for this DB

        Const DefaultDBName As String = "MISBMM64"
        If String.IsNullOrEmpty(dbName) Then dbName = DefaultDBName

        Dim sqlparams(1) As SqlClient.SqlParameter
        ' The orgId parameter is limited to 12 characters, matching the orgId filter used when
        ' reading the record.
        sqlparams(0) = New SqlClient.SqlParameter("@orgId", SqlDbType.NVarChar, 12) With {.Value = dbName}
        sqlparams(1) = New SqlClient.SqlParameter("@optXml", SqlDbType.NText) With {.Value = optionXml}
        Dim cmdText As String = "UPDATE MIOPTN SET optXml = @optXml WHERE orgId = @orgId; "
        ' A result of -1 from ExecuteNonQuery is treated as failure and logged.
        If Me(dbName, alternateConnectionString, "").ExecuteNonQuery(cmdText, CommandType.Text, CType(sqlparams, IDbDataParameter()), 360, True, True, True) = -1 Then
            Dim subjstring As String = String.Format("db: {0}", dbName)
            mErr.InsertErrRow(gErrLevels.Error, "MISrcDbManager", "SaveOptionRecord", subjstring, "Error when saving MIOPTN record for this company!", 0, Nothing)
        End If

        Dim ds As New DataSet
        ' The returned DataSet holds whatever mErr.errTable contains, including rows logged before
        ' this call.
        ds.Merge(mErr.errTable)

        Return ds

    End Function

    Private Function DropTable(ByVal params As String) As DataSet
        Dim ds As New DataSet
        ' Expects exactly "database|table", such as "Sales|OldOrders"; any other count of parts
        ' returns an empty DataSet.
        Dim arParams() As String = params.Split(CType("|", Char))
        If arParams.Length <> 2 Then Return ds
        Dim db As String = arParams(0)
        Dim table As String = arParams(1)

        DropTableAndProcs(db, table, Nothing)
        ' Errors from the drop reach the caller only through the merged error table.
        ds.Merge(mErr.errTable)
        Return ds
    End Function

End Class
End Namespace
