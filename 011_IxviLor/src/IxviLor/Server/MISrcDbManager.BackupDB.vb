Imports System.IO
Imports System.Threading
Imports IxviLor.DB
Imports IxviLor.Globals
Imports IxviLor.SharedGlobals.AzureUtilities

Namespace IxviLor.Server
Partial Public Class MISrcDbManager

    ''' <summary>
    ''' Backs up a company database; params "dbName[|connectionString]". A database on an Azure
    ''' server, or of a company that keeps its backups in Azure file storage, is exported to a
    ''' .bacpac on another thread, whose end GetRestoreStatus reports under "sessionID|dbName";
    ''' any other is backed up by its server to a .dat file. The file goes to the backup folder that
    ''' RestoreBackup reads, named as GetNextBackupFilename gives (dbName-0 to dbName-9).
    ''' </summary>
    Private Function BackupDB(ByVal params As String) As DataSet
        Dim wrkDs As New DataSet
        Dim param = params.Split("|"c)
        Dim dbName As String = param(0)
        Dim alternateConnectionString As String = If(param.Length > 1, param(1), IxviLorDBConfig.GetAlternateConnectionString(dbName))
        Try
            Dim azureSettings As AzureSettings = GetSettings(TryCast(GetOptionRecord(dbName, alternateConnectionString)?("optXml"), String))
            Dim backupDir As String = MISettings.GetValue(MISettings.SettingName.BackupDir, Nothing)
            If String.IsNullOrWhiteSpace(backupDir) Then backupDir = GetDBInstanceDir(True, alternateConnectionString)
            If DatabaseIsOnAzureServer(alternateConnectionString) OrElse azureSettings.UseAzureFileStorageAccount Then
                Dim fileName As String = Path.Combine(backupDir, GetNextBackupFilename(dbName, ".bacpac"))
                Dim masterConnectionString As String = IxviLorDBConn.getDbConn("master", True, alternateConnectionString, "").mConfig.connStr
                If Not (_backupRestore.InProgress.TryAdd(dbName, True) OrElse _backupRestore.InProgress.TryUpdate(dbName, True, False)) Then
                    mErr.InsertErrRow(1, "MISrcDbManager", "BackupDB", "", "A database backup or restore is already in progress.", 0, Nothing)
                Else
                    Dim backupThread As New Thread(Sub() BackupToBacpac(fileName, dbName, masterConnectionString, azureSettings))
                    backupThread.Start()
                End If
            Else
                Dim fileName As String = Path.Combine(backupDir, GetNextBackupFilename(dbName, ".dat"))
                Dim sqlParams() As SqlClient.SqlParameter = {New SqlClient.SqlParameter("@path", SqlDbType.NVarChar, 260) With {.Value = fileName}}
                Dim strSQL As String = String.Format("BACKUP DATABASE [{0}] TO DISK = @path WITH INIT; ", dbName.Replace("]", "]]"))
                Me("master", alternateConnectionString, "").ExecuteNonQuery(strSQL, CommandType.Text, sqlParams, 3600, True, True, True)
            End If
        Catch ex As Exception
            mErr.InsertErrRow(1, "MISrcDbManager", "BackupDB", String.Format("db: {0}", dbName), "", 0, ex.Message)
        End Try
        wrkDs.Merge(mErr.errTable)
        Return wrkDs
    End Function

    ''' <summary>
    ''' The database class of dbName, as GetDBClass gives it: the name SetLicenses, RawReadTable and
    ''' SQLExecute use.
    ''' </summary>
    Private ReadOnly Property MI_DBManager(ByVal dbName As String, Optional alternateConnectionString As String = Nothing, Optional processName As String = "") As DBBaseClass
        Get
            Return GetDBClass(dbName, alternateConnectionString, processName)
        End Get
    End Property

    ''' <summary>
    ''' The database class of dbName, as GetDBClass gives it: the name the alerts, currency rate and
    ''' query-licence operations use.
    ''' </summary>
    Private ReadOnly Property db(ByVal dbName As String, Optional alternateConnectionString As String = Nothing, Optional processName As String = "") As DBBaseClass
        Get
            Return GetDBClass(dbName, alternateConnectionString, processName)
        End Get
    End Property

End Class
End Namespace
