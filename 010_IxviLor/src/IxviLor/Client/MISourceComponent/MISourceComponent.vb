Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Microsoft.VisualBasic
Imports IxviLor
Imports IxviLor.ClientGlobals
Imports IxviLor.SharedGlobals
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports Microsoft.Web.Services3
Imports Microsoft.Web.Services3.Security.Tokens
Imports System.Net
Imports IxviLor.GlobalFiles
Imports IxviLor.TblDef
Imports IxviLor.MIPolicy
Imports IxviLor.Security
Imports System.Collections.Generic
Imports System.ComponentModel.DataAnnotations
Imports System.Data.DataTableExtensions
Imports System.Windows.Threading
Imports IxviLor.SharedGlobals.MIConst

Namespace IxviLor.Client.MISourceComponent
<ComponentModel.Designer(GetType(ComposeDesigner))> _
Public Partial Class MISourceComponent
    Inherits System.ComponentModel.Component
    Implements System.ComponentModel.IListSource, System.ComponentModel.ISupportInitialize

#Region "Structures"

#End Region

#Region "Form Code"

    ''' <summary>
    ''' Designer constructor. It runs the parameterless constructor first, so the session, proxy and
    ''' error table are set up before the component is added to the container, which then disposes
    ''' it together with the form. The dispatcher of the creating thread is captured again here.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()
        Container.Add(Me)
        dispatcher = System.Windows.Threading.Dispatcher.CurrentDispatcher
    End Sub

    ''' <summary>
    ''' Copy constructor. After the normal setup it clones each table definition into a new
    ''' MyStructureClass entry, so the two components never share list entries. A Nothing source
    ''' leaves a component with an empty list and the default empty DataSet.
    ''' </summary>
    Public Sub New(ByVal miSourceComponentToCopy As MISourceComponent)
        MyClass.New()
        If miSourceComponentToCopy IsNot Nothing Then
            For Each item As MyStructureClass In miSourceComponentToCopy.ListCollection
                Me.ListCollection.Add(New MyStructureClass With {.KeyIndex = item.KeyIndex, .KeyOrder = item.KeyOrder, _
                                                                 .ImplicitList = item.ImplicitList, _
                                                                 .TableName = item.TableName, _
                                                                 .IsReadOnly = item.IsReadOnly, _
                                                                 .PageSize = item.PageSize, _
                                                                 .TableFilter = item.TableFilter})
            Next
            ' Assigning through the DS property rather than m_DS makes ResetManager rebuild the
            ' view manager against the copied set.
            Me.DS = miSourceComponentToCopy.DS.Copy   'this will copy table structure and data for all tables.
        End If
    End Sub

    ''' <summary>
    ''' Creates and installs a new current session from explicit credentials. Unlike the
    ''' parameterless constructor it calls MyBase.New, so InitializeComponent is not run and
    ''' components stays Nothing. It also adds no AdminService handler and sets no client credential
    ''' or policy on the proxy.
    ''' </summary>
    Public Sub New(ByVal UserName As String, ByVal UserPwd As String, ByVal OrgId As String, ByVal serverUrl As String, Optional UseWS As Boolean = True, Optional sessionID As String = Nothing)
        MyBase.New()
        MISession.setCurrentSession(New IxviLor.Globals.MISession(OrgId, UserName, UserPwd, "ENG", "MILANG", , serverUrl, , UseWS, id:=sessionID))
        mSession = MISession.getCurrentSession
        mSession.GetMAddress()
        ' Web service use is decided by the server URL alone: it is True unless the URL is
        ' "[LOCAL]".
        mUseWS = True
        If mSession.serverURL = "[LOCAL]" Then
            mUseWS = False
        End If

        ' Local mode tolerates an unreadable MAC address by substituting an empty string, so later
        ' token building and checks see a non-Nothing value.
        If Not mUseWS AndAlso (mSession.ClientMAC Is Nothing) Then
            mSession.ClientMAC = ""
        End If
        If mUseWS Then
            'Setup the web service proxy
            InitializeSProxy(mSession.serverURL)
        End If

        buildErrTable()
        dispatcher = System.Windows.Threading.Dispatcher.CurrentDispatcher
    End Sub

    ''' <summary>
    ''' Binds to whatever session is current. With no current session only the error table is built,
    ''' and the proxy, token and dispatcher all stay unset.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows.Forms Component Designer.
        InitializeComponent()
        mSession = IxviLor.Globals.MISession.getCurrentSession()
        If mSession Is Nothing Then
            buildErrTable()
            Exit Sub
        End If

        mUseWS = True
        If mSession.serverURL = "[LOCAL]" Then
            mUseWS = False
        End If
        If Not mUseWS AndAlso (mSession.ClientMAC Is Nothing) Then
            mSession.ClientMAC = ""
        End If

        ' In web service mode a missing MAC address shows a message and aborts construction, so
        ' the proxy, token, error table and dispatcher stay unset. Local mode never stops here
        ' because of the substitution above.
        If mSession.ClientMAC Is Nothing Then
            MessageBox.Show("Can not read MAC address ")
            Exit Sub
        End If

        If mUseWS Then
            'Setup the web service proxy
            InitializeSProxy(mSession.serverURL)
            ' Completions of asynchronous AdminService calls are routed to ReturnAdminServ.
            AddHandler SProxy.AdminServiceCompleted, AddressOf ReturnAdminServ


            ' The token username packs the session fields built by ConstructUserNameForToken, and
            ' the password goes as plain text. The policy below carries the username over the
            ' transport and requires an action header.
            UserToken = New UsernameToken(ConstructUserNameForToken(), CStr(MISession.getCurrentSession().sUserPwd), PasswordOption.SendPlainText)
            SProxy.SetClientCredential(UserToken)
            SProxy.SetPolicy(DefaultPolicy)
        End If

        buildErrTable()
        dispatcher = System.Windows.Threading.Dispatcher.CurrentDispatcher
    End Sub

    ''' <summary>
    ''' Replaces SProxy with a new proxy for the URL, which drops any credential or policy set
    ''' earlier, so callers set the token and policy after this call.
    ''' </summary>
    Private Sub InitializeSProxy(serverURL As String)
        SProxy = New localhost.MIWebService()
        SProxy.AllowAutoRedirect = True
        SProxy.Url = serverURL
        SetDefaultSProxyTimeout()
        ' Keep-alive starts after 60000 ms idle and probes every 60000 ms. The endpoint for this
        ' URL allows 40 connections, while other endpoints fall back to the process-wide default
        ' of 20. These are ServicePointManager settings, so they apply to every request to that
        ' endpoint in the process.
        Dim sPoint As ServicePoint = ServicePointManager.FindServicePoint(New Uri(serverURL))
        sPoint.ConnectionLimit = 40
        sPoint.SetTcpKeepAlive(True, CInt(TimeSpan.FromMinutes(1).TotalMilliseconds), CInt(TimeSpan.FromMinutes(1).TotalMilliseconds))
        ServicePointManager.DefaultConnectionLimit = 20
        ServicePointManager.SetTcpKeepAlive(True, CInt(TimeSpan.FromMinutes(1).TotalMilliseconds), CInt(TimeSpan.FromMinutes(1).TotalMilliseconds))

    End Sub

    Private Sub SetDefaultSProxyTimeout()
        If MIGlobalUtils.RunningInDebugConfiguration() Then
            SProxy.Timeout = System.Threading.Timeout.Infinite
        Else
            ' 60 * 60 * 1000 = 3,600,000 ms. Debug runs never time out.
            SProxy.Timeout = 60 * 60 * 1000     'Specify 60 minutes to give the server time to return results
        End If
    End Sub

    ''' <summary>
    ''' Use this constructor used to use services for password generation/decode
    ''' </summary>
    ''' <param name="serverUrl"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal serverUrl As String)
        ' No session is read or installed here. The constructor only records the URL and picks the
        ' mode, and GetPwd later builds its own temporary session from mServerUrl.
        MyBase.New()
        Me.mUseWS = True
        mServerUrl = serverUrl
        If mServerUrl = "[LOCAL]" Then
            mUseWS = False
        End If
        buildErrTable()
    End Sub

    ''' <summary>
    ''' Set only by the URL constructor. The other constructors leave it empty, so GetPwd called on
    ''' them always takes the local branch.
    ''' </summary>
    Private mServerUrl As String = String.Empty

    ''' <summary>
    ''' Get the password hash - this uses the MIPwdManager class but via a web service if applicable so that 
    ''' it is run on the server .... 
    ''' </summary>
    ''' <param name="userId"></param>
    ''' <param name="userPwd"></param>
    ''' <param name="company"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPwd(userId As String, userPwd As String, company As String, Optional useFriendlyExMsg As Boolean = False, Optional sessionID As String = Nothing) As String
        Dim res As String = Nothing
        Try
            ' The server path needs both a stored URL and web service mode; otherwise the hash is
            ' computed in process from the plain password.
            If Not String.IsNullOrWhiteSpace(mServerUrl) And mUseWS Then
                ' The password is AES-encrypted with userId & company as the key input before it
                ' leaves the client. That same encrypted value goes into the temporary session and
                ' is passed as the GetPwd argument.
                Dim encryptedUserPwd As String = MIUtils.EncryptDataAES(userPwd, userId & company)
                ' The temporary session is not installed as current, so it is passed to
                ' ConstructUserNameForToken explicitly.
                Dim tmpCurrSession = New MISession(company, userId, encryptedUserPwd, "ENG", "MILANG", , mServerUrl, , mUseWS, Nothing, Nothing, , , , sessionID)
                tmpCurrSession.GetMAddress()
                If Not mUseWS AndAlso (tmpCurrSession.ClientMAC Is Nothing) Then
                    tmpCurrSession.ClientMAC = ""
                End If

                InitializeSProxy(tmpCurrSession.serverURL)

                ' The token username here also carries the encrypted password, and
                ' PasswordOption.SendNone sends no password element of its own.
                UserToken = New UsernameToken(ConstructUserNameForToken(includeUserPwd:=True, session:=tmpCurrSession), tmpCurrSession.sUserPwd, PasswordOption.SendNone)
                SProxy.SetClientCredential(UserToken)
                SProxy.SetPolicy(DefaultPolicy)

                res = SProxy.GetPwd(userId, encryptedUserPwd, company)
            Else

                res = MIPwdManager.GetPwd(userId, userPwd, company, False)
            End If
        Catch ex As Exception
            ' Failures are first translated into ErrorTable rows, and HandleLogInExceptions adds
            ' one row in every branch. With useFriendlyExMsg the first row's friendly text is
            ' thrown as UnauthorizedAccessException. Otherwise the exception is swallowed and
            ' MIPwdManager.HashPwd of two fixed "." strings is returned in place of a result.
            HandleLogInExceptions(ex)
            If useFriendlyExMsg AndAlso ErrorTable.Rows.Count > 0 Then
                Throw New UnauthorizedAccessException(MIUtils.GetFriendlyErrorText(ErrorTable.Rows.Item(0)))
            Else
                Return MIPwdManager.HashPwd(".", ".")
            End If
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Maps a server error message to exactly one error-table row. The table is cleared first, then
    ''' markers are tested in the order shown and the first match wins, so a message containing both
    ''' the 700 and 755 markers yields only a 700 row. InStr returns a position, and any nonzero
    ''' position counts as True. Messages with no recognised marker become code 754 with the full
    ''' message.
    ''' </summary>
    Private Sub HandleLogInExceptions(ex As Exception)
        If ex Is Nothing Then Exit Sub
        Me.ErrorTable.Clear()
        If InStr(ex.Message, "MISYSer" & CStr(700)) Then
            Me.InsertErrRow(0, "", "", 700, "")
        ElseIf InStr(ex.Message, "MISYSer" & CStr(701)) Then
            Me.InsertErrRow(0, "", ex.Message, 701, ex.Message)
        ElseIf InStr(ex.Message, "MISYSer" & CStr(702)) Then
            Me.InsertErrRow(0, "", ex.Message, 702, ex.Message)
        ElseIf InStr(ex.Message, "MISYSer" & CStr(753)) Then
            Me.InsertErrRow(0, "", ex.Message, 753, ex.Message)
        ElseIf InStr(ex.Message, "License error") Then
            Dim positiveStart As Integer
            Dim positiveEnd As Integer
            Dim sDisallowedbin As String = ""
            ' Extracts the text between the first "9777" and the first "7779". For "err
            ' 9777ABC7779", start = 4 and end = 11, so Substring(8, 3) gives "ABC". If either
            ' marker is missing or they are out of order, the whole message is used.
            positiveStart = ex.Message.IndexOf("9777")
            positiveEnd = ex.Message.IndexOf("7779")
            If positiveStart >= 0 And positiveEnd > positiveStart Then
                sDisallowedbin = ex.Message.Substring(positiveStart + 4, positiveEnd - positiveStart - 4)
            Else
                sDisallowedbin = ex.Message
            End If
            Me.InsertErrRow(0, "", sDisallowedbin, 760, sDisallowedbin)
            ' Only license errors in web service mode also log the session out.
            If mUseWS Then
                LogOut(False)
            End If
        ElseIf InStr(ex.Message, "MISYSer" & CStr(751)) Then
            Me.InsertErrRow(0, "", "", 751, "")

        ElseIf InStr(ex.Message, "MISYSer" & CStr(752)) Then
            Me.InsertErrRow(0, "", "", 752, "")

        ElseIf InStr(ex.Message, "MISYSer" & CStr(755)) Then
            ' Uses the same marker extraction as the license branch, but stores code 755 and does
            ' not log out.
            Dim positiveStart As Integer
            Dim positiveEnd As Integer
            Dim sDisallowedbin As String = ""
            positiveStart = ex.Message.IndexOf("9777")
            positiveEnd = ex.Message.IndexOf("7779")
            If positiveStart >= 0 And positiveEnd > positiveStart Then
                sDisallowedbin = ex.Message.Substring(positiveStart + 4, positiveEnd - positiveStart - 4)
            Else
                sDisallowedbin = ex.Message
            End If
            Me.InsertErrRow(0, "", sDisallowedbin, 755, sDisallowedbin)

        ElseIf InStr(ex.Message, "MISYSer" & CStr(756)) Then
            Me.InsertErrRow(0, "", "", 756, "")

        ElseIf InStr(ex.Message, "MISYSer" & CStr(757)) Then
            Me.InsertErrRow(0, "", "", 757, "")

        ElseIf InStr(ex.Message, "MISYSer" & CStr(758)) Then
            Me.InsertErrRow(0, "", "", 758, "")

        Else
            Me.InsertErrRow(0, "", "", 754, ex.Message)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Name of the DS itself
    ''' </summary>
    <ComponentModel.Browsable(False), ComponentModel.DefaultValue("MISourceComponent")> _
    <MinLength(0)> _
    Public Overloads Property Name() As String
        Get
            ' While the component is sited with a name, the site name overwrites mName on every
            ' read, so values assigned through Set are lost.
            If Me.Site IsNot Nothing AndAlso Not (Me.Site.Name Is Nothing) Then
                mName = Me.Site.Name
            End If
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Public AllowEvents As Boolean = True        'When false, the KeySourceChanged event will be suspended to prevent excessive notifications.
    Private mName As String = "MMM"

    ''' <summary>
    ''' The constructors derive this from the server URL. As a public field it can be changed later
    ''' without any proxy being created or removed.
    ''' </summary>
    Public mUseWS As Boolean = True
    Public parentForm As System.Windows.Forms.Control = Nothing
    Public RemoteProcessIsCompleted As Boolean = True
    Public RemoteProcessname As String
    ''' <summary>
    ''' buildErrTable prepares it in the constructors and HandleLogInExceptions refills it. Dispose
    ''' sets it to Nothing.
    ''' </summary>
    Public ErrorTable As New DataTable      'result of last server transaction
    Public DSInf As New DataSet             'used by ADP 
    Public ProcDS As DataSet                'holds header data for the process
    Public AdminDS As DataSet               'Holds the result from AdminService
    Public OrderKeyCol As Collection        'holds the result from CheckOrderKey

    <ComponentModel.DefaultValue(""), ComponentModel.Browsable(True)> _
    <ComponentModel.DataAnnotations.MinLength(0)> _
    Public Property TableFilter() As String
        Get
            ' The getter does not return the stored text; it rebuilds a string from the parsed
            ' array through BuildFilterString.
            Return BuildFilterString()
        End Get
        Set(ByVal Value As String)
            ' Both "" and Nothing clear the filter, because in VB Nothing <> "" is False.
            If Value <> "" Then
                BuildFilterArray(Value)
            Else
                mTableFilter = Nothing
            End If
        End Set
    End Property
    Private mTableFilter() As String
    Private mLateRead As Boolean
    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(False)> _
    Public Property LateRead() As Boolean
        Get
            Return mLateRead
        End Get
        Set(ByVal value As Boolean)
            mLateRead = value
        End Set
    End Property

    Private mClearTables As Boolean = False

    <System.ComponentModel.Category("Manager for DS"), System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property DSManager() As System.Data.DataViewManager
        Get
            ' The DS setter rebuilds this manager through ResetManager, so a manager assigned here
            ' is replaced whenever a new DataSet is assigned.
            Return Manager
        End Get
        Set(ByVal Value As System.Data.DataViewManager)
            Manager = Value
        End Set
    End Property

    <ComponentModel.Category("DataViewSettings"), ComponentModel.Browsable(False)> _
     <ComponentModel.DataAnnotations.MinLength(0)> _
    Public Property DVSettings() As String
        Get
            Return mDVSettings
        End Get
        Set(ByVal Value As String)
            mDVSettings = Value
        End Set
    End Property

    Private mDVSettings As String = ""
    Private mSession As MISession = Nothing
    Private SProxy As localhost.MIWebService
    Private UserToken As UsernameToken
    Private requestContext As SoapContext

    ''' <summary>
    ''' Upon serialization order is important - in the access the last column mentioned is updated with next 
    ''' row used as a access parent of the column mentioned before it... so if you have <Props>, <items> in 
    ''' ListCollection definition, props will be updated with proper reference column to the last row of <items> 
    ''' table in the Me.DS dataset. If you place <items> definition above the <props> then the last row used for 
    ''' update of the reference column to the last row of <Props> table and the reference column of the <items> 
    ''' will be updated to reference to the last row of <Props> table. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Category("ListCollection")> _
    <ComponentModel.Browsable(True)> <ComponentModel.Description("Provides the list of tables for DataSet")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public Property ListCollection() As MyColClass
        Get
            ' Created lazily, so the getter never returns Nothing. The setter's own creation is
            ' overwritten at once, so assigning Nothing stores Nothing until the next Get creates
            ' a fresh empty collection.
            If m_ListCollection Is Nothing Then m_ListCollection = New MyColClass
            Return m_ListCollection
        End Get
        Set(ByVal Value As MyColClass)
            If m_ListCollection Is Nothing Then m_ListCollection = New MyColClass
            m_ListCollection = Value
        End Set
    End Property
    <ComponentModel.Category("DS")> _
    <ComponentModel.Browsable(False)> _
    <ComponentModel.Description("DataSet for ListCollection")> _
    Public Property DS() As System.Data.DataSet
        Get
            Return m_DS
        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' The new set, even Nothing, replaces the old one, and ResetManager then runs for it.
            If m_DS Is Nothing Then m_DS = New DataSet
            m_DS = Value
            ResetManager()
        End Set
    End Property

    ''' <summary>
    ''' A new policy object is built on every access, holding a username-over-transport assertion
    ''' and a required action header assertion.
    ''' </summary>
    Private ReadOnly Property DefaultPolicy() As Microsoft.Web.Services3.Design.Policy
        Get
            Dim usernameAssertion As New Microsoft.Web.Services3.Design.UsernameOverTransportAssertion()
            Dim actionAssertion As New Microsoft.Web.Services3.Design.RequireActionHeaderAssertion()
            Dim policy As New Microsoft.Web.Services3.Design.Policy()
            policy.Assertions.Add(usernameAssertion)
            policy.Assertions.Add(actionAssertion)
            Return policy
        End Get
    End Property

    ''' <summary>
    ''' Builds the pipe-separated token username in a fixed order: user, organisation, language, DLL
    ''' prefix, optional password, MAC, capabilities, session time, optional request time, then the
    ''' session ID or "". The optional password shifts every later field one position to the right.
    ''' The session time is six unpadded comma-separated numbers, so 14:05:09 ends in "14,5,9". The
    ''' request time uses the sortable "s" format.
    ''' </summary>
    Private Function ConstructUserNameForToken(Optional includeRequestDt As Boolean = True, Optional includeUserPwd As Boolean = False, Optional session As MISession = Nothing) As String
        If session Is Nothing Then
            session = IxviLor.Globals.MISession.getCurrentSession()
        End If
        Dim tokenUserName As String = session.sUserId
        tokenUserName &= String.Format("|{0}", session.sOrgId)
        tokenUserName &= String.Format("|{0}", session.sLang)
        tokenUserName &= String.Format("|{0}", session.sDllPrefix)
        If includeUserPwd Then
            tokenUserName &= String.Format("|{0}", session.sUserPwd)
        End If
        tokenUserName &= String.Format("|{0}", session.ClientMAC)
        tokenUserName &= String.Format("|{0}", session.sAcctXfcCapabilities)
        tokenUserName &= String.Format("|{0},{1},{2},{3},{4},{5}", session.dtSession.Year, session.dtSession.Month, session.dtSession.Day, session.dtSession.Hour, session.dtSession.Minute, session.dtSession.Second)
        If includeRequestDt Then
            tokenUserName &= String.Format("|{0:s}", session.dtRequest)
        End If
        tokenUserName &= String.Format("|{0}", If(session.ID, ""))
        Return tokenUserName
    End Function

    ''' <summary>
    ''' Refreshes the session's request time. In web service mode with an existing proxy it also
    ''' rebuilds the token, so its username carries the new request time. The policy is left as it
    ''' was set in the constructor.
    ''' </summary>
    Private Sub SetRequestDateTime()
        If mSession IsNot Nothing Then
            mSession.SetRequestDateTime()
            If mUseWS AndAlso SProxy IsNot Nothing Then
                UserToken = New UsernameToken(ConstructUserNameForToken(), CStr(MISession.getCurrentSession().sUserPwd), PasswordOption.SendPlainText)
                SProxy.SetClientCredential(UserToken)
            End If
        End If
    End Sub


