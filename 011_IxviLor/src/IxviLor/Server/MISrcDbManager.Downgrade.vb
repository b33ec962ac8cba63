Imports System.Data.SqlClient
Imports System.Xml

Imports IxviLor.DB
Imports IxviLor.Globals
Imports IxviLor.SharedGlobals
Imports IxviLor.Server.MISpecData

Namespace IxviLor.Server
    Partial Public Class MISrcDbManager
#Region "Class Data"

#End Region
#Region " Class Properties "
#End Region
#Region " Class Events "
#End Region
#Region "Private Functions"

        ''' <summary>
        ''' Moves dbName back from its current version to the ToVersion of the matching downgrade
        ''' script, then appends an entry to the version history in MIOPTN.optXml. Rows in the
        ''' returned DataSet's error table signal failure. In one case the DataSet returned is the
        ''' one InitTable produced.
        ''' </summary>
        Private Function DowngradeDB(ByVal dbName As String) As DataSet
            Dim sReturnDs As New DataSet
            Dim errObj As MIError = MIError.getmError
            Dim sLocalPName As String = "AdminService"
            Dim mPName As String = sLocalPName & ScriptTypes.DBDOWNGRADE
            Dim iCurPercentComplete As Double = 0
            ' Builds the process key as "orgId|userId|" plus the process name. MIProcessManager
            ' uses this key so that one user cannot run two downgrades at the same time.
            Dim sProcessName As String = MISession.getCurrentSession.sOrgId.Trim & "|" _
                                       & MISession.getCurrentSession.sUserId.Trim & "|" _
                                       & mPName.Trim
            Dim currentVersion As System.Version
            Dim levelCurrentVersion As System.Version
            Dim levelNewVersion As System.Version
            Dim dwgradeList As Generic.SortedList(Of Int32, VERSIONS.MIUpdateScript)
            Dim versionToDowngrade As System.Version
            Dim versionFound As Boolean
            Dim stepTotal As Int32
            Dim targetVersion As System.Version
            Dim perStepIncreaseno As Double
            Dim updateMsg As String
            Dim currentOptNode As String
            Dim newOptNode As String
            Dim xDoc As XmlDocument
            Dim xElemRoot As XmlElement
            Dim xElem As XmlElement
            Dim query As String
            Dim fkTables() As String
            Dim pkTables() As String
            Dim fkCols As String
            Dim pkCols As String
            Dim pkTable As String
            Dim fkTable As String
            Dim tables As String()
            Dim table As String
            Dim constraintString As String
            Dim constraintName As String

            ' Clears the shared error table so that the later checks on errTable.Rows.Count only
            ' react to errors raised during this run.
            MIError.getmError.errTable.Clear()

            ' AddName returns False when the key is already registered. The caller then gets a
            ' validation error, and nothing is touched.
            If Not MIProcessManager.AddName(sProcessName) Then
                Dim myError As String() = New String(-1) {}
                errObj.InsertErrRow(ErrorTypes.VALIDATION_ERR, "MISrcDbManager", "DoAdminService", "", "err.cannotStartNewProcess", myError)
                sReturnDs.Merge(errObj.errTable)
                Return sReturnDs
            End If
            ' report initial progress
            updateMsg = "Verifying version..."
            RaiseEvent progressUpdate(updateMsg, iCurPercentComplete)
            ' Update process status
            If Not MIProcessManager.UpdateStatus(sProcessName, iCurPercentComplete, updateMsg) Then
                sReturnDs.Merge(errObj.errTable)
                Return sReturnDs
            End If
            ' get the current db version
            Try
                query = "SELECT versVer FROM MIOPTN"
                ' Takes versVer from the first row of MIOPTN. A missing table, a missing row or a
                ' null value all throw and land in the Catch.
                currentOptNode = CStr(Me(dbName).ExecuteQuery(Globals.gReturnType.DataTable, query, CommandType.Text, gsOUTTBLNAME).Rows(0).Item("versVer"))
            Catch ex As Exception
                Dim tablename As String = "db: " & dbName
                errObj.InsertErrRow(ErrorTypes.MISC_GENERIC_ERR, "MISrcDbManager", "AddConstraint", tablename, "", 0, ex.Message)
                'report that the process has been canceled and reason why.
                MIProcessManager.SetProcessCanceled(sProcessName)
                ' Each failure from here on marks the process as canceled and removes its name
                ' before returning, so that a later attempt can register the same key again.
                MIProcessManager.DeleteName(sProcessName)
                sReturnDs.Merge(errObj.errTable)
                Return sReturnDs
            End Try

            currentVersion = New Version(currentOptNode)
            levelCurrentVersion = VERSIONS.LevelVersion(currentVersion)
            levelNewVersion = New Version(levelCurrentVersion.Major, levelCurrentVersion.Minor)
            levelNewVersion = VERSIONS.LevelVersion(levelNewVersion)
            If levelCurrentVersion <= levelNewVersion Then
                Dim tablename As String = "db: " & dbName
                errObj.InsertErrRow(ErrorTypes.VALIDATION_ERR, "MISrcDbManager", "AddConstraint", tablename, "Company Database is already the Base version!", 0)
                'report that the process has been canceled and reason why.
                MIProcessManager.SetProcessCanceled(sProcessName)
                MIProcessManager.DeleteName(sProcessName)
                sReturnDs.Merge(errObj.errTable)
                Return sReturnDs
            End If
            currentVersion = New Version(currentOptNode)
            ' The sorted list is enumerated in ascending Int32 key order. Both loops below rely on
            ' that order.
            dwgradeList = VERSIONS.GetDowngradeList(currentVersion, Nothing, False)
            'check to see if their version is even in the list (if not then it's already the lowest)
            versionToDowngrade = VERSIONS.LevelVersion(currentVersion)

            versionFound = False
            stepTotal = 0
            targetVersion = New Version()
            ' The first pass only counts progress steps for the first script whose FromVersion
            ' matches. Drop FK and create FK count one each, every comma-separated table counts
            ' one, and every command in SqlFile counts one. For example, DropTables "A,B",
            ' CreateTables "C", both FK fields set and 3 SQL commands give 1+2+1+1+3 = 8 steps.
            For Each item As KeyValuePair(Of Int32, VERSIONS.MIUpdateScript) In dwgradeList
                If item.Value.FromVersion = versionToDowngrade Then
                    versionFound = True
                    targetVersion = item.Value.ToVersion
                    ' count the steps
                    If Not String.IsNullOrEmpty(item.Value.DropFKConstraints) Then
                        stepTotal += 1
                    End If
                    If Not String.IsNullOrEmpty(item.Value.DropTables) Then
                        tables = Split(item.Value.DropTables, ",")
                        stepTotal += tables.Length
                    End If
                    If Not String.IsNullOrEmpty(item.Value.CreateTables) Then
                        tables = Split(item.Value.CreateTables, ",")
                        stepTotal += tables.Length
                    End If
                    If Not String.IsNullOrEmpty(item.Value.CreateFKConstraints) Then
                        stepTotal += 1
                    End If
                    If Not String.IsNullOrEmpty(item.Value.SqlFile) Then
                        Dim cmds() As String = DBScripts.Utils.GetCommands(item.Value.SqlFile)
                        If IsNothing(cmds) Then
                            ' When GetCommands returns Nothing, the downgrade is canceled before
                            ' any schema step runs.
                            Dim tableName As String = "db: " & dbName
                            errObj.InsertErrRow(ErrorTypes.MISC_GENERIC_ERR, "MISrcDbManager", "ConvertDB", tableName, _
                            "The SQL commands for this conversion could not be read.", 0)
                            MIProcessManager.SetProcessCanceled(sProcessName)
                            MIProcessManager.DeleteName(sProcessName)
                            sReturnDs.Merge(errObj.errTable)
                            Return sReturnDs
                        End If
                        stepTotal += cmds.Length
                    End If
                    Exit For
                End If
            Next

            ' No script starts at the leveled current version, so no downgrade path exists from
            ' it.
            If Not versionFound Then
                Dim tableName As String = "db: " & dbName
                errObj.InsertErrRow(ErrorTypes.MISC_GENERIC_ERR, "MISrcDbManager", "ConvertDB", tableName, _
                "The existing database version (" & currentOptNode & ") is not supported by this conversion. " _
                 & "Only the previous two versions can be converted. " _
                & "For more information, please contact IxviLor Technical Support.", 0)
                'report that the process has been canceled and reason why.                  
                MIProcessManager.SetProcessCanceled(sProcessName)
                MIProcessManager.DeleteName(sProcessName)
                sReturnDs.Merge(errObj.errTable)
                Return sReturnDs
            End If

            ' Each reported step adds an equal share of 100. With 8 counted steps, each adds 12.5.
            perStepIncreaseno = 100 / stepTotal

            ' The second pass runs the schema steps in a fixed order: drop FK, drop tables, create
            ' tables, add FK, then the SQL script. It leaves the loop after the SQL step, or right
            ' away when there is no SqlFile, so at most one script is applied.
            For Each item As KeyValuePair(Of Int32, VERSIONS.MIUpdateScript) In dwgradeList
                If item.Value.FromVersion <> versionToDowngrade Then
                    Exit For
                End If
                If Not String.IsNullOrEmpty(item.Value.DropFKConstraints) Then
                    iCurPercentComplete += perStepIncreaseno
                    updateMsg = "Removing constraints..."
                    RaiseEvent progressUpdate(updateMsg, iCurPercentComplete)
                    ' Update process status
                    If Not MIProcessManager.UpdateStatus(sProcessName, iCurPercentComplete, updateMsg) Then
                        sReturnDs.Merge(errObj.errTable)
                        Return sReturnDs
                    End If
                    fkTables = Split(item.Value.DropFKConstraints, ",")
                    ' DropFKConstraints is expected to hold exactly "PKTABLE,FKTABLE". Any other
                    ' number of parts still advances progress but drops nothing.
                    If fkTables.Length = 2 Then
                        pkTable = fkTables(0)
                        fkTable = fkTables(1)
                        pkTable = pkTable.Trim().ToUpper()
                        fkTable = fkTable.Trim().ToUpper()
                        Try
                            KillForeignKey(dbName, pkTable, fkTable)
                            If errObj.errTable.Rows.Count > 0 Then
                                MIProcessManager.SetProcessCanceled(sProcessName)
                                MIProcessManager.DeleteName(sProcessName)
                                sReturnDs.Merge(errObj.errTable)
                                Return sReturnDs
                            End If
                        Catch ex As Exception
                            Dim tablename As String = "db: " & dbName
                            errObj.InsertErrRow(ErrorTypes.MISC_GENERIC_ERR, "MISrcDbManager", "DropContraint", tablename, "", 0, ex.Message)
                            'report that the process has been canceled and reason why.
                            MIProcessManager.SetProcessCanceled(sProcessName)
                            MIProcessManager.DeleteName(sProcessName)
                            sReturnDs.Merge(errObj.errTable)
                            Return sReturnDs
                        End Try
                    End If
                End If
                ' drop tables
                If Not String.IsNullOrEmpty(item.Value.DropTables) Then
                    tables = Split(item.Value.DropTables, ",")
                    Try
                        ' Each table is reported and dropped one at a time. The error table is
                        ' checked after each drop so that the run stops at the first table that
                        ' fails.
                        For Each table In tables
                            iCurPercentComplete += perStepIncreaseno
                            updateMsg = "Dropping table " & table & "..."
                            RaiseEvent progressUpdate(updateMsg, iCurPercentComplete)
                            ' Update process status
                            If Not MIProcessManager.UpdateStatus(sProcessName, iCurPercentComplete, updateMsg) Then
                                sReturnDs.Merge(errObj.errTable)
                                Return sReturnDs
                            End If
                            ' Drops the table and its three pr_ procedures through the dbName
                            ' connection.
                            DropTableAndProcs(dbName, table)
                            If errObj.errTable.Rows.Count > 0 Then
                                MIProcessManager.SetProcessCanceled(sProcessName)
                                MIProcessManager.DeleteName(sProcessName)
                                sReturnDs.Merge(errObj.errTable)
                                Return sReturnDs
                            End If
                        Next
                    Catch ex As Exception
                        Dim tablename As String = "db: " & dbName
                        errObj.InsertErrRow(ErrorTypes.MISC_GENERIC_ERR, "MISrcDbManager", "DropTable", tablename, "", 0, ex.Message)
                        'report that the process has been canceled and reason why.
                        MIProcessManager.SetProcessCanceled(sProcessName)
                        MIProcessManager.DeleteName(sProcessName)
                        sReturnDs.Merge(errObj.errTable)
                        Return sReturnDs
                    End Try
                End If
                'create tables
                If Not String.IsNullOrEmpty(item.Value.CreateTables) Then
                    tables = Split(item.Value.CreateTables, ",")
                    For Each table In tables
                        iCurPercentComplete += perStepIncreaseno
                        updateMsg = "Creating table " & table & "..."
                        RaiseEvent progressUpdate(updateMsg, iCurPercentComplete)
                        ' Update process status
                        If Not MIProcessManager.UpdateStatus(sProcessName, iCurPercentComplete, updateMsg) Then
                            sReturnDs.Merge(errObj.errTable)
                            Return sReturnDs
                        End If
                        ' sReturnDs is replaced by InitTable's result for the "db|table" key. The
                        ' error check below reads its "Errors" table, and on failure that DataSet
                        ' is returned as it stands.
                        sReturnDs = Me.InitTable(dbName & "|" & table)

                        If sReturnDs.Tables("Errors").Rows.Count > 0 Then
                            MIProcessManager.SetProcessCanceled(sProcessName)
                            MIProcessManager.DeleteName(sProcessName)
                            Return sReturnDs
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(item.Value.CreateFKConstraints) Then
                    iCurPercentComplete += perStepIncreaseno
                    updateMsg = "Adding constraints..."
                    RaiseEvent progressUpdate(updateMsg, iCurPercentComplete)
                    ' Update process status
                    If Not MIProcessManager.UpdateStatus(sProcessName, iCurPercentComplete, updateMsg) Then
                        sReturnDs.Merge(errObj.errTable)
                        Return sReturnDs
                    End If
                    ' create foreign key constraint
                    fkTables = Split(item.Value.CreateFKConstraints, ";")
                    ' CreateFKConstraints is expected as "pkCols@pkTable;fkCols@fkTable". Both
                    ' column parts may list several comma-separated columns. Any other number of
                    ' ';' parts skips the constraint.
                    If fkTables.Length = 2 Then
                        pkTables = Split(fkTables(0).Trim, "@")
                        pkTable = pkTables(1)
                        pkCols = pkTables(0)
                        ' there may be more than one col to apply constraint to
                        fkTables = Split(fkTables(1).Trim(), "@")
                        fkTable = fkTables(1)
                        fkCols = fkTables(0)
                        Try
                            ' The constraint name joins the FK table, its columns, the PK table
                            ' and its columns with "__". For example, "A_ID@TA;A_ID,B_ID@TB" gives
                            ' FK__TB__A_ID__B_ID__TA__A_ID, and the statement adds it to TB
                            ' referencing TA(A_ID) with cascading delete and update.
                            constraintName = "FK__" & fkTable
                            For i As Integer = 0 To fkCols.Split(",").Length - 1
                                constraintName = constraintName & "__" & fkCols.Split(",")(i)
                            Next
                            constraintName = constraintName & "__" & pkTable
                            For i As Integer = 0 To pkCols.Split(",").Length - 1
                                constraintName = constraintName & "__" & pkCols.Split(",")(i)
                            Next
                            constraintString = "ALTER TABLE " & fkTable & " ADD CONSTRAINT " & constraintName & " FOREIGN KEY (" & fkCols & ") REFERENCES " & pkTable & "(" & pkCols & ") " _
                                                        & "ON DELETE CASCADE ON UPDATE CASCADE"
                            Me(dbName).ExecuteNonQuery(constraintString, CommandType.Text, Nothing, gnDefaultTimeOut, True, True, True)
                            If errObj.errTable.Rows.Count > 0 Then
                                MIProcessManager.SetProcessCanceled(sProcessName)
                                MIProcessManager.DeleteName(sProcessName)
                                sReturnDs.Merge(errObj.errTable)
                                Return sReturnDs
                            End If
                        Catch ex As Exception
                            Dim tablename As String = "db: " & dbName
                            errObj.InsertErrRow(ErrorTypes.MISC_GENERIC_ERR, "MISrcDbManager", "AddConstraint", tablename, "", 0, ex.Message)
                            'report that the process has been canceled and reason why.
                            MIProcessManager.SetProcessCanceled(sProcessName)
                            MIProcessManager.DeleteName(sProcessName)
                            sReturnDs.Merge(errObj.errTable)
                            Return sReturnDs
                        End Try
                    End If
                End If
                ' exec sql
                If String.IsNullOrEmpty(item.Value.SqlFile) Then
                    ' A script without SqlFile ends the pass here, after its schema steps.
                    Exit For
                End If
                Dim dataScripts() As String = DBScripts.Utils.GetCommands(item.Value.SqlFile)
                Try
                    iCurPercentComplete += perStepIncreaseno * dataScripts.Length
                    updateMsg = "Converting tables..."
                    RaiseEvent progressUpdate(updateMsg, iCurPercentComplete)
                    ' Update process status
                    If Not MIProcessManager.UpdateStatus(sProcessName, iCurPercentComplete, updateMsg) Then
                        sReturnDs.Merge(errObj.errTable)
                        Return sReturnDs
                    End If
                    ' All commands from the SQL file go to ExecuteNonQuery as one list. The SQL
                    ' step advances progress by one share per command, matching the count.
                    Me(dbName).ExecuteNonQuery(dataScripts.ToList, True, Nothing, gnDefaultTimeOut, True, True, True)
                    Exit For
                Catch ex As Exception
                    Dim tablename As String = "db: " & dbName
                    errObj.InsertErrRow(ErrorTypes.MISC_GENERIC_ERR, "MISrcDbManager", "ConvertingTables", tablename, "", 0, ex.Message)
                    'report that the process has been canceled and reason why.
                    MIProcessManager.SetProcessCanceled(sProcessName)
                    MIProcessManager.DeleteName(sProcessName)
                    sReturnDs.Merge(errObj.errTable)
                    Return sReturnDs
                End Try
            Next

            ' update Version History
            currentOptNode = "Downgraded from V" + currentOptNode + " to V" + targetVersion.ToString + " on " + DateTime.Today.ToShortDateString

            Try
                query = "SELECT optXml FROM MIOPTN"
                newOptNode = CStr(Me(dbName).ExecuteQuery(Globals.gReturnType.DataTable, query, CommandType.Text, gsOUTTBLNAME).Rows(0).Item("optXml"))
            Catch ex As Exception
                Dim tablename As String = "db: " & dbName
                errObj.InsertErrRow(ErrorTypes.MISC_GENERIC_ERR, "MISrcDbManager", "UpdateVersionHist", tablename, "", 0, ex.Message)
                'report that the process has been canceled and reason why.
                MIProcessManager.SetProcessCanceled(sProcessName)
                MIProcessManager.DeleteName(sProcessName)
                sReturnDs.Merge(errObj.errTable)
                Return sReturnDs
            End Try

            'put their new opt back in
            xDoc = New XmlDocument
            Try
                ' An empty or blank optXml starts a fresh options document, so that a versionHist
                ' element can still be added.
                If newOptNode.Trim.Length = 0 Then
                    xDoc.LoadXml("<options></options>")
                Else
                    xDoc.LoadXml(newOptNode)
                End If
                xElemRoot = xDoc.DocumentElement
                xElem = xElemRoot.Item("versionHist")

                If xElem Is Nothing Then
                    xElem = xDoc.CreateElement("versionHist")
                    xElemRoot.AppendChild(xElem)
                End If

                ' History entries are kept in one text node separated by "|". For example, "X"
                ' becomes "X|Downgraded from …".
                If xElem.InnerText.Length > 0 Then xElem.InnerText += "|"

                xElem.InnerText += currentOptNode

                ' newOptNode is only reassigned here, at the end. If parsing or editing throws,
                ' the swallowed exception leaves the text as it was read, and that unchanged XML
                ' is written back below.
                newOptNode = xElemRoot.OuterXml
            Catch ex As Exception
                ' we don't really care if we cannot update the version history.
            End Try

            ' update the options node
            Try
                ' The XML is passed as an NText parameter, so its markup is never concatenated
                ' into the SQL text.
                Dim pArray(0) As SqlParameter
                pArray(0) = New SqlParameter("@optXml", SqlDbType.NText)
                pArray(0).Value = newOptNode

                query = "UPDATE MIOPTN SET optXml = @optXml"

                ' The UPDATE has no WHERE clause, so every row of MIOPTN receives this optXml.
                Me(dbName).ExecuteNonQuery(query, CommandType.Text, pArray, gnDefaultTimeOut, True, True, True)
            Catch ex As Exception
                Dim tablename As String = "db: " & dbName
                errObj.InsertErrRow(ErrorTypes.MISC_GENERIC_ERR, "MISrcDbManager", "UpdateVersionHist", tablename, "", 0, ex.Message)
                'report that the process has been canceled and reason why.
                MIProcessManager.SetProcessCanceled(sProcessName)
                MIProcessManager.DeleteName(sProcessName)
                sReturnDs.Merge(errObj.errTable)
                Return sReturnDs
            End Try
            ' On the success path the process is also marked canceled and its name removed, which
            ' frees the key for the next run. The merged error table is normally empty at this
            ' point.
            MIProcessManager.SetProcessCanceled(sProcessName)
            MIProcessManager.DeleteName(sProcessName)
            sReturnDs.Merge(errObj.errTable)
            Return sReturnDs
        End Function

        ''' <summary>
        ''' Resolves the database object for dbName, through the alternate connection string when
        ''' one is given, and delegates to the DBBaseClass overload.
        ''' </summary>
        Private Overloads Sub DropTableAndProcs(ByVal dbName As String, ByVal table As String, Optional alternateConnectionString As String = Nothing)
            Dim dbClass As DBBaseClass = Me(dbName, alternateConnectionString)
            DropTableAndProcs(dbClass, table)
        End Sub

        ''' <summary>
        ''' Drops a table together with its three generated procedures. For table T this sends DROP
        ''' TABLE T plus DROP PROCEDURE pr_T_Insert, pr_T_Update and pr_T_Delete as one list of
        ''' commands.
        ''' </summary>
        Private Overloads Sub DropTableAndProcs(ByVal dbClass As DBBaseClass, ByVal table As String)
            Dim stringSplitter() As String = New String() {"_Insert", "_Update", "_Delete"}
            Dim pQueries As New List(Of String)

            pQueries.Add(String.Format("DROP TABLE {0}; ", table))

            For Each item As String In stringSplitter
                pQueries.Add(String.Format("DROP PROCEDURE pr_{0}{1}; ", table, item))
            Next

            dbClass.ExecuteNonQuery(pQueries, False, Nothing, gnDefaultTimeOut, True, False, True)
        End Sub

        ''' <summary>
        ''' Resolves the database object for dbName on its default connection and delegates to the
        ''' DBBaseClass overload.
        ''' </summary>
        Private Overloads Sub KillForeignKey(ByVal dbName As String, ByVal pkTable As String, ByVal fkTable As String)
            Dim dbClass As DBBaseClass = Me(dbName)
            KillForeignKey(dbClass, pkTable, fkTable)
        End Sub

        ''' <summary>
        ''' Looks up the foreign key that links fkTable to pkTable and drops it. It does nothing
        ''' when no link exists or when mErr already holds error rows.
        ''' </summary>
        Private Overloads Sub KillForeignKey(ByVal dbClass As DBBaseClass, ByVal pkTable As String, ByVal fkTable As String)

            Dim foreignKeyName As String

            ' sp_fkeys is the SQL Server catalog procedure that returns one row per foreign-key
            ' column matching the given primary and foreign table names, with the key name in
            ' FK_NAME.
            Dim query As String = "EXEC sp_fkeys @pktable_name = @pkTable, @fktable_name = @fkTable"

            Dim pArray(1) As SqlParameter
            pArray(0) = New SqlParameter("@pkTable", SqlDbType.NVarChar)
            ' A null table name is sent as an empty string rather than as DBNull.
            pArray(0).Value = If(pkTable, String.Empty)
            pArray(1) = New SqlParameter("@fkTable", SqlDbType.NVarChar)
            pArray(1).Value = If(fkTable, String.Empty)

            Dim myDs As DataSet = dbClass.ExecuteQuery(Globals.gReturnType.DataSet, query, CommandType.Text, gsOUTTBLNAME, pArray, False)

            ' The check covers any row already in mErr, not just one from this query. An empty
            ' result means no constraint links the two tables, which is treated as nothing to
            ' drop.
            If mErr.errTable.Rows.Count > 0 OrElse myDs.Tables(0).Rows.Count = 0 Then
                Return
            End If

            ' Only the first row's FK_NAME is used. A multi-column key returns one row per column,
            ' all with the same name.
            foreignKeyName = CStr(myDs.Tables(0).Rows(0)("FK_NAME"))

            query = "ALTER TABLE " & fkTable & " DROP CONSTRAINT " & foreignKeyName

            dbClass.ExecuteNonQuery(query, CommandType.Text, Nothing, gnDefaultTimeOut, True, False, True)
        End Sub

        ''' <summary>
        ''' Builds a "Databases" table with one row per company listed in MIORGS, holding its size
        ''' in KB and, where available, its cloud edition, service objective and maximum size. The
        ''' error table is merged in alongside.
        ''' </summary>
        Private Function GetDBList() As DataSet
            Dim returnDs As New DataSet()

            ' collect the orgs in $MISBMM64 database
            Dim orgListDs As DataSet = RawReadTable(String.Format("{0},,MIORGS", gs_SB_DBNAME))
            ' If the organisation read, or anything earlier, left rows in mErr, the Databases
            ' table is skipped and only errors are returned.
            If mErr.errTable.Rows.Count = 0 Then

                ' add table to hold database details
                Dim databasesDt As DataTable = New DataTable("Databases")
                ' The defaults (0 and empty string) keep the size and edition columns filled for
                ' companies whose properties cannot be read.
                databasesDt.Columns.Add("DATABASE_NAME", GetType(String))
                databasesDt.Columns.Add("DATABASE_SIZE", GetType(Int32))
                databasesDt.Columns("DATABASE_SIZE").DefaultValue = 0
                databasesDt.Columns.Add("DATABASE_EDITION", GetType(String))
                databasesDt.Columns("DATABASE_EDITION").DefaultValue = String.Empty
                databasesDt.Columns.Add("DATABASE_SERVICEOBJECTIVE", GetType(String))
                databasesDt.Columns("DATABASE_SERVICEOBJECTIVE").DefaultValue = String.Empty
                databasesDt.Columns.Add("DATABASE_MAXSIZEINBYTES", GetType(Int64))
                databasesDt.Columns("DATABASE_MAXSIZEINBYTES").DefaultValue = 0

                For Each orgRow As DataRow In orgListDs.Tables(0).Rows
                    Dim orgId As String = CStr(orgRow("orgId"))
                    Dim databaseDt As DataTable = Nothing
                    ' Each company may sit on its own server. Its stored connection string is
                    ' decrypted before the existence check and the property read both use it.
                    Dim dbConnString As String = MIGlobalUtils.GetDecryptedConnectionString(CStr(orgRow("alternateServerConnectionString")))
                    If DBExists(orgId, dbConnString) Then
                        databaseDt = GetDatabaseProperties(orgId, dbConnString, False)
                    End If

                    ' A row is added for every company, even when its details could not be read.
                    ' The only effect of such a failure is the validation error recorded below.
                    Dim databaseRow As DataRow = databasesDt.NewRow()
                    databaseRow("DATABASE_NAME") = orgId
                    If Not databaseDt Is Nothing AndAlso databaseDt.Rows.Count > 0 Then
                        databaseRow("DATABASE_SIZE") = databaseDt.Rows(0)("SizeInKB")
                        ' The edition columns are set only when edition settings come back.
                        ' Otherwise they keep their defaults and no error is added.
                        Dim azureEditionSettings As AzureUtilities.AzureDatabaseEditionSettings = GetAzureDatabaseEditionSettings(databaseDt)
                        If Not azureEditionSettings Is Nothing Then
                            databaseRow("DATABASE_EDITION") = azureEditionSettings.Edition
                            databaseRow("DATABASE_SERVICEOBJECTIVE") = azureEditionSettings.ServiceObjective
                            databaseRow("DATABASE_MAXSIZEINBYTES") = azureEditionSettings.MaxSizeInBytes
                        End If
                    Else
                        Dim iTable As String = String.Format("db: {0}", orgId)
                        mErr.InsertErrRow(Globals.ErrorTypes.VALIDATION_ERR, "MISrcDbManager", "DatabaseSize", iTable, "Unable to get database size for this company!", 0)
                    End If
                    databasesDt.Rows.Add(databaseRow)
                Next

                ' Merge copies the table into returnDs under the name "Databases".
                returnDs.Merge(databasesDt)
            End If

            ' report on errors
            returnDs.Merge(mErr.errTable)

            Return returnDs

        End Function

        ''' <summary>
        ''' Returns every MIUSERMANAGER entry as "orgId|userId" with trailing spaces removed. On
        ''' error or when there are no rows it returns an empty array, never Nothing.
        ''' </summary>
        Private Function ReadNames() As String()
            Dim errObj As MIError = MIError.getmError
            Dim returnVal() As String = New String(-1) {}

            ' Comparing errCount before and after the query detects errors raised by this query
            ' without clearing errors recorded earlier.
            Dim initialErrCount As Int32 = errObj.errCount

            Dim query As String = "SELECT * FROM dbo.MIUSERMANAGER"
            Dim orgIdsDt As DataTable = Me(gs_SB_DBNAME).ExecuteQuery(gReturnType.DataTable, query, CommandType.Text, "MIUSERMANAGER")

            ' if error occured, give up and return
            If errObj.errCount > initialErrCount Then Return returnVal

            Dim myCount As Integer = orgIdsDt.Rows.Count

            If myCount > 0 Then
                ' The array is sized to the row count, so index i matches row i.
                ReDim returnVal(myCount - 1)
                For i As Integer = 0 To myCount - 1
                    Dim nameString As String = String.Format("{0}|{1}", orgIdsDt.Rows(i)("orgId").ToString.TrimEnd, orgIdsDt.Rows(i)("userId").ToString.TrimEnd)
                    returnVal(i) = nameString
                Next
            End If

            Return returnVal

        End Function

        ''' <summary>
        ''' Same as ReadNames, but limited to MIUSERMANAGER rows for one orgId, which is passed as a
        ''' 12-character NVarChar parameter. The result is an empty array when nothing matches or an
        ''' error occurs.
        ''' </summary>
        Private Function ReadOrgNames(ByVal dbName As String) As String()

            Dim errObj As MIError = MIError.getmError

            Dim returnVal() As String = New String(-1) {}

            Dim initialErrCount As Int32 = errObj.errCount

            Dim pArray(0) As SqlParameter
            pArray(0) = New SqlParameter("@orgId", SqlDbType.NVarChar, 12)
            pArray(0).Value = dbName

            ' this is valid even for personal db, it will also read MISBMM64
            Dim query As String = "SELECT * FROM dbo.MIUSERMANAGER WHERE orgId = @orgId"
            Dim orgIdsDt As DataTable = Me(gs_SB_DBNAME).ExecuteQuery(gReturnType.DataTable, query, CommandType.Text, "MIUSERMANAGER", pArray)

            ' if error occured, give up and return
            If errObj.errCount > initialErrCount Then Return returnVal

            Dim myCount As Integer = orgIdsDt.Rows.Count

            If myCount > 0 Then
                ReDim returnVal(myCount - 1)
                For i As Integer = 0 To myCount - 1
                    Dim nameString As String = String.Format("{0}|{1}", orgIdsDt.Rows(i)("orgId").ToString.TrimEnd, orgIdsDt.Rows(i)("userId").ToString.TrimEnd)
                    returnVal(i) = nameString
                Next
            End If

            Return returnVal

        End Function

        ''' <summary>
        ''' Deletes login rows from MIRESOURCEMANAGER and MIUSERMANAGER, either for one user or for
        ''' all users when userId is "--ALL--". Rows whose orgId equals gs_SB_DBNAME are always
        ''' kept.
        ''' </summary>
        Private Function ResetUserLogin(ByVal userId As String) As DataSet
            Dim returnDs As New DataSet
            Dim errObj As MIError = MIError.getmError
            Dim sql As String
            Dim pArray() As SqlParameter = Nothing

            ' "--ALL--" clears every row outside gs_SB_DBNAME in both tables. In this branch
            ' pArray stays Nothing, because the batch has no parameters.
            If userId = "--ALL--" Then
                sql = String.Format("DELETE dbo.MIRESOURCEMANAGER where orgId <> '{0}' 
                          DELETE dbo.MIUSERMANAGER where orgId <> '{1}'", gs_SB_DBNAME, gs_SB_DBNAME)
            Else
                ' For a single user, both DELETEs share the @userId parameter, and a null userId
                ' is sent as an empty string. Resource rows are deleted before user rows, in one
                ' batch.
                sql = String.Format("DELETE dbo.MIRESOURCEMANAGER where userId = @userId AND orgId <> '{0}' 
                          DELETE dbo.MIUSERMANAGER where userId = @userId AND orgId <> '{1}'", gs_SB_DBNAME, gs_SB_DBNAME)
                ReDim pArray(0)
                pArray(0) = New SqlParameter("@userId", SqlDbType.NVarChar)
                pArray(0).Value = If(userId, String.Empty)
            End If

            Try
                ' A failure is caught and recorded as an error row instead of being thrown to the
                ' caller.
                Me(gs_SB_DBNAME).ExecuteNonQuery(sql, CommandType.Text, pArray, gnDefaultTimeOut, True, True, True)
            Catch ex As Exception
                Dim iTable As String = "db: " & gs_SB_DBNAME
                errObj.InsertErrRow(ErrorTypes.MISC_GENERIC_ERR, "MISrcDbManager", "ResetUserLogin", iTable, "", 0, ex.Message)
            End Try

            ' The error table is not cleared in this method, so the result also carries any rows
            ' recorded before the call.
            returnDs.Merge(errObj.errTable)

            Return returnDs
        End Function

#End Region
#Region "Public Functions"
#End Region
#Region "Handler Functions"
#End Region

    End Class
End Namespace
