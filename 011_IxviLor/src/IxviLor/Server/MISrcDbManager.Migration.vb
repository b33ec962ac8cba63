Option Compare Binary
Imports IxviLor.DB
Imports IxviLor.Globals
Imports System.Xml
Imports System.Collections.Generic
Imports System.Linq


Namespace IxviLor.Server
  Partial Public Class MISrcDbManager

#Region "6.4.7.5 Database Migration"


#Region "Update System Database and Company DBs"
    ''' <summary>
    ''' Runs one migration for the database named in params and returns a DataSet carrying any error
    ''' rows. Every step reports to the same process-manager key, and all schema work between the
    ''' BeginTrans and CommitTxn calls goes through the single cmt object. The version number and
    ''' history are written after the commit.
    ''' </summary>
    Private Function MigrateDB(ByVal params As String) As DataSet
      ' This is not always the set that was created here: from the first table creation on, it is
      ' replaced by whatever InitTable returns, and later exits merge the error table into that
      ' replacement.
      Dim resultDs As New DataSet           'result dataset that will be returned if all goes well
      Dim err As MIError = MIError.getmError()
      Dim procId As String = "AdminService"
      Dim clientType As Integer = 19
      Dim procName As String = procId & clientType.ToString()
      Dim progress As Double = 0 'progress percentage
      ' The organisation, the user and procName joined by pipes identify this run. The same key is
      ' passed to AddName, UpdateStatus, SetProcessCanceled and DeleteName, so it must stay
      ' identical for the whole call.
      Dim key As String = MISession.getCurrentSession().sOrgId.Trim() & "|" & MISession.getCurrentSession().sUserId.Trim() & "|" & procName.Trim()
      Dim statusMessage As String
      Dim splitCompParams() As String
      Dim dbToMigrate As String
      Dim dbParam As String
      Dim dbVer As String

      Dim cmt As DBBaseClass
      Dim strQuery As String

      Dim err_arg() As String

      'Clear any previous errors
      MIError.getmError().errTable.Clear()

      'Add processName to the process manager
      If Not MIProcessManager.AddName(key) Then
        ' Nothing has touched the database yet when the process manager refuses the key, so the
        ' error is returned without any cancel or delete call for this key.
        err.InsertErrRow(0, "MISrcDbManager", "DoAdminService", "", "err.cannotStartNewProcess", err_arg, 0, Nothing)
        resultDs.Merge(err.errTable)
        Return resultDs
      End If

      'update process status
      statusMessage = "Verifying version..."
      ' progress is still 0 here. It grows by proportion before each later step and is rounded to
      ' a whole number every time it is reported.
      RaiseEvent progressUpdate(statusMessage, Math.Round(progress, 0))
      ' A False from UpdateStatus ends the run with whatever rows the shared error table already
      ' holds.
      If Not MIProcessManager.UpdateStatus(key, Math.Round(progress, 0), statusMessage) Then
        resultDs.Merge(err.errTable)
        Return resultDs
      End If

      'Try to run "Migration script"

      'get parameters sent from client code
      'expected params format should be "SystemName|CompanyName" (DatabaseName|SvrName) with SvrName being optional
      splitCompParams = params.Split("|")
      ' params is split on the pipe character. For example, "ABC|SRV1" gives dbToMigrate "ABC" and
      ' dbParam "SRV1", while a plain "ABC" leaves dbParam as Nothing.
      dbToMigrate = splitCompParams(0)
      dbParam = If(splitCompParams.Length > 1, splitCompParams(1), Nothing)

      ' The class's default indexed property supplies the DBBaseClass for this database. Every
      ' query, schema change and transaction call up to CommitTxn uses this one object.
      cmt = Me(dbToMigrate, dbParam, procName)

      Try
        ' Get the database version
        strQuery = "SELECT TOP 1 versVer FROM MIOPTN WHERE versVer <> '' ORDER BY versVer ASC; "
        ' The query picks the first non-empty versVer in ascending string order. When several rows
        ' exist, the row that sorts lowest in text order decides which scripts are chosen.
        dbVer = CStr(cmt.ExecuteQuery(gReturnType.String, strQuery, CommandType.Text, "ReturnData", Nothing, False, 5, 360, Nothing, Nothing, Nothing))

        ' An empty or missing version is raised as an exception, so it takes the same
        ' cancel-and-return path as a failed query.
        If String.IsNullOrEmpty(dbVer) Then Throw New Exception("There was an error while retrieving the database version.")
      Catch ex As Exception
        err.InsertErrRow(2, "MISrcDbManager", "AddConstraint", "db: " & dbToMigrate, "", 0, ex.Message)
        'Notify ProcessManager
        MIProcessManager.SetProcessCanceled(key)
        MIProcessManager.DeleteName(key)
        resultDs.Merge(err.errTable)
        Return (resultDs)
      End Try


      ' Check system database
      Dim isSystemDb As Boolean = dbToMigrate = "MISBMM64"


      ' Check if migrating to the same version.
      If VERSIONS.SameAsCurrentMigrationDBVersion(New System.Version(dbVer)) Then
        err.InsertErrRow(3, "MISrcDbManager", "AddConstraint", "db: " & dbToMigrate, String.Format("{0} Database is already the correct version!", If(isSystemDb, "System", "Company")), 0, Nothing)
        'Notify ProcessManager
        MIProcessManager.SetProcessCanceled(key)
        MIProcessManager.DeleteName(key)
        resultDs.Merge(err.errTable)
        Return resultDs
      End If

      ' The scripts are taken in the order the migration list enumerates them. Both the counting
      ' loop and the execution loop depend on that order.
      Dim migrationList As IEnumerable(Of KeyValuePair(Of Integer, VERSIONS.MIUpdateScript)) = VERSIONS.GetMigrationList().AsEnumerable()
      Dim systemMigrationList As List(Of KeyValuePair(Of Integer, VERSIONS.MIUpdateScript))

      If isSystemDb Then
        systemMigrationList = migrationList.ToList()

        ' update the migration list to only include system version updates
        migrationList = migrationList.Where(Function(kvPair) kvPair.Value.UpdateSystemDB)
      End If


      ' Determine how many script commands we have to run in all migration scripts

      Dim currentMigrationDBVersion As New System.Version(dbVer)
      ' The full four-part version is reduced to the MIMajorMinor level that each script's
      ' FromVersion is compared against.
      Dim currentDBVersion As VERSIONS.MIMajorMinor = VERSIONS.LevelVersion(currentMigrationDBVersion)
      Dim countedStartupScripts As Boolean = False
      Dim numberScriptItems As Integer = 0

      ' This pass counts progress units without running anything. It counts one unit for each
      ' drop-constraint entry and each add-constraint entry, one per listed table, and one per
      ' command in the SQL file. For example, 1 drop constraint, 2 dropped tables, 3 created
      ' tables and a 4-command file give 10 units.
      For Each sequenceInfo As KeyValuePair(Of Integer, VERSIONS.MIUpdateScript) In (From kvPair In migrationList Where kvPair.Value.FromVersion = currentDBVersion)
        countedStartupScripts = True

        If Not String.IsNullOrEmpty(sequenceInfo.Value.DropFKConstraints) Then
          numberScriptItems += 1
        End If
        If Not String.IsNullOrEmpty(sequenceInfo.Value.DropTables) Then
          Dim tables() As String = Split(sequenceInfo.Value.DropTables, ",")
          numberScriptItems += tables.Length
        End If
        If Not String.IsNullOrEmpty(sequenceInfo.Value.CreateTables) Then
          Dim tables() As String = Split(sequenceInfo.Value.CreateTables, ",")
          numberScriptItems += tables.Length
        End If
        If Not String.IsNullOrEmpty(sequenceInfo.Value.CreateFKConstraints) Then
          numberScriptItems += 1
        End If
        If Not String.IsNullOrEmpty(sequenceInfo.Value.SqlFile) Then
          Dim commands() As String = DBScripts.Utils.GetCommands(sequenceInfo.Value.SqlFile)
          If Not IsNothing(commands) Then
            numberScriptItems += commands.Length
          End If
        End If

      Next

      ' No script starts at the current level. For the system database, scripts that exist only
      ' for company databases mean the system schema is already current, which is reported at
      ' level 3. Any other case is reported as an unsupported source version.
      If Not countedStartupScripts Then
        ' systemMigrationList is assigned only for the system database. AndAlso keeps it from
        ' being read in the company case.
        If isSystemDb AndAlso (From kvPair In systemMigrationList Where kvPair.Value.FromVersion = currentDBVersion).Count > (From kvPair In migrationList Where kvPair.Value.FromVersion = currentDBVersion).Count Then
          err.InsertErrRow(3, "MISrcDbManager", "ConvertDB", "db: " & dbToMigrate, "System Database is already the correct version!", 0, Nothing)
        Else
          err.InsertErrRow(2, "MISrcDbManager", "ConvertDB", "db: " & dbToMigrate, $"The existing database version ({dbVer}) is not supported by this conversion. Only the previous two versions can be converted. For more information, please contact IxviLor Technical Support.", 0, Nothing)
        End If
        'Notify ProcessManager
        MIProcessManager.SetProcessCanceled(key)
        MIProcessManager.DeleteName(key)
        resultDs.Merge(err.errTable)
        Return (resultDs)
      End If


      ' Each executed step adds this share of 100. For example, 8 counted units give 12.5 per
      ' step, so the reported values are 13, 25, 38 and so on after rounding.
      Dim proportion As Double = 100 / numberScriptItems

      ' Start transaction
      cmt.BeginTrans()

      Dim toVersion As New System.Version(0, 0, 0, 0)

      ' This uses the same filter as the counting pass. Within each script the order is fixed:
      ' drop foreign keys, drop tables, create tables, add foreign keys, then run the SQL file.
      ' Dropping constraints first lets the referenced tables be dropped.
      For Each sequenceInfo As KeyValuePair(Of Integer, VERSIONS.MIUpdateScript) In (From kvPair In migrationList Where kvPair.Value.FromVersion = currentDBVersion)
        If Not String.IsNullOrEmpty(sequenceInfo.Value.DropFKConstraints) Then
          progress += proportion
          statusMessage = "Removing constraints..."
          RaiseEvent progressUpdate(statusMessage, Math.Round(progress, 0))
          If Not MIProcessManager.UpdateStatus(key, Math.Round(progress, 0), statusMessage) Then
            resultDs.Merge(err.errTable)
            cmt.RollbackTrans()
            Return resultDs
          End If

          ' The entry must hold exactly two comma-separated names. Any other shape is skipped, but
          ' its progress unit has already been added.
          Dim constraint() As String = Split(sequenceInfo.Value.DropFKConstraints, ",")

          If constraint.Length = 2 Then
            Try
              KillForeignKey(cmt, constraint(0).Trim.ToUpper, constraint(1).Trim.ToUpper)
              ' The helpers record failures as rows in the shared error table instead of throwing.
              ' The table was cleared at the start, so any row means this run failed and the
              ' transaction is rolled back.
              If err.errTable.Rows.Count() > 0 Then
                MIProcessManager.SetProcessCanceled(key)
                MIProcessManager.DeleteName(key)
                cmt.RollbackTrans()
                resultDs.Merge(err.errTable)
                Return resultDs
              End If
            Catch ex As Exception
              err.InsertErrRow(2, "MISrcDbManager", "DropContraint", "db: " & dbToMigrate, "", 0, ex.Message)
              'Notify ProcessManager
              MIProcessManager.SetProcessCanceled(key)
              MIProcessManager.DeleteName(key)
              'Rollback the transaction
              cmt.RollbackTrans()
              resultDs.Merge(err.errTable)
              Return (resultDs)
            End Try
          End If
        End If

        If Not String.IsNullOrEmpty(sequenceInfo.Value.DropTables) Then
          ' DropTables is a comma-separated list. Each name goes to DropTableAndProcs exactly as
          ' split, without being trimmed.
          Dim tables() As String = Split(sequenceInfo.Value.DropTables, ",")
          'drop the tables
          Try
            For Each table In tables
              progress += proportion
              statusMessage = "Dropping table " & table & "..."
              RaiseEvent progressUpdate(statusMessage, Math.Round(progress, 0))
              If Not MIProcessManager.UpdateStatus(key, Math.Round(progress, 0), statusMessage) Then
                resultDs.Merge(err.errTable)
                cmt.RollbackTrans()
                Return resultDs
              End If

              DropTableAndProcs(cmt, table)
              If err.errTable.Rows.Count() > 0 Then
                MIProcessManager.SetProcessCanceled(key)
                MIProcessManager.DeleteName(key)
                cmt.RollbackTrans()
                resultDs.Merge(err.errTable)
                Return resultDs
              End If
            Next
          Catch ex As Exception
            err.InsertErrRow(2, "MISrcDbManager", "DropTable", "db: " & dbToMigrate, "", 0, ex.Message)
            'Notify ProcessManager
            MIProcessManager.SetProcessCanceled(key)
            MIProcessManager.DeleteName(key)
            'Rollback the transaction
            cmt.RollbackTrans()
            resultDs.Merge(err.errTable)
            Return (resultDs)
          End Try
        End If

        If Not String.IsNullOrEmpty(sequenceInfo.Value.CreateTables) Then
          Dim tables() As String = Split(sequenceInfo.Value.CreateTables, ",")

          For Each table In tables
            progress += proportion
            statusMessage = "Creating table " & table & "..."
            RaiseEvent progressUpdate(statusMessage, Math.Round(progress, 0))
            If Not MIProcessManager.UpdateStatus(key, Math.Round(progress, 0), statusMessage) Then
              resultDs.Merge(err.errTable)
              cmt.RollbackTrans()
              Return resultDs
            End If

            ' InitTable receives "db|table|dbParam". A Nothing dbParam formats as empty, for
            ' example "ABC|CUST|". Its result must contain an "Errors" table, because that table's
            ' row count decides whether to roll back.
            resultDs = InitTable(cmt, String.Format("{0}|{1}|{2}", dbToMigrate, table, dbParam))

            If resultDs.Tables("Errors").Rows().Count() > 0 Then
              MIProcessManager.SetProcessCanceled(key)
              MIProcessManager.DeleteName(key)
              cmt.RollbackTrans()
              Return resultDs
            End If
          Next
        End If

        If Not String.IsNullOrEmpty(sequenceInfo.Value.CreateFKConstraints) Then
          progress += proportion
          statusMessage = "Adding constraints..."
          RaiseEvent progressUpdate(statusMessage, Math.Round(progress, 0))
          If Not MIProcessManager.UpdateStatus(key, Math.Round(progress, 0), statusMessage) Then
            resultDs.Merge(err.errTable)
            cmt.RollbackTrans()
            Return resultDs
          End If

          ' The expected format is "primaryFields@primaryTable;foreignFields@foreignTable", with
          ' fields separated by commas. Any other number of semicolon parts skips the constraint.
          Dim constraints() As String = Split(sequenceInfo.Value.CreateFKConstraints, ";")

          If constraints.Length = 2 Then
            Dim split1() As String = Split(constraints(0).Trim, "@")
            Dim primaryTableName As String = split1(1)
            Dim primaryTableFieldName As String = split1(0)
            Dim PrimaryTableKeys() As String = primaryTableFieldName.Split(",")
            Dim split2() As String = Split(constraints(1).Trim, "@")
            Dim foreignTableName As String = split2(1)
            Dim foreignTableFieldName As String = split2(0)
            Dim foreignTableKeys() As String = foreignTableFieldName.Split(",")
            'Add constraints
            Try
              ' The name lists the foreign side first and then the primary side. For example,
              ' "ID@ORDERS;ORDERID@LINES" gives FK__LINES__ORDERID__ORDERS__ID.
              Dim constrName As String = "FK__" & foreignTableName

              For i As Integer = 0 To foreignTableKeys.Length - 1
                constrName = constrName & "__" & foreignTableKeys(i)
              Next

              constrName = constrName & "__" & primaryTableName

              For i As Integer = 0 To PrimaryTableKeys.Length - 1
                constrName = constrName & "__" & PrimaryTableKeys(i)
              Next

              ' The field lists are inserted as given. With the example above this gives ALTER
              ' TABLE LINES ADD CONSTRAINT FK__LINES__ORDERID__ORDERS__ID FOREIGN KEY (ORDERID)
              ' REFERENCES ORDERS(ID), with cascading deletes and updates.
              strQuery = "ALTER TABLE " & foreignTableName & " ADD CONSTRAINT " & constrName & " FOREIGN KEY " _
                              & "(" & foreignTableFieldName & ") REFERENCES " & primaryTableName & "(" & primaryTableFieldName & ") ON DELETE CASCADE ON UPDATE CASCADE"
              cmt.ExecuteNonQuery(strQuery, CommandType.Text, Nothing, 360, True, False, True)
              If err.errTable.Rows.Count() > 0 Then
                MIProcessManager.SetProcessCanceled(key)
                MIProcessManager.DeleteName(key)
                cmt.RollbackTrans()
                resultDs.Merge(err.errTable)
                Return resultDs
              End If
            Catch ex As Exception
              err.InsertErrRow(2, "MISrcDbManager", "AddConstraint", "db: " & dbToMigrate, "", 0, ex.Message)
              'Notify ProcessManager
              MIProcessManager.SetProcessCanceled(key)
              MIProcessManager.DeleteName(key)
              'Rollback the transaction
              cmt.RollbackTrans()
              resultDs.Merge(err.errTable)
              Return (resultDs)
            End Try
          End If
        End If

        If Not String.IsNullOrEmpty(sequenceInfo.Value.SqlFile) Then
          ' GetCommands breaks the named SQL file into separate commands, which all run inside the
          ' open transaction.
          Dim commands() As String = DBScripts.Utils.GetCommands(sequenceInfo.Value.SqlFile)

          Try
            progress += proportion * commands.Length
            statusMessage = "Converting tables..."
            RaiseEvent progressUpdate(statusMessage, Math.Round(progress, 0))
            If Not MIProcessManager.UpdateStatus(key, Math.Round(progress, 0), statusMessage) Then
              resultDs.Merge(err.errTable)
              cmt.RollbackTrans()
              Return resultDs
            End If


            ' The whole command list goes through one call; progress moves by one step per command,
            ' as the counting pass counted them.
            cmt.ExecuteNonQuery(commands.ToList(), True, Nothing, 360, True, False, False)
            If err.errTable.Rows.Count() > 0 Then
              MIProcessManager.SetProcessCanceled(key)
              MIProcessManager.DeleteName(key)
              cmt.RollbackTrans()
              resultDs.Merge(err.errTable)
              Return resultDs
            End If
          Catch ex As Exception
            err.InsertErrRow(2, "MISrcDbManager", "ConvertingTables", "db: " & dbToMigrate, "", 0, ex.Message)
            'Notify ProcessManager
            MIProcessManager.SetProcessCanceled(key)
            MIProcessManager.DeleteName(key)
            'Rollback the transaction
            cmt.RollbackTrans()
            resultDs.Merge(err.errTable)
            Return (resultDs)
          End Try
        End If

        Try
          ' The version is raised only when a script targets a higher version than any earlier
          ' script. It is written inside the transaction, so it commits or rolls back together
          ' with the schema changes. Exceptions in this block roll back the transaction and end the run.
          If sequenceInfo.Value.ToVersion > toVersion Then
            toVersion = sequenceInfo.Value.ToVersion

            Dim verArgs(0) As SqlClient.SqlParameter
            verArgs(0) = New SqlClient.SqlParameter("@orgId", SqlDbType.NVarChar)
            verArgs(0).Value = dbToMigrate

            ' The row is selected by matching orgid to the database name, passed as the @orgId
            ' parameter.
            Dim str As String = $"UPDATE MIOPTN set versver = '{toVersion.Major}.{toVersion.Minor}.{toVersion.Build}.{toVersion.Revision}' where orgid = @orgId"
            cmt.ExecuteNonQuery(str, CommandType.Text, verArgs, 360, True, False, True)
            If err.errTable.Rows.Count() > 0 Then
              MIProcessManager.SetProcessCanceled(key)
              MIProcessManager.DeleteName(key)
              cmt.RollbackTrans()
              resultDs.Merge(err.errTable)
              Return resultDs
            End If
          End If
        Catch ex As Exception
          err.InsertErrRow(2, "MISrcDbManager", "UpdateVersion", "db: " & dbToMigrate, "", 0, ex.Message)
          'Notify ProcessManager
          MIProcessManager.SetProcessCanceled(key)
          MIProcessManager.DeleteName(key)
          'Rollback the transaction
          cmt.RollbackTrans()
          resultDs.Merge(err.errTable)
          Return (resultDs)
        End Try
      Next

      ' Save changes
      cmt.CommitTxn()

      ' After the commit, the same version is written to the system database's MIOPTN row whose
      ' orgid equals the migrated database name. This happens outside the transaction, so a
      ' failure here leaves the committed schema in place.
      Try
        Dim verArgs(0) As SqlClient.SqlParameter
        verArgs(0) = New SqlClient.SqlParameter("@orgId", SqlDbType.NVarChar)
        verArgs(0).Value = dbToMigrate

        Dim str As String = $"UPDATE MIOPTN set versver = '{toVersion.Major}.{toVersion.Minor}.{toVersion.Build}.{toVersion.Revision}' where orgid = @orgId"
        Me("MISBMM64", Nothing, "").ExecuteNonQuery(str, CommandType.Text, verArgs, 360, True, False, True)
        If err.errTable.Rows.Count() > 0 Then
          MIProcessManager.SetProcessCanceled(key)
          MIProcessManager.DeleteName(key)
          resultDs.Merge(err.errTable)
          Return resultDs
        End If
      Catch ex As Exception
      End Try

      ' Update MIOPTN.xml history to include version migration
      Dim NewVersMsg As String = $"Migrated from V{dbVer} to V6.4.7.5 on {DateTime.Today.ToShortDateString()}"

      ' The history text records the version read before any script ran.
      Dim strHist As String
      Try
        Dim strHistQuery As String = "SELECT optXml FROM MIOPTN"

        ' The system database reads only its own options row. For a company database every row is
        ' selected, and only the first row's optXml is used.
        If isSystemDb Then
          strHistQuery &= $" WHERE orgId = '{"MISBMM64"}'"
        End If

        ' If no row comes back, or optXml is DBNull, an exception is raised, which is reported as
        ' a history-update error after the schema has already been committed.
        strHist = CStr(CType(Me(dbToMigrate, dbParam, "").ExecuteQuery(gReturnType.DataTable, strHistQuery, CommandType.Text, "ReturnData", Nothing, False, 5, 360, Nothing, Nothing, Nothing), DataTable).Rows(0)("optXml"))
      Catch ex As Exception
        err.InsertErrRow(2, "MISrcDbManager", "UpdateVersionHist", "db: " & dbToMigrate, "", 0, ex.Message)
        MIProcessManager.SetProcessCanceled(key)
        MIProcessManager.DeleteName(key)
        resultDs.Merge(err.errTable)
        Return resultDs
      End Try

      Dim objXmlDoc As New XmlDocument()
      Dim objRootElement As XmlElement, objChildElement As XmlElement
      Try
        ' An empty history starts a fresh options root, so a versionHist child can always be
        ' attached.
        If strHist.Trim.Length = 0 Then
          objXmlDoc.LoadXml("<options></options>")
        Else
          objXmlDoc.LoadXml(strHist)
        End If
        objRootElement = objXmlDoc.DocumentElement
        ' Item returns the first child element with that name, or Nothing, in which case the
        ' element is created and appended.
        objChildElement = objRootElement.Item("versionHist")

        If objChildElement Is Nothing Then
          objChildElement = objXmlDoc.CreateElement("versionHist")
          objRootElement.AppendChild(objChildElement)
        End If

        ' Entries are separated by pipes. For example, the existing text "A" followed by a new
        ' entry "B" becomes "A|B".
        If objChildElement.InnerText.Length > 0 Then
          objChildElement.InnerText &= "|"
        End If
        objChildElement.InnerText &= NewVersMsg

        ' OuterXml of the root element omits any XML declaration. If parsing fails, strHist keeps
        ' its original text, and that text is written back unchanged.
        strHist = objRootElement.OuterXml

      Catch ex As Exception
      End Try

      Try
        Dim args(0) As SqlClient.SqlParameter

        args(0) = New SqlClient.SqlParameter("@optXml", SqlDbType.NText)
        args(0).Value = strHist

        ' For a company database the statement has no WHERE clause, so every MIOPTN row receives
        ' the updated history.
        Dim str = "UPDATE MIOPTN SET optXml = @optXml"

        If isSystemDb Then
          str &= $" WHERE orgId = '{"MISBMM64"}'"
        End If

        Me(dbToMigrate, dbParam, "").ExecuteNonQuery(str, CommandType.Text, args, 360, True, True, True)
      Catch ex As Exception
        err.InsertErrRow(2, "MISrcDbManager", "UpdateVersionHist", "db: " & dbToMigrate, "", 0, ex.Message)
        MIProcessManager.SetProcessCanceled(key)
        MIProcessManager.DeleteName(key)
        resultDs.Merge(err.errTable)
        Return resultDs
      End Try

      ' Set done with message
      MIProcessManager.SetProcessCanceled(key)
      MIProcessManager.DeleteName(key)
      resultDs.Merge(err.errTable)

      Return resultDs
    End Function

#End Region

#End Region

  End Class

End Namespace
