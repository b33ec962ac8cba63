Imports IxviLor.Globals
Imports IxviLor.ClientGlobals
Imports System.ComponentModel
Imports System.IO.Compression
Imports System.IO
Imports System.Threading
Imports System.Web.Services.Protocols
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Microsoft.Web.Services3.Security.Tokens


Namespace IxviLor.Client.MISourceComponent

    Partial Public Class MISourceComponent

        Inherits Component
        Implements IListSource
        Implements ISupportInitialize
        ' The TableFilter is used to pass into the DataSet a list of tables
        ' from which fields need to be extracted for the creation of the dataview
        'this is used when the adminservice() is done asynchronously
#Region "MIServer object work"
        ''' <summary>
        ''' Returns the status text of a named server job, or of RemoteProcessname when no name is
        ''' given; on failure it adds an error row and returns "".
        ''' </summary>
        Public Function GetInfoStatus(Optional ByVal strProcName As String = "") As String
            Dim strStatus As String = ""
            Try
                If mUseWS = True Then
                    If strProcName <> "" Then
                        strStatus = SProxy.GetProcessInfo(strProcName)
                    Else
                        strStatus = SProxy.GetProcessInfo(RemoteProcessname)
                    End If
                Else
                    ' In local mode the process manager keys jobs as "org|user|process", with each
                    ' part trimmed. For example, org "ORG1 " and user " U7" with job "Rebuild"
                    ' give the key "ORG1|U7|Rebuild". Unlike GetInfoAndPercents, there is no
                    ' fallback to mSession here.
                    Dim sOrgUserId As String = CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession).sOrgId.Trim & "|" & CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession).sUserId.Trim
                    If strProcName <> "" Then
                        strStatus = IxviLor.Globals.MIProcessManager.GetInfoMsg(sOrgUserId & "|" & strProcName.Trim)
                    Else
                        strStatus = IxviLor.Globals.MIProcessManager.GetInfoMsg(sOrgUserId & "|" & RemoteProcessname.Trim)
                    End If
                End If
            Catch w As System.Net.WebException
                ' Every web-level failure is recorded as code 703 with the transport message,
                ' before any message-text matching.
                Me.InsertErrRow(0, "", w.Message, 703, "")
            Catch ex As Exception
                ' Known server codes are found by searching the message for "MISYSer" followed by
                ' the code. InStr returns 0 when the text is absent, and the first match among
                ' 700, 751 and 753 wins. Code 753 keeps the full message in both text slots;
                ' anything else falls to code 0 with the raw message.
                If InStr(ex.Message, "MISYSer" & CStr(700)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 700, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(751)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 751, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(753)) <> 0 Then
                    Me.InsertErrRow(0, "", ex.Message, 753, ex.Message)
                Else
                    Me.InsertErrRow(0, "", ex.Message, 0, "")
                End If
            End Try
            Return strStatus
        End Function
        ''' <summary>Get Processing percentages
        ''' </summary>
        Public Function GetInfoAndPercents(Optional ByVal strProcName As String = "") As String()
            ' Declares a two-element array: element 0 holds the message and element 1 the
            ' percentage as text, matching the shape of the preset retry reply.
            Dim strStatus(1) As String
            Try
                ' Resets the client session timeout, so polling progress of a long job keeps the
                ' session alive.
                IxviLor.ClientGlobals.MIUtils.ResetTimeoutTimer(mSession)
                If mUseWS = True Then
                    ' A progress poll waits at most 20 seconds (20,000 ms) instead of the proxy
                    ' default, so a stalled server does not freeze the polling loop for long.
                    SProxy.Timeout = CInt(TimeSpan.FromSeconds(20).TotalMilliseconds)
                    ' Preset reply returned if the call below times out: the retry message with
                    ' "0" percent. The timeout catch leaves it in place, so callers see it instead
                    ' of an error row.
                    strStatus = {"Server timeout while waiting to receive data. Retrying...", "0"}
                    If strProcName <> "" Then
                        strStatus = SProxy.GetInfoAndPercents(strProcName)
                    Else
                        strStatus = SProxy.GetInfoAndPercents(RemoteProcessname)
                    End If
                Else
                    Dim sProcUserList As String
                    ' Uses the global session when one exists, else the component's own mSession,
                    ' so polling still works after the global session is gone.
                    If IxviLor.Globals.MISession.getCurrentSession() IsNot Nothing Then
                        sProcUserList = String.Format("{0}|{1}", CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession).sOrgId.Trim, CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession).sUserId.Trim)
                    Else
                        sProcUserList = String.Format("{0}|{1}", mSession.sOrgId.Trim, mSession.sUserId.Trim)
                    End If
                    If strProcName <> "" Then
                        strStatus = IxviLor.Globals.MIProcessManager.GetInfoAndPercents(sProcUserList & "|" & strProcName.Trim)
                    Else
                        strStatus = IxviLor.Globals.MIProcessManager.GetInfoAndPercents(sProcUserList & "|" & RemoteProcessname.Trim)
                    End If
                End If
            Catch timeoutException As System.Net.WebException When {System.Net.WebExceptionStatus.Timeout, System.Net.WebExceptionStatus.KeepAliveFailure}.Contains(timeoutException.Status)
                ' Timeouts and keep-alive failures are not errors here: pending UI messages are
                ' processed, and the preset retry reply is returned so the caller simply polls
                ' again.
                Application.DoEvents()
            Catch w As System.Net.WebException
                Me.InsertErrRow(0, "", w.Message, 703, "")
            Catch ex As Exception
                If InStr(ex.Message, "MISYSer" & CStr(700)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 700, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(751)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 751, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(753)) <> 0 Then
                    Me.InsertErrRow(0, "", ex.Message, 753, ex.Message)
                Else
                    Me.InsertErrRow(0, "", ex.Message, 0, "")
                End If
            Finally
                ' Runs after success or failure alike, so the 20-second limit never leaks into
                ' later proxy calls.
                If mUseWS Then
                    SetDefaultSProxyTimeout()
                End If
            End Try
            Return strStatus
        End Function
        ''' <summary>
        ''' Asks the server to cancel a job named by strProcName, or by RemoteProcessname when it is
        ''' empty; the job is only flagged, and its progress reports how it ended.
        ''' </summary>
        Public Sub CancelProcess(Optional ByVal strProcName As String = "")
            Try
                If mUseWS = True Then
                    ' Restores the default timeout first, so a cancel is never cut short by a
                    ' leftover progress-poll limit.
                    SetDefaultSProxyTimeout()
                    If strProcName <> "" Then
                        SProxy.CancelProcess(strProcName)
                    Else
                        SProxy.CancelProcess(RemoteProcessname)
                    End If
                Else
                    Dim sOrgUserId As String = CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession).sOrgId.Trim & "|" & CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession).sUserId.Trim
                    If strProcName <> "" Then
                        ' Uses the same "org|user|process" key as the status methods, so the flag
                        ' lands on the entry they read.
                        IxviLor.Globals.MIProcessManager.SetProcessCanceled(sOrgUserId & "|" & strProcName.Trim)
                    Else
                        IxviLor.Globals.MIProcessManager.SetProcessCanceled(sOrgUserId & "|" & RemoteProcessname.Trim)
                    End If
                End If
            Catch w As System.Net.WebException
                Me.InsertErrRow(0, "", w.Message, 703, "")
            Catch ex As Exception
                If InStr(ex.Message, "MISYSer" & CStr(700)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 700, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(751)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 751, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(753)) <> 0 Then
                    Me.InsertErrRow(0, "", ex.Message, 753, ex.Message)
                Else
                    Me.InsertErrRow(0, "", ex.Message, 0, "")
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Removes a job's status entry, keyed the same way as GetInfoStatus and CancelProcess; use
        ''' it after the job has ended, or later polls will find nothing.
        ''' </summary>
        Public Sub DeleteProcess(Optional ByVal strProcName As String = "")
            Try
                If mUseWS = True Then
                    If strProcName <> "" Then
                        SProxy.DeleteProcess(strProcName)
                    Else
                        SProxy.DeleteProcess(RemoteProcessname)
                    End If
                Else
                    Dim sOrgUserId As String = CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession).sOrgId.Trim & "|" & CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession).sUserId.Trim
                    If strProcName <> "" Then
                        IxviLor.Globals.MIProcessManager.DeleteName(sOrgUserId & "|" & strProcName.Trim)
                    Else
                        IxviLor.Globals.MIProcessManager.DeleteName(sOrgUserId & "|" & RemoteProcessname.Trim)
                    End If
                End If
            Catch w As System.Net.WebException
                Me.InsertErrRow(0, "", w.Message, 703, "")
            Catch ex As Exception
                If InStr(ex.Message, "MISYSer" & CStr(700)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 700, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(751)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 751, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(753)) <> 0 Then
                    Me.InsertErrRow(0, "", ex.Message, 753, ex.Message)
                Else
                    Me.InsertErrRow(0, "", ex.Message, 0, "")
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Returns True only when the lock call reports success. In local mode the lock is
        ''' attempted only when CheckActiveUser returns "", and any other reply returns False
        ''' (with Source's error rows in ErrorTable when Source could not answer).
        ''' </summary>
        Public Function LockDB(ByVal strOrgId As String, ByVal strUserId As String) As Boolean
            Dim bResult As Boolean = False
            Try
                If mUseWS = True Then
                    bResult = SProxy.LockDB(strOrgId, strUserId)
                Else
                    ' directly invoke Server DLL here
                    Dim ParaArray() As Object
                    ' if ProcessUserResource returns an empty string then no process is using the DB
                    If (CheckActiveUser() = "") Then
                        ' The organisation and user are passed in this order, as operation 2 of
                        ' the resource manager.
                        ParaArray = {strOrgId, strUserId}
                        bResult = SrcProcessUserResource("MIRESOURCEMANAGER", 2, ParaArray)
                    Else
                        Return bResult
                    End If
                End If
            Catch w As System.Net.WebException
                Me.InsertErrRow(0, "", w.Message, 703, "")
            Catch ex As Exception
                If InStr(ex.Message, "MISYSer" & CStr(700)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 700, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(751)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 751, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(753)) <> 0 Then
                    Me.InsertErrRow(0, "", ex.Message, 753, ex.Message)
                Else
                    Me.InsertErrRow(0, "", ex.Message, 0, "")
                End If
            End Try
            Return bResult
        End Function
        ''' <summary>
        ''' When both arguments are omitted (Nothing) every lock is released; otherwise only the
        ''' given user's lock. An empty string is not Nothing, so "" with "" still takes the
        ''' single-user path.
        ''' </summary>
        Public Function UnlockDB(Optional ByVal strOrgId As String = Nothing, Optional ByVal strUserId As String = Nothing) As Boolean
            Dim bResult As Boolean = False
            Try
                If mUseWS = True Then
                    If strOrgId Is Nothing AndAlso strUserId Is Nothing Then
                        bResult = SProxy.UnlockAll()
                    Else
                        bResult = SProxy.UnlockUser(strOrgId, strUserId)
                    End If
                Else
                    ' directly invoke Server DLL here
                    Dim ParaArray() As Object
                    ' if ProcessUserResource returns an empty string then no process is using the DB
                    If (CheckActiveUser() = "") Then
                        If strOrgId Is Nothing AndAlso strUserId Is Nothing Then
                            ' Local mode follows the same all-or-one rule as the web branch,
                            ' sending no parameter array for the all-users operation.
                            bResult = SrcProcessUserResource("MIRESOURCEMANAGER", 4, Nothing)
                        Else
                            ParaArray = {strOrgId, strUserId}
                            bResult = SrcProcessUserResource("MIRESOURCEMANAGER", 3, ParaArray)
                        End If
                    Else
                        ' Another user or process is active, so nothing is unlocked and False is
                        ' returned with no error row.
                        Return bResult
                    End If
                End If
            Catch w As System.Net.WebException
                Me.InsertErrRow(0, "", w.Message, 703, "")
            Catch ex As Exception
                If InStr(ex.Message, "MISYSer" & CStr(700)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 700, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(751)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 751, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(753)) <> 0 Then
                    Me.InsertErrRow(0, "", ex.Message, 753, ex.Message)
                Else
                    Me.InsertErrRow(0, "", ex.Message, 0, "")
                End If
            End Try
            Return bResult
        End Function
        ''' <summary>
        ''' Signs the current user out on the server and returns True on success. With no current
        ''' client session, the function ends without a Return, so the Boolean default False comes
        ''' back and mSession is left as it was.
        ''' </summary>
        Public Function DeleteServerAdminName() As Boolean
            Dim bResult As Boolean
            If IxviLor.Globals.MISession.getCurrentSession() IsNot Nothing Then
                Try
                    Dim sessionToken As UsernameToken
                    If mUseWS = True Then
                        ' The web call must carry the user's credentials: the token and the
                        ' default policy are set on the proxy before calling, and calling first
                        ' would go out without them.
                        sessionToken = New UsernameToken(Me.ConstructUserNameForToken(False, False, Nothing),
                                                         IxviLor.Globals.MISession.getCurrentSession.sUserPwd, PasswordOption.SendPlainText)
                        SProxy.SetClientCredential(sessionToken)
                        SProxy.SetPolicy(DefaultPolicy)
                        bResult = SProxy.DeleteServerAdminName(IxviLor.Globals.MISession.getCurrentSession.sUserId)
                    Else
                        ' directly invoke Server DLL here
                        Dim strOrgId As String = CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession).sOrgId.Trim
                        ' Org and user are trimmed, so the cleanup key below matches the
                        ' "org|user" prefix used by the process status methods.
                        Dim strUserId As String = CType(IxviLor.Globals.MISession.getCurrentSession(), IxviLor.Globals.MISession).sUserId.Trim
                        ' This prefix-only key lets ClearByKeyName remove every job entry of this
                        ' user, not just one.
                        Dim strPSorgUserId As String = strOrgId & "|" & strUserId ' for the process status management
                        ' Local sign-out passes only the user id, as operation 9 of the user
                        ' manager.
                        Dim ParaArray() As Object = {strUserId}
                        bResult = SrcProcessUserResource("MIUSERMANAGER", 9, ParaArray)
                        'clean up the MIProcessStatus record
                        IxviLor.Globals.MIProcessManager.ClearByKeyName(strPSorgUserId)
                        'clean up the MITransactionManager record
                        IxviLor.Globals.MITransactionManager.ClearTxn(strOrgId, strUserId)
                    End If
                    ' A False result from either path is recorded as code 752 with no message;
                    ' exceptions are recorded as code 0 with their text, without code matching.
                    If bResult = False Then
                        InsertErrRow(0, "", "", 752, "")
                    End If
                Catch ex As Exception
                    ' Note: connected source DB is disconnected in the RemoveAdminName Method of MIUserManager
                    InsertErrRow(0, "", ex.Message, 0, "")
                Finally
                    ' release the MISession reference count
                    mSession = Nothing
                End Try
                ' mSession is already Nothing here, so later local-mode calls relying on it need a
                ' global session.
                Return bResult
            End If
        End Function
        ''' <summary>
        ''' Returns the connected users from the web service. In local mode nothing is called and
        ''' Nothing is returned, so callers must handle Nothing.
        ''' </summary>
        Public Function GetUserList() As String()
            Dim listbytes() As String = Nothing
            Try
                If mUseWS = True Then
                    listbytes = SProxy.GetUserList()
                End If
            Catch ex As Exception
                If InStr(ex.Message, "MISYSer" & CStr(751)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 751, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(752)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 752, "")
                Else
                    Me.InsertErrRow(0, "", ex.Message, 0, "")
                End If
            End Try
            Return listbytes
        End Function
        ''' <summary>
        ''' Runs the maintenance operation opType on DBName. When SynchCall is True, AdminDS and
        ''' ErrorTable are filled before it returns. Otherwise it returns at once with
        ''' RemoteProcessIsCompleted False; a completion handler later fills them and sets the flag,
        ''' while callers poll progress through RemoteProcessname.
        ''' </summary>
        Public Sub AdminService(ByVal DBName As String, ByVal opType As Integer, Optional SynchCall As Boolean = True)
            ' The job name is derived from the operation code; opType 3 gives "AdminService3". The
            ' asynchronous branches store it in RemoteProcessname, so parameterless calls of
            ' GetInfoAndPercents, CancelProcess and DeleteProcess target this job.
            Dim strProcName As String = "AdminService" & opType.ToString
            ' Ensures Clear below has an object on the first call; the result then replaces it
            ' entirely.
            If AdminDS Is Nothing Then AdminDS = New DataSet
            Try
                If mUseWS = True Then
                    If SynchCall = True Then
                        RemoteProcessIsCompleted = True
                        AdminDS.Clear()
                        ' The "Errors" table is moved out of the result into ErrorTable, so
                        ' AdminDS holds only data tables and ErrorTable is left cleared when no
                        ' errors came back.
                        AdminDS = SProxy.AdminService(DBName, opType)
                        If (AdminDS IsNot Nothing) Then
                            ErrorTable.Clear()
                            If AdminDS.Tables.Contains("Errors") Then
                                ErrorTable = AdminDS.Tables("Errors")
                                AdminDS.Tables.Remove("Errors")
                            End If
                        End If
                    Else
                        ' Cleared before starting the call, so a poll loop waiting for True cannot
                        ' see a stale True from an earlier run.
                        RemoteProcessIsCompleted = False
                        ' if asynchronously, will need to rely on a timer to poll web service for status
                        RemoteProcessname = strProcName
                        SProxy.AdminServiceAsync(DBName, opType) ' the event registered with SProxy will be called to return the dataset back.
                    End If

                Else
                    ' directly invoke Server DLL here
                    ' if ProcessUserResource returns an empty string then no process is using the DB
                    If (CheckActiveUser() <> "") Then
                        ' Another user or process is active: nothing runs (Source's error rows go to
                        ' ErrorTable when Source could not answer), and RemoteProcessIsCompleted keeps
                        ' its previous value.
                        Return
                    End If

                    AdminDS.Clear()
                    ' Invoke the SrcDbManager once only as this is a one-off process
                    Dim SrcMgr As New IxviLor.Server.MISrcDbManager
                    If SynchCall Then
                        RemoteProcessIsCompleted = True
                        AdminDS = SrcMgr.SrcDbAdminService(DBName, opType, Nothing)
                        If (AdminDS IsNot Nothing) Then
                            ErrorTable.Clear()
                            If AdminDS.Tables.Contains("Errors") Then
                                ErrorTable = AdminDS.Tables("Errors")
                                AdminDS.Tables.Remove("Errors")
                            End If
                        End If
                    Else
                        RemoteProcessIsCompleted = False
                        RemoteProcessname = strProcName
                        ' The delegate object is passed as the async state, so
                        ' ReturnAdminServLocal can retrieve it and call EndInvoke to collect the
                        ' DataSet.
                        Dim d As New AdminServDelegate(AddressOf SrcMgr.SrcLocalDbAdminService)
                        ' The callback runs on a thread-pool thread, not the UI thread, so AdminDS
                        ' and ErrorTable are replaced off the UI thread.
                        d.BeginInvoke(DBName, opType, Nothing, Me.ConstructUserNameForToken(False, True, Nothing), AddressOf Me.ReturnAdminServLocal, d)
                        ' release the timeslice to the forked process in order for the statusmsg information to be obtained
                        Thread.Sleep(0)
                    End If
                End If
            Catch ex As Exception
                If InStr(ex.Message, "MISYSer" & CStr(751)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 751, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(752)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 752, "")
                Else
                    Me.InsertErrRow(0, "", ex.Message, 0, "")
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Completion handler for AdminServiceAsync; it does the same split of the "Errors" table
        ''' as the synchronous path.
        ''' </summary>
        Private Sub ReturnAdminServ(ByVal sender As Object, ByVal e As localhost.AdminServiceCompletedEventArgs)
            Try
                ' even if AdmiDS is nothing, it would still indicate that the process is completed
                AdminDS = e.Result
                RemoteProcessIsCompleted = True
                If (AdminDS IsNot Nothing) Then
                    ErrorTable.Clear()
                    If AdminDS.Tables.Contains("Errors") Then
                        ErrorTable = AdminDS.Tables("Errors")
                        AdminDS.Tables.Remove("Errors")
                    End If
                End If
            Catch ex As Exception
                If InStr(ex.Message, "MISYSer" & CStr(751)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 751, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(752)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 752, "")
                Else
                    Me.InsertErrRow(0, "", ex.Message, 0, "")
                End If
            Finally
                ' set to prevent back to back call to the AdminService() method
                RemoteProcessIsCompleted = True
            End Try
        End Sub
        ''' <summary>
        ''' Completion callback for the local asynchronous AdminService; EndInvoke rethrows any
        ''' exception raised inside SrcLocalDbAdminService, so server codes are matched here.
        ''' </summary>
        Private Sub ReturnAdminServLocal(ires As IAsyncResult)
            Try
                ' The async state is the delegate passed to BeginInvoke; without it EndInvoke
                ' could not be called.
                Dim DeAdmin As AdminServDelegate = CType(ires.AsyncState, AdminServDelegate)
                ' update the member variables here:
                AdminDS = DeAdmin.EndInvoke(ires)
                ' now process return dataset of error messages here
                If (AdminDS IsNot Nothing) Then
                    ErrorTable.Clear()
                    If AdminDS.Tables.Contains("Errors") Then
                        ErrorTable = AdminDS.Tables("Errors")
                        AdminDS.Tables.Remove("Errors")
                    End If
                End If
                RemoteProcessIsCompleted = True
            Catch ex As Exception
                ' The early Return for code 700 still runs the Finally block, so the completion
                ' flag is set on this path as well.
                If InStr(ex.Message, "MISYSer" & CStr(700)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 700, "")
                    Return
                End If
                If InStr(ex.Message, "MISYSer" & CStr(751)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 751, "")
                ElseIf InStr(ex.Message, "MISYSer" & CStr(752)) <> 0 Then
                    Me.InsertErrRow(0, "", "", 752, "")
                Else
                    Me.InsertErrRow(0, "", ex.Message, 0, "")
                End If
            Finally
                ' set to prevent back to back call to the AdminService() method
                RemoteProcessIsCompleted = True
            End Try
        End Sub
#End Region
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            ' no implementation
        End Sub

        ''' <summary>
        ''' Runs after the designer or caller has set the properties. It fills default page sizes,
        ''' then builds the runtime DataSet unless reading is deferred by LateRead or design mode.
        ''' </summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If m_ListCollection Is Nothing Then
                Return
            End If
            Dim RunInDesignMode As Boolean = IxviLor.ClientGlobals.MIUtils.RunningInDesignMode()
            ' assign the default pagesize to InfoTable objects whose pagesize equals -100
            If Not RunInDesignMode Then
                Dim iPageSize As Integer
                Try
                    ' GetPageSize(True) supplies the value; any configuration failure is shown in
                    ' a message box, and -100 page sizes then stay unchanged.
                    iPageSize = IxviLor.ClientGlobals.MIConfigManager.GetPageSize(True)
                    If (Not m_ListCollection Is Nothing) Then
                        For idx As Integer = 0 To m_ListCollection.Count - 1
                            If m_ListCollection(idx).PageSize = -100 Then
                                m_ListCollection(idx).PageSize = iPageSize
                            End If
                        Next
                    End If
                Catch ex As Exception
                    MessageBox.Show("MIConfigManager has problems: " & ex.Message)
                End Try
            End If
            ' In design mode only a designer DataSet is built, and only when the component itself
            ' reports DesignMode; with LateRead at run time nothing is built here.
            If LateRead OrElse RunInDesignMode Then
                If DesignMode Then
                    CreateDesignerDS()
                End If
                Return
            End If
            CreateDataSet(False, True)

        End Sub
        ''' <summary>
        ''' Always True, so binding treats GetList's result as a collection of lists rather than one
        ''' list of rows.
        ''' </summary>
        Public ReadOnly Property ContainsListCollection() As Boolean Implements IListSource.ContainsListCollection
            Get
                Return True
            End Get
        End Property
        Public Function GetList() As System.Collections.IList Implements System.ComponentModel.IListSource.GetList
            Return Manager
        End Function
        ''' <summary>
        ''' Serializes the InfoTable array to XML bytes. The writer is disposed, which flushes it,
        ''' before ToArray runs; a serialization exception is swallowed, and whatever bytes reached
        ''' the stream are returned, possibly none.
        ''' </summary>
        Private Function SerializeParam(ByVal ArrayInfo() As InfoTable) As Byte()
            Using ms As New MemoryStream
                Using sw As TextWriter = New StreamWriter(ms)
                    Dim xs As New XmlSerializer(GetType(InfoTable()))
                    Try
                        xs.Serialize(sw, ArrayInfo)
                    Catch ex As Exception
                    End Try
                End Using
                Return ms.ToArray
            End Using
        End Function
        'Deserialize the Object from XML
        Private Function DeserializeLicenseInfo(ByVal ListInfo() As Byte) As IxviLor.Globals.LicenseInfo()
            ' Stays Nothing when the bytes are missing or are not a valid LicenseInfo array, since
            ' any exception is swallowed.
            Dim localInfo() As IxviLor.Globals.LicenseInfo = Nothing
            Try
                Using ms As New MemoryStream(ListInfo)
                    ms.Position = 0
                    Dim xs As New XmlSerializer(GetType(IxviLor.Globals.LicenseInfo()))
                    ' The stream is deserialized twice, first to size the array and then for real,
                    ' so the position must go back to 0 between the two reads.
                    ReDim localInfo(xs.Deserialize(ms).Length - 1)
                    ms.Position = 0
                    localInfo = xs.Deserialize(ms)
                End Using
            Catch ex As Exception
                'currently for backward version compatibility - app failed to create LicenseStore file
            End Try
            Return localInfo
        End Function
        ''' <summary>
        ''' Joins the table filter with "|"; for {"Orders","Items"} the loop builds "Orders|Items|",
        ''' and TrimEnd removes the tail. TrimEnd removes every trailing pipe, so {"A",""} gives "A"
        ''' rather than "A|". It returns "" when the filter is Nothing or empty.
        ''' </summary>
        Private Function BuildFilterString() As String
            Dim strResult As String = ""
            If Not mTableFilter Is Nothing AndAlso mTableFilter.Length > 0 Then
                For i As Integer = 0 To mTableFilter.Length - 1
                    strResult += mTableFilter(i) & "|"
                Next
                strResult = strResult.TrimEnd("|"c)
            End If
            Return strResult
        End Function
        ''' <summary>
        ''' Inverse of BuildFilterString. It splits on "|" and strips double quotes from both ends
        ''' of each entry, so "\"Orders\"|Items" becomes {"Orders","Items"}. An empty string yields
        ''' one empty entry, and strVal must not be Nothing.
        ''' </summary>
        Private Sub BuildFilterArray(ByVal strVal As String)
            mTableFilter = strVal.Split("|"c)
            Dim quote As Char = ChrW(34) ' this char '"'
            For i As Integer = 0 To mTableFilter.Length - 1
                mTableFilter(i) = mTableFilter(i).Trim(quote)
            Next

        End Sub

    End Class ' class MISourceComponent

End Namespace
