' Carries out several admin operations of MISrcDbManager: replacing licence rows, restarting the
' IIS services, reading a table or running SQL text a caller sends, reassigning user licences,
' looking up a table description and choosing the next backup file name. Parameters arrive packed
' in one string, split on commas or pipes, with the database name first. Failures inside the Try
' blocks are recorded as rows through mErr, and every method returning a DataSet merges
' mErr.errTable into it, so a caller reads results and recorded errors together. Licence work done
' by the Security classes first points the current session's orgId at the system database and
' restores it afterwards.
Imports System.Reflection
Imports System.Resources
Imports IxviLor.MIError

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Imports IxviLor.Globals
Imports IxviLor.Db

Namespace IxviLor.Server
Partial Public Class MISrcDbManager

    'holds my error handling object

    Private Function SetLicenses(ByVal params As String) As DataSet
        ' params holds the database name, a user, then one licence key per further item, all comma
        ' separated; for example "db,usr,K1,K2" gives two keys.
        Dim tDS As New DataSet
        'Note: this is for TESTING only! Real licensing must be applied at the install file level! 
        Dim tParams() As String = params.Split(",")
        If tParams.Length < 1 Then Return tDS
        Dim tDB As String = tParams(0)
        Dim tUser As String = If(tParams.Length > 1, tParams(1), Nothing)
        Dim tSQL As String
        Dim tSysUsers As New Hashtable   'letter indexes holding number of user licenses for system user assignable orgs
        ' For the system database only, each org's assignable system-user licence count is
        ' remembered before the rows are deleted, so it can be capped after the new keys are
        ' written; only the first row seen for an org is kept.
        If tDB = "MISBMM64" Then
            Dim tDT As DataTable
            tSQL = "SELECT * FROM MILICENSE"
            tDT = MI_DBManager(tDB, tUser, "").ExecuteQuery(gReturnType.tDataTable, tSQL, CommandType.Text, "MISYSTEM", Nothing, False, 5, 360, Nothing, Nothing, Nothing)
            For Each row As DataRow In tDT.Rows
                If row.Item("assignable") AndAlso row.Item("type") = gLicenseTypes.License_System_User AndAlso
                       Not tSysUsers.Contains(row.Item("orgId")) Then
                    tSysUsers.Add(row.Item("orgId"), row.Item("count"))
                End If
            Next
        End If
        'empty old Milicense
        Try
            ' All existing licence rows are removed; a failure is logged and the inserts below
            ' still run.
            tSQL = "DELETE MILICENSE"
            MI_DBManager(tDB, tUser, "").ExecuteNonQuery(tSQL, CommandType.Text, Nothing, 360, True, True, True)
        Catch ex As Exception
            Dim tInfo As String = "db: " & tDB
            mErr.InsertErrRow(1, "MISrcDbManager", "SetLicenses", tInfo, "", 0, ex.Message)
        End Try
        'generate script to set new licenses
        Dim tLicComm As New List(Of String)
        If tParams.Length > 2 Then
            Try
                For ix As Integer = 2 To tParams.Length - 1
                    Dim tLicKey As String = tParams(ix)
                    ' Each key becomes a row whose entry is its position in params (the first key
                    ' is 2), with an empty orgId and yesterday's date as expireDate; quotes in the
                    ' key are doubled.
                    tLicComm.Add(String.Format("INSERT MILICENSE (entry, [key], orgId, expireDate) VALUES ({0}, '{1}', '', '{2}'); ",
                                               ix, tLicKey.Replace("'", "''"), DateTime.Today.AddDays(-1).ToString("yyyyMMdd")))
                Next
                ' The inserts go as one batch, so a failure is logged as a single error row.
                MI_DBManager(tDB, tUser, "").ExecuteNonQuery(tLicComm, False, Nothing, 360, True, True, True)
            Catch ex As Exception
                Dim tInfo As String = "db: " & tDB
                mErr.InsertErrRow(1, "MISrcDbManager", "SetLicenses", tInfo, "", 0, ex.Message)
            End Try
        End If
        'if MISBMM64 is supported, reduce sysusers licenses to previous count if over limit
        If tDB = "MISBMM64" AndAlso tSysUsers.Count > 0 Then
            ' LocalUserValidate is built while the session points at the system database; any
            ' exception it throws is discarded and the caller's orgId is put back.
            Dim tCurOrg As String = MISession.getCurrentSession().sOrgId
            MISession.getCurrentSession().sOrgId = "MISBMM64"
            Try
                Dim tLv As New Security.LocalUserValidate
            Catch ex As Exception

            End Try
            MISession.getCurrentSession().sOrgId = tCurOrg
            ' The system-user limit is the count on the system database's own type 1 row; when no
            ' row is found the limit stays 0.
            tSQL = String.Format("SELECT count FROM MILICENSE WHERE orgId = '{0}' AND type = 1", "MISBMM64")
            Dim tCount As Object = MI_DBManager("MISBMM64", Nothing, "").ExecuteQuery(gReturnType.tScalar, tSQL, CommandType.Text, "MISYSTEM", Nothing, False, 5, 360, Nothing, Nothing, Nothing)
            Dim tMaxCount As Integer = 0
            If tCount IsNot Nothing Then tMaxCount = tCount
            Dim tCumCount As Integer = 0
            Dim tHTLic As New Hashtable
            ' Orgs keep their remembered counts in Hashtable order until the running total would
            ' pass the limit; the org that crosses it gets only what remains and is logged, and
            ' every later org with a positive count gets 0. Example: limit 10 and counts A=6, B=7,
            ' C=3 in that order give A 6, B 4, C 0.
            For Each tKey As String In tSysUsers.Keys
                If tSysUsers(tKey) > 0 AndAlso (tSysUsers(tKey) + tCumCount) > tMaxCount Then
                    'need to reduce user licenses for this org 
                    tHTLic.Add(tKey, tMaxCount - tCumCount)
                    tCumCount = tMaxCount
                    mErr.InsertErrRow(3, "MISrcDbManager", "SetLicenses", "db: " & tKey, "",
                                      0, "System users licenses reduced! Users for " & tKey & " limited to " & tHTLic(tKey).ToString)
                Else
                    tHTLic.Add(tKey, tSysUsers(tKey))
                    tCumCount += tSysUsers(tKey)
                End If
            Next
            If tHTLic.Count > 0 Then
                ' The command list is reused: the inserts are cleared and replaced by one UPDATE
                ' per org, sent as one batch.
                tLicComm.Clear()
                For Each tKey As String In tHTLic.Keys
                    Dim tNewLic As String = tKey
                    tLicComm.Add(String.Format("UPDATE MILICENSE SET count = {0} WHERE orgId = '{1}' AND type = 1; ", tHTLic(tNewLic), tNewLic.Replace("'", "''")))
                Next
                Try
                    MI_DBManager("MISBMM64", Nothing, "").ExecuteNonQuery(tLicComm, False, Nothing, 360, True, True, True)
                Catch ex As Exception
                    Dim tInfo As String = "db: MISBMM64"
                    mErr.InsertErrRow(1, "MISrcDbManager", "SetLicenses", tInfo, "", 0, ex.Message)
                End Try
            End If
            ' AssignUserLicenses is built the same way, with the session on the system database
            ' and its exceptions ignored.
            MISession.getCurrentSession().sOrgId = "MISBMM64"
            Try
                Dim tL As New Security.AssignUserLicenses
            Catch ex As Exception

            End Try
            MISession.getCurrentSession().sOrgId = tCurOrg
        End If
        tDS.Merge(mErr.errTable)
        Return tDS
    End Function

    ''' <summary>
    ''' Stops the IIS admin service and then starts W3SVC; an exception from either is logged rather
    ''' than thrown.
    ''' </summary>
    Private Function ResetWebServices() As DataSet
        Dim tDS As New DataSet
        Try
            StopWebServices()
            StartWebServices()
        Catch ex As Exception
            mErr.InsertErrRow(1, "MISrcDbManager", "ResetWebServices", "", "", 0, ex.Message)
        End Try
        tDS.Merge(mErr.errTable)
        Return tDS
    End Function

    ''' <summary>
    ''' Only a running service is stopped, and WaitForStatus with no timeout blocks until it reports
    ''' Stopped.
    ''' </summary>
    Private Sub StopWebServices()
        Dim scIisAdmin As New ServiceProcess.ServiceController("IISADMIN")
        If scIisAdmin.Status = ServiceProcess.ServiceControllerStatus.Running Then
            scIisAdmin.Stop()
            scIisAdmin.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped)
        End If
    End Sub

    ''' <summary>
    ''' Only a stopped service is started; any other state, a pending one included, is left as it
    ''' is.
    ''' </summary>
    Private Sub StartWebServices()
        Dim scW3Svc As New ServiceProcess.ServiceController("W3SVC")
        If scW3Svc.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
            scW3Svc.Start()
            scW3Svc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running)
        End If
    End Sub

    ''' <summary>
    ''' param is the database, then a WHERE clause, then the table name; for example "ORG1,id &gt;
    ''' 5,MIUSER" runs SELECT * FROM MIUSER WHERE id &gt; 5 on ORG1, and "ORG1,,MIUSER" reads the
    ''' whole table.
    ''' </summary>
    Private Function RawReadTable(ByVal param As String) As DataSet
        Dim tDS As New DataSet
        Dim tParams As String() = param.Split(",")
        If tParams.Length < 3 Then Return tDS
        Dim tDB As String = tParams(0)
        ' Every item between the first and the last is rejoined with commas, so commas inside the
        ' clause survive the split.
        Dim tWhere As String = String.Join(",", tParams, 1, tParams.Length - 2)
        Dim tTable As String = tParams(tParams.Length - 1)
        Dim tSQL = "SELECT * FROM " & tTable
        If tWhere.Length > 0 Then tSQL = tSQL & " WHERE " & tWhere
        Dim NewTable As DataTable = MI_DBManager(tDB, Nothing, "").ExecuteQuery(gReturnType.tDataTable, tSQL, CommandType.Text, tTable, Nothing, False,
                                                                   5, 360, Nothing, Nothing, Nothing)
        ' A Nothing result from the query is logged as the table not being found.
        If NewTable Is Nothing Then
            Dim tInfo As String = "db: MISBMM64"
            mErr.InsertErrRow(1, "MISrcDbManager", "RawTableRead", tInfo, "Table " & tTable & " not found!", 0, Nothing)
        Else
            tDS.Merge(NewTable)
        End If
        tDS.Merge(mErr.errTable)
        Return tDS
    End Function

    ''' <summary>
    ''' Builds AssignUserLicenses with the session's orgId set to the system database, logging any
    ''' failure, then restores the caller's orgId.
    ''' </summary>
    Private Function UpdateUserLicenses() As DataSet
        Dim tDS As New DataSet
        Dim tCurOrg As String = MISession.getCurrentSession().sOrgId
        MISession.getCurrentSession().sOrgId = "MISBMM64"
        Try
            Dim tLic As New Security.AssignUserLicenses
        Catch ex As Exception
            Dim tInfo As String = "db: MISBMM64"
            mErr.InsertErrRow(1, "MISrcDbManager", "UpdateUserLicenses", tInfo, ex.Message, 0, Nothing)
        End Try
        MISession.getCurrentSession().sOrgId = tCurOrg
        tDS.Merge(mErr.errTable)
        Return tDS
    End Function

    ''' <summary>
    ''' Looks the description up in the resources of the mLangDll assembly under the table name in
    ''' lower case; with sansS the key gets the suffix SansS and falls back to the plain key when
    ''' that yields nothing or an empty string.
    ''' </summary>
    Private Function GetTableDesc(ByVal tblName As String, Optional ByVal sansS As Boolean = False) As String
        Dim tAssembly As Assembly = Assembly.Load(mLangDll)
        Dim rm As ResourceManager
        Dim ref As String = mLangDll & "." & tblName
        Try
            rm = New ResourceManager(ref, tAssembly)
        Catch
            Throw New Exception("Problem accessing " & ref)
        End Try
        Dim lookUp As String
        If sansS Then lookUp = tblName.ToLower() & "SansS" Else lookUp = tblName.ToLower
        Dim ret As String = rm.GetString(lookUp)
        If sansS And (ret = "") Then ret = rm.GetString(tblName.ToLower)
        Return ret
    End Function

    ''' <summary>
    ''' param is db|user|sql with an optional fourth item; the SQL runs as a non-query unless that
    ''' item is "1", which returns its result as a DataSet in table ReturnData. The SQL text cannot
    ''' contain a pipe, since the split would cut it.
    ''' </summary>
    Private Function SQLExecute(ByVal param As String) As DataSet
        Dim tDS As New DataSet
        Dim tParams As String() = param.Split("|")
        If tParams.Length < 3 Then Return tDS
        Dim tDB As String = tParams(0)
        Dim tUser As String = If(tParams.Length > 1, tParams(1), Nothing)
        'with more than 3 params we execute the sql sans the third param which is the return type
        Try
            Dim tSQL As String = tParams(2)
            If tParams.Length = 3 Then
                MI_DBManager(tDB, tUser, "").ExecuteNonQuery(tSQL, CommandType.Text, Nothing, 360, True, True, True)
            Else
                If tParams(3) = "1" Then
                    tDS = CType(MI_DBManager(tDB, tUser, "").ExecuteQuery(gReturnType.tDataSet, tSQL, CommandType.Text, "ReturnData", Nothing, False, 5, 360, Nothing, Nothing, Nothing), DataSet)
                Else
                    MI_DBManager(tDB, tUser, "").ExecuteNonQuery(tSQL, CommandType.Text, Nothing, 360, True, True, True)
                End If
            End If
        Catch ex As Exception
            Dim tInfo As String = "db: " & tDB
            mErr.InsertErrRow(1, "MISrcDbManager", "SQLExecute", tInfo, "", 0, ex.Message)
        End Try
        ' An empty DataSet replaces a Nothing query result so the errors can still be merged.
        If tDS Is Nothing Then tDS = New DataSet
        tDS.Merge(mErr.errTable)
        Return tDS
    End Function

    ''' <summary>
    ''' Backup names are ORG-N plus the extension, with N from 0 to 9. With ten or more matching
    ''' backups the oldest is reused; otherwise the search starts at the number of matches and
    ''' returns the first unused name. Example: ORG-0.bak and ORG-1.bak exist, so ORG-2.bak is tried
    ''' first and returned.
    ''' </summary>
    Private Function GetNextBackupFilename(ByVal orgId As String, ByVal fileExtension As String) As String
        Dim BUs As DataSet = GetBackups(orgId)
        Dim numberOfBackups = 0
        Dim oldestDate As DateTime = DateTime.MaxValue
        Dim oldestBackupName As String = ""

        ' The backslash escapes the first character of fileExtension, expected to be a dot; the
        ' pattern is unanchored and ignores case.
        Dim backupNameExpr As New Regex($"{orgId.ToUpper}-[0-9]\{fileExtension}", RegexOptions.IgnoreCase)
        ' GetBackups must give a BackupInfo table with name and date columns.
        For Each backupInfo In From backupEntry In BUs.Tables("BackupInfo") Where backupNameExpr.IsMatch(backupEntry.Field(Of String)("name"))
            numberOfBackups += 1
            If CType(backupInfo("date"), DateTime) < oldestDate Then
                oldestDate = CDate(backupInfo("date"))
                oldestBackupName = backupInfo("name")
            End If
        Next
        If numberOfBackups >= 10 Then Return oldestBackupName
        ' Verify that NOT a current name.
        Dim backupFilename As String
        Dim foundExisting As Boolean
        Do
            backupFilename = $"{orgId}-{numberOfBackups}{fileExtension}"
            ' Each candidate is checked against every name in BackupInfo.
            foundExisting = Aggregate backupEntry In BUs.Tables("BackupInfo") Into Any(backupEntry.Field(Of String)("name") = backupFilename)

            numberOfBackups += 1
            ' The counter wraps after 9, so the try after ORG-9 is ORG-0.
            If numberOfBackups > 9 Then numberOfBackups = 0
        Loop While foundExisting
        Return backupFilename
    End Function


End Class


End Namespace
