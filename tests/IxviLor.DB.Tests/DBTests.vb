' Checks the database layer with no database server. The constructor saves four settings and
' points the auto-connect login at a loopback port that was free a moment earlier. Dispose writes
' back or removes each saved setting, so every test starts and ends with the same configuration.
' The tests cover how IxviLorDBConfig reads settings and composes and parses connection strings,
' how licence validation refuses when no licence can be read, and how a failing ExecuteNonQuery
' returns -1 and logs one error row.
Imports System.ComponentModel
Imports System.Net
Imports System.Net.Sockets
Imports IxviLor.DB
Imports IxviLor.Globals
Imports IxviLor.Security
Imports IxviLor.Server
Imports Xunit

''' <summary>
''' Runs without SQL Server: the server login in the MIConfig file points at a port of this
''' machine that nothing listens on. The settings touched are put back afterwards.
''' </summary>
Public Class DBTests
    Implements IDisposable

    ''' <summary>
    ''' Only these settings are changed by the tests, and each is saved before it is overwritten.
    ''' </summary>
    Private ReadOnly _names As MISettings.SettingName() = {MISettings.SettingName.gProviderIndex, MISettings.SettingName.gAutoConnectString, MISettings.SettingName.BackupDir, MISettings.SettingName.DBLoginTimeout}
    Private ReadOnly _saved As New Dictionary(Of MISettings.SettingName, String)
    Private ReadOnly _login As String

    Public Sub New()
        For Each name In _names
            ' An absent setting reads as Nothing, and Dispose removes it rather than writing
            ' Nothing back.
            _saved(name) = MISettings.GetValue(name)
        Next
        ' Port 0 lets the system pick a free port. Stopping the listener leaves nothing on that
        ' port, so connection attempts fail fast, and Connect Timeout=1 bounds any wait.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        _login = String.Format("server=127.0.0.1,{0};uid=sa;pwd=secret;Connect Timeout=1;", port)
        ' Provider index "0" reads back as ADO_MSSQL in the config test.
        MISettings.SetValue(MISettings.SettingName.gProviderIndex, "0")
        MISettings.SetValue(MISettings.SettingName.gAutoConnectString, _login)
        MISettings.SetValue(MISettings.SettingName.BackupDir, "/tmp/mi-backup")
        MISettings.SetValue(MISettings.SettingName.DBLoginTimeout, "2")
        ' No session is current, so each test sets up its own, or has none.
        MISession.setCurrentSession(Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MISession.setCurrentSession(Nothing)
        For Each kv In _saved
            If kv.Value Is Nothing Then MISettings.RemoveSetting(kv.Key) Else MISettings.SetValue(kv.Key, kv.Value)
        Next
    End Sub

    <Fact>
    Public Sub ConfigReadsSettingsAndBuildsConnectionString()
        Dim config As New IxviLorDBConfig("MISBMM64", False)

        Assert.Equal(IxviLorDBConfig.IxviLorDBProvider.ADO_MSSQL, CType(config.provider, IxviLorDBConfig.IxviLorDBProvider))
        ' The connection string is the login followed by the database name and pooling=false, in
        ' that order.
        Assert.Equal(_login & "database=MISBMM64;pooling=false;", config.connStr)
        Assert.Equal("/tmp/mi-backup", config.backupDir)
        Assert.Equal("2", config.loginTimeout)
        Assert.Equal("secret", config.dbPwd)
        Assert.Equal(gDatabaseServerType.Remote, IxviLorDBConfig.GetServerTypeFromConnectionString(config.connStr))
        Assert.Equal(gDatabaseServerType.Local, IxviLorDBConfig.GetServerTypeFromConnectionString("server=localhost,1433;uid=u;"))
        Assert.Equal(gDatabaseServerType.AzureSQL, IxviLorDBConfig.GetServerTypeFromConnectionString("server=co.database.windows.net;uid=u;"))

        ' changeConnStr rebuilds the login from server, uid and pwd alone, so Connect Timeout is
        ' dropped. Setting dbName then changes the database part, giving the string checked below.
        config.changeConnStr("S2", "u2", "p2")
        config.dbName = "C1"
        Assert.Equal("server=S2;uid=u2;pwd=p2;database=C1;pooling=false;", config.connStr)
        Assert.Equal("u2", IxviLorDBConfig.GetUsernameFromConnectionString(config.connStr))
        ' A login whose last value, the password, has no closing semicolon.
        Assert.Equal("p3", New IxviLorDBConfig("C1", False, "server=S3;uid=u3;pwd=p3").dbPwd)
    End Sub

    <Fact>
    Public Sub LicenceCheckWithoutLicenceRefuses()
        ' The sample company is licensed for at most one user; an unknown user count refuses.
        MISession.setCurrentSession(New MISession("MISAMPCO", "u1", "", "ENG", "MILANG"))
        ' Both refusals raise LicenseException, and only substrings of the message are compared.
        Dim ex = Assert.Throws(Of LicenseException)(Function() New POLicenseValidate())
        Assert.Contains("9777License error -1-27779", ex.Message)

        ' A company whose MILICENSE table cannot be read gets no licence either.
        MISession.setCurrentSession(New MISession("C1", "u1", "", "ENG", "MILANG"))
        ex = Assert.Throws(Of LicenseException)(Function() New POLicenseValidate())
        Assert.Contains("9777License error - -37779", ex.Message)
    End Sub

    <Fact>
    Public Sub ExecuteNonQueryOnUnreachableServerLogsAndFails()
        Dim db As New DBBaseClass("C1")
        Dim errors As MIError = MIError.getmError()
        ' The shared error object is cleared so the single-row assertion sees only what this call
        ' logs.
        errors.ClearErrTable()

        ' The failed statement is reported by a return value of -1, not by an exception.
        Assert.Equal(-1, db.ExecuteNonQuery(New List(Of String) From {"UPDATE MIOPTN SET orgId = orgId"}))

        Dim row As DataRow = Assert.Single(errors.errTable.Rows.Cast(Of DataRow))
        Assert.Equal(1, row("PRIORITY"))
        Assert.Equal("DBBaseClass: ExecuteNonQuery", row("FRIENDLY_KEY"))
        Assert.Equal("The database reported an error.", row("ERRMSG"))
        ' The logged exception text includes the statement with a semicolon appended.
        Assert.Contains("UPDATE MIOPTN SET orgId = orgId;", CStr(row("EXCEPTION_MSG")))
    End Sub

End Class
