' Handles client-side login, logout, connection clearing and table-metadata lookups for
' MISourceComponent. GetPermissions is the login entry point: it checks the session fields, then
' calls either the web-service proxy or ClientGetPermission locally, and turns any exception into
' an error-table row keyed by the MISYSer code found in its message. ClientGetPermission runs
' local checks in a fixed order (user-resource state, then database version, then group
' permissions) and throws UnauthorizedAccessException carrying a MISYSer code on failure. LogOut
' and the Clear methods also branch on mUseWS, giving the proxy a fresh UsernameToken and
' DefaultPolicy before each call.
#Region " Imports Namespace "
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting
Imports System.Security.Principal
Imports System.Xml.Serialization

Imports IxviLor.Client.Globals
Imports IxviLor.DB.DBBaseClass
Imports IxviLor.DB
Imports IxviLor.Server.IxviLorSecurity
Imports IxviLor.LicenseOnWinForm
Imports IxviLor.TblDefManager.MITblDefManager
Imports IxviLor.Security
Imports IxviLor.ClientGlobals
Imports IxviLor.Globals.MISession
Imports IxviLor.Client.Drawing
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.Globals
Imports IxviLor.Server
Imports Microsoft.Web.Services3
Imports Microsoft.Web.Services3.Design
Imports Microsoft.Web.Services3.Messaging
Imports Microsoft.Web.Services3.Security.Tokens
Imports Microsoft.Web.Services3.Security.X509
Imports System.Web.Services.Protocols
Imports System.Web.Services


#End Region

Namespace IxviLor.Client.MISourceComponent
	Partial Public Class MISourceComponent
        Inherits System.ComponentModel.Component

#Region " Private Variables "
#End Region