#Region " IListSource Implementation "

#Region " IList Implementation "

#End Region

#End Region

    'Used by the contained provider to synchronize its source with the data set
    Public Event KeySourceChanged As KeySourceChangedEventHandler
    Public Event ColumnChanged As ColumnChangedEventHandler
    Public Event KeySourceChanging As KeySourceChangingEventHandler
    Public Event ColumnChanging As ColumnChangingEventHandler

    Public Event RowChanged As RowChangedEventHandler
    Public Event RowChanging As RowChangingEventHandler
    Public Event ProcessFinalized As ProcessFinalizedEventHandler

#Region "Properties for binding to various controls"
    '-------------------------------------------------
    '   Properties
    '   bind controls to fill their values
    '-------------------------------------------------
#End Region


    ''' <summary>
    ''' Resources are released whether or not disposing is True; only components depends on it.
    ''' Events are switched off for every table before the set is disposed. m_DS is cleared
    ''' directly, so ResetManager does not run, and Manager is disposed on its own below.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Dim table As System.Data.DataTable
        If Not m_DS Is Nothing Then
            If m_DS.Tables.Count > 0 Then
                For Each table In m_DS.Tables
                    Me.EnabledEvents(table.TableName, False)
                Next table
            End If
            m_DS.Dispose()
            m_DS = Nothing
        End If
        parentForm = Nothing

        If Not (ErrorTable Is Nothing) Then
            ErrorTable = Nothing
        End If

        If Not (Manager Is Nothing) Then
            Manager.Dispose()
            Manager = Nothing
        End If

        If Not (DSInf Is Nothing) Then
            DSInf.Dispose()
            DSInf = Nothing
        End If
        If Not (ProcDS Is Nothing) Then
            ProcDS.Dispose()
            ProcDS = Nothing
        End If

        If Not (AdminDS Is Nothing) Then
            AdminDS.Dispose()
            AdminDS = Nothing
        End If

        If Not m_ListCollection Is Nothing Then
            ' Goes through the property, so a later read of ListCollection returns a fresh empty
            ' collection instead of Nothing.
            ListCollection = Nothing
        End If

        If Not requestContext Is Nothing Then
            requestContext = Nothing
        End If
        If Not UserToken Is Nothing Then
            UserToken = Nothing
        End If
        If Not SProxy Is Nothing Then
            SProxy.Dispose()
            SProxy = Nothing
        End If

        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Dim m_ListCollection As MyColClass

    ''' <summary>
    ''' The dispatcher of the thread that built the component. The URL constructor and the
    ''' early-exit paths of the parameterless constructor leave it Nothing.
    ''' </summary>
    Private dispatcher As System.Windows.Threading.Dispatcher
    Dim components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows.Forms Component Designer
    'It can be modified using the Windows.Forms Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub
    ''' <summary>
    ''' Starts as an empty DataSet, so DS returns a usable set before any assignment.
    ''' </summary>
    Private m_DS As New DataSet
    Private Manager As System.Data.DataViewManager

End Class

End Namespace
