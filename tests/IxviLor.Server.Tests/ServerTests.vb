' Exercises the server's source and database-admin services as a local-mode caller with no
' reachable database server. Each call is expected to return its failure in an Errors table of the
' returned DataSet rather than as data. The constructor points the auto-connect login at a
' loopback port freed just before, and Dispose restores that setting and clears the session. LogIn
' gives the current thread a fresh MIError and an MIPrincipal carrying the token from Token.
' ErrorMessages joins each row's message with its exception text, so assertions can look for the
' SQL a service tried to run.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports IxviLor.Globals
Imports IxviLor.Security
Imports IxviLor.Server
Imports Xunit

''' <summary>
''' Runs without SQL Server: the server login in the MIConfig file points at a port of this
''' machine that nothing listens on. The caller is set up as the client component does in
''' "[LOCAL]" mode, through MIPrincipal with its token. The settings touched are put back.
''' </summary>
Public Class ServerTests
    Implements IDisposable

    ''' <summary>
    ''' The field initializer runs before the constructor body, so it captures the setting as it was
    ''' before this test changed it.
    ''' </summary>
    Private ReadOnly _saved As String = MISettings.GetValue(MISettings.SettingName.gAutoConnectString)
    Private ReadOnly _server As String

    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        ' The server is written as "host,port", the same form the expected "does not exist on
        ' server" message contains.
        _server = String.Format("127.0.0.1,{0}", CType(listener.LocalEndpoint, IPEndPoint).Port)
        listener.Stop()
        MISettings.SetValue(MISettings.SettingName.gAutoConnectString, String.Format("server={0};uid=sa;pwd=secret;Connect Timeout=1;", _server))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MISession.setCurrentSession(Nothing)
        If _saved Is Nothing Then MISettings.RemoveSetting(MISettings.SettingName.gAutoConnectString) Else MISettings.SetValue(MISettings.SettingName.gAutoConnectString, _saved)
    End Sub

    ''' <summary>The client's token: user|org|lang|dllPrefix|pwd|mac|capabilities|session start|session id.</summary>
    Private Shared Function Token(orgId As String) As String
        ' Only the org id varies. All other token parts are fixed, so two logins to the same org
        ' produce equal tokens.
        Return String.Format("ADMIN|{0}|ENG|MILANG|pw|AABBCCDDEEFF||2024,1,2,3,4,5|sid-1", orgId)
    End Function

    ''' <summary>A new caller on this thread, with no errors left from an earlier call.</summary>
    Private Shared Sub LogIn(orgId As String)
        MIError.setmError(New MIError)
        ' Thread.CurrentPrincipal belongs to the calling thread. This is why the backup test logs
        ' in inside its Task.Run lambda.
        Thread.CurrentPrincipal = New MIPrincipal(New MIIdentity("ADMIN"), "pw", Token(orgId), "[LOCAL]")
    End Sub

    Private Shared Function ErrorMessages(ds As DataSet) As String()
        ' A null EXCEPTION_MSG becomes an empty string. A row with ERRMSG "X" and no exception
        ' text therefore yields "X " with a trailing space.
        Return (From row As DataRow In ds.Tables("Errors").Rows Select CStr(row("ERRMSG")) & " " & If(TypeOf row("EXCEPTION_MSG") Is String, CStr(row("EXCEPTION_MSG")), "")).ToArray()
    End Function

    <Fact>
    Public Sub DBExistsAgainstAServerThatDoesNotAnswerReportsTheDatabaseMissing()
        LogIn("CO1")
        Dim ds As DataSet = New MISrcDbManager().SrcLocalDbAdminService("NEWCO", gAdminOps.CheckIfDBExists, Nothing, Token("CO1"))

        ' After the call, the current session carries the org id taken from the token, here CO1.
        Assert.Equal("CO1", CType(MISession.getCurrentSession(), MISession).sOrgId)
        Assert.Contains(ErrorMessages(ds), Function(m) m.StartsWith(String.Format("The database NEWCO does not exist on server {0}.", _server)))
    End Sub

    <Fact>
    Public Sub CreateDBIsRefusedToACompanyUserAndReportsTheServerErrorToTheSystemUser()
        LogIn("CO1")
        Dim refused As DataSet = New MISrcDbManager().SrcDbAdminService("NEWCO", gAdminOps.CreateDB, Nothing)
        ' Contains on an array needs an exact element. The refusal row therefore has empty
        ' exception text, and the trailing space comes from ErrorMessages.
        Assert.Contains("You do not have permission to run this database administration task. ", ErrorMessages(refused))
        ' The refusal comes before any CREATE DATABASE statement appears in the errors.
        Assert.DoesNotContain(ErrorMessages(refused), Function(m) m.Contains("CREATE DATABASE"))

        LogIn("MISBMM64")
        ' The MISBMM64 caller gets past the permission check, so the failure comes from the server
        ' and carries the statement it tried.
        Dim failed As DataSet = New MISrcDbManager().SrcDbAdminService("NEWCO", gAdminOps.CreateDB, Nothing)
        Assert.Contains(ErrorMessages(failed), Function(m) m.StartsWith("The database reported an error.") AndAlso m.Contains("CREATE DATABASE [NEWCO]"))
    End Sub

    <Fact>
    Public Sub RawReadTableAndSQLExecuteSendTheWholeStatementToTheServer()
        LogIn("MISBMM64")
        ' The parameter holds company, where clause and table separated by commas. The where
        ' clause keeps its own inner comma in the SELECT that reaches the server.
        Dim read As DataSet = New MISrcDbManager().SrcDbAdminService("CO1,orgId IN ('A','B'),MIORGS", gAdminOps.RawReadTable, Nothing)
        Assert.Contains(ErrorMessages(read), Function(m) m.EndsWith("SELECT * FROM MIORGS WHERE orgId IN ('A','B')"))

        ' A return type other than 1 runs the statement without reading rows.
        Dim run As DataSet = New MISrcDbManager().SrcDbAdminService("CO1||DELETE MITEMP|0", gAdminOps.SqlExecute, Nothing)
        ' The statement is still sent to the server, and its error includes it.
        Assert.Contains(ErrorMessages(run), Function(m) m.StartsWith("The database reported an error.") AndAlso m.Contains("DELETE MITEMP"))
    End Sub

    <Fact>
    Public Sub BackupDBOfALowerCaseCompanyWithTenBackupsEnds()
        ' A fresh directory holding ten files, co1-0.dat to co1-9.dat, becomes the backup
        ' directory for this test only.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(dir)
        For n = 0 To 9
            IO.File.WriteAllText(IO.Path.Combine(dir, String.Format("co1-{0}.dat", n)), "")
        Next
        Dim savedDir As String = MISettings.GetValue(MISettings.SettingName.BackupDir)
        MISettings.SetValue(MISettings.SettingName.BackupDir, dir)
        Try
            ' The service runs on a pool thread, so LogIn inside the lambda sets that thread's
            ' principal and error object.
            Dim backup = Tasks.Task.Run(Function()
                                      LogIn("co1")
                                      Return New MISrcDbManager().SrcDbAdminService("co1", gAdminOps.BackupDB, Nothing)
                                  End Function)
            ' The 30-second wait turns a backup that never ends into a failed assertion instead of
            ' a hung run.
            Assert.True(backup.Wait(TimeSpan.FromSeconds(30)))
            Assert.Contains(ErrorMessages(backup.Result), Function(m) m.Contains("BACKUP DATABASE [co1]"))
        Finally
            ' The backup directory setting is put back, or removed if it was absent, even when an
            ' assertion fails.
            If savedDir Is Nothing Then MISettings.RemoveSetting(MISettings.SettingName.BackupDir) Else MISettings.SetValue(MISettings.SettingName.BackupDir, savedDir)
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub SourceCallsOnATableWhoseClassCannotBeLoadedReturnTheLoadError()
        LogIn("CO1")
        ' The table name is given in lower case and is reported upper-cased as MIITEM in the error
        ' row.
        Dim info As New gInfoTable With {.TableName = "miitem"}
        Dim source As New Source(New Object() {info})

        Dim ds As DataSet = source.SrcRead(False)
        Dim row As DataRow = ds.Tables("Errors").Rows(0)
        Assert.Equal("MIITEM", row("TABLE"))
        Assert.Contains("IxviLor.TblSpecificClasses", CStr(row("ERRMSG")))
        ' When the class load fails, the returned DataSet holds nothing but the Errors table.
        Assert.Equal(1, ds.Tables.Count)

        ' Unlike SrcRead, the row count call throws instead of returning an errors table.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() source.SrcGetRowCount("MIITEM", Nothing))
        Assert.Equal("Problem accessing MIITEM", ex.Message)

        ' A background job adds the class error to the load error and leaves its result for the client.
        Dim job As DataSet = source.SrcLocalProcess(New DataSet(), "MIITEM", 2, Nothing, Token("CO1"))
        Assert.Contains("Problem accessing table MIITEM: its class could not be created. ", ErrorMessages(job))
        ' The result is stored under org, user and table plus the number passed in, so CO1, ADMIN,
        ' MIITEM and 2 give "CO1|ADMIN|MIITEM2".
        Assert.Same(job, MIProcessManager.GetProcessResult("CO1|ADMIN|MIITEM2"))
    End Sub

End Class