#Region "Client security procedure"
        ''' <summary>
        ''' Returns one Boolean per permission bit of the user's group, or a one-element False array
        ''' when the resource check finds no license restriction. GetPermissions treats that
        ''' one-element result as error 750. A real result always has a length that is a multiple of
        ''' 8, so it can never be taken for that marker. Every other failure is thrown as
        ''' UnauthorizedAccessException whose message holds "MISYSer" plus a code, which
        ''' GetPermissions searches for.
        ''' </summary>
        Public Function ClientGetPermission(ByVal UserName As String, ByVal Pwd As String) As Boolean()

            ' The thread principal is set before any server or database call, so the calls below
            ' run under this user's identity.
            System.Threading.Thread.CurrentPrincipal = New MIPrincipal(New MIIdentity(UserName), Pwd, ConstructUserNameForToken(True), "[LOCAL]")
            Dim oSource As New IxviLor.Server.MISrcDbManager
            oSource.SrcDbAdminService("1", 15, Nothing)


            Dim oDBBaseClass As IxviLor.DB.DBBaseClass
            oDBBaseClass = New IxviLor.DB.DBBaseClass(Nothing, True, Nothing, "")
            Dim sSql As String
            ' The password is matched inside the subquery. As a result, a wrong password and an
            ' unknown user both give zero rows, which is reported later as error 700.
            sSql = "SELECT MIGROUP.[permissions], mUSER.acctStatus FROM MIGROUP INNER JOIN " _
                    & "(SELECT groupId, acctStatus FROM MIUSER WHERE userId = @userId AND userPwd = @userPwd) as mUSER " _
                    & "ON MIGROUP.groupId = mUSER.groupId"
            Dim aParams(1) As SqlClient.SqlParameter
            aParams(0) = New SqlParameter("@userId", SqlDbType.NVarChar, 8)
            aParams(0).Value = UserName
            aParams(1) = New SqlParameter("@userPwd", SqlDbType.NVarChar, 256)
            aParams(1).Value = Pwd
            Dim reader As IDataReader
            Dim res As Boolean
            Dim iStatus As Integer
            Dim permissions() As Boolean
            Dim Permission() As Byte = Nothing

            Dim error_msg As String = " "
            Dim vers As Boolean

            Dim authenticationHeader As String
            ' Id and UserId come from the current session, while the version query below reads
            ' mSession.sOrgId. Both are expected to describe the same user.
            Dim Id As String = CType(IxviLor.Globals.MISession.getCurrentSession, IxviLor.Globals.MISession).sOrgId.Trim
            Dim UserId As String = CType(IxviLor.Globals.MISession.getCurrentSession, IxviLor.Globals.MISession).sUserId.Trim
            ' The key has the form "org|user". It names this user's entries in MIProcessManager
            ' and MITransactionManager and is passed with the MAC address to each
            ' SrcProcessUserResource call.
            authenticationHeader = Id & "|" & UserId

            Dim mac As String
            mac = mSession.ClientMAC
            If mac Is Nothing Then mac = ""
            Dim oSecSource As New IxviLor.Server.Source
            Dim argMac() As Object = {authenticationHeader, mac}

            ' The two branches ask SrcProcessUserResource different operation codes. In each
            ' branch, a True from the first check continues to the version check, and a False ends
            ' in either a thrown code (757 or 752) or the one-element False array.
            If Id <> "MISBMM64" Then
                ' When this check returns True, the process and transaction entries held under
                ' this user's key are cleared before the next check runs.
                If CBool(oSecSource.SrcProcessUserResource("MIUSERMANAGER", 1, argMac)) Then 'inactive user
                    IxviLor.Globals.MIProcessManager.ClearByKeyName(authenticationHeader)
                    IxviLor.Globals.MITransactionManager.ClearTxn(Id, UserId)
                End If

                If CBool(oSecSource.SrcProcessUserResource("MIUSERMANAGER", 8, argMac)) Then 'acitive user
                    'wait
                Else
                    Dim iError As Integer = oSecSource.SrcProcessUserResource("MIUSERMANAGER", 2, Nothing) 'license restriction
                    ' Any positive count is replaced by the fixed code 757, so GetPermissions only
                    ' ever sees 757 from this path.
                    If iError > 0 Then
                        iError = 757
                        Throw New System.UnauthorizedAccessException("MISYSer" & CStr(iError))
                    Else
                        'no license restriction and user alredy logged on on this machine
                        Dim arr(0) As Boolean : arr(0) = False : Return arr
                    End If
                End If
            Else
                If CBool(oSecSource.SrcProcessUserResource("MIUSERMANAGER", 0, argMac)) Then 'user is already logged on 
                    'wait
                Else
                    If CBool(oSecSource.SrcProcessUserResource("MIUSERMANAGER", 7, argMac)) Then
                        Dim iError As Integer = 752
                        Throw New System.UnauthorizedAccessException("MISYSer" & CStr(iError)) 'clone user
                    Else
                        'no license restriction and user alredy logged on on this machine
                        Dim arr(0) As Boolean : arr(0) = False : Return arr
                    End If
                End If
            End If
Check_Version:
            Dim sSql1 As String
            Dim bReaderOpen As Boolean = False
            Dim reader1 As SqlClient.SqlDataReader = Nothing
            Dim aParams1(0) As SqlClient.SqlParameter
            ' A failure to run the query becomes code 753 with the provider message placed between
            ' two MISYSer753 tags. GetPermissions reports that as a connection failure.
            Try
                sSql1 = "SELECT versVer from MIOPTN WHERE orgId = @orgId"
                aParams1(0) = New SqlParameter("@orgId", SqlDbType.NVarChar, 12)
                aParams1(0).Value = mSession.sOrgId
                reader1 = CType(oDBBaseClass.ExecuteQuery(gReturnType.ReaderPrivate, sSql1, CommandType.Text, _
                 "Read versVer", aParams1, False, 5, 360), SqlClient.SqlDataReader)
            Catch ex As Exception
                If Not reader1 Is Nothing Then
                    reader1.Close()
                End If

                Dim iError As Integer = 753
                error_msg = "MISYSer" & CStr(iError) & ": " & ex.Message & " :MISYSer" & CStr(iError)
                Throw New System.UnauthorizedAccessException(error_msg)
            End Try
            ' An MIOPTN table with no row for this organisation is reported as 756 rather than as
            ' a version mismatch.
            If Not reader1.HasRows Then
                reader1.Close()
                Dim iError As Integer = 756
                Throw New System.UnauthorizedAccessException("MISYSer" & CStr(iError))
            End If

            ' The check passes as soon as any row matches the expected version. The 755 error is
            ' raised only if the last row read did not match. The same special organisation id as
            ' above chooses which version comparison applies.
            While reader1.Read
                Dim v As Boolean
                If Id <> "MISBMM64" Then
                    v = VERSIONS.SameAsCurrentMigrationDBVersion(reader1.GetValue(0))
                Else
                    v = VERSIONS.SameAsCurrentReleaseDBVersion(CStr(reader1.GetValue(0)))
                End If

                If Not v Then
                    Dim iError As Integer = 755
                    ' The stored version is wrapped between the digit markers 9777 and 7779, which
                    ' GetPermissions uses to cut it back out. For example, "MISYSer755:
                    ' 9777427779" yields "42".
                    error_msg = "MISYSer" & CStr(iError) & ": 9777" & CStr(reader1.GetValue(0)) & "7779"
                    vers = True
                Else
                    error_msg = ""
                    vers = False
                    Exit While
                End If
            End While
            reader1.Close()

            If vers Then
                Throw New System.UnauthorizedAccessException(error_msg)
            End If
