Imports System.Xml.Linq

Public Class IntacctService
    ''' <summary>
    ''' Default gateway address; EndpointURL returns it until GetAPISession stores the endpoint the
    ''' service returns, and again whenever the API session has no endpoint.
    ''' </summary>
    Const XML_GATEWAY_URL As String = "https://www.intacct.com/ia/xml/xmlgw.phtml"

    Public Delegate Sub OnSendRequest()
    Public Delegate Sub OnRecieveResponse()
    Public Delegate Sub OnBeginParseResponse(ByVal response As IIntacctResponse)
    Public Delegate Sub OnEndParseResponse(ByVal response As IIntacctResponse)
    ''' <summary>
    ''' Both events fire around every post, including the login and session calls made inside
    ''' InitSession; LastRequest is already set when SendRequest fires, and LastResponse when
    ''' RecieveResponse fires.
    ''' </summary>
    Public Event SendRequest As OnSendRequest
    Public Event RecieveResponse As OnRecieveResponse

    Public Event BeginParseResponse As OnBeginParseResponse
    Public Event EndParseResponse As OnEndParseResponse
    Private _request As String = ""
    Private _response As String = ""
    ''' <summary>
    ''' Holds the functions queued through AddFunction and the transaction calls for Commit;
    ''' GetResultWorker builds its own request, so single calls never touch this queue.
    ''' </summary>
    Private _requestBuilder As IntacctRequestBuilder = New IntacctRequestBuilder
    Private _controlAuth As ControlAuthentication
    Private _clientAuth As ClientAuthentication
    ''' <summary>
    ''' Expiry from the last successful login; its default is DateTime.MinValue, so the first
    ''' InitSession always logs in even if the supplied credentials already carry a session ID.
    ''' </summary>
    Private _sessionEnds As DateTime

    'IxviLor Manufacturing
    '*******************
    Const INTACCT_JOURNAL_ID As String = "IxviLor"
    Const INTACCT_JOURNAL_TITLE As String = "IxviLor Manufacturing"
    ''' <summary>
    ''' Empty until GetPeriodEndJournal has found or created the journal once; after that the cached
    ''' ID is returned with no further calls.
    ''' </summary>
    Private _journalID As String = ""

    Private _lastErrors As New List(Of String)
    Private _apiSession As APISession

    Public ReadOnly Property LastRequest() As String
        Get
            Return _request
        End Get
    End Property
    Public ReadOnly Property LastResponse() As String
        Get
            Return _response
        End Get
    End Property

    Public ReadOnly Property UserID() As String
        Get
            Return _clientAuth.UserID
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return _clientAuth.Password
        End Get
    End Property

    Public ReadOnly Property CompanyName() As String
        Get
            Return _clientAuth.CompanyID
        End Get
    End Property

    Public ReadOnly Property LocationID() As String
        Get
            ' If() falls back when _apiSession is Nothing or its value is Nothing, so the API
            ' session's value wins only after GetAPISession has filled it.
            Return If(_apiSession?.LocationID, _clientAuth.LocationID)
        End Get
    End Property

    Public ReadOnly Property ClientID() As String
        Get
            Return _clientAuth.ClientID
        End Get
    End Property

    Public ReadOnly Property SessionID() As String
        Get
            ' After EndSession this falls back to the client session ID, which EndSession has set
            ' to "", so the next InitSession logs in again.
            Return If(_apiSession?.SessionID, _clientAuth.SessionID)
        End Get
    End Property
    Public ReadOnly Property EndpointURL() As String
        Get
            Return If(_apiSession?.EndpointURL, XML_GATEWAY_URL)
        End Get
    End Property

    Public ReadOnly Property LastErrors() As List(Of String)
        Get
            Return Me._lastErrors
        End Get
    End Property

    Public Sub New(ByVal controlAuth As ControlAuthentication, ByVal clientAuth As ClientAuthentication)
        _controlAuth = controlAuth
        _clientAuth = clientAuth
    End Sub

    ''' <summary>
    ''' Makes sure there is a live login and API session first, so this can throw
    ''' LoginFailedException or HTTPException before the function itself is sent.
    ''' </summary>
    Public Function Execute(Of T As {New, IntacctResponseBase})(ByVal APIFunction As IIntacctFunction) As T
        InitSession()

        Return GetResultWorker(Of T)(APIFunction, _clientAuth, _apiSession)
    End Function

    ''' <summary>
    ''' Skips InitSession and passes no API session; the post still goes to EndpointURL, so it
    ''' reaches whatever endpoint this instance currently holds.
    ''' </summary>
    Public Function Execute(Of T As {New, IntacctResponseBase})(ByVal APIFunction As IIntacctFunction, ByVal clientAuth As ClientAuthentication) As Object
        Return GetResultWorker(Of T)(APIFunction, clientAuth)
    End Function

    ''' <summary>
    ''' Parses an already received response as T with the function's control ID, with no HTTP call
    ''' and no parse events.
    ''' </summary>
    Public Function GetResult(Of T As {New, IntacctResponseBase})(ByVal response As APITransactionResponse, ByVal APIFunction As IIntacctFunction) As Object
        Dim resp = New T()

        Try
            resp.Parse(response.XML, APIFunction.GetControlID)
        Catch ex As InvalidSessionException
            Throw ex
        Catch ex2 As Exception
            Throw New Exception("An exception occurred while parsing Intacct response. " & ex2.Message)
        End Try
        Return resp
    End Function

    ''' <summary>
    ''' Commit does not call Clear, so whatever is queued stays in _requestBuilder until Clear is
    ''' called.
    ''' </summary>
    Public Function Commit() As APITransactionResponse
        Dim errMsg As String
        'get a valid session and endpoint to post to
        InitSession()

        _request = _requestBuilder.CreateRequest(_controlAuth, _clientAuth, _apiSession).ToString()
        RaiseEvent SendRequest()
        Try
            ' These three transport errors become HTTPException carrying only the original
            ' message; any other exception passes through unchanged.
            _response = PostHTTPRequest(EndpointURL, _request, "x-intacct-xml-request")
        Catch exPVE As System.Net.ProtocolViolationException
            errMsg = exPVE.Message
            Throw New HTTPException(errMsg)
        Catch exNSE As NotSupportedException
            errMsg = exNSE.Message
            Throw New HTTPException(errMsg)
        Catch exWE As Net.WebException
            errMsg = exWE.Message
            Throw New HTTPException(errMsg)
        End Try
        RaiseEvent RecieveResponse()

        ' Parsed with an empty control ID rather than the ID of any single queued function.
        Return GetResponse(Of APITransactionResponse)(_response, "")
    End Function

    Public Sub EndSession()
        _clientAuth.SessionID = ""
        If (_apiSession IsNot Nothing) Then
            _apiSession.SessionID = Nothing
        End If
    End Sub

    Private Function GetResponse(Of T As {New, IntacctResponseBase})(ByVal response As String, ByVal controlID As String) As T
        Dim resp = New T

        Dim xml As XDocument
        Try
            xml = XDocument.Parse(response)
        Catch ex As Exception
            ' Unparseable text fails here, before BeginParseResponse fires, and the message
            ' includes the whole response text.
            Throw New Exception("Unable to parse response as XML. " + ex.Message + ". Response = " + response)
        End Try

        Try
            ' BeginParseResponse gets the still-empty object and EndParseResponse the filled one;
            ' if Parse throws, EndParseResponse never fires.
            RaiseEvent BeginParseResponse(resp)
            resp.Parse(xml, controlID)
            RaiseEvent EndParseResponse(resp)
        Catch ex As InvalidSessionException
            ' InvalidSessionException keeps its type so callers can tell it apart from the wrapped
            ' errors below.
            Throw
        Catch ex2 As Exception
            Throw New Exception("An exception occurred while parsing Intacct response. " & ex2.Message)
        End Try
        Return resp
    End Function

    Public Function GetPeriodEndJournal() As String
        'If we have not created the IxviLor Postin journal with Intacct, we will do it now
        If (_journalID = "") Then
            'If the IxviLor Postin journal does not exist on the Intacct system, create it now
            If (Not JournalExists(INTACCT_JOURNAL_ID)) Then
                Dim aCreateJournalFunction As New CreateJournal(New Journal(INTACCT_JOURNAL_TITLE, INTACCT_JOURNAL_ID))
                Dim aResponse = Execute(Of CreateObjectResponse)(aCreateJournalFunction)

                If (Not aResponse.HasError) Then
                    'create succeeded
                    _journalID = INTACCT_JOURNAL_ID
                Else
                    Throw New Exception("An error occurred while creating IxviLor Journal in Intacct." + aResponse.GetErrorString)
                End If
            Else
                _journalID = INTACCT_JOURNAL_ID
            End If
        End If
        Return _journalID
    End Function

    Public Sub AddFunction(ByVal APIFunction As IIntacctFunction)
        _requestBuilder.AddFunction(APIFunction)
    End Sub

    Public Sub BeginTransaction()
        _requestBuilder.BeginTransaction()
    End Sub

    Public Sub EndTransaction()
        _requestBuilder.EndTransaction()
    End Sub

    Public Sub Clear()
        _requestBuilder.Clear()
    End Sub

    Private Sub InitSession()
        'Init a new session
        If SessionID = "" OrElse Now > _sessionEnds Then
            Dim initSessionFunction As New InitSession()

            ' The login is posted through EndpointURL, so a re-login after expiry goes to the
            ' endpoint of the existing API session, if there is one.
            Dim sessionResult = GetResultWorker(Of InitSessionResponse)(initSessionFunction, _clientAuth, _apiSession)

            'Login Successful
            If (Not sessionResult.HasError) Then
                _clientAuth.SessionID = sessionResult.SessionID
                _sessionEnds = sessionResult.SessionEnds
            Else
                'Login Failed
                Dim lfExp As New LoginFailedException(sessionResult.GetErrorString)
                lfExp.ClientAuthentication = _clientAuth
                ' The failed credentials survive only on the exception; afterwards UserID,
                ' CompanyName and the other properties read from the empty replacement.
                _clientAuth = New ClientAuthentication
                Throw lfExp
            End If
        End If

        'init api session
        If _apiSession Is Nothing OrElse _apiSession.SessionID <> _clientAuth.SessionID OrElse _apiSession.LocationID <> _clientAuth.LocationID Then
            GetAPISession()
        End If

    End Sub

    Private Sub GetAPISession()
        Dim func As New GetAPISession(_clientAuth.LocationID)
        Dim resp = GetResultWorker(Of GetAPISessionResponse)(func, _clientAuth, _apiSession)
        ' _apiSession is replaced before the result is checked, so on error an empty APISession is
        ' left and EndpointURL falls back to the default gateway.
        _apiSession = New APISession

        If (Not resp.HasError) Then

            _apiSession.SessionID = resp.SessionID
            _apiSession.LocationID = resp.LocationID
            _apiSession.EndpointURL = resp.EndpointURL
        Else
            Throw New HTTPException(resp.GetErrorString)
        End If
    End Sub

    ''' <summary>
    ''' Sends one function on its own builder, yet still overwrites _request and _response and
    ''' raises the same events as Commit.
    ''' </summary>
    Private Function GetResultWorker(Of T As {New, IntacctResponseBase})(ByVal APIFunction As IIntacctFunction, ByVal clientAuth As ClientAuthentication, Optional ByVal apiSessionInfo As APISession = Nothing) As T
        Dim requestBuilder As New IntacctRequestBuilder()
        Dim errMsg As String
        requestBuilder.AddFunction(APIFunction)

        _request = requestBuilder.CreateRequest(_controlAuth, clientAuth, apiSessionInfo).ToString()

        RaiseEvent SendRequest()
        Try
            _response = PostHTTPRequest(EndpointURL, _request, "x-intacct-xml-request")
        Catch exPVE As System.Net.ProtocolViolationException
            errMsg = exPVE.Message
            Throw New HTTPException(errMsg)
        Catch exNSE As NotSupportedException
            errMsg = exNSE.Message
            Throw New HTTPException(errMsg)
        Catch exWE As System.Net.WebException
            errMsg = exWE.Message
            Throw New HTTPException(errMsg)
        End Try

        RaiseEvent RecieveResponse()
        Return GetResponse(Of T)(_response, APIFunction.GetControlID)
    End Function

    Private Function JournalExists(ByVal journalID As String) As Boolean
        Dim retVal As Boolean = False

        'Request Journal List.
        Dim aGetJournalListFunction As New GetJournalList()
        Dim aResponse = Execute(Of JournalListResponse)(aGetJournalListFunction)

        If (Not aResponse.HasError) Then
            'Look for the journal ID in the list of journals
            For Each aJournal As Journal In aResponse.Journals
                ' Comparison ignores case, so an existing journal with the same symbol in any
                ' letter case counts as present.
                If (aJournal.Symbol.ToLower() = journalID.ToLower()) Then
                    retVal = True
                    Exit For
                End If
            Next
        Else
            ' A failed list call aborts GetPeriodEndJournal rather than leading to a create
            ' attempt.
            Throw New Exception("An error occurred getting the list of journals from Intacct:" + aResponse.GetErrorString)
        End If
        Return retVal
    End Function

End Class
