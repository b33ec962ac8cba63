Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.TblDefManager
Imports System.Net
Imports System.IO

''' <summary>
''' Holds one user's login to one company. The constructor stores credentials, Connect runs version
''' and duplicate-login checks and builds permissioned and then licensed sessions, and DoLogoff ends
''' the server session. Failures are mostly reported by adding to the ErrorCollection passed in and
''' returning False.
''' </summary>
Friend Class IxviLorConnection

    ' Descriptions:
    '   Handles connections between MIAPI and the webservice.
    '==================================================================================================
    '============================================= MEMBERS ============================================
    '==================================================================================================

    '== STRINGS ==
    Private webserviceURL As String
    ''' <summary>
    ''' The constructor always upper-cases this, and this form goes into every MISession and is what
    ''' GetLoggedIn looks for.
    ''' </summary>
    Private companyname As String
    Private compatabilityVersion As String
    Private username As String
    ''' <summary>
    ''' Only the encrypted and hashed forms of the password are kept; the plain text is used in the
    ''' constructor and not stored.
    ''' </summary>
    Private passwordEncrypted As String
    Private passwordHashed As String
    ''' <summary>
    ''' When Nothing, GetMacAddress has each new session detect the address.
    ''' </summary>
    Private macAddress As String
    '== OTHER ==
    Private errors As ErrorCollection
    '== CONSTS ==
    Private Const singlePCWebserviceURL As String = "[LOCAL]"
    ''' <summary>
    ''' This stays Nothing until SetPermissionsSession runs, is replaced in SetLicensedSession and
    ''' is cleared by DoLogoff. loggedOn is False whenever it is Nothing.
    ''' </summary>
    Private thisSession As MISession = Nothing
    ''' <summary>
    ''' Only DoSetResetErrorCheck sets this to True, when Connect failed because the user was
    ''' already logged on.
    ''' </summary>
    Private canReset As Boolean

    '==================================================================================================
    '============================================ PROPERTIES ==========================================
    '==================================================================================================

    ' Gets the login state of the BLL.
    Public ReadOnly Property loggedOn As Boolean
        Get
            ' With no session this is False without contacting the server; otherwise GetLoggedIn
            ' asks the server for its logged-on users.
            Return thisSession IsNot Nothing AndAlso GetLoggedIn()
        End Get
    End Property

    '== PUBLIC PROPERTIES ==

    Public ReadOnly Property userId As String
        Get
            Return username
        End Get
    End Property

    Friend ReadOnly Property CompanyID As String
        Get
            Return companyname
        End Get
    End Property

    Friend ReadOnly Property EncryptedPassword As String
        Get
            Return passwordEncrypted
        End Get
    End Property

    Friend ReadOnly Property HashedPassword As String
        Get
            Return passwordHashed
        End Get
    End Property

    '==================================================================================================
    '============================================= METHODS ============================================
    '==================================================================================================

    '== CONSTRUCTORS ==

    Public Sub New(webserviceURL As String, companyname As String, username As String, password As String, errors As ErrorCollection, compatabilityVersion As String, macAddress As String)
        ' A Nothing URL selects the single-PC marker, which makes CheckRemoteVersion skip the
        ' server version check.
        If webserviceURL Is Nothing Then
            Me.webserviceURL = singlePCWebserviceURL
        Else
            Me.webserviceURL = webserviceURL
        End If

        ' ToUpper needs a non-Nothing companyname, and the upper-cased value is what GetPwd
        ' receives below.
        Me.companyname = companyname.ToUpper()
        Me.username = username
        passwordEncrypted = EncDec.PWEncrypt(password, Nothing)

        Using ds As New MISourceComponent(webserviceURL)
            passwordHashed = ds.GetPwd(Me.username, password, Me.companyname, False, Nothing)
        End Using

        Me.errors = errors
        Me.compatabilityVersion = compatabilityVersion
        Me.macAddress = macAddress
    End Sub

    '== PUBLIC METHODS ==

    Public Function Connect(Optional isWebApp As Boolean = False) As Boolean
        ' Create the IxviLor session, login the user, and load the permissions and table definitions.
        If Not DoInitialChecks() Then Return False
        ' One new ID per Connect call, reused by both the permissions session and the licensed
        ' session.
        Dim sessionID = Guid.NewGuid.ToString
        Dim permissionsArray() As Boolean = GetPermissionsArray(isWebApp, sessionID)

        ' Okay if the user has been forced to log off and then get an error with error check.
        If Not DoSetResetErrorCheck() Then Return False

        ' This session becomes current before the table definitions load and before
        ' SetLicensedSession reads the licence tables.
        SetPermissionsSession(permissionsArray, sessionID)
        MITblDefManager.LoadFromXML()

        'Check for licenses and create the permanent session.
        If Not SetLicensedSession(permissionsArray, isWebApp, sessionID) Then Return False
        Return True
    End Function

    Public Sub DoLogoff()
        ' Builds a throwaway session carrying the current session's ID, or Nothing if there is
        ' none, and makes it current before LogOut. Afterwards both the current session and
        ' thisSession are cleared, so loggedOn turns False without a server call.
        Dim sess As New MISession(companyname, username, HashedPassword, "ENG", "MILANG", Nothing, webserviceURL, Nothing, True, Nothing, Nothing, False, False, 35000, thisSession?.ID)
        sess.ClientMAC = GetMacAddress(sess)

        MISession.setCurrentSession(sess)

        Using ds As New MISourceComponent
            ds.LogOut()
        End Using

        'Remove entries from the cache.
        IxviLor.SharedGlobals.MIMemoryCache.RemoveObjectsByUser(username)

        MISession.setCurrentSession(Nothing)
        thisSession = Nothing
    End Sub

    Public Sub ResetLogin()
        If canReset Then DoLogoff()
    End Sub

    '== PRIVATE METHODS ==

    Private Function DoInitialChecks() As Boolean
        ' The version check runs before any login query, so an incompatible or unreachable server
        ' stops Connect with only the version error.
        If Not CheckRemoteVersion() Then Return False
        If loggedOn Then
            errors.Add("User Already Logged In!")
            Return False
        End If

        ' See if user has been logged in elsewhere with a different computer.
        Dim sess As MISession = MISession.getCurrentSession
        If sess IsNot Nothing Then
            ' This blocks only when the current session's MAC differs from macAddress and the
            ' server still lists the user. A macAddress of Nothing never equals the session's MAC,
            ' so the server list alone decides then.
            If Not sess.ClientMAC.Equals(macAddress) AndAlso GetLoggedIn() Then
                errors.Add("User Already Logged In")
                Return False
            End If
        End If
        Return True
    End Function

    Private Function GetLoggedIn() As Boolean
        Dim retbool As Boolean = False

        ' See if user has been logged in elsewhere with the same computer.
        If IsNothing(MISession.getCurrentSession()) AndAlso thisSession IsNot Nothing Then MISession.setCurrentSession(thisSession)

        Using ds As New MISourceComponent
            Dim arr() As String = ds.GetUserList
            ' An error from GetUserList, or a Nothing list, leaves the result False.
            If (ds.ErrorTable.Rows).Count = 0 AndAlso Not IsNothing(arr) Then
                Dim temp As String
                For Each temp In arr
                    ' Entries are "company|user"; the upper-cased company and the username must
                    ' each equal a whole part, so a user whose name only holds this one is another.
                    If Array.IndexOf(temp.Split("|"c), companyname) >= 0 AndAlso Array.IndexOf(temp.Split("|"c), username) >= 0 Then
                        retbool = True
                    End If
                Next    'user in company found
            End If      'no error and loggedon users in array
        End Using

        Return retbool
    End Function

    Private Function GetPermissionsArray(isWebApp As Boolean, sessionID As String) As Boolean()
        Dim sess As MISession = MISession.getCurrentSession
        ' A session without permissions is made only when none is current, so GetPermissions has
        ' one to use. SetPermissionsSession replaces it later.
        If IsNothing(sess) Then
            sess = New MISession(companyname, username, HashedPassword, "ENG", "MILANG", Nothing, webserviceURL, Nothing, True, Nothing, Nothing, False, False, 35000, sessionID)
            sess.ClientMAC = GetMacAddress(sess)
            MISession.setCurrentSession(sess)
        End If

        Using ds As New MISourceComponent
            Dim permissionsArray() As Boolean = ds.GetPermissions(isWebApp)
            ' Errors are only collected here; Connect inspects them through DoSetResetErrorCheck.
            errors.Add(ds.ErrorTable)
            Return permissionsArray
        End Using
    End Function

    Private Sub SetPermissionsSession(permissionsArray() As Boolean, sessionID As String)
        ' This session has permissions but no licence list yet; SetLicensedSession replaces it.
        thisSession = New MISession(companyname, username, HashedPassword, "ENG", "MILANG", permissionsArray, Me.webserviceURL, Nothing, True, Nothing, Nothing, False, False, 35000, sessionID)
        thisSession.ClientMAC = GetMacAddress(thisSession)

        MISession.setCurrentSession(thisSession)
        ContextManager.TempSettings = New Hashtable
    End Sub

    ' Makes sure MIAPI and remote IxviLor (in webservice) are compatible.
    Private Function CheckRemoteVersion() As Boolean
        If webserviceURL = singlePCWebserviceURL Then Return True
        Dim versionString As String = ""

        'Rev 6.4.2.5 - Change to support SBM web services:
        Dim index As Integer = webserviceURL.ToLower.IndexOf("miwebservice.asmx")
        ' The catalog page sits beside the service page: /svc/MIWebService.asmx gives
        ' /svc/catalog.aspx, since the search ignores case.
        If index > -1 Then
            Dim catalogPage As String = webserviceURL.Substring(0, index) & "catalog.aspx"
            Try
                If MIUtils.IsValidUrl(catalogPage) Then
                    Using client As New WebClient()
                        Using stream As Stream = client.OpenRead(catalogPage)
                            Using reader As New StreamReader(stream)
                                While Not reader.EndOfStream
                                    Dim line = reader.ReadLine()
                                    If line.Trim.StartsWith("|SBMVERSION=") Then
                                        ' Substring(12) skips the twelve characters of the
                                        ' |SBMVERSION= marker, so "|SBMVERSION=7.1.0" yields
                                        ' "7.1.0". Only the first such line is used.
                                        versionString = line.Trim.Substring(12)
                                        Exit While
                                    End If
                                End While
                            End Using
                        End Using
                    End Using
                End If
            Catch ex As Exception
            End Try
        End If

        If versionString.Length = 0 Then
            errors.Add("Could not get the IxviLor server version from the webservice!")
            Return False
        End If

        ' New Version throws on a string that is not dotted numbers, so both versions must parse.
        Dim remoteVersion As New Version(versionString)
        Dim compatVer As New Version(compatabilityVersion)
        ' Versions compare per component: server 7.0.9 against a required 7.1.0 fails, and 7.1
        ' counts as lower than 7.1.0 because its missing build number is -1.
        If remoteVersion < compatVer Then
            errors.Add(String.Format("IxviLor Server Version {0} is not compatible with this version of MIAPI!", versionString))
            Return False
        End If
        Return True
    End Function

    ' Put the custom fields in for the rf console.
    Public Sub RefreshCustomFieldDefs()
        ' Reloads only MIFLDS. If the read reports errors, the existing custom field definitions
        ' stay unchanged.
        Using d As New MISourceComponent
            AddReadOnlyTable(d, "MIFLDS", -1)
            d.CreateDataSet()
            If d.ErrorTable Is Nothing OrElse d.ErrorTable.Rows.Count = 0 Then
                MITblDefManager.SetCustomFieldDefs(d.DS.Tables("MIFLDS"))
            End If
        End Using
    End Sub

    Private Function SetLicensedSession(permissionsArray() As Boolean, isWebApp As Boolean, sessionID As String) As Boolean
        Using ms As MISourceComponent = CreateLicenseSource()
            ' The errors checked here include those CreateLicenseSource just added from the
            ' five-table read.
            ErrorCheckLogOff()      'if errors, log off permanently.

            ' Set the IxviLor table definitions and all information related to item definitions.
            Dim mifldsTable As DataTable = ms.DS.Tables("MIFLDS")
            MITblDefManager.SetCustomFieldDefs(mifldsTable)

            ' Set the license infos for the session.
            Dim lics As New ArrayList
            ' Each MILICENSE row becomes one LicenseInfo from its type, count and expireDate
            ' columns.
            For Each dr As DataRow In ms.DS.Tables("MILICENSE").Rows
                lics.Add(New LicenseInfo(ConversionUtilities.ConvertToInteger(dr("type")), False, ConversionUtilities.ConvertToInteger(dr("count")), ConversionUtilities.ConvertToDate(dr("expireDate"))))
            Next

            ' Same ID and permissions as before, now with the licence list, and made current
            ' before the CheckLicense calls.
            thisSession = New MISession(companyname, username, HashedPassword, "ENG", "MILANG", permissionsArray, Me.webserviceURL, lics, True, Nothing, Nothing, False, False, 35000, sessionID)
            thisSession.ClientMAC = GetMacAddress(thisSession)

            ' Check what i can here with permissions and licenses...
            MISession.setCurrentSession(thisSession)
            Const LICTYPE_DBXadditional As Integer = 26
            ' Licence type 26 is required always, and type 28 also when isWebApp is True. A
            ' failing check logs off, so Connect returns False with no session left.
            If Not MIPermissions.CheckLicense(LICTYPE_DBXadditional) Then
                errors.Add("You are not licensed to use the API. Please contact IxviLor Customer Service to obtain a license.")
                DoLogoff()
                Return False
            End If

            If isWebApp Then
                Const LICTYPE_WebApp As Integer = 28
                If Not MIPermissions.CheckLicense(LICTYPE_WebApp) Then
                    errors.Add("You are not licensed to use IxviLor Manufacturing EXT. Please contact IxviLor Customer Service to obtain a license.")
                    DoLogoff()
                    Return False
                End If
            End If

            ' Read the user information.
            Dim usrFind As String = "MIUSER.userId = '" & username.Replace("'", "''") & "'"
            ms.FindByRecSearch("MIUSER", usrFind, 1, Nothing, Nothing)
            ' Rows(0) requires that the search found the user's row; its config column is passed
            ' as XML.
            MIConfigManager.InitXml(ConversionUtilities.ConvertToString(ms.DS.Tables("MIUSER").Rows(0)("config")))

            ' Read the login's company CCD. This will be a common use for MISaleslogix.
            MIConfigManager.Options = ms.DS.Tables("MIOPTN").Rows(0)
            MITblDefManager.Options = MIConfigManager.Options
            Dim companyCCD As String = CStr(MIConfigManager.Options("homeCur"))
            ' HomeCCD is set only for a non-empty homeCur, and becomes Nothing when no MICCD row
            ' has that curId.
            If companyCCD <> "" Then MIConfigManager.HomeCCD = ms.DS.Tables("MICCD").Select("curId='" & companyCCD.Replace("'", "''") & "'").FirstOrDefault
        End Using
        Return True
    End Function

    ''' <summary>
    ''' A constructor-supplied macAddress always wins. Otherwise the session detects its own
    ''' address, which callers store back in ClientMAC.
    ''' </summary>
    Private Function GetMacAddress(sess As MISession) As String
        If IsNothing(macAddress) Then
            sess.GetMAddress()
            Return sess.ClientMAC
        Else
            Return macAddress
        End If
    End Function

    Public Sub ErrorCheckLogOff()
        If errors.Any Then DoLogoff()
    End Sub

    ''' <summary>
    ''' Queues five read-only tables and fills them in one CreateDataSet call, adding read errors to
    ''' errors. The caller must dispose the returned source.
    ''' </summary>
    Private Function CreateLicenseSource() As MISourceComponent
        Dim ms As New MISourceComponent
        AddReadOnlyTable(ms, "MIUSER", 1)
        AddReadOnlyTable(ms, "MIOPTN", 1)
        AddReadOnlyTable(ms, "MILICENSE", -1)
        AddReadOnlyTable(ms, "MIFLDS", -1)
        AddReadOnlyTable(ms, "MICCD", -1)
        ms.CreateDataSet(False, False)
        errors.Add(ms.ErrorTable)
        Return ms
    End Function

    ''' <summary>
    ''' Only queues the table description; nothing is read until CreateDataSet runs.
    ''' </summary>
    Private Sub AddReadOnlyTable(ByVal source As MISourceComponent, ByVal tablename As String, pageSize As Integer)
        Dim repstruc As New MyStructureClass()
        repstruc.TableName = tablename
        repstruc.IsReadOnly = True
        repstruc.PageSize = pageSize
        source.ListCollection.Add(repstruc)
    End Sub

    ''' <summary>
    ''' Any collected error returns False, and an already-logged-on error also lets ResetLogin log
    ''' off.
    ''' </summary>
    Private Function DoSetResetErrorCheck() As Boolean
        If errors.Any Then
            If errors.AlreadyLoggedOn Then canReset = True
            Return False
        End If
        Return True
    End Function
End Class