get_permission:
            Try
                reader = oDBBaseClass.ExecuteQuery(gReturnType.ReaderPrivate, sSql, CommandType.Text, " GetPermissions", aParams, False, 5, 360)
            Catch ex As Exception
                If Not reader Is Nothing Then
                    DirectCast(reader, SqlDataReader).Close()
                End If

                Dim iError As Integer = 753
                error_msg = "MISYSer" & CStr(iError) & ": " & ex.Message & " :MISYSer" & CStr(iError)
                Throw New System.UnauthorizedAccessException(error_msg)
            End Try
            ' No rows means the user/password pair matched no user in any group, reported as 700
            ' with the user name.
            If Not CType(reader, SqlDataReader).HasRows Then
                reader.Close()
                Dim iError As Integer = 700
                'no Id anymore
                Throw New System.UnauthorizedAccessException("MISYSer" & CStr(iError) & ": " & UserName)
            End If
            ' If several rows come back, the values from the last row win.
            While CType(reader, SqlDataReader).Read
                Permission = CType(reader.GetValue(0), Byte())
                iStatus = CType(reader.GetValue(1), Integer) 'active flag
            End While
            reader.Close()

            ' A positive account status is treated as inactive. Operation 1 is called again before
            ' throwing 758.
            If iStatus > 0 Then
                oSecSource.SrcProcessUserResource("MIUSERMANAGER", 1, argMac)
                Dim sError As Integer = 758
                Throw New System.UnauthorizedAccessException("MISYSer" & CStr(sError) & ": " & UserName) 'inactive user
            End If
            ' The current session is replaced by a local one with an empty password and "[LOCAL]"
            ' as server. The org, user, language, prefix, session ID and ClientMAC are copied from
            ' mSession.
            IxviLor.Globals.MISession.setCurrentSession(New IxviLor.Globals.MISession(mSession.sOrgId, mSession.sUserId, "", mSession.sLang, mSession.sDllPrefix, Nothing, "[LOCAL]", Nothing, False, Nothing, Nothing, False, False, 35000, mSession.ID) With {.ClientMAC = mSession.ClientMAC})

            ' BitArray expands each byte into 8 flags, least significant bit first. For example,
            ' the byte 5 gives True, False, True, False, False, False, False, False.
            Dim bArray As BitArray = New BitArray(Permission)
            ReDim permissions((bArray.Count - 1))
            bArray.CopyTo(permissions, 0)
            ' If constructing LocalUserValidate fails, operation 1 is called and the failure is
            ' rethrown as a plain Exception with only the original message.
            Try
                Dim okUser As IxviLor.Security.LocalUserValidate
                okUser = New IxviLor.Security.LocalUserValidate
            Catch ex As Exception
                oSecSource.SrcProcessUserResource("MIUSERMANAGER", 1, argMac)
                Throw New System.Exception(ex.Message)
            End Try

            Return permissions
        End Function
#End Region

