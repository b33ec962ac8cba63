Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Common
Imports IxviLor.Globals
Imports IxviLor.MIError

Namespace DB

    ''' <summary>
    ''' Provides properties and methods for use in creating, configuring and managing
    ''' connections to SQL within the business logic.
    ''' </summary>
    Public Class IxviLorDBConfig

        ''' <summary>
        ''' Values of the provider setting (gProviderIndex); 0, SQL Server, is the one the
        ''' connection code handles.
        ''' </summary>
        Public Enum IxviLorDBProvider
            ADO_MSSQL = 0
            ADO_MYSQL = 1
            ADO_AS400 = 2
        End Enum

        ''' <summary>
        ''' Builds the login for one database: for any name other than MISBMM64, a non-blank
        ''' alternate connection string (passed in or looked up) replaces the default auto-connect
        ''' setting. Either way, the chosen string is decrypted into mLogin.
        ''' </summary>
        Public Sub New(db As String, Optional enablePooling As Boolean = True, Optional alternateConnectionString As String = Nothing, Optional processName As String = "", Optional connectionIDSuffix As String = Nothing)
            Dim mySettingStr As String

            mProvider = CInt(MISettings.GetValue(MISettings.SettingName.gProviderIndex, Nothing))
            mySettingStr = MISettings.GetValue(MISettings.SettingName.gAutoConnectString, Nothing)

            If db <> "MISBMM64" Then
                ' We only need to check for an alternative connection string if we're getting a connection to a multi-tenant company DB. The
                ' MISBMM64 DB is the first one this function is executed against and is always expected to be the base DB, not a multi-
                ' tenant company DB.
                If alternateConnectionString Is Nothing Then
                    ' The lookup runs only when the caller passed Nothing; an empty string skips
                    ' it, and that empty string is what AlternateConnectionString keeps.
                    alternateConnectionString = GetAlternateConnectionString(db)
                End If
                ' A Nothing or blank alternate leaves the default setting in place, so company
                ' databases without an MIORGS override use the base server login.
                If Not String.IsNullOrWhiteSpace(alternateConnectionString) Then
                    mySettingStr = alternateConnectionString
                End If
                ' Store the alternate connection for later use (otherwise we'd use the default one set in MIGlobal for some operations).
                _AlternateConnectionString = alternateConnectionString
            End If

            ' Store the calling "process" for insight into what types of processes are driving connection usage in the app.
            _ProcessName = processName

            ' mLogin holds the server and credential part only; connStr appends the database name
            ' and pooling flag on each read, so mDbName and mPooling can change later without
            ' rebuilding mLogin.
            mLogin = MIGlobalUtils.GetDecryptedConnectionString(mySettingStr)
            mDbName = db
            mPooling = enablePooling
            mConnectionIDSuffix = connectionIDSuffix
            mDllPath = MISettings.GetValue(MISettings.SettingName.BPDllPath, Nothing)
            mBkupDir = MISettings.GetValue(MISettings.SettingName.BackupDir, Nothing)
            mLoginTimeout = MISettings.GetValue(MISettings.SettingName.DBLoginTimeout, Nothing)

            ' Falls back to the string form of 0.5 when no timeout setting exists; resetSettings
            ' applies the same default.
            If mLoginTimeout Is Nothing Then
                mLoginTimeout = CStr(0.5)
            End If

        End Sub

        Public ReadOnly Property AlternateConnectionString As String
        Public ReadOnly Property ProcessName As String

        Private mOptnRec As DataRow = Nothing
        Private mProvider As Integer
        Private mLogin As String
        Private mDbName As String
        Private mPooling As Boolean
        Private mDllPath As String
        Private mBkupDir As String
        Private mLoginTimeout As String
        Private mConnectionIDSuffix As String
        ''' <summary>
        ''' Captured once, when the object is constructed, so ConnectionID and the Azure check use
        ''' the session that was current at that time, not at the time of the call.
        ''' </summary>
        Private mSession As MISession = MISession.getCurrentSession()
        ''' <summary>
        ''' Evaluated on the first IsAzureServer read using connStr as it stands then; later
        ''' changeConnStr or dbName changes do not alter the cached answer.
        ''' </summary>
        Private ReadOnly _isAzureServer As New Lazy(Of Boolean)(Function() ConnectionIsToAzureServer(connStr, mSession))

        Public ReadOnly Property IsAzureServer As Boolean
            Get
                Return _isAzureServer.Value
            End Get
        End Property

        Public Property optnRec() As DataRow
            Get
                ' Loads the MIOPTN row whose orgId equals the database name, through a new
                ' DBBaseClass on that same database, and caches it. A failed query or an empty
                ' result leaves the cache Nothing, so the next read queries again.
                If mOptnRec Is Nothing Then
                    Dim tbl As DataTable = Nothing
                    ' Doubling single quotes keeps the name inside the literal, e.g. O'Neil
                    ' becomes orgId = 'O''Neil'. A Nothing name becomes an empty orgId.
                    Dim sSql As String = String.Format("SELECT * from MIOPTN where orgId = '{0}'", If(mDbName, "").Replace("'", "''"))
                    Dim cSQL As DBBaseClass = New DBBaseClass(mDbName, True, Nothing, "")
                    Try
                        tbl = CType(cSQL.ExecuteQuery(gReturnType.Table, sSql, CommandType.Text, "MIOPTN", Nothing, True, 2, 360, Nothing, Nothing, Nothing), DataTable)
                    Catch ex As Exception
                        mOptnRec = Nothing
                    Finally
                        ' The row is assigned in Finally, so any returned table with rows is used;
                        ' the Catch branch only leaves the cache empty, and the exception is not
                        ' rethrown.
                        If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then
                            mOptnRec = tbl.Rows(0)
                        End If
                    End Try
                End If

                Return mOptnRec

            End Get
            Set(ByVal Value As DataRow)

                ' Assigning Nothing clears the cache and makes the next read go back to the
                ' database.
                mOptnRec = Value

            End Set
        End Property


        Public ReadOnly Property ConnectionID As String
            Get
                ' Rebuilt on every read. A missing session gives empty user, MAC and session
                ' parts, e.g. dbName "C1" with no session, process "Sync" and no suffix gives
                ' "C1----Sync-".
                Return GetConnectionID(dbName, mSession?.sUserId, mSession?.ClientMAC, mSession?.IDWithoutHyphens, ProcessName, mConnectionIDSuffix)
            End Get
        End Property

        Public Property provider() As Integer
            Get
                Return mProvider

            End Get
            Set(ByVal Value As Integer)

                mProvider = Value

            End Set
        End Property

        Public ReadOnly Property connStr() As String
            Get

                ' Callers get Nothing only when mLogin is Nothing; after resetSettings it is at
                ' least an empty string, so a "database=...;" string is returned.
                If mLogin Is Nothing Then
                    Return Nothing
                Else
                    ' Relies on mLogin ending in a semicolon, e.g. "server=S;uid=U;pwd=P;" with
                    ' database C1 and pooling off gives
                    ' "server=S;uid=U;pwd=P;database=C1;pooling=false;".
                    Dim connStringWithPool As String = String.Format("{0}database={1};", mLogin, mDbName)
                    If mPooling = False Then
                        connStringWithPool &= "pooling=false;"
                    End If
                    Return connStringWithPool
                End If

            End Get
        End Property

        Public Property backupDir() As String
            Get
                Return mBkupDir
            End Get
            Set(ByVal Value As String)
                mBkupDir = Value
            End Set
        End Property

        Public Property loginTimeout() As String
            Get
                Return mLoginTimeout
            End Get
            Set(ByVal Value As String)
                mLoginTimeout = Value
            End Set
        End Property


        Public ReadOnly Property dbPwd() As String
            Get
                If mLogin Is Nothing Then
                    Return Nothing
                Else
                    Dim i As Integer
                    ' The key search is lowercased, so PWD= and Pwd= also match. The semicolon is
                    ' searched in mLogin itself; a last value without one runs to the end. For
                    ' "server=S;uid=U;PWD=abc;", i is 15, j is 22, and the result is Substring(19,
                    ' 3) = "abc".
                    i = mLogin.ToLower.IndexOf("pwd=")
                    If i < 0 Then Return Nothing
                    Dim j As Integer = mLogin.IndexOf(";", i)
                    If j < 0 Then j = mLogin.Length
                    Return mLogin.Substring(i + 4, j - i - 4)
                End If
            End Get
        End Property

        Public Property dllPath() As String
            Get
                Return mDllPath
            End Get
            Set(ByVal Value As String)
                mDllPath = Value
            End Set
        End Property

        Public Property dbName() As String
            Get
                Return mDbName
            End Get
            Set(ByVal Value As String)
                mDbName = Value
            End Set
        End Property

        Public Property pooling() As Boolean
            Get
                Return mPooling
            End Get
            Set(ByVal Value As Boolean)
                mPooling = Value
            End Set
        End Property


        ''' <summary>
        ''' Only provider index 0 is handled; any other provider value leaves mLogin unchanged
        ''' without error. The built string always ends in a semicolon, as connStr expects.
        ''' </summary>
        Public Sub changeConnStr(ByVal server As String, ByVal user As String, ByVal pass As String)

            Select Case mProvider
                Case 0
                    mLogin = "server=" & server & ";uid=" & user & ";pwd=" & pass & ";"
            End Select
        End Sub

        ''' <summary>
        ''' The string is stored as given, still encrypted if it was encrypted, and should not carry
        ''' its own database key because connStr appends one.
        ''' </summary>
        Public Sub changeConnStr(ByVal connString As String)

            Select Case mProvider
                Case 0
                    mLogin = connString
            End Select
        End Sub

        ''' <summary>
        ''' Reloads from the global settings only, so an alternate connection string chosen in the
        ''' constructor is replaced by the default login. Nothing values become empty strings;
        ''' mDllPath is not reloaded, only defaulted to "" if missing.
        ''' </summary>
        Public Sub resetSettings()
            mProvider = CInt(MISettings.GetValue(MISettings.SettingName.gProviderIndex, Nothing))
            mLogin = MIGlobalUtils.GetDecryptedConnectionString(MISettings.GetValue(MISettings.SettingName.gAutoConnectString, Nothing))
            If mLogin Is Nothing Then mLogin = ""
            If mDllPath Is Nothing Then mDllPath = ""
            mBkupDir = MISettings.GetValue(MISettings.SettingName.BackupDir, Nothing)
            If mBkupDir Is Nothing Then mBkupDir = ""
            mLoginTimeout = MISettings.GetValue(MISettings.SettingName.DBLoginTimeout, Nothing)
            If mLoginTimeout Is Nothing Then mLoginTimeout = CStr(0.5)
        End Sub

        ''' <summary>
        ''' mLogin is encrypted before it is stored. If it came from an alternate string, that
        ''' string becomes the saved default; dllPath and pooling are not written.
        ''' </summary>
        Public Sub writeSettings()
            MISettings.SetValue(MISettings.SettingName.gProviderIndex, mProvider.ToString())
            MISettings.SetValue(MISettings.SettingName.gAutoConnectString, EncDec.PWEncrypt(mLogin, Nothing))
            MISettings.SetValue(MISettings.SettingName.BackupDir, mBkupDir)
            MISettings.SetValue(MISettings.SettingName.DBLoginTimeout, mLoginTimeout)

        End Sub

        Public Shared Function ConnectionIsToAzureServer(connectionString As String, Optional session As MISession = Nothing) As Boolean
            ' A session already flagged as Azure short-circuits to True. Otherwise the server name
            ' is checked, and MIGlobalUtils.IsAzureServer(Nothing) can still report True even for
            ' a local server name.
            If session Is Nothing OrElse Not session.IsAzureServer Then
                Return (GetServerTypeFromConnectionString(connectionString) = gDatabaseServerType.AzureSQL) OrElse MIGlobalUtils.IsAzureServer(Nothing)
            End If
            Return True
        End Function

        ''' <summary>
        ''' For a given company DB name, lookup the alternative connection string set for it in the multi-tenant architecture "MIBASE" database (MISBMM64).
        ''' If an alternate connection string is provided in the MIORGS table that will always override the default MISBMM64 connection string. 
        ''' </summary>
        Public Shared Function GetAlternateConnectionString(companyDBName As String) As String
            ' A company DB name of "MISBMM64" is actually the "blank" MIBASE DB to be utilized for the login process before a company DB can be chosen. So, 
            '  it would preclude the lookup to find its own alternate connection (most likely). 
            If companyDBName Is Nothing OrElse companyDBName = "MISBMM64" Then
                Return Nothing
            Else

                ' Reuses the alternate string already held by the first open connection's config
                ' for this database, avoiding a round trip to MISBMM64. A stored empty string is
                ' returned as is.
                Dim alternateConnectionString As String = IxviLorDBConn.GetFirstDatabaseConnection(companyDBName)?.mConfig.AlternateConnectionString

                If alternateConnectionString IsNot Nothing Then
                    Return alternateConnectionString
                End If

                ' The IF EXISTS guard makes older MIORGS schemas without the column return NULL
                ' instead of failing. The inner SELECT goes through EXEC so it is compiled only
                ' when the column exists. Quotes are quadrupled because the name sits in a literal
                ' inside EXEC's literal: O'Neil is sent as O''''Neil, EXEC sees O''Neil, and the
                ' query matches O'Neil.
                Dim command As String = String.Format("IF EXISTS(SELECT 1 FROM SYS.COLUMNS WHERE NAME = N'alternateServerConnectionString' AND OBJECT_ID = OBJECT_ID(N'MIORGS'))
                                        EXEC('SELECT alternateServerConnectionString from MIORGS where orgId = ''{0}'' AND orgType = 0')
                                    ELSE
                                        SELECT NULL", companyDBName.Replace("'", "''''"))

                Dim myDB As DBBaseClass = New DBBaseClass("MISBMM64", True, Nothing, "")
                Try
                    ' NOTE: If command timeouts are happening too frequently/without a valid reason when executing this function, the reason is likely because
                    '  1. the default_transaction_isolation_level for the MISBMM64 DB is default (NOT SET TO snapshot)
                    '  2. the AppDB schema needs to be re-compared against the SchemaControl file for this DB.
                    ' DBs running an older schema version take around ~13 seconds to complete this call, whereas DBs on a column-up-to-date schema can complete this call in 0-1 seconds
                    Dim alternateConnectionValue As Object = myDB.ExecuteQuery(gReturnType.Scalar, command, CommandType.Text, "MIORGS", Nothing, True, 15, 360, Nothing, Nothing, Nothing)

                    ' The ELSE branch, a NULL column value or no matching organisation all end
                    ' here as Nothing, which makes the constructor keep the default login.
                    If IsDBNull(alternateConnectionValue) OrElse alternateConnectionValue Is Nothing Then
                        Return Nothing
                    End If

                    Return MIGlobalUtils.GetDecryptedConnectionString(CStr(alternateConnectionValue))

                Catch
                    ' A failure to decrypt the stored string is raised, not read as "no alternate",
                    ' which would connect the company through the default login.
                    Throw
                End Try
            End If
        End Function

        Public Shared Function GetServerTypeFromConnectionString(connectionString As String) As gDatabaseServerType
            ' The input is passed through GetDecryptedConnectionString before the server key is
            ' read, so callers can pass the stored setting value directly.
            Dim serverName As String = IxviLorDBConfig.GetServerNameFromConnectionString(MIGlobalUtils.GetDecryptedConnectionString(connectionString))

            If Not String.IsNullOrEmpty(serverName) Then
                ' Specifically use periods "." rather than ":" because a Serial port would show data like "server=COM1"
                ' Will account for later versions of SQL Server to allow for and test a port suffix on the server name.
                Dim localServerPrefixes() As String = {".", "(local)", "localhost", Environment.MachineName}
                ' Prefix matching classifies ".\SQLEXPRESS" and "localhost,1433" as Local. It is
                ' tested before the Azure suffix, so a name that starts with a local prefix is
                ' Local even if it ends in .database.windows.net; "db01.corp" falls through to
                ' Remote.
                If localServerPrefixes.Any(Function(localServerPrefix) serverName.StartsWith(localServerPrefix, StringComparison.OrdinalIgnoreCase)) Then
                    Return gDatabaseServerType.Local
                ElseIf serverName.EndsWith(".database.windows.net", StringComparison.OrdinalIgnoreCase) Then
                    Return gDatabaseServerType.AzureSQL
                Else
                    Return gDatabaseServerType.Remote
                End If
            Else
                ' A missing server key or an unparseable string both give None, because
                ' GetElementFromConnectionString returns "" in either case.
                Return gDatabaseServerType.None
            End If
        End Function

        Public Shared Function IsConnectionStringValid(connectionString As String) As Boolean
            ' Connection string should work like server=myServerName;uid=myUsername;pwd=myPassword;database=myDB;
            If String.IsNullOrWhiteSpace(connectionString) Then Return False

            Try
                ' Valid only means DbConnectionStringBuilder can parse the text into a non-empty
                ' string; required keys and reachability are not checked.
                Return Not String.IsNullOrEmpty(New System.Data.Common.DbConnectionStringBuilder() With {
                    .ConnectionString = connectionString
                }.ConnectionString)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Shared Function GetElementFromConnectionString(connectionString As String, elementName As String) As String
            ' The literal "name=" check is case-sensitive and allows no space before "=", so
            ' "Server=db01" or "server = db01" returns "" even though the builder would find the
            ' key.
            Return If(IsConnectionStringValid(connectionString) AndAlso connectionString.Contains(String.Format("{0}=", elementName)),
                    (New System.Data.Common.DbConnectionStringBuilder() With {
                        .ConnectionString = connectionString
                    }.Item(elementName)).ToString(),
                    "")
        End Function

        Private Shared Function ConnectionStringContainsElement(connectionString As String, elementName As String) As Boolean
            ' Only the literal "name=" text is tested; the string is not parsed, so a key
            ' appearing inside another value also counts.
            Return (Not String.IsNullOrWhiteSpace(connectionString)) AndAlso connectionString.Contains(String.Format("{0}=", elementName))
        End Function

        Public Shared Function ConnectionStringContainsServer(connectionString As String) As Boolean
            Return ConnectionStringContainsElement(connectionString, "server")
        End Function

        Public Shared Function GetServerNameFromConnectionString(connectionString As String) As String
            Return GetElementFromConnectionString(connectionString, "server")
        End Function

        Public Shared Function GetUsernameFromConnectionString(connectionString As String) As String
            Return GetElementFromConnectionString(connectionString, "uid")
        End Function

        Public Shared Function GetPasswordFromConnectionString(connectionString As String) As String
            Return GetElementFromConnectionString(connectionString, "pwd")
        End Function

        Public Shared Function GetConnectionID(dbName As String, userID As String, clientMac As String, sessionID As String, Optional processName As String = Nothing, Optional connectionNumber As String = Nothing) As String
            ' Produces e.g. "C1-u1-M-S-Sync-2" for dbName C1, user u1, MAC M, session S, process
            ' Sync and number 2. An empty process name still adds a "-", whereas Nothing adds
            ' nothing.
            Return String.Format("{0}-{1}-{2}-{3}-{4}{5}", If(dbName, ""), If(userID, ""), If(clientMac, ""), If(sessionID, ""), If(processName IsNot Nothing, String.Format("{0}-", processName), ""), If(connectionNumber, ""))
        End Function

    End Class

End Namespace
