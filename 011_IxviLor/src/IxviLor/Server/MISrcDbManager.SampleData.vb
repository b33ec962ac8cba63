Imports System.Data
Imports System.Data.SqlClient
Imports IxviLor.Utilities
Imports IxviLor.Globals
Imports IxviLor.MIError
Imports IxviLor.SharedGlobals

Namespace IxviLor.Server
Partial Public Class MISrcDbManager

    ''' <summary>
    ''' Builds an "OnlineUsers" table from "org|user" name entries: with no dbName it reads every
    ''' name, otherwise it reads that org's names and keeps only entries whose org part equals
    ''' dbName. The shared error table from MIError.getmError is merged in beside it.
    ''' </summary>
    Private Function GetLoggedInUsers(ByVal dbName As String) As DataSet
        Dim ds As New DataSet
        Dim err As MIError = MIError.getmError
        Dim strList() As String
        If dbName Is Nothing Then
            strList = ReadNames()
        Else
            strList = ReadOrgNames(dbName)
        End If
        Dim dt As New DataTable
        dt.TableName = "OnlineUsers"
        dt.Columns.Add("orgId", GetType(String), "")
        dt.Columns.Add("userId", GetType(String), "")
        ' A Nothing or empty name list still returns the OnlineUsers table with its two columns
        ' and no rows.
        If Not strList Is Nothing AndAlso strList.Length > 0 Then
            Dim dr As DataRow
            For Each strItem As String In strList
                Dim a As String() = strItem.Split("|")
                ' Only entries with exactly one pipe become rows; an entry such as "ORG|USER|X"
                ' splits into three parts and is dropped.
                If a.Length = 2 Then
                    ' True when no dbName was given, or when the entry's org part equals dbName.
                    If dbName Is Nothing Or (Not dbName Is Nothing AndAlso dbName = a(0)) Then
                        dr = dt.NewRow
                        dr("orgId") = a(0)
                        dr("userId") = a(1)
                        dt.Rows.Add(dr)
                    End If
                End If
            Next
        End If
        ds.Merge(dt)
        ds.Merge(err.errTable)
        Return ds
    End Function

    ''' <summary>
    ''' Loads sample data into specified database.
    ''' </summary>
    ''' <param name="params">Pipe-separated list of parameters as follows: db|alternateConnection|newBaseDate|table1|table2...
    '''                      If no tables are listed and newBaseDate is given, the sample dates are offset relative to newBaseDate
    '''                      and the organization information is updated.
    ''' </param>
    ''' <remarks>If tables are specified in param, only those tables will be loaded otherwise all; 
    ''' super views are excluded.</remarks>
    Private Function LoadSampleData(ByVal params As String) As DataSet
        Dim ds As New DataSet
        Dim tableList() As String
        Dim alterDb As Boolean = True
        Dim targetDb As String
        Dim newBaseDate As String = Nothing
        ' For example, "DB1|conn|base|MIITEM|MIILOC" gives target DB1, alternate connection
        ' "conn", base date "base" and the two tables MIITEM and MIILOC.
        Dim par() As String = params.Split("|")
        targetDb = par(0)
        ' A missing or blank third part leaves newBaseDate as Nothing, so no date offsetting
        ' happens later.
        If par.Length > 2 AndAlso par(2).Trim.Length > 0 Then
            newBaseDate = par(2)
        End If
        ' Listing any table switches off the later date offset and company update, so those run
        ' only for a full load.
        If par.Length > 3 Then
            alterDb = False
            ' ReDim takes the upper bound, so five parts give bound 1 and two slots for the two
            ' table names.
            ReDim tableList(par.Length - 4)
            For k As Integer = 3 To par.Length - 1
                tableList(k - 3) = par(k)
            Next
        Else
            ' With no tables listed, every gTables name is used; super views are filtered out in
            ' the loop below.
            tableList = System.Enum.GetNames(GetType(gTables))
        End If
        Dim strProcId As String = "AdminService" & CType(AdminService.asLoadSampleData, Integer).ToString
        ' This "org|user|procId" key identifies the run to MIProcessManager for registration,
        ' progress, cancel checks and removal at the end.
        Dim userId As String = MISession.getCurrentSession.sOrgId.Trim & "|" & MISession.getCurrentSession.sUserId.Trim & "|" & strProcId.Trim

        ' Clears errors left in the shared table so the returned DataSet holds only this run's
        ' errors.
        MIError.getmError.errTable.Clear()
        ' If the process manager will not register the key, the method returns an error row
        ' without loading anything.
        If Not MIProcessManager.AddName(userId) Then
            mErr.InsertErrRow(gErrLevel.glSystemERR, "MISrcDbManager", "DoAdminService", "", "err.cannotStartNewProcess")
            ds.Merge(mErr.errTable)
            Return ds
        End If

        ' The second part, when present, is passed with targetDb to every database call as the
        ' alternate connection.
        Dim useSuper As String = If(par.Length > 1, par(1), Nothing)
        Dim i As Integer = 0
        For Each tbl As String In tableList
            ' A name is loaded only if it is a gTables member and not also a gSuperViews member;
            ' any other name is skipped and not counted in i.
            Dim useIt = System.Enum.IsDefined(GetType(gTables), tbl)
            For Each suptbl As String In System.Enum.GetNames(GetType(gSuperViews))
                If tbl = suptbl Then
                    useIt = False
                    Exit For
                End If
            Next
            If useIt Then
                i = i + 1
                ' The divisor counts every listed name, including skipped ones. With 4 names and 1
                ' skipped, the three loaded tables report 25, 50 and 75 percent.
                Dim pctComp As Integer = System.Math.Ceiling(i * 100 / tableList.Length)
                Dim updateTxt As String = GetTableDesc(tbl, False)
                RaiseEvent progressUpdate(updateTxt, pctComp)
                ' A False status is treated as cancellation: the method returns at once with the
                ' error table, and the tables not yet reached stay unloaded.
                If Not MIProcessManager.UpdateStatus(userId, pctComp, updateTxt) Then
                    mErr.InsertErrRow(gErrLevel.glSystemERR, "MISrcDbManager", "DoAdminService", "", "err.loadSampDataCanceled")
                    ds.Merge(mErr.errTable)
                    Return ds
                End If
                Try
                    'Load sample data into new database
                    Dim expCmdList As ArrayList = MISampleData.Utils.GetInsertData(tbl)
                    If Not expCmdList Is Nothing Then
                        Dim delCmd As String
                        ' Only MIACCT is emptied first. Rows in other tables are kept, and the new
                        ' rows are added to them.
                        If tbl = "MIACCT" Then
                            delCmd = "DELETE FROM MIACCT" 'cannot delete from views which MIGACCT is
                            Me(targetDb, useSuper).ExecuteNonQuery(delCmd, CommandType.Text)
                        End If
                        'Execute insert commands to add data
                        Dim dt As DataTable = Me(targetDb, useSuper).ExecuteQuery(gReturnType.DataTable, "EXEC sp_columns " & tbl, CommandType.Text, tbl)
                        Dim insList As New List(Of String)
                        For Each insCmd As String In expCmdList
                            ' Each exported row is one semicolon-separated string of values, so a
                            ' value containing a semicolon would shift every later column.
                            Dim vals() As String = insCmd.Split(";"c)
                            ' isFirst decides whether a comma goes before the next value and
                            ' column name. Skipped columns leave it unchanged, so skipping the
                            ' first column still gives a valid list.
                            Dim isFirst As Boolean = True
                            insCmd = ""
                            Dim fldCmd As String = ""
                            For j = 0 To dt.Rows.Count - 1
                                Dim val As Object = dt.Rows(j).Item("TYPE_NAME")
                                ' Text columns are quoted, and embedded single quotes are doubled
                                ' so the value stays one SQL string literal.
                                If val = "nvarchar" OrElse val = "varchar" OrElse val = "char" OrElse val = "text" Then
                                    If Not isFirst Then insCmd &= ", "
                                    If vals(j).IndexOf("'") > -1 Then
                                        Dim a As String() = vals(j).Split(CType("'", Char))
                                        vals(j) = String.Join("''", a)
                                    End If
                                    ' An empty value becomes NULL only in a nullable column. A
                                    ' non-nullable text column gets an empty string.
                                    If dt.Rows(j).Item("IS_NULLABLE") = "YES" AndAlso vals(j).Length = 0 Then
                                        insCmd &= "NULL"
                                    Else
                                        insCmd &= "'" & vals(j) & "'"
                                    End If
                                    If Not isFirst Then fldCmd &= ", "
                                    fldCmd &= dt.Rows(j).Item("COLUMN_NAME")
                                ElseIf val = "datetime" Then
                                    If vals(j).IndexOf("'") > -1 Then
                                        Dim a As String() = vals(j).Split(CType("'", Char))
                                        vals(j) = String.Join("''", a)
                                    End If
                                    ' Checked after quote doubling; a date column holding this
                                    ' marker contributes neither a value nor a column name.
                                    If vals(j) = "COMPUTED_DATE" Then Continue For 'this column not exported.
                                    If Not isFirst Then insCmd &= ", "
                                    If dt.Rows(j).Item("IS_NULLABLE") = "YES" AndAlso vals(j).Length = 0 Then
                                        insCmd &= "NULL"
                                    Else
                                        insCmd &= "'" & vals(j) & "'"
                                    End If
                                    If Not isFirst Then fldCmd &= ", "
                                    fldCmd &= dt.Rows(j).Item("COLUMN_NAME")
                                ElseIf val = "timestamp" OrElse val = "rowversion" Then
                                    'cannot insert into timestamp column
                                    Continue For
                                ElseIf val = "binary" Then
                                    ' Binary values are written as unquoted hexadecimal literals
                                    ' with a 0x prefix.
                                    If Not isFirst Then insCmd &= ", "
                                    insCmd &= "0x" & vals(j)
                                    If Not isFirst Then fldCmd &= ", "
                                    fldCmd &= dt.Rows(j).Item("COLUMN_NAME")
                                Else
                                    ' Numeric and other types are inserted unquoted as written; a
                                    ' blank value becomes DEFAULT, so the column's default
                                    ' applies.
                                    If Not isFirst Then insCmd &= ", "
                                    If vals(j).Trim.Length = 0 Then
                                        insCmd &= "DEFAULT"
                                    Else
                                        insCmd &= vals(j)
                                    End If
                                    If Not isFirst Then fldCmd &= ", "
                                    fldCmd &= dt.Rows(j).Item("COLUMN_NAME")
                                End If
                                If isFirst Then isFirst = False
                            Next
                            ' For example, columns itemId (nvarchar) and qty (decimal) with the
                            ' row "A'1;5" give INSERT MIITEM (itemId, qty) VALUES ('A''1', 5);
                            insList.Add(String.Format("INSERT {0} ({1}) VALUES ({2}); ", tbl, fldCmd, insCmd))
                        Next
                        ' All inserts for one table are sent together in one call after the whole
                        ' row list is built.
                        Me(targetDb, useSuper).ExecuteNonQuery(insList)
                    End If
                Catch exIns As Exception
                    Dim DescITem As String = "db: " & targetDb
                    mErr.InsertErrRow(gErrLevel.glUSERERR, "MISrcDbManager", "LoadSampleData", DescITem, "", 0, exIns.Message)
                End Try
            End If
        Next
        'update org information
        If alterDb Then
            ' The offset runs before the company record update and uses the same process key, so
            ' its progress and cancel checks apply to this run.
            If Not newBaseDate Is Nothing Then
                OffsetSampleDates(userId, targetDb, newBaseDate, useSuper)
            End If
            ' The fixed company details are written only to the MIOPTN row with orgId 'MISAMPCO'.
            Dim updCmd As String = "UPDATE MIOPTN SET homeCur = 'USD', "
            updCmd &= " coName = 'Sample Company Inc.', adr1 = '100 Sample Street', city = 'Springfield'"
            updCmd &= ", state = 'Ohio', zip = '12345', country = 'USA', phone = '5555550100', contactName = 'Jane Doe', contactEmail = 'sales@samplecompany.example'"
            updCmd &= ", bomRevSw = 1, jobTrackSw = 1, binTrackSw = 0, qDec = 1, mDec = 3, tDec = 2"
            updCmd &= ", poIdInc = 1, woIdInc = 1, moIdInc = 1, lotIdInc = 1, srlIdInc = 1"
            updCmd &= " WHERE orgId = 'MISAMPCO'"
            Try
                Me(targetDb, useSuper).ExecuteNonQuery(updCmd, CommandType.Text)
            Catch exIns As Exception
                Dim DescITem As String = "db: " & targetDb
                mErr.InsertErrRow(gErrLevel.glUSERERR, "MISrcDbManager", "LoadSampleData", DescITem, "", 0, exIns.Message)
            End Try
        End If
        ' Marks the run cancelled and then removes its key, so a later load for the same org, user
        ' and process can register again.
        MIProcessManager.SetProcessCanceled(userId)
        MIProcessManager.DeleteName(userId)
        ds.Merge(mErr.errTable)
        Return ds
    End Function

    ''' <summary>
    ''' Moves sample dates forward to newBaseDate. Each entry is
    ''' "TABLE&gt;keyField[,secondField[,dayOffset]]". Key dates before the base are set to the
    ''' base, and a second field keeps its day distance from the key. For example, a key 10 days
    ''' before the base with a second field 5 days after the key ends as base and base plus 5. The
    ''' first group holds datetime columns; the second holds dates stored as nvarchar(8) text in
    ''' style 112.
    ''' </summary>
    Private Sub OffsetSampleDates(ByVal strProcId As String, ByVal companyDbName As String, ByVal newBaseDate As String, ByVal alternateConnectionString As String)
        ' The base date is embedded in SQL literals, so its quotes are doubled here.
        If newBaseDate IsNot Nothing Then newBaseDate = newBaseDate.Replace("'", "''")
        Dim dateTables(2) As String 'then same tbl dates must be updated as well
        dateTables(0) = "MIPOH>maintDt"
        dateTables(1) = "MIWOH>lstMaintDt" 'MIWOH - Work order
        dateTables(2) = "MIACST>lstMaintDt"
        Dim otherTables(18) As String
        otherTables(0) = "MIITEM>lstUseDate" 'note if one field then leave no comma
        otherTables(1) = "MIITEM>lstPIDate"
        otherTables(2) = "MIILOC>lstUseDate"
        otherTables(3) = "MIILOC>lstPIDate"
        otherTables(4) = "MISUPL>ordLstDate"
        otherTables(5) = "MIQSUP>ordLstDate"
        otherTables(6) = "MISLNH>createDate"
        otherTables(7) = "MITOOL>maintDueDate"
        otherTables(8) = "MITOOL>exprDate"
        otherTables(9) = "MITOOL>lstUseDate"
        otherTables(10) = "MITOOL>recupDate"
        otherTables(11) = "MIPOH>ordDate"
        otherTables(12) = "MIPOD>initDueDate"
        otherTables(13) = "MIPOD>realDueDate"
        otherTables(14) = "MIPOD>promisedDate"
        otherTables(15) = "MIPOD>lastRecvDate"
        otherTables(16) = "MIWOH>releaseDate"
        otherTables(17) = "MIWOD>initStartDate,initEndDate" 'comma separated dates relative to same date
        otherTables(18) = "MIWOD>realStartDate,realEndDate"
        Dim monitor As Integer = 0
        Dim baseText As String
        Dim newDayOff As Integer = 0


        Dim cmdList As New List(Of String)
        ' All commands are only collected in this loop and run together after both loops; a cancel
        ' exits before any of them runs.
        For Each dateTable As String In dateTables
            Dim compMonitor As Boolean = False
            Dim par() As String = dateTable.Split(">"c)
            Dim tblName As String = par(0)
            par = par(1).Split(","c)
            Dim secName As String = Nothing
            Dim keyFieldName As String = par(0)
            If par.Length > 1 Then
                secName = par(1) 'used in OrdDate, this datetime comes into calculation as well, otherwise parameter check
            End If
            If par.Length > 2 Then
                ' A third part fixes the second field at base plus that many days instead of
                ' keeping its distance from the key.
                newDayOff = Integer.Parse(par(2))
                compMonitor = True
            End If
            monitor = monitor + 1
            ' With three entries, progress reports 34, 67 and 100 percent.
            Dim pctComp As Integer = System.Math.Ceiling(monitor * 100 / dateTables.Length)
            baseText = "Offsetting dates for " & GetTableDesc(tblName, False)
            RaiseEvent progressUpdate(baseText, pctComp)
            If Not MIProcessManager.UpdateStatus(strProcId, pctComp, baseText) Then
                mErr.InsertErrRow(gErrLevel.glSystemERR, "MISrcDbManager", "DoAdminService", "", "err.loadSampDataCanceled")
                Exit Sub
            End If
            If Not secName Is Nothing Then
                Dim cmd1 As String
                If compMonitor Then
                    cmd1 = String.Format("UPDATE {0} SET {1} = DATEADD(day, {2}, '{3}')", tblName, secName, newDayOff, newBaseDate)
                Else
                    cmd1 = String.Format("UPDATE {0} SET {1} = DATEADD(day, DATEDIFF(day, {2}, {3}), '{4}')", tblName, secName, keyFieldName, secName, newBaseDate)
                End If
                ' The second field is recomputed first, while the key still holds its old value.
                ' Moving this after the key update would make the distance zero.
                cmdList.Add(String.Format("{0} WHERE {1} IS NOT NULL AND {2} < '{3}' AND {4} IS NOT NULL", cmd1, keyFieldName, keyFieldName, newBaseDate, secName))
                ' With the default DATEFIRST setting, weekday 7 is Saturday and 1 is Sunday, so
                ' these two updates move such second-field dates to the following Monday. They
                ' apply to every non-null row, not only the rows just offset.
                cmdList.Add(String.Format("UPDATE {0} SET {1} = DATEADD(day, 2, {2}) 
                                          WHERE {3} IS NOT NULL AND DATEPART(weekday, {4}) = 7", tblName, secName, secName, secName, secName))
                cmdList.Add(String.Format("UPDATE {0} SET {1} = DATEADD(day, 1, {2}) 
                                          WHERE {3} IS NOT NULL AND DATEPART(weekday, {4}) = 1", tblName, secName, secName, secName, secName))
            End If
            ' Only key dates earlier than the base are replaced; later or null keys are left as
            ' they are.
            cmdList.Add(String.Format("UPDATE {0} SET {1} = '{2}' 
                                      WHERE {3} IS NOT NULL AND {4} < '{5}'", tblName, keyFieldName, newBaseDate, keyFieldName, keyFieldName, newBaseDate))
        Next
        'now other fields which are the same as key field(s) and move by same number of days
        monitor = 0
        ' Resets the offset so a value set in the first loop does not carry into this one.
        newDayOff = 0
        For Each dateTable As String In otherTables
            Dim compMonitor As Boolean = False
            Dim par() As String = dateTable.Split(">"c)
            Dim tblName As String = par(0)
            par = par(1).Split(","c)
            Dim secName As String = Nothing
            Dim keyFieldName As String = par(0)
            If par.Length > 1 Then
                secName = par(1) 'used in OrdDate, this datetime comes into calculation as well, otherwise parameter check
            End If
            If par.Length > 2 Then
                newDayOff = Integer.Parse(par(2))
                compMonitor = True
            End If
            monitor = monitor + 1
            ' With nineteen entries, each step adds about 5.3 percent; the first reports 6 and the
            ' last 100.
            Dim pctComp As Integer = System.Math.Ceiling(monitor * 100 / otherTables.Length)
            baseText = "Offsetting dates for " & GetTableDesc(tblName, False)
            RaiseEvent progressUpdate(baseText, pctComp)
            If Not MIProcessManager.UpdateStatus(strProcId, pctComp, baseText) Then
                mErr.InsertErrRow(gErrLevel.glSystemERR, "MISrcDbManager", "DoAdminService", "", "err.loadSampDataCanceled")
                Exit Sub
            End If
            If Not secName Is Nothing Then
                Dim cmd1 As String
                If compMonitor Then
                    cmd1 = String.Format("UPDATE {0} SET {1} = CONVERT(nvarchar(8), DATEADD(day, {2}, '{3}'), 112)", tblName, secName, newDayOff, newBaseDate)
                Else
                    cmd1 = String.Format("UPDATE {0} SET {1} = CONVERT(nvarchar(8), DATEADD(day, DATEDIFF(day, CONVERT(datetime,{2}), CONVERT(datetime,{3})), '{4}'), 112)", tblName, secName, keyFieldName, secName, newBaseDate)
                End If
                'Since using datetime as nvarchar with text conversion, must convert to datetime type for calculations then back to text 
                '("nvarchar(" & 8 & ")") - see SRCDETAB, field.ConvertToText
                cmdList.Add(String.Format("{0} WHERE {1} IS NOT NULL AND {2} < '{3}' AND {4} IS NOT NULL", cmd1, keyFieldName, keyFieldName, newBaseDate, secName))
                cmdList.Add(String.Format("UPDATE {0} SET {1} = CONVERT(nvarchar(8), DATEADD(day, 2,  CONVERT(datetime,{2})), 112) 
                                          WHERE {3} IS NOT NULL AND DATEPART(weekday, CONVERT(datetime,{4})) = 7", tblName, secName, secName, secName, secName))
                cmdList.Add(String.Format("UPDATE {0} SET {1} = CONVERT(nvarchar(8), DATEADD(day, 1, {2}), 112) 
                                          WHERE {3} IS NOT NULL AND DATEPART(weekday, {4}) = 1", tblName, secName, secName, secName, secName))
            End If
            cmdList.Add(String.Format("UPDATE {0} SET {1} = '{2}' 
                                      WHERE {3} IS NOT NULL AND {4} < '{5}'", tblName, keyFieldName, newBaseDate, keyFieldName, keyFieldName, newBaseDate))
        Next
        Try
            ' Every collected command goes in one call on the company database. An error is
            ' recorded as a user error and is not returned, because the caller's DataSet merges
            ' the error table.
            Me(companyDbName, alternateConnectionString).ExecuteNonQuery(cmdList)
        Catch exIns As Exception
            Dim DescITem As String = "db: " & companyDbName
            mErr.InsertErrRow(gErrLevel.glUSERERR, "MISrcDbManager", "OffsetSampleDates", DescITem, "", 0, exIns.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lists backup files from the local backup folder and, when the org's options enable it, from
    ''' Azure file storage. Both sources fill tables named BackupInfo with the same columns, so the
    ''' merge adds Azure rows to the same table.
    ''' </summary>
    Private Function GetBackups(ByVal orgId As String) As DataSet
        Dim ds As New DataSet
        Dim dt As New DataTable("BackupInfo")
        dt.Columns.Add(New DataColumn("name", GetType(String)))
        dt.Columns.Add(New DataColumn("size", GetType(Long)))
        dt.Columns.Add(New DataColumn("date", GetType(Date)))
        dt.Columns.Add(New DataColumn("location", GetType(gDatabaseFileStorageLocation)))
        ds.Tables.Add(dt)
        Try
            ' An empty or whitespace setting falls back to the database instance directory.
            Dim path As String = MISettings.GetValue(MISettings.SettingName.BackupDir)
            If String.IsNullOrWhiteSpace(path) Then path = GetDBInstanceDir(True, Nothing)
            ' Every file in the folder is listed, whatever its extension; the Azure list keeps
            ' only .bacpac files.
            If IO.Directory.Exists(path) Then
                For Each item As String In IO.Directory.GetFiles(path)
                    Dim fi As New IO.FileInfo(item)
                    Dim dr As DataRow = ds.Tables("BackupInfo").NewRow
                    dr.Item("name") = fi.Name
                    dr.Item("size") = fi.Length
                    dr.Item("date") = fi.LastWriteTime
                    dr.Item("location") = gDatabaseFileStorageLocation.Local
                    ds.Tables("BackupInfo").Rows.Add(dr)
                Next
            End If
            ' The Azure settings come from the optXml item of the org's option record; the ?.
            ' operator passes Nothing when no record is found.
            Dim azureSettings As AzureUtilities.AzureSettings = AzureUtilities.GetSettings(GetOptionRecord(orgId, Nothing)?.Item("optXml"))
            If azureSettings.UseAzureFileStorageAccount Then
                ds.Merge(GetAzureBackups(azureSettings)) ' Add any Azure file share files to the list.
            End If
        Catch ex As Exception
            ' Any failure, local or Azure, is recorded as one user error, and the rows gathered
            ' before it are still returned.
            mErr.InsertErrRow(gErrLevel.glUSERERR, "MISrcDbManager", "GetBackups", "db: master", "", 0, ex.Message)
        End Try
        ds.Merge(mErr.errTable)
        GetBackups = ds
    End Function

    ''' <summary>
    ''' Lists the .bacpac files in the configured Azure file share as BackupInfo rows marked Azure,
    ''' merging the shared error table into the result.
    ''' </summary>
    Private Function GetAzureBackups(ByVal azureSettings As AzureUtilities.AzureSettings) As DataSet
        Dim ds As New DataSet
        Dim dt As New DataTable("BackupInfo")
        dt.Columns.Add(New DataColumn("name", GetType(String)))
        dt.Columns.Add(New DataColumn("size", GetType(Long)))
        dt.Columns.Add(New DataColumn("date", GetType(Date)))
        dt.Columns.Add(New DataColumn("location", GetType(gDatabaseFileStorageLocation)))
        ds.Tables.Add(dt)
        Try
            Dim azureFiles As List(Of AzureUtilities.AzureCloudFile) = AzureUtilities.GetAzureStorageFiles(azureSettings.AzureFileStorageAccountName, azureSettings.AzureFileStorageAccountKey, azureSettings.AzureFileStorageAccountShareName)
            If azureFiles IsNot Nothing Then
                ' The extension check ignores case, so ".BACPAC" files are included and other
                ' files are skipped.
                For Each azureFile In azureFiles.Where(Function(file As AzureUtilities.AzureCloudFile) String.Equals(IO.Path.GetExtension(file.Name), ".bacpac", StringComparison.OrdinalIgnoreCase))
                    Dim dr As DataRow = ds.Tables("BackupInfo").NewRow
                    dr.Item("name") = azureFile.Name
                    dr.Item("size") = azureFile.Size
                    dr.Item("date") = azureFile.LastWriteTime
                    dr.Item("location") = gDatabaseFileStorageLocation.Azure
                    ds.Tables("BackupInfo").Rows.Add(dr)
                Next
            End If
        Catch ex As Exception
            ' A failure while listing leaves an empty BackupInfo table, or the rows already added,
            ' plus an error row.
            mErr.InsertErrRow(gErrLevel.glUSERERR, "MISrcDbManager", "GetAzureBackups", "", "Error while retrieving list of backup files from Azure file storage!", 0, ex.Message)
        End Try
        ds.Merge(mErr.errTable)
        GetAzureBackups = ds
    End Function

    ''' <summary>
    ''' Accepts "accountName,accountKey,shareName" and forwards them as settings to the other
    ''' overload.
    ''' </summary>
    Private Function GetAzureBackups(ByVal params As String) As DataSet
        Dim ds As New DataSet
        If params IsNot Nothing Then
            Dim strParams As String() = params.Split(",")
            ' Anything other than exactly three comma-separated parts, or a Nothing input, falls
            ' through to the error row below.
            If strParams.Length = 3 Then
                Dim azureSettings As AzureUtilities.AzureSettings = New AzureUtilities.AzureSettings With {
                         .AzureFileStorageAccountName = strParams(0),
                         .AzureFileStorageAccountKey = strParams(1),
                         .AzureFileStorageAccountShareName = strParams(2)
                    }
                Return GetAzureBackups(azureSettings)
            End If
        End If

        ' This path returns only the error table, with no BackupInfo table.
        mErr.InsertErrRow(gErrLevel.glUSERERR, "MISrcDbManager", "GetAzureBackups", "", "3 parameters must be supplied when retrieving list of backup files from Azure file storage: Account Name, Account Key, Account Share Name.", 0)
        ds.Merge(mErr.errTable)
        GetAzureBackups = ds
    End Function

End Class
End Namespace