#Region " GetPermissions "
        ''' <summary>
        ''' Returns the permission flags, or Nothing after adding a row to ErrorTable. The
        ''' ErrorTable is cleared first, so it then holds only this call's error. Empty user id,
        ''' empty password and a null ClientMAC are rejected (701, 702, 705) before any remote or
        ''' local call.
        ''' </summary>
        Public Function GetPermissions(Optional ByVal isWebApp As Boolean = False) As Boolean()
            Dim permissions() As Boolean
            Dim iError As Integer
            ErrorTable.Clear()
            If mSession.sUserId.Trim(" ") = "" Then
                iError = 701
                InsertErrRow(0, "", "", iError)
                Return Nothing
            End If
            If mSession.sUserPwd.Trim(" ") = "" Then
                iError = 702
                InsertErrRow(0, "", "", iError)
                Return Nothing
            End If
            If mSession.ClientMAC Is Nothing Then 'non web application may have session.ClientMAC = Nothing
                iError = 705
                InsertErrRow(0, "", "", iError)
                Return Nothing
            End If
            
            Try
                If mUseWS Then
                    ' The proxy needs a new credential and policy before each call. The token
                    ' carries the session password as plain text.
                    Dim token1 As New UsernameToken(ConstructUserNameForToken(False), CStr(IxviLor.Globals.MISession.getCurrentSession.sUserPwd), PasswordOption.SendPlainText)
                    SProxy.SetClientCredential(Of UsernameToken)(token1)
                    SProxy.SetPolicy(Me.DefaultPolicy)
                    permissions = SProxy.GetPermissions(mSession.sUserId, mSession.sUserPwd, isWebApp)
                Else
                    permissions = ClientGetPermission(mSession.sUserId, mSession.sUserPwd)
                End If 
                ' A one-element array is the marker from the "already logged on" path, not a
                ' permission set, so it becomes error 750.
                If permissions.Length = 1 Then
                    permissions = Nothing
                    iError = 750
                    InsertErrRow(0, "", "", iError)
                End If

            Catch err As System.Net.WebException
                permissions = Nothing                
                iError = 703
                InsertErrRow(0, "", err.Message, iError)
            Catch err As Exception
                permissions = Nothing
                Dim error_str As String = " "
                ' The checks run in sequence and none stops the others, so if a message contains
                ' several codes, the last matching check decides error_str.
                If InStr(err.Message, "MISYSer" & CStr(700)) Then
                    error_str = "UnauthorizedAccessException"
                End If
                If InStr(err.Message, "MISYSer" & CStr(753)) Then
                    error_str = "Can not connect to DataBase"
                End If
                If InStr(err.Message, "License error") Then
                    error_str = "LicenseException"
                End If
                If InStr(err.Message, "MISYSer" & CStr(751)) Then
                    error_str = "Time limit"
                End If
                If InStr(err.Message, "MISYSer" & CStr(752)) Then
                    error_str = "Clone user"
                End If
                If InStr(err.Message, "MISYSer" & CStr(755)) Then
                    error_str = "Wrong DB version"
                End If
                If InStr(err.Message, "MISYSer" & CStr(756)) Then
                    error_str = "DB has invalid format"
                End If
                If InStr(err.Message, "MISYSer" & CStr(757)) Then
                    error_str = "Local user works along"
                End If
                If InStr(err.Message, "MISYSer" & CStr(758)) Then
                    error_str = "Inactive User"
                End If
                Select Case error_str
                    Case "UnauthorizedAccessException"
                        InsertErrRow(0, "", "", 700)
                    Case "LicenseException"
                        ' The reported version is cut out between the 9777 and 7779 markers. If
                        ' either marker is missing, or they are out of order, the whole message is
                        ' used instead.
                        Dim ss As Integer = err.Message.IndexOf("9777")
                        Dim s1 As Integer = err.Message.IndexOf("7779")
                        Dim relVer As String
                        If ss >= 0 And s1 > ss Then
                            relVer = err.Message.Substring(ss + 4, s1 - ss - 4)
                        Else
                            relVer = err.Message
                        End If
                        InsertErrRow(0, "", relVer, 760, relVer)
                        If mUseWS Then
                            ' The login may already have made a session on the server, so it is
                            ' logged out there.
                            LogOut() ' to clear session on the server side
                        End If
                    Case "Wrong DB version"
                        Dim ss As Integer = err.Message.IndexOf("9777")
                        Dim s1 As Integer = err.Message.IndexOf("7779")
                        Dim dBVer As String
                        If ss >= 0 And s1 > ss Then
                            dBVer = err.Message.Substring(ss + 4, s1 - ss - 4)
                        Else
                            dBVer = err.Message
                        End If
                        InsertErrRow(0, "", dBVer, 755, dBVer)
                    Case "Time limit"
                        InsertErrRow(0, "", "", 751)
                    Case "Clone user"
                        InsertErrRow(0, "", "", 752)
                    Case "Can not connect to DataBase"
                        InsertErrRow(0, "", err.Message, 753, err.Message)
                    Case "DB has invalid format"
                        InsertErrRow(0, "", "", 756)
                    Case "Local user works along"
                        InsertErrRow(0, "", "", 757)
                    Case "Inactive User"
                        InsertErrRow(0, "", "", 758)
                    Case Else
                        InsertErrRow(0, "", "", 754, err.Message)
                End Select
            Finally
                mSession = Nothing
                IxviLor.Globals.MISession.setCurrentSession(mSession)
            End Try

            GetPermissions = permissions
        End Function
