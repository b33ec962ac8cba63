Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports System.IO

Public Class MIShowErrors
    Private errorTable As DataTable
    Private assem As Reflection.Assembly
    Private sLang As String
    Private rmlocal As System.Resources.ResourceManager

    Private helpIndex As String
    Private showingDetails As Object
    Private detailColumns() As String
    Public highestPriority As gErrLevels

    Public Sub New(ByRef errors As DataTable, Optional ByVal caption As String = Nothing, Optional ByVal alwaysShowList As Boolean = False)
        MyBase.New()

        assem = Me.GetType().Assembly
        sLang = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        rmlocal = New System.Resources.ResourceManager("IxviLor.ClientGlobals.Res" & sLang, assem)

        helpIndex = IxviLor.ClientGlobals.HelpIndex.MIShowErrors_base
        showingDetails = False
        detailColumns = {"PRIORITY", "ERRCODE", "EXCEPTION_MSG", "FRIENDLY_NAME", "FRIENDLY_KEY", "EXCEPTION_MSG"}
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        errorTable = errors
        Dim dlgCaption As String = Me.Text
        errorText.Text = ""
        ' AndAlso binds tighter than OrElse, so the single-message layout is used either when
        ' there is exactly one row and no list was requested, or when there are several rows and
        ' the first has ERRCODE 751. An empty table and a one-row table with alwaysShowList set
        ' both fall to the grid branch.
        If errorTable.Rows.Count = 1 AndAlso alwaysShowList = False OrElse _
            errorTable.Rows.Count > 1 AndAlso Not IsDBNull(errorTable.Rows(0)("ERRCODE")) AndAlso errorTable.Rows(0)("ERRCODE") = 751 Then
            'Perform single error handling if multiple table returned contained same message
            ErrorsGrid.Hide()
            btnDetails.Hide()
            btnSaveAs.Hide()

            ' A row with no PRIORITY is treated as critical here. The grid branch below skips null
            ' priorities instead.
            If IsDBNull(errorTable.Rows(0)("PRIORITY")) Then
                highestPriority = gErrLevels.gCritical
            Else
                highestPriority = errorTable.Rows(0)("PRIORITY")
            End If

            ' This priority chooses the icon and the localized title. The title only appears when
            ' a caption is passed, because dlgCaption is applied only at the caption check further
            ' down.
            Select Case highestPriority
                Case gErrLevels.gWarning
                    PictureBox1.Image = System.Drawing.SystemIcons.Warning.ToBitmap
                    dlgCaption = rmlocal.GetString("MIShowErrors.warningTitle")
                Case gErrLevels.gInformational
                    PictureBox1.Image = System.Drawing.SystemIcons.Information.ToBitmap
                    dlgCaption = rmlocal.GetString("MIShowErrors.infoTitle")
                Case Else
                    PictureBox1.Image = System.Drawing.SystemIcons.Error.ToBitmap
                    dlgCaption = rmlocal.GetString("MIShowErrors.errorTitle")
            End Select

            errorText.Text = MIUtils.GetFriendlyErrorText(errorTable.Rows(0))

            ' The error code can replace the help topic, and for a timeout also the message text.
            ' CheckForErrors restarts the process after this dialog closes on a timeout row.
            Select Case errorTable.Rows(0).Item("ERRCODE")
                Case gSrcCompErrors.userLoggedIn, gSrcCompErrors.userLoggedInOtherPc
                    helpIndex = IxviLor.ClientGlobals.HelpIndex.MIUserAlreadyLoggedIn_base

                Case gSrcCompErrors.timeOut
                    errorText.Text = rmlocal.GetString("loginReset")
                    helpIndex = IxviLor.ClientGlobals.HelpIndex.MILoginTimeout_base

            End Select

            ' Without a caption the title keeps the designer text "Error", whatever the priority.
            If caption IsNot Nothing Then
                Me.Text = caption & " " & dlgCaption
            End If

            AdjustWindowSize()
        Else
            ' The smallest non-null PRIORITY wins, starting from gInformational, so lower values
            ' rank as more severe. A table whose priorities are all null reports gInformational.
            highestPriority = gErrLevels.gInformational
            For Each row As DataRow In errorTable.Rows
                If Not IsDBNull(row("PRIORITY")) Then
                    If row("PRIORITY") < highestPriority Then
                        highestPriority = CInt(row("PRIORITY"))
                    End If
                End If
            Next

            Select Case highestPriority
                Case gErrLevels.gWarning
                    PictureBox1.Image = System.Drawing.SystemIcons.Warning.ToBitmap
                    dlgCaption = rmlocal.GetString("MIShowErrors.warningTitle")
                Case gErrLevels.gInformational
                    PictureBox1.Image = System.Drawing.SystemIcons.Information.ToBitmap
                    dlgCaption = rmlocal.GetString("MIShowErrors.infoTitle")
                Case Else
                    PictureBox1.Image = System.Drawing.SystemIcons.Error.ToBitmap
                    dlgCaption = rmlocal.GetString("MIShowErrors.errorTitle")
            End Select
            errorText.Hide()
            ' The table is expected to carry PRIORITY, ERRMSG, EXCEPTION_MSG, TABLE,
            ' FRIENDLY_NAME, FRIENDLY_KEY and ERRCODE, because the columns below are fetched by
            ' those keys.
            Me.ErrorsGrid.DataSource = errorTable
            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("PRIORITY").Width = 50
            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("ERRMSG").Width = 500
            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("EXCEPTION_MSG").Width = 500

            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("TABLE").Hidden = True
            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("FRIENDLY_NAME").Header.VisiblePosition = 1
            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("FRIENDLY_KEY").Header.VisiblePosition = 2

            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("PRIORITY").Header.Caption = errorTable.Columns("PRIORITY").Caption
            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("FRIENDLY_NAME").Header.Caption = errorTable.Columns("FRIENDLY_NAME").Caption
            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("FRIENDLY_KEY").Header.Caption = errorTable.Columns("FRIENDLY_KEY").Caption
            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("ERRMSG").Header.Caption = rmlocal.GetString("colCaption.message")
            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns("EXCEPTION_MSG").Header.Caption = errorTable.Columns("EXCEPTION_MSG").Caption

            Dim col As UltraGridColumn

            For Each col In Me.ErrorsGrid.DisplayLayout.Bands(0).Columns
                ' With NoEdit, cells can be activated and selected but never changed, so the bound
                ' error table is not modified through the grid.
                col.CellActivation = Activation.NoEdit
            Next
            If caption IsNot Nothing Then
                Me.Text = caption & " " & dlgCaption
            End If
            ' The list opens compact, with the detail columns hidden. It stays that way until
            ' btnDetails_Click toggles it.
            ShowDetailColumns(False)
        End If
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Public Sub New(ByVal msg As String, Optional ByVal hlpIndex As Integer = -1, Optional ByVal caption As String = Nothing, _
                   Optional ByVal icon As Integer = MessageBoxIcon.Error)
        MyBase.New()

        assem = Me.GetType().Assembly
        sLang = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
        rmlocal = New System.Resources.ResourceManager("IxviLor.ClientGlobals.Res" & sLang, assem)

        helpIndex = IxviLor.ClientGlobals.HelpIndex.MIShowErrors_base
        showingDetails = False
        detailColumns = {"PRIORITY", "ERRCODE", "EXCEPTION_MSG", "FRIENDLY_NAME", "FRIENDLY_KEY", "EXCEPTION_MSG"}

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Unlike the table constructor, the caption replaces the whole title here rather than
        ' being prefixed to a priority title.
        If caption IsNot Nothing Then Me.Text = caption
        ' MessageBoxIcon.Error, Hand and Stop share one value, so the default Error argument is
        ' matched by the Hand case, not the Else case.
        Select Case icon
            Case MessageBoxIcon.Exclamation
                PictureBox1.Image = System.Drawing.SystemIcons.Exclamation.ToBitmap
            Case MessageBoxIcon.Information
                PictureBox1.Image = System.Drawing.SystemIcons.Information.ToBitmap
            Case MessageBoxIcon.Hand
                PictureBox1.Image = System.Drawing.SystemIcons.Hand.ToBitmap
            Case MessageBoxIcon.Question
                PictureBox1.Image = System.Drawing.SystemIcons.Question.ToBitmap
            Case Else
                PictureBox1.Image = System.Drawing.SystemIcons.Error.ToBitmap
        End Select


        ErrorsGrid.Hide()
        btnDetails.Hide()
        btnSaveAs.Hide()

        errorText.Text = msg

        ' The default of -1, or any negative value, keeps the generic topic for this dialog.
        If hlpIndex < 0 Then
            helpIndex = IxviLor.ClientGlobals.HelpIndex.MIShowErrors_base
        Else
            helpIndex = hlpIndex
        End If
        AdjustWindowSize()
        Me.StartPosition = FormStartPosition.CenterScreen

    End Sub

    ''' <summary>
    ''' The dialog is resized to fit the measured message. Because errorText is anchored left and
    ''' right and the buttons are anchored to the bottom, changing the form size stretches the label
    ''' and moves the buttons with it.
    ''' </summary>
    Private Sub AdjustWindowSize()
        Dim errText As Graphics = Me.errorText.CreateGraphics
        Dim textwidth As Int32 = Math.Round(errText.MeasureString(Me.errorText.Text, Me.errorText.Font).Width, 0)
        Dim textheight As Int32 = Math.Round(errText.MeasureString(Me.errorText.Text, Me.errorText.Font).Height, 0)
        errText.Dispose()
        ' The slack between the label and the text, less a margin, is how much the form shrinks.
        ' For example, a 560-wide label holding 200-pixel-wide text gives 560 - 200 - 20 = 340. A
        ' negative result, when the text is larger than the label, grows the form instead.
        Dim xOffset As Int32 = Me.errorText.Width - textwidth - 20
        Dim yOffset As Int32 = Me.errorText.Height - textheight - 10

        ' If the text overflows the label in both directions, the form keeps its designer size.
        If (textwidth < Me.errorText.Width) Or (textheight < Me.errorText.Height) Then
            ' Both constructors hide btnDetails before calling this, so the shown callers reach
            ' the two-button layout.
            If btnDetails.Visible Then
                'this is a single error - small box unless text requires more space
                Me.Size = New System.Drawing.Point(Math.Max(Me.Width - xOffset, 450), Me.Height - yOffset)
                btnClose.Location = New System.Drawing.Point((Me.Size.Width / 4) - (btnClose.Width / 2), btnClose.Location.Y)
                btnDetails.Location = New System.Drawing.Point((Me.Size.Width * 2 / 4) - (btnDetails.Width / 2), btnDetails.Location.Y)
                btnHelp.Location = New System.Drawing.Point(Me.Size.Width * 3 / 4 - btnHelp.Width / 2, btnHelp.Location.Y)
            Else
                'same but smaller box because there are fewer buttons
                Me.Size = New System.Drawing.Point(Math.Max(Me.Width - xOffset, 300), Me.Height - yOffset)
                ' The buttons are centred on the one-third and two-thirds marks. With the minimum
                ' width of 300, btnClose goes to 100 - 37.5 = 62.5, which the implicit Integer
                ' conversion rounds to 62.
                btnClose.Location = New System.Drawing.Point((Me.Size.Width / 3) - (btnClose.Width / 2), btnClose.Location.Y)
                btnHelp.Location = New System.Drawing.Point(Me.Size.Width * 2 / 3 - btnHelp.Width / 2, btnHelp.Location.Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Showing details turns off AutoFitColumns, so the columns keep the fixed widths set in the
    ''' constructor and the grid can scroll. Hiding details fits the remaining columns back into the
    ''' grid width.
    ''' </summary>
    Private Sub ShowDetailColumns(ByVal state As Boolean)
        'private subroutine to hide or show the detail columns in a grid
        '  based on value of boolean - state
        Dim c As String

        For Each c In detailColumns
            Me.ErrorsGrid.DisplayLayout.Bands(0).Columns(c).Hidden = Not state
        Next
        Me.ErrorsGrid.DisplayLayout.AutoFitColumns = Not state
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub
    ''' <summary>
    ''' This looks up a string in the same language-specific resource set the dialog uses for its
    ''' own titles.
    ''' </summary>
    Public Function GetResString(ByVal resId As String) As String

        Return rmlocal.GetString(resId)
    End Function
    ''' <summary>
    ''' Checks error table for any errors.  If found shows error form.  Also checks for halting
    ''' errors and if so return false.  Halting errors or not defined as yet.
    ''' </summary>
    ''' <param name="errorTable"></param>
    ''' <param name="caption"></param>
    ''' <returns>True if it encountered errors above informational priority, false if informational only</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckForErrors(ByRef errorTable As DataTable, Optional ByVal caption As String = "",
                                Optional ByVal showDialog As Boolean = True, Optional ByVal alwaysShowList As Boolean = False,
                                Optional ByVal errorMessagesPrefix As String = "") As Boolean
        ' Returns False, meaning nothing to report, for a missing or empty table. Returns True at
        ' once while the desktop is closing, without prefixing rows or showing anything.
        If errorTable Is Nothing Then Return False
        If ContextManager.DesktopContext IsNot Nothing AndAlso ContextManager.DesktopContext.closingDesktop Then Return True
        Dim highestPriority As gErrLevels

        If errorTable.Rows.Count > 0 Then

            highestPriority = gErrLevels.gInformational
            For Each row As DataRow In errorTable.Rows
                If Not IsDBNull(row("PRIORITY")) Then
                    If row("PRIORITY") < highestPriority Then
                        highestPriority = CInt(row("PRIORITY"))
                    End If
                End If
                If Not IsDBNull(row("ERRMSG")) Then
                    ' The StartsWith check keeps repeated calls from stacking the prefix. With
                    ' prefix "Import: ", the message "Bad key" becomes "Import: Bad key", and a
                    ' second call leaves it alone. With the default empty prefix, StartsWith is
                    ' always true and nothing changes. The table is passed ByRef and changed in
                    ' place, so the caller sees the prefixed text.
                    If Not String.IsNullOrEmpty(CStr(row("ERRMSG"))) AndAlso Not row("ERRMSG").ToString.StartsWith(errorMessagesPrefix) Then
                        row("ERRMSG") = errorMessagesPrefix & row("ERRMSG")
                    End If
                End If
            Next
            ' In a non-interactive process, such as a service, no dialog is shown, but the
            ' priority result is still returned.
            If showDialog AndAlso System.Environment.UserInteractive Then
                Using errBox = New MIShowErrors(errorTable, caption, alwaysShowList)
                    errBox.TopMost = True
                    errBox.ShowDialog()

                    ' Must force a restart here.  No session variable. Thinking of creating at login.  
                    ' Also created in login forms.  Can be anyone of those three.

                    For Each dr As DataRow In errorTable.Rows
                        If Not IsDBNull(dr("ERRCODE")) Then
                            If dr("ERRCODE") = gSrcCompErrors.timeOut Then
                                If Not Diagnostics.Debugger.IsAttached Then
                                    ' Outside the debugger a new copy of the executable is started
                                    ' first. The current process is then killed in both cases, so
                                    ' this function never returns on a timeout row and the Using
                                    ' block never completes.
                                    Diagnostics.Process.Start(Application.ExecutablePath)
                                End If
                                Diagnostics.Process.GetCurrentProcess().Kill()
                                Exit For
                            End If
                        End If
                    Next

                End Using
            End If

            ' The result is False only when every non-null priority is gInformational or greater.
            If highestPriority = gErrLevels.gInformational Then
                Return False
            End If
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Displays a simple error message with only OK button
    ''' </summary>
    ''' <param name="msg">message to display</param>
    ''' <param name="caption">title for window</param>
    ''' <param name="icon">icon to us(like constErrorPic, constInfoPic or constWarningPic</param>
    ''' <param name="hlpIndex"></param>
    ''' <remarks></remarks>
    Public Shared Sub ShowError(ByVal msg As String, _
                                Optional ByVal caption As String = Nothing, Optional ByVal icon As Integer = MessageBoxIcon.Error, _
                                Optional ByVal hlpIndex As Integer = -1)
        ' This is the plain-message counterpart of CheckForErrors. The dialog is modal and
        ' TopMost, and the Using block disposes it after it closes.
        Using errBox = New MIShowErrors(msg, hlpIndex, caption, icon)
            errBox.TopMost = True
            errBox.ShowDialog()
        End Using
    End Sub

    Private Sub MIShowErrors_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ' Marking the event handled stops F1 from passing to the parent form. ShowHelp always
        ' returns True.
        If Me.ShowHelp() Then
            hlpevent.Handled = True
        End If
    End Sub
    Private Function ShowHelp() As Boolean
        ' When the product name contains "System Admin", the admin help file opens at its table of
        ' contents and helpIndex is ignored. Otherwise the topic is chosen by helpIndex.
        If Application.ProductName.Contains("System Admin") Then
            Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.AdminHelpFileName, HelpNavigator.TableOfContents)
        Else
            Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, helpIndex)
        End If
        Return True

    End Function

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ShowHelp()
    End Sub

    Private Sub btnDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        Dim curText() As String
        If Not showingDetails Then
            showingDetails = True
            ' Only the first word of the button text is kept before the arrow is swapped, so
            ' "Details >>" becomes "Details <<". The label must therefore have no space inside its
            ' first word.
            curText = btnDetails.Text.Split(CChar(" "))
            btnDetails.Text = curText(0) & " <<"
        Else
            showingDetails = False
            curText = btnDetails.Text.Split(CChar(" "))
            btnDetails.Text = curText(0) & " >>"
        End If
        ShowDetailColumns(showingDetails)
    End Sub

    Private Sub MIShowErrors_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' This disposes the form as soon as a modal dialog closes, because WinForms does not
        ' dispose modal forms on Close.
        If Me.Modal Then
            MyBase.Dispose()
        End If
    End Sub

    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click
        Dim sba As String

        'Show the dialog box

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Try
            ' FileMode.Create overwrites an existing file of the same name.
            Using fstrm As New FileStream(SaveFileDialog1.FileName, FileMode.Create, FileAccess.Write)
                Using sw As New StreamWriter(fstrm)
                    sw.AutoFlush = True
                    sw.WriteLine(sba)
                    For Each dr As DataRow In Me.errorTable.Rows
                        ' Each line reads "name | key | message", with " | exception" added only
                        ' when EXCEPTION_MSG is present and non-empty. Null fields format as empty
                        ' text.
                        sba = String.Format("{0} | {1} | {2}", dr("FRIENDLY_NAME"), dr("FRIENDLY_KEY"), dr("ERRMSG"))
                        If Not IsDBNull(dr("EXCEPTION_MSG")) Then
                            If CStr(dr("EXCEPTION_MSG")).Length > 0 Then
                                sba &= String.Format(" | {0}", dr("EXCEPTION_MSG"))
                            End If
                        End If
                        sw.WriteLine(sba)
                    Next
                End Using
            End Using
        Catch ex As Exception
            ' Any I/O failure is reported in a message box under the dialog's title, and the
            ' dialog stays open.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
