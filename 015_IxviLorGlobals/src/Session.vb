''' <summary>
''' Holds one user's login state: organization, user, credentials, language, permissions, licenses,
''' server address, and session and request times. A thread-static slot keeps the session for the
''' current thread. setCurrentSession fills it, and getCurrentSession and AcctXfcCanDo read it, so
''' each thread sees Nothing until it sets its own. The constructor takes the session start from a
''' comma-separated UTC value or from the local clock, and the request time equals that start until
''' SetRequestDateTime runs. LicenseInfo is a plain license record, and HashString gives a Base64
''' SHA-1 digest of ASCII text.
''' </summary>
Public Class MISession
    'Hardcoded supported session expiration times.
    Public Const MaximumTimeoutMinutes As Integer = 35000 'Approx a month right now.

    ''' <summary>
    ''' Typed as Object and read with late binding in AcctXfcCanDo. ThreadStatic gives each thread
    ''' its own value, so a session set on one thread is not visible on another.
    ''' </summary>
    <ThreadStatic> Private Shared currentSession As Object
    Private mySessionDate As Date
    Private myOrgId As String
    Private myUserId As String
    Private myUserPwd As String
    Private myLang As String
    Private myDllPrefix As String
    Private myPermList() As Boolean
    Private myServerURL As String
    Private myHomeCurSymbol As String
    Private myTimingFlg As Boolean
    Private mySysAccess As Integer
    Private myOrgLicenses As New ArrayList
    Private myMAddress As String
    Private myUseWS As Boolean = True
    Private myAcctXfcCapabilities As String = ""
    Private myRequestDt As String
    Private myHasSFQsn As Boolean = False
    Private myOrgHasSFQLicenses As Boolean = False
    Private mySessionTimeout As Integer
    Public Property IgnoreInactiveItems As Boolean = False

    ''' <summary>
    ''' Holds Nothing whenever the constructor received a null, empty or all-whitespace id.
    ''' </summary>
    Private _ID As String

    Public Sub New(OrgIdValue As String,
                   UserIdValue As String,
                   UserPwdValue As String,
                   LangValue As String,
                   DllPrefValue As String,
                   Optional PermListValue() As Boolean = Nothing,
                   Optional aServerURL As String = "",
                   Optional orgLicenses As ArrayList = Nothing,
                   Optional useWS As Boolean = True,
                   Optional sessDate As String = Nothing,
                   Optional reqDate As String = Nothing,
                   Optional hasSFQsn As Boolean = False,
                   Optional orgHasSFQLicenses As Boolean = False,
                   Optional sessionTimeout As Integer = MaximumTimeoutMinutes,
                   Optional id As String = Nothing)
        _ID = If(String.IsNullOrWhiteSpace(id), Nothing, id)
        'Sets the new session Start date time.
        Dim createNew As Boolean = True
        ' sessDate must be six comma-separated integers in year, month, day, hour, minute, second
        ' order, and the result is marked UTC. Any other part count, a parse failure or an
        ' out-of-range part falls back to the current time.
        If sessDate IsNot Nothing Then
            Dim completeCheck As String() = sessDate.Split(New Char() {","c})
            If completeCheck.Length = 6 Then
                Try
                    mySessionDate = Date.SpecifyKind(New Date(Integer.Parse(completeCheck(0)),
                                                              Integer.Parse(completeCheck(1)),
                                                              Integer.Parse(completeCheck(2)),
                                                              Integer.Parse(completeCheck(3)),
                                                              Integer.Parse(completeCheck(4)),
                                                              Integer.Parse(completeCheck(5))), DateTimeKind.Utc)
                    createNew = False
                Catch ex As Exception
                    createNew = True
                End Try
            End If
        End If
        If createNew Then
            ' Local clock time truncated to whole seconds, without the Utc kind that a parsed
            ' value gets. When reqDate is Nothing, the request time is this value in "s" format.
            Dim currentTime As Date = Date.Now()
            mySessionDate = New Date(currentTime.Year, currentTime.Month, currentTime.Day, currentTime.Hour, currentTime.Minute, currentTime.Second)
        End If

        'Sets the new request time.
        myRequestDt = If(reqDate Is Nothing,
                         mySessionDate.ToString("s"),
                         reqDate)

        ' Standard configuration
        myOrgId = OrgIdValue
        myUserId = UserIdValue
        myUserPwd = UserPwdValue
        myLang = LangValue
        myDllPrefix = DllPrefValue
        myServerURL = aServerURL
        ' A new session starts with "$" as the home currency symbol, zero system access and timing
        ' turned on further down; callers change these through the properties.
        myHomeCurSymbol = "$"
        mySysAccess = 0
        myUseWS = useWS
        myHasSFQsn = hasSFQsn
        myOrgHasSFQLicenses = orgHasSFQLicenses
        mySessionTimeout = sessionTimeout
        If PermListValue Is Nothing Then
            myPermList = Nothing
        Else
            myPermList = PermListValue
        End If
        ' Without orgLicenses the field keeps its own empty ArrayList, so OrgLicenses never
        ' returns Nothing.
        If Not orgLicenses Is Nothing Then myOrgLicenses = orgLicenses
        myTimingFlg = True
    End Sub

    Public Shared Function getCurrentSession() As Object
        Return currentSession
    End Function

    Public Shared Sub setCurrentSession(ByVal session As Object)
        currentSession = session
    End Sub

    Public Property sAcctXfcCapabilities As String
        Get
            Return myAcctXfcCapabilities
        End Get
        Set(value As String)
            myAcctXfcCapabilities = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when this thread has no session. Otherwise it searches the session's
    ''' capability string for the enum member's name as a substring, so the string may join names
    ''' with any separator; the stored object must expose sAcctXfcCapabilities.
    ''' </summary>
    Public Shared Function AcctXfcCanDo(ByVal capability As gAcctXfcCapability) As Boolean
        If currentSession Is Nothing Then Return False
        Return currentSession.sAcctXfcCapabilities.Contains(System.Enum.GetName(GetType(gAcctXfcCapability), capability))
    End Function

    Public Property sTimingFlg() As Boolean
        Get
            Return myTimingFlg
        End Get
        Set(ByVal Value As Boolean)
            myTimingFlg = Value
        End Set
    End Property
    Public Property SysAccess() As Integer
        Get
            Return mySysAccess
        End Get
        Set(ByVal value As Integer)
            mySysAccess = value
        End Set
    End Property

    Public Property homeCurrencySymbol() As String
        Get
            homeCurrencySymbol = myHomeCurSymbol
        End Get
        Set(ByVal Value As String)
            myHomeCurSymbol = Value
        End Set
    End Property
    Public Property serverURL() As String
        Get
            serverURL = myServerURL
        End Get
        Set(ByVal Value As String)
            myServerURL = Value
        End Set
    End Property
    Public Property sOrgId() As String
        Get
            sOrgId = myOrgId
        End Get
        Set(ByVal Value As String)
            myOrgId = Value
        End Set
    End Property
    Public ReadOnly Property sUserId() As String
        Get
            sUserId = myUserId
        End Get
    End Property
    Public ReadOnly Property sUserPwd() As String
        Get
            Return myUserPwd
        End Get
    End Property
    Public ReadOnly Property sLang() As String
        Get
            Return myLang
        End Get
    End Property
    Public ReadOnly Property sDllPrefix() As String
        Get
            Return myDllPrefix
        End Get
    End Property
    Public ReadOnly Property sLangDll() As String
        Get
            Dim MyLangText As String
            ' Example: prefix "MILANG" and language "FRA" give "MILANGFRA", which passes. Language
            ' "FR" gives eight characters and falls back to "MILANGENG", as does any result that
            ' does not start with "MILANG".
            MyLangText = myDllPrefix & myLang
            If String.IsNullOrWhiteSpace(MyLangText) OrElse
                Not MyLangText.StartsWith("MILANG") OrElse
                MyLangText.Length <> 9 Then MyLangText = "MILANGENG"
            Return MyLangText
        End Get
    End Property
    Public ReadOnly Property dtSession() As Date
        Get
            dtSession = mySessionDate
        End Get
    End Property

    Public ReadOnly Property PermList() As Boolean()
        Get
            PermList = myPermList
        End Get
    End Property

    Public ReadOnly Property OrgLicenses() As ArrayList
        Get
            Return myOrgLicenses
        End Get
    End Property

    ''' <summary> Enables/disables use of WebServices</summary>
    ''' <value><c>Boolean</c>: True-WebServices allowed, False-WebServices disabled</value>
    Public Property UseWS() As Boolean
        Get
            Return myUseWS
        End Get
        Set(value As Boolean)
            myUseWS = value
        End Set
    End Property

    ''' <summary> Mac address of the computer on which the session started</summary>
    Public Property ClientMAC As String
        Get
            Return myMAddress
        End Get
        Set(value As String)
            myMAddress = value
        End Set
    End Property

    ''' <summary> Session Timeout in minutes </summary>
    Public Property SessionTimeout As Integer
        Get
            Return mySessionTimeout
        End Get
        Set(value As Integer)
            mySessionTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Last request within current session was made.
    ''' </summary>
    ''' <value>ISO format <c>String</c></value>
    ReadOnly Property dtRequest As Date
        Get
            Try
                ' myRequestDt is normally a sortable "s" string. Anything Date.Parse rejects, such
                ' as a malformed reqDate given to the constructor, yields the fixed placeholder
                ' below.
                Return Date.Parse(myRequestDt)
            Catch ex As Exception
                Return New Date(1900, 1, 1, 0, 0, 0) 'Dummy unknown date.
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Is Salesforce Installation License assigned
    ''' </summary>
    ''' <value><c>True</c> if a Salesforce Installation license is assigned to this server; otherwise, <c>False</c>.</value>
    ReadOnly Property hasAssignedSFQsn As Boolean
        Get
            Return myHasSFQsn
        End Get
    End Property

    ''' <summary>
    ''' Is Salesforce Installation License assigned to Org
    ''' </summary>
    ''' <value><c>True</c> if a Salesforce Installation license is assigned to the organization; otherwise, <c>False</c>.</value>
    ReadOnly Property orgHasSFQLicenses As Boolean
        Get
            Return myOrgHasSFQLicenses
        End Get
    End Property

    Public ReadOnly Property ID As String
        Get
            Return _ID
        End Get
    End Property

    Public ReadOnly Property IDWithoutHyphens As String
        Get
            ' Gives Nothing when ID is Nothing, through the null-conditional operator.
            Return ID?.Replace("-", "")
        End Get
    End Property

    Public ReadOnly Property IsAzureServer As Boolean
        Get
            Return MIGlobalUtils.IsAzureServer(myServerURL)
        End Get
    End Property

    Public Sub SetRequestDateTime()
        ' Stamps the request time with local time in sortable format, the same form that dtRequest
        ' parses.
        myRequestDt = Date.Now().ToString("s")
    End Sub

    Public Sub GetMAddress()
        ClientMAC = MIGlobalUtils.GetMacAddress()
    End Sub

    Public Function GetRandom() As Random
        ' The seed joins ID, org, user and a round-trip timestamp, and the string's hash becomes
        ' the Random seed. Two calls with the same values at the same clock tick therefore produce
        ' the same sequence.
        Dim seed As String = $"{ID}|{myOrgId}|{myUserId}|{Date.Now():o}"
        Return New Random(seed.GetHashCode())
    End Function

End Class

Public Class LicenseInfo
    ''' <summary>
    ''' The defaults describe an expired license of unknown type -1, with no count and the minimum
    ''' date.
    ''' </summary>
    Public type As Integer = -1
    Public expired As Boolean = True
    Public count As Integer = 0
    Public expireDate As Date = Date.MinValue

    Public Sub New()
    End Sub

    Public Sub New(aType As Integer, isExpired As Boolean, aCount As Integer, expires As Date)
        type = aType
        expired = isExpired
        count = aCount
        ' Only the date part is kept, so the time of day in expires is dropped.
        expireDate = expires.Date
    End Sub
End Class

Public Class HashString

    Public Shared Function CalcHash(StringIn As String) As String
        ' Null or empty input gives an empty string rather than a hash.
        If StringIn Is Nothing OrElse StringIn.Length < 1 Then Return ""
        Dim theBuffer(0 To StringIn.Length - 1) As Byte
        Dim ABC = New System.Text.ASCIIEncoding
        ' ASCII encoding gives one byte per character, which matches the buffer size. Characters
        ' outside ASCII become '?' bytes and hash the same as a literal '?'.
        ABC.GetBytes(StringIn, 0, StringIn.Length, theBuffer, 0)
        Dim provider = New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim hashBuffer() As Byte = provider.ComputeHash(theBuffer)
        ' SHA-1 gives 20 bytes, which encode as 28 Base64 characters.
        Return Convert.ToBase64String(hashBuffer, 0, hashBuffer.Length)
    End Function
End Class