#End Region

#Region " LogOut "
        ''' <summary>
        ''' Does nothing and returns False when there is no current session. Otherwise it ends the
        ''' session through the proxy or locally and returns the result of that call. A False result
        ''' also adds error 752 to ErrorTable.
        ''' </summary>
        Public Function LogOut(Optional ByVal bClientMac As Boolean = False) As Boolean
            Dim bRes As Boolean
            Dim AuthenticationHeader As String
            Dim Id As String
            Dim UserId As String

            If Not IxviLor.Globals.MISession.getCurrentSession Is Nothing Then
                Try
                    If mUseWS Then
                        Dim token1 As New UsernameToken(ConstructUserNameForToken(True), CStr(IxviLor.Globals.MISession.getCurrentSession.sUserPwd), PasswordOption.SendPlainText)
                        SProxy.SetClientCredential(Of UsernameToken)(token1)
                        SProxy.SetPolicy(Me.DefaultPolicy)
                        Dim sId As String
                        ' With bClientMac set, the server receives "NoClientMac" instead of the
                        ' user id.
                        If bClientMac Then
                            sId = "NoClientMac"
                        Else
                            sId = CStr(IxviLor.Globals.MISession.getCurrentSession.sUserId)
                        End If
                        bRes = SProxy.LogOut(sId)
                    Else
                        With CType(IxviLor.Globals.MISession.getCurrentSession, IxviLor.Globals.MISession)
                            Id = .sOrgId.Trim : UserId = .sUserId.Trim
                            AuthenticationHeader = Id & "|" & UserId
                            Dim mac As String = .ClientMAC
                            Dim argMac() As Object = {AuthenticationHeader, mac}
                            ' Locally, the logout is operation 1 on MIUSERMANAGER with the same
                            ' "org|user" key and MAC that ClientGetPermission uses.
                            bRes = CBool(Me.SrcProcessUserResource("MIUSERMANAGER", 1, argMac))
                        End With
                        ' These clean-ups run after the resource call and before the session is
                        ' cleared, because they need the Id and UserId read from that session.
                        MIProcessManager.ClearByKeyName(AuthenticationHeader)
                        MITransactionManager.ClearTxn(Id, UserId)
                        IxviLorDBConn.ClearUserConnections()
                        IxviLor.Globals.MISession.setCurrentSession(Nothing)
                    End If
                    If Not bRes Then
                        InsertErrRow(0, "", "", 752)
                    End If
                Catch ex As Exception
                    InsertErrRow(0, "", ex.Message)
                Finally
                    ' mSession is cleared even when the logout call fails.
                    mSession = Nothing
                End Try

                LogOut = bRes
            End If
        End Function
#End Region

#Region " ClearUserDatabaseConnections "
        ''' <summary>
        ''' Clears database connections for a user given by explicit credentials. The proxy path
        ''' runs only when a server URL is set and the web service is in use; otherwise only local
        ''' connections are cleared. A temporary session is built with the password encrypted by
        ''' MIUtils.EncryptDataAES using userId &amp; company, and the proxy is reinitialised to its
        ''' URL.
        ''' </summary>
        Public Sub ClearUserDatabaseConnections(ByVal userId As String, ByVal userPwd As String, ByVal company As String)

            If Not String.IsNullOrWhiteSpace(mServerUrl) AndAlso mUseWS Then
                Try
                    Dim tmp As String = MIUtils.EncryptDataAES(userPwd, userId & company)
                    Dim oSessionNew As IxviLor.Globals.MISession = New IxviLor.Globals.MISession(company, userId, tmp, "ENG", "MILANG", Nothing, mServerUrl, Nothing, mUseWS, Nothing, Nothing, False, False, 35000, Nothing)
                    oSessionNew.GetMAddress() 'has to come first to define client mac address
                    InitializeSProxy(oSessionNew.serverURL)

                    Dim token2 As New UsernameToken(ConstructUserNameForToken(True, True, oSessionNew), oSessionNew.sUserPwd, PasswordOption.SendNone)
                    SProxy.SetClientCredential(Of UsernameToken)(token2)
                    SProxy.SetPolicy(Me.DefaultPolicy)
                    ' Errors from the remote call go through HandleLogInExceptions rather than
                    ' straight into ErrorTable.
                    SProxy.ClearUserDatabaseConnections()

                Catch ex As Exception
                    HandleLogInExceptions(ex)
                End Try
            Else
                IxviLorDBConn.ClearUserConnections()
            End If
        End Sub
        ''' <summary>
        ''' Uses the current session's credentials. The proxy is created from the default URL if
        ''' none exists yet. With no current session, or when mUseWS is False, only local
        ''' connections are cleared.
        ''' </summary>
        Public Sub ClearUserDatabaseConnections()
            Try
                If mUseWS AndAlso Not IxviLor.Globals.MISession.getCurrentSession Is Nothing Then
                    If SProxy Is Nothing Then InitializeSProxy(MIUtils.GetDefaultWebServiceURL)

                    Dim token1 As New UsernameToken(ConstructUserNameForToken(True), CStr(IxviLor.Globals.MISession.getCurrentSession.sUserPwd), PasswordOption.SendPlainText)
                    SProxy.SetClientCredential(Of UsernameToken)(token1)
                    SProxy.SetPolicy(Me.DefaultPolicy)
                    SProxy.ClearUserDatabaseConnections()
                Else
                    IxviLorDBConn.ClearUserConnections()
                End If
            Catch ex As Exception
                InsertErrRow(0, "", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Unlike the overload above, this does not check for a current session before reading its
        ''' password. Any exception is caught and added to ErrorTable.
        ''' </summary>
        Public Sub ClearDatabaseConnection(ByVal dbName As String)
            Try
                If mUseWS Then
                    If SProxy Is Nothing Then InitializeSProxy(MIUtils.GetDefaultWebServiceURL)

                    Dim token1 As New UsernameToken(ConstructUserNameForToken(True), CStr(IxviLor.Globals.MISession.getCurrentSession.sUserPwd), PasswordOption.SendPlainText)
                    SProxy.SetClientCredential(Of UsernameToken)(token1)
                    SProxy.SetPolicy(Me.DefaultPolicy)
                    SProxy.ClearDatabaseConnection(dbName)
                Else
                    IxviLorDBConn.ClearConnection(dbName)
                End If
            Catch ex As Exception
                InsertErrRow(0, "", ex.Message)
            End Try
        End Sub
#End Region

#Region " GetExplicitList "
        ''' <summary>
        ''' Splits the stored comma-separated list without trimming. For example, "A, B" gives "A"
        ''' and " B". A null or blank list returns Nothing rather than an empty array.
        ''' </summary>
        Public Function GetExplicitList(ByVal TName As String) As String()
            Dim ExpList As String

            ExpList = GetTableExplicitList(TName)
            If ExpList Is Nothing OrElse ExpList.Trim.Length = 0 Then Return Nothing
            Return ExpList.Split(",")
        End Function
#End Region

#Region " GetHeaderList "
        Public Function GetHeaderList(ByVal TName As String) As String()
            Dim HeaderList As String

            HeaderList = GetTableHeaderList(TName)
            If HeaderList Is Nothing OrElse HeaderList.Trim.Length = 0 Then Return Nothing
            Return HeaderList.Split(",")
        End Function
#End Region

#Region " GetFKList "
        ''' <summary>
        ''' Foreign-key entries are separated by ";" rather than ",", since each entry may itself
        ''' contain commas.
        ''' </summary>
        Public Function GetFKList(ByVal TName As String) As String()
            Dim FKList As String

            FKList = GetTableFKList(TName)
            If FKList Is Nothing OrElse FKList.Trim.Length = 0 Then Return Nothing
            Return FKList.Split(";")
        End Function
#End Region

#Region " DefinedTables "
        ''' <summary>
        ''' Returns every header table name plus every explicit-list name, sorted, with duplicates
        ''' kept. An empty collection gives a zero-length array, because ReDim to -1 is valid.
        ''' </summary>
        Public Function DefinedTables() As String()
            Dim List As New System.Collections.Generic.List(Of String)
            Dim TabList() As String

            For i As Integer = 0 To ListCollection.Count - 1
                List.Add(m_ListCollection(i).TableName)
                For j As Integer = 0 To m_ListCollection(i).ExplicitList.Count - 1
                    List.Add(m_ListCollection(i).ExplicitList(j).MyName)
                Next
            Next

            List.Sort()
            ReDim TabList(List.Count - 1)
            List.CopyTo(TabList)

            Return TabList
        End Function
#End Region

#Region "DefinedColumnsForTable"

        ''' <summary>
        ''' Merges the column names from GetTableColumnNames with the implicit columns stored for
        ''' the table, then sorts them. Duplicates are kept. An unknown table with no columns
        ''' returns a zero-length array.
        ''' </summary>
        Public Function DefinedColumnsForTable(ByVal tableName As String) As String()
            Dim List As New System.Collections.Generic.List(Of String)
            Dim columns() As String

            columns = GetTableColumnNames(tableName)

            If Not columns Is Nothing Then
                For i As Integer = 0 To columns.Length - 1
                    List.Add(columns(i))
                Next
            End If

            Dim bFound As Boolean = False
            For i As Integer = 0 To ListCollection.Count - 1
                ' A match on the header name takes the header's ImplicitList and stops the search.
                ' Explicit entries of that same header are then not checked.
                If tableName = m_ListCollection(i).TableName Then
                    If Not m_ListCollection(i).ImplicitList Is Nothing AndAlso _
                     m_ListCollection(i).ImplicitList.Trim.Length > 0 Then
                        Dim list1() As String = m_ListCollection(i).ImplicitList.Split(";")
                        For k As Integer = 0 To list1.Length - 1
                            List.Add(list1(k))
                        Next
                    End If
                    Exit For
                End If
                'not a header MyName = tablename, otherwise explicitList MyNames = tablename
                For j As Integer = 0 To m_ListCollection(i).ExplicitList.Count - 1
                    If tableName = m_ListCollection(i).ExplicitList(j).MyName Then
                        ' ExpImplicitList is read at the same index j as ExplicitList, so the two
                        ' collections must stay parallel.
                        If Not m_ListCollection(i).ExpImplicitList(j).MyName Is Nothing AndAlso _
                            m_ListCollection(i).ExpImplicitList(j).MyName.Trim.Length > 0 Then
                            Dim list3() As String = m_ListCollection(i).ExpImplicitList(j).MyName.Split(";")
                            For l As Integer = 0 To list3.Length - 1
                                List.Add(list3(l))
                            Next
                        End If
                        bFound = True
                        Exit For
                    End If
                Next
                ' bFound ends the outer loop after an explicit match, because the Exit For above
                ' leaves only the inner loop.
                If bFound Then Exit For
            Next

            List.Sort()
            ReDim columns(List.Count - 1)
            List.CopyTo(columns)

            Return columns
        End Function

#End Region

	End Class

End Namespace
