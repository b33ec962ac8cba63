Option Explicit On
Imports IxviLor.Client.MISourceComponent
Imports ClientGlobals = IxviLor.ClientGlobals

Public Class ProcessCheck
    Implements IDisposable

    ''' <summary>
    ''' UI-side component that reports completion and the remote process name. Its ProcessFinalized
    ''' event also ends this check.
    ''' </summary>
    Private WithEvents _uiSource As MISourceComponent
    Private ReadOnly _processTitle As String
    Private ReadOnly _statusPrefix As String
    ''' <summary>
    ''' No SynchronizingObject is set, so Elapsed runs on a thread-pool thread, and so do
    ''' CheckStatus, StatusInfoChanged and ProcessFinished.
    ''' </summary>
    Private ReadOnly _myTimer As New Timers.Timer
    ''' <summary>
    ''' A second component, used only to fetch progress and results.
    ''' </summary>
    Private _miSourceComponent1 As New MISourceComponent
    Private ReadOnly _timerIntervalMilliseconds As Integer
    ''' <summary>
    ''' Date Nothing is Date.MinValue here. The field is set at the first poll that returns no
    ''' process info.
    ''' </summary>
    Private _dateTimeProcessInfoNotFound As Date = Nothing
    Private _dateTimeProcessResultsLastChecked As Date = Nothing
    ''' <summary>
    ''' Grace period in seconds after the process info disappears before finalizing without results.
    ''' The constructor triples it for Azure sessions.
    ''' </summary>
    Private ReadOnly _maxSecondsToWaitForProcessResults As Integer = 20

    Public Enum ProcessResultType As Byte
        Incomplete = 0
        Completed = 1
        Aborted = 2
    End Enum
    Public ProcessResult As ProcessResultType = ProcessResultType.Incomplete

    Public StatusPercent As Integer
    Public StatusInfo As String

    Public ReadOnly Property TimerStatus As String
        Get
            Return _myTimer.Enabled.ToString
        End Get
    End Property

    Public Delegate Sub ProcessFinishedEventHandler(result As ProcessResultType)
    Public Event ProcessFinished As ProcessFinishedEventHandler
    Public Delegate Sub StatusInfoChangedEventHandler()
    Public Event StatusInfoChanged As StatusInfoChangedEventHandler

    Public Sub New(ByRef source As MISourceComponent, processTitle As String, Optional statusPrefix As String = "",
                   Optional timerIntervalMilliseconds As Integer = 100, Optional startTimerImmediately As Boolean = True)
        _uiSource = source

        _processTitle = processTitle
        _statusPrefix = statusPrefix
        _timerIntervalMilliseconds = timerIntervalMilliseconds

        ' Azure sessions poll and wait three times longer: for example, 100 ms becomes 300 ms and
        ' 20 s becomes 60 s.
        If ClientGlobals.MIUtils.SessionIsConnectedToAzure Then
            _timerIntervalMilliseconds *= 3
            _maxSecondsToWaitForProcessResults *= 3
        End If

        AddHandler _myTimer.Elapsed, AddressOf CheckStatus
        _myTimer.Interval = _timerIntervalMilliseconds
        If startTimerImmediately Then
            StartTimer()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopTimer()
        RemoveHandler _myTimer.Elapsed, AddressOf CheckStatus
        _myTimer.Dispose()

        ' Detaches from _uiSource so a later finalization no longer raises ProcessFinished.
        RemoveHandler _uiSource.ProcessFinalized, AddressOf ProcessFinalized

        If _miSourceComponent1 IsNot Nothing Then
            _miSourceComponent1.Dispose()
            _miSourceComponent1 = Nothing
        End If
    End Sub

    Private Sub CheckStatus(sender As Object, e As EventArgs)
        ' Stopping first prevents overlapping polls. Each branch that keeps polling restarts the
        ' timer itself, and the finishing branches leave it stopped.
        StopTimer()

        If _uiSource.RemoteProcessIsCompleted Then
            FinishProcess(ProcessResultType.Completed)
        Else
            ClientGlobals.MIUtils.LogDebugMessage("Checking Info and Percents...")

            ' info(0) holds the status text and info(1) the percent as a string. After Dispose the
            ' null-conditional makes info Nothing.
            Dim info() As String = _miSourceComponent1?.GetInfoAndPercents(_uiSource.RemoteProcessname)

            If ClientGlobals.MIShowErrors.CheckForErrors(_miSourceComponent1?.ErrorTable, "", showDialog:=True) Then
                FinishProcess(ProcessResultType.Aborted)
            Else
                If info IsNot Nothing Then
                    If info(1) <> "" Then
                        ' Convert.ToInt32 throws FormatException if the percent text is not
                        ' numeric.
                        StatusPercent = Convert.ToInt32(info(1))
                    Else
                        StatusPercent = 0
                    End If
                    ' The prefix is added to every message except the waiting message. For
                    ' example, prefix "Import: " and text "Loading" give "Import: Loading".
                    StatusInfo = If(info(0) <> "Waiting for another user's task to finish...", _statusPrefix, "") & info(0)
                    RaiseEvent StatusInfoChanged()
                    ClientGlobals.MIUtils.LogDebugMessage(String.Format("{0}: {1}; {2}% complete", _processTitle, StatusInfo, StatusPercent))
                    StartTimer()
                Else
                    If _dateTimeProcessInfoNotFound = Nothing Then
                        _dateTimeProcessInfoNotFound = Now
                    End If

                    ClientGlobals.MIUtils.LogDebugMessage(String.Format("{0}: Process info not found - i.e. the process is completed, canceled, or the connection to the web service was lost.", _processTitle))
                    ClientGlobals.MIUtils.LogDebugMessage("Checking Process Results...")
                    ' Lazy defers GetProcessResults until the ElseIf runs, after the error check,
                    ' and calls it at most once per poll even though Value is read twice.
                    Dim processResultsDS As New Lazy(Of DataSet)(AddressOf getProcessResults_func)

                    If ClientGlobals.MIShowErrors.CheckForErrors(_miSourceComponent1?.ErrorTable, "", showDialog:=True) Then
                        FinishProcess(ProcessResultType.Aborted)
                    ElseIf (processResultsDS.Value IsNot Nothing) OrElse _
                            (_dateTimeProcessResultsLastChecked - _dateTimeProcessInfoNotFound).TotalSeconds > _maxSecondsToWaitForProcessResults Then
                        ' This branch does not restart the timer, so polling ends here unless
                        ' _uiSource raises ProcessFinalized.
                        If _uiSource.mUseWS Then
                            _uiSource.FinalizeProcess(processResultsDS.Value, True)
                        End If
                    Else
                        _dateTimeProcessResultsLastChecked = Now
                        ClientGlobals.MIUtils.LogDebugMessage("Process results not found.")
                        StartTimer()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when _uiSource finalizes, including after the FinalizeProcess call in CheckStatus.
    ''' </summary>
    Private Sub ProcessFinalized() Handles _uiSource.ProcessFinalized
        FinishProcess(ProcessResultType.Completed)
    End Sub

    ''' <summary>
    ''' ProcessResult is set before ProcessFinished is raised, so handlers can read it from this
    ''' object.
    ''' </summary>
    Private Sub FinishProcess(Optional result As ProcessResultType = ProcessResultType.Completed, Optional errorMessage As String = "Process finished with errors.")
        StopTimer()
        If result = ProcessResultType.Aborted Then
            ClientGlobals.MIUtils.LogDebugMessage(String.Format("{0}: {1}", _processTitle, errorMessage))
        Else
            ClientGlobals.MIUtils.LogDebugMessage(String.Format("{0}: Process finished.", _processTitle))
        End If

        ProcessResult = result
        RaiseEvent ProcessFinished(result)
    End Sub

    Public Sub StartTimer()
        _myTimer.Start()
    End Sub

    Public Sub StopTimer()
        _myTimer.Stop()
    End Sub

    Private Function getProcessResults_func() As DataSet
        ' Returns Nothing once Dispose has cleared _miSourceComponent1.
        Return _miSourceComponent1?.GetProcessResults(_uiSource.RemoteProcessname)
    End Function
End Class
