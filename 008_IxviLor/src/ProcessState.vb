Imports System.Threading
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals

'Display status of production processes run by components running locally or on the server
'Clients outside the network run the component remotely on the server.
'Clients inside the network can run the component locally.
Public Class ProcessState
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds a displayType value as a raw integer; Load and StatusInfoChanged compare it with the
    ''' displayType members.
    ''' </summary>
    Private Controltype As Integer
    Private bShowCancel As Boolean
    ''' <summary>
    ''' The Closing handler refuses to close the form until this flag or bCompleted is set, and
    ''' callers can read both after the dialog returns.
    ''' </summary>
    Public bCanceled As Boolean = False
    Public bCompleted As Boolean = False
    ''' <summary>
    ''' Read only when Load builds the ProcessCheck, so it must be set after construction and before
    ''' the form is shown.
    ''' </summary>
    Public statusPrefix As String = ""
    Private uiSource As MISourceComponent
    ''' <summary>
    ''' A separate instance used only to send the cancel request; Dispose releases it.
    ''' </summary>
    Dim MiSourceComponent1 As IxviLor.Client.MISourceComponent.MISourceComponent = New IxviLor.Client.MISourceComponent.MISourceComponent
    Private ReadOnly _timerIntervalMilliseconds As Integer
    ''' <summary>
    ''' Created in Load; its StatusInfoChanged and ProcessFinished events may arrive off the UI
    ''' thread, so both handlers marshal back with Invoke.
    ''' </summary>
    Private WithEvents _processCheck As ProcessCheck
    Public Enum displayType
        progressBarOnly = 0
        textBoxOnly = 1
        progressBarAndText = 2
        marqueeAndText = 3
    End Enum
    Public Sub New(ByRef source As MISourceComponent, ByVal ValType As Integer, ByVal ValShowCancel As Boolean, Optional ByVal initialStatusText As String = "", Optional ByVal showForm As Boolean = True, Optional ByVal timerIntervalMilliseconds As Integer = 100)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Application.EnableVisualStyles()
        ' Add any initialization after the InitializeComponent() call.

        Controltype = ValType
        bShowCancel = ValShowCancel
        uiSource = source
        txtInfo.Text = initialStatusText
        If showForm Then
            StartPosition = FormStartPosition.CenterScreen
            TopMost = True
        Else
            ' Make the form invisible
            ShowInTaskbar = False
            ' A hidden form still loads and polls, so it still closes itself when the process
            ' finishes.
            WindowState = FormWindowState.Minimized
        End If
        ' The remote extra is added once here, e.g. the default 100 plus a configured 50 gives a
        ' 150 ms interval, while a local session adds 0 and keeps 100.
        _timerIntervalMilliseconds = timerIntervalMilliseconds + GetServerAdditionalProcessTimerMilliseconds
    End Sub

    Private Sub ProcessState_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any value other than 0 to 3 leaves the designer layout, with both bars and the label
        ' visible.
        Select Case Controltype
            Case displayType.progressBarOnly
                'Progress bar and cancel button
                MarqueeBar.Enabled = False
                MarqueeBar.Visible = False
                txtInfo.Enabled = False
                txtInfo.Visible = False
                pbPercents.Enabled = True
                pbPercents.Visible = True
            Case displayType.textBoxOnly
                'Textbox Status with cancel button
                MarqueeBar.Enabled = False
                MarqueeBar.Visible = False
                pbPercents.Enabled = False
                pbPercents.Visible = False
                txtInfo.Enabled = True
                txtInfo.Visible = True
            Case displayType.progressBarAndText
                'Status textbox, progress bar and cancel button
                MarqueeBar.Enabled = False
                MarqueeBar.Visible = False
                pbPercents.Enabled = True
                pbPercents.Visible = True
                txtInfo.Enabled = True
                txtInfo.Visible = True
            Case displayType.marqueeAndText
                'Marquee bar
                pbPercents.Enabled = False
                pbPercents.Visible = False
                MarqueeBar.Enabled = True
                MarqueeBar.Visible = True
                txtInfo.Enabled = True
                txtInfo.Visible = True
        End Select

        ' Hiding Cancel means the user cannot set bCanceled, so only ProcessFinished can close the
        ' form.
        If bShowCancel = False Then
            btnCancel.Enabled = False
            btnCancel.Visible = False
        End If

        ' Built here rather than in the constructor so that the caption and the statusPrefix set
        ' by the caller are the ones passed in.
        _processCheck = New ProcessCheck(uiSource, Text, statusPrefix, _timerIntervalMilliseconds, True)

    End Sub
    Private Sub StatusInfoChanged() Handles _processCheck.StatusInfoChanged

        ' Re-enters itself on the UI thread; the branch below runs only there.
        If Me.InvokeRequired Then
            Me.Invoke(New ProcessSubCaller(AddressOf StatusInfoChanged))
            Application.DoEvents()
            Exit Sub
        End If

        Select Case Controltype
            Case displayType.progressBarOnly
                If _processCheck.StatusPercent >= 0 Then pbPercents.Value = _processCheck.StatusPercent
            Case displayType.progressBarAndText
                ' A negative StatusPercent means the process is pulsing, so the percent bar is
                ' swapped for the marquee; the ElseIf shows the percent bar again whenever it is
                ' hidden and the first test fails.
                If _processCheck.StatusPercent < 0 Then
                    'The process is "pulsing". Without stopping the process give the illusion that it 
                    'is working by making the progressbar do the marqueeBar's cycle.
                    pbPercents.Enabled = False
                    pbPercents.Visible = False
                    MarqueeBar.Enabled = True
                    MarqueeBar.Visible = True
                ElseIf Not pbPercents.Visible Then
                    'Switch pb back
                    MarqueeBar.Enabled = False
                    MarqueeBar.Visible = False
                    pbPercents.Enabled = True
                    pbPercents.Visible = True
                End If

                If _processCheck.StatusPercent >= 0 Then pbPercents.Value = _processCheck.StatusPercent
        End Select

        ' In mode 0 the label is disabled, so the text is never updated.
        If txtInfo.Enabled Then
            txtInfo.Text = _processCheck.StatusInfo
        End If

    End Sub
    Private Sub ProcessFinished(ByVal result As ProcessCheck.ProcessResultType) Handles _processCheck.ProcessFinished

        If Me.InvokeRequired Then
            Me.Invoke(New ProcessSubCaller(Sub() ProcessFinished(result)))
            Exit Sub
        End If

        ' Set before Close so that the Closing handler lets the form close; any other result
        ' leaves DialogResult unchanged but still closes the form.
        bCompleted = True
        Select Case result
            Case ProcessCheck.ProcessResultType.Completed
                DialogResult = DialogResult.OK
            Case ProcessCheck.ProcessResultType.Aborted
                DialogResult = DialogResult.Abort
        End Select
        Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        'Stop the timer and then give time for all its callbacks to end so that we don't 
        'interfere with what we're going to do
        _processCheck.StopTimer()
        ' The form stays open after cancelling; restarting the timer lets ProcessFinished arrive
        ' later and close it.
        MiSourceComponent1.CancelProcess(uiSource.RemoteProcessname)
        bCanceled = True
        MIUtils.LogDebugMessage(String.Format("{0}: Process canceled by user.", Me.Text))
        _processCheck.StartTimer()

    End Sub

    Private Sub ProcessState_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Blocks both Close and the title-bar close button until the process finishes or the user
        ' cancels.
        If bCanceled = False And bCompleted = False Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Get the Additional Process Timer Milliseconds entry from the application's config file or 0 if not there.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This routine will attempt to get the "ServerAdditionalProcessTimerMilliseconds" value from the application's config file when running remotely.</remarks>
    Private Function GetServerAdditionalProcessTimerMilliseconds() As Integer
        ' Any failure, such as a missing key, a non-integer value or no current session, yields 0
        ' extra milliseconds.
        Try
            'If running locally use 0 milliseconds
            '-------------------------------------
            If MISession.getCurrentSession.serverURL = "[LOCAL]" Then
                Return 0
            Else
                'Running remote, get additional value from the config file
                '---------------------------------------------------------
                Dim myAppSettings As New System.Configuration.AppSettingsReader
                Return CType(myAppSettings.GetValue("ServerAdditionalProcessTimerMilliseconds", GetType(System.Int32)), Integer)
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Class
