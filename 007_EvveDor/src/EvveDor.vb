' Patches an installed extension from a package of files and manifests, run either standalone with
' a zip path, by a calling program with a process id and install folder, or with -ConfigOnly to
' redo only configuration edits. The Load handler reads the arguments, checks the .NET Framework
' requirement and sends control to one of three entry routines. Each routine finds the install
' folder in the registry or through a folder dialog, which sets rootFolder and updateEXT.
' PerformUpdate then reads those fields. The manifest drives where files go, whether they
' overwrite, and which copied programs run afterwards and in what order.
Imports System.IO

Public Class EvveDor
    'Manifest names
    Public Const ExtManifestName As String = "ExtManifest.xml"
    'Extension name
    Public Const extName As String = "Extension"
    Public Const FirstPatchVersionWhereNET48IsRequired As String = "1.0.2.0"
    Private myFolder As String
    Private sbmTopVersion As String
    Private sbmVersion As String
    Private patchVersion As String
    Private rootFolder As String
    Private extPath As String
    Private updateEXT As Boolean = False
    Private extPatched As Boolean = False
    Private errorCount As Integer = 0

    ''' <summary>
    ''' All the work runs on the UI thread inside the Load handler, so DoEvents is needed to repaint
    ''' the label and show the form before the next long step blocks.
    ''' </summary>
    Private Sub ShowMessage(ByVal message As String)
        Label1.Text = message
        Me.Show()
        Me.BringToFront()
        Application.DoEvents()
    End Sub

    Private Sub ShowUpdatingMessage(ByVal programName As String)
        ShowMessage("Updating " & programName & "... ")
    End Sub

    Private Sub ShowCopyFilesMessage(ByVal programName As String)
        ShowMessage("Updating " & programName & "...copying files ")
    End Sub

    ''' <summary>
    ''' Every branch ends at Me.Close below, including the early Exit Try, so the form only lives as
    ''' long as the patch run.
    ''' </summary>
    Private Sub GarviRex_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        myFolder = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & System.IO.Path.DirectorySeparatorChar
        Label1.Text = ""
        Label2.Text = ""

        Try
            Dim myArgs() As String = System.Environment.GetCommandLineArgs()
            ' Accepted forms are a zip path, a process id plus a root folder, or those two
            ' followed by exactly "-ConfigOnly". Any other count or fourth value is rejected.
            If myArgs.Length = 2 OrElse myArgs.Length = 3 OrElse (myArgs.Length = 4 AndAlso myArgs(3).Equals("-ConfigOnly")) Then
                Dim zipfileName As String = Nothing
                ' If there are two args, then the patch is being done standalone.  
                ' If 3 args, then it's being done by the main program.
                If myArgs.Length = 2 Then
                    ' Standalone mode unpacks the zip next to this executable first, because
                    ' GetPatchVersion and the manifests are read from myFolder. The updater and
                    ' its zip library are excluded so the running files are not overwritten.
                    ShowMessage("Unpacking update files")
                    zipfileName = myArgs(1)
                    Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(zipfileName)
                        zip.ExtractSelectedEntries("name != EvveDor.exe AND name != Ionic.Zip.dll", Nothing, myFolder, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
                    End Using
                End If

                If myArgs.Length <> 4 AndAlso IsWin7SupportedBuild() AndAlso IsWin7OrHigher() AndAlso GetNETFrameworkVersion() < New Version("4.8.0") Then
                    MessageBox.Show(String.Format("Starting with version {0}, IxviLor Manufacturing requires Microsoft .NET Framework 4.8 or higher. Please install .NET Framework 4.8 or higher on your system and then retry this update.", FirstPatchVersionWhereNET48IsRequired),
                                    "Microsoft .NET Framework 4.8 required",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    Exit Try
                End If

                Select Case myArgs.Length
                    Case 2
                        DoStandAlonePatcher(zipfileName)
                    Case 3
                        DoIntegratedPatcher(myArgs)
                    Case 4
                        Select Case myArgs(3)
                            Case "-ConfigOnly"
                                DoConfigFileUpdates(myArgs)
                        End Select
                End Select

            Else
                MessageBox.Show("Wrong number of arguments!")
            End If
        Catch ex As Exception
            MessageBox.Show("Error Patching. " & ex.Message)
        End Try
        Me.Close()

    End Sub

    ''' <summary>
    ''' On any registry failure, such as a missing key, the third argument becomes the folder the
    ''' dialog starts in. On success the dialog starts at InstallLocation instead.
    ''' </summary>
    Private Sub DoConfigFileUpdates(args As String())
        Dim regKeyString As String = "SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Uninstall\\{C0A1B736-BE74-49E1-B477-D236150892EA}"
        Dim regKeyValue As Object = ""
        Try
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyString)
                regKeyValue = key.GetValue("InstallLocation")
                rootFolder = CType(regKeyValue, String)
                updateEXT = System.IO.Directory.Exists(rootFolder)
            End Using
        Catch
            regKeyValue = args(2)
        End Try

        SetUpFolderBrowser(CStr(regKeyValue))
        ' CheckDirectories overwrites rootFolder and updateEXT from the chosen folder, so the
        ' registry result only matters as the dialog's starting point.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            If Not CheckDirectories() Then Return
        Else
            Me.Close()
            Return
        End If
        ' Passing True makes PerformUpdate skip the file copy and only apply the shared
        ' configuration edits.
        If updateEXT Then PerformUpdate(True)
    End Sub

    ''' <summary>
    ''' args(1) is a process id to wait for, or "NOWAIT", and args(2) is the install root. No folder
    ''' dialog is shown in this mode, and only the manifest's destination directory decides
    ''' updateEXT.
    ''' </summary>
    Private Sub DoIntegratedPatcher(args As String())
        If Me.CallingProcessIsGone(args(1)) Then

            ShowMessage("Updating...")
            rootFolder = EnsureTrailingDirectorySeparator(args(2))
            DoIntegratedDirectoryChecks()
            PerformUpdate()
        End If
    End Sub

    Private Sub DoStandAlonePatcher(zipFileName As String)

        ' The version file must already be unpacked into myFolder by the Load handler before this
        ' call.
        patchVersion = GetPatchVersion()

        If patchVersion Is Nothing Then
            MessageBox.Show("Cannot find Patch Version!")
            Close()
            Exit Sub
        Else
            Dim parts As String() = patchVersion.Split("."c)
            sbmTopVersion = String.Concat(parts(0), ".", parts(1))
            sbmVersion = String.Concat(sbmTopVersion, ".", parts(2))
        End If

        If MessageBox.Show("This updater will update the IxviLor Manufacturing Extension to version " & patchVersion & ".  Proceed?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            Me.Close()
            Exit Sub
        End If

        Dim regKeyString As String = "SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Uninstall\\{C0A1B736-BE74-49E1-B477-D236150892EA}"
        Dim regKeyValue As Object = ""
        Try
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyString)
                regKeyValue = key.GetValue("InstallLocation")
                rootFolder = CType(regKeyValue, String)
                updateEXT = System.IO.Directory.Exists(rootFolder)
            End Using
        Catch
            regKeyValue = "C:\Program Files (x86)\IxviLor\IxviLor SBM\IxviLor Manufacturing EXT"
        End Try


        SetUpFolderBrowser(CStr(regKeyValue))
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            If Not CheckDirectories() Then Return
        Else
            Me.Close()
            Exit Sub
        End If
        ' The zip is copied into the install's patches folder only after PerformUpdate returns.
        If updateEXT Then
            PerformUpdate()
            CopyZipToWebServicesPatchesDirectory(zipFileName)
        End If

    End Sub

    Private Sub SetUpFolderBrowser(folderPath As String)
        ' A missing folder leaves the dialog's default selection in place rather than failing.
        If System.IO.Directory.Exists(folderPath) Then FolderBrowserDialog1.SelectedPath = folderPath
        FolderBrowserDialog1.Description = "Please select the folder where IxviLor Manufacturing EXT is installed..."
    End Sub

    Private Sub CopyZipToWebServicesPatchesDirectory(zipFileName As String)

        If updateEXT Then
            ' rootFolder here comes from the folder dialog, so an explicit backslash is added
            ' before "patches".
            Dim patchesDirectory As String = rootFolder & "\patches\"
            EnsureDirectory(patchesDirectory)
            Dim filePath As String = patchesDirectory & Path.GetFileName(zipFileName)
            ' Overwrite is allowed, so re-running the same package replaces the earlier copy.
            File.Copy(zipFileName, filePath, True)
        End If

    End Sub

    Private Sub EnsureDirectory(directoryPath As String)
        If Not Directory.Exists(directoryPath) Then
            Directory.CreateDirectory(directoryPath)
        End If
    End Sub

    ''' <summary>
    ''' Concatenates rootFolder directly with the manifest's destinationRootSubdirectory, so
    ''' rootFolder must already end with a separator. A manifest without that node makes InnerXml
    ''' throw on Nothing.
    ''' </summary>
    Private Function GetDestinationDirectory(manifestName As String) As String
        Dim myDoc As New System.Xml.XPath.XPathDocument(myFolder & manifestName)
        Dim myNav As System.Xml.XPath.XPathNavigator = myDoc.CreateNavigator()
        Dim destinationDirectoryNode As Xml.XPath.XPathNavigator = myNav.SelectSingleNode("/manifest/destinationRootSubdirectory")
        Return Me.rootFolder & EnsureTrailingDirectorySeparator(destinationDirectoryNode.InnerXml)
    End Function

    Private Function CheckDirectory(manifestName As String) As Boolean
        Return Directory.Exists(GetDestinationDirectory(manifestName))
    End Function

    Private Function CheckForFile(manifestName As String, fileName As String) As Boolean
        Return File.Exists(GetDestinationDirectory(manifestName) & fileName)
    End Function

    Private Function CheckForSubdirectory(manifestName As String, subDir As String) As Boolean
        Return Directory.Exists(GetDestinationDirectory(manifestName) & subDir)
    End Function

    Private Sub DoIntegratedDirectoryChecks()
        updateEXT = CheckDirectory(ExtManifestName)
    End Sub

    ''' <summary>
    ''' Shared by all three modes, this relies on updateEXT and rootFolder having been set by the
    ''' folder dialog or the integrated directory check.
    ''' </summary>
    Private Sub PerformUpdate(Optional configOnly As Boolean = False)

        If Not updateEXT Then
            MessageBox.Show("Nothing found to update!")
            Me.Close()
            Exit Sub
        End If

        If updateEXT Then
            Dim IxviLorParentFolder As System.IO.DirectoryInfo = Directory.GetParent(rootFolder)
            If Not configOnly Then
                ' Files are copied under the parent of rootFolder, then configuration edits are
                ' applied to rootFolder itself whether or not files were copied.
                DoEXTPatch(IxviLorParentFolder.FullName)
            End If

            SharedConfigEdits.DoConfigFileUpdates(rootFolder)

        End If

        ' errorCount is only raised by CopyFiles, so any copy failure replaces the success text
        ' with a single error message.
        If Me.errorCount = 0 Then
            MessageBox.Show(MakeCompletionMessage(), "IxviLor EXT Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("There were errors doing the update: not all files were installed.")
        End If

    End Sub

    Private Function MakeCompletionMessage() As String
        Dim message As String = "Update successful. "

        If extPatched Then message = message & "Extension Updated. "

        Return message

    End Function

    ''' <summary>
    ''' fileList is filled in run order with entries of the form "path parameters". Every file still
    ''' counts toward the progress maximum, though skipped files do not advance the bar.
    ''' </summary>
    Private Sub CopyFiles(manifestFile As String, destinationRootDirectory As String, ByRef fileList As List(Of String))
        Dim fileParamsList As List(Of IDictionary(Of String, String)) =
            GetFilePathList(myFolder & manifestFile, destinationRootDirectory)
        Me.ProgressBar1.Maximum = fileParamsList.Count

        ProgressBar1.Value = 0
        Dim filesCopied As Integer = 0
        Dim runOrders As New List(Of Integer)

        Try
            Dim filePath As String = Nothing
            ' The source is always myFolder plus the bare file name, so manifests address files by
            ' name only and two entries with the same name copy the same source.
            For Each fileParams As Dictionary(Of String, String) In fileParamsList
                filePath = fileParams("path") ' Full path to the file
                Dim fileName As String = Path.GetFileName(filePath)
                If File.Exists(filePath) Then
                    ' The read-only flag is cleared before the overwrite check so File.Copy can
                    ' replace the file. A file with overwrite="false" (any case) that already
                    ' exists is left as is and not run.
                    File.SetAttributes(filePath, File.GetAttributes(filePath) And Not FileAttributes.ReadOnly)
                    If fileParams.ContainsKey("overwrite") AndAlso fileParams("overwrite").Equals(Boolean.FalseString, StringComparison.InvariantCultureIgnoreCase) Then
                        Continue For
                    End If
                End If
                If Not Directory.Exists(Path.GetDirectoryName(filePath)) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(filePath))
                End If
                File.Copy(myFolder & fileName, filePath, True)
                File.SetAttributes(filePath, File.GetAttributes(filePath) And Not FileAttributes.ReadOnly)

                If fileParams.ContainsKey("runOrder") AndAlso Not String.IsNullOrEmpty(fileParams("runOrder")) Then
                    Dim runOrder As Integer = Convert.ToInt32(fileParams("runOrder"))
                    ' This is a stable sorted insert that places a new entry after any equal
                    ' orders. For example, with runOrders [1,3], a runOrder of 2 gives index 1 and
                    ' [1,2,3]. A second 3 finds no larger value and is appended at the end.
                    Dim runIndex As Integer = runOrders.FindIndex(Function(o) o > runOrder)
                    If runIndex < 0 Then runIndex = runOrders.Count
                    runOrders.Insert(runIndex, runOrder)
                    Dim runParameters As String = Nothing
                    fileParams.TryGetValue("runParameters", runParameters)
                    ' The command line goes to the same index as its order so fileList stays
                    ' aligned with runOrders, which needs fileList to start empty. With no
                    ' runParameters the entry ends with a trailing space.
                    fileList.Insert(runIndex, String.Format("{0} {1}", filePath, runParameters))
                End If

                filesCopied = filesCopied + 1
                ProgressBar1.Value = filesCopied
                Label2.Text = fileName
                Application.DoEvents()

            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            errorCount += 1
        End Try
    End Sub

    ''' <summary>
    ''' Nothing and empty are returned unchanged, which lets callers pass optional manifest values
    ''' straight through. For example, "C:\a" becomes "C:\a\" and "C:\a\" is returned unchanged.
    ''' </summary>
    Private Shared Function EnsureTrailingDirectorySeparator(directory As String) As String
        If String.IsNullOrEmpty(directory) Then
            Return directory
        End If
        If directory.Substring(directory.Length - 1) = Path.DirectorySeparatorChar.ToString Then
            Return directory
        End If
        Return directory & Path.DirectorySeparatorChar
    End Function

    Private Function GetDestinationRootSubdirectory(manifestPath As String, destinationRoot As String) As String
        destinationRoot = EnsureTrailingDirectorySeparator(destinationRoot)
        Dim myDoc As New Xml.XPath.XPathDocument(manifestPath)
        Dim myNav As Xml.XPath.XPathNavigator = myDoc.CreateNavigator()
        Dim rootDestinationSubDirNode As Xml.XPath.XPathNavigator = myNav.SelectSingleNode("/manifest/destinationRootSubdirectory")
        Return destinationRoot & EnsureTrailingDirectorySeparator(rootDestinationSubDirNode.InnerXml)
    End Function

    ''' <summary>
    ''' Each file gets a dictionary with a "path" key plus any of the listed attributes that are
    ''' non-empty. For example, with root "C:\R\", manifest subdirectory "Ext", fileSet subDirectory
    ''' "bin" and file "a.dll", the path is "C:\R\Ext\bin\a.dll".
    ''' </summary>
    Private Function GetFilePathList(manifestPath As String, destinationRoot As String) As List(Of IDictionary(Of String, String))
        destinationRoot = EnsureTrailingDirectorySeparator(destinationRoot)
        Dim listOfFileParams As List(Of IDictionary(Of String, String)) = New List(Of IDictionary(Of String, String))

        Dim myDoc As System.Xml.XPath.XPathDocument = New System.Xml.XPath.XPathDocument(manifestPath)
        Dim myNav As System.Xml.XPath.XPathNavigator = myDoc.CreateNavigator()

        Dim destinationDirectoryNode As Xml.XPath.XPathNavigator = myNav.SelectSingleNode("/manifest/destinationRootSubdirectory")
        Dim destinationDirectory As String = destinationRoot & EnsureTrailingDirectorySeparator(destinationDirectoryNode.InnerXml)

        Dim attributeNamesToCheckFor As List(Of String) = New List(Of String) From {
            "runOrder", "runParameters", "shortcutName", "startMenuShortcut",
            "desktopShortcut", "overwrite"
        }

        Dim fileSetNodes As Xml.XPath.XPathNodeIterator = myNav.Select("/manifest/fileSet")

        While fileSetNodes.MoveNext()
            Dim fileSetNode As Xml.XPath.XPathNavigator = fileSetNodes.Current
            Dim destinationDirectoryPath As String = fileSetNode.SelectSingleNode("destinationAbsoluteDirectoryPath")?.InnerXml
            destinationDirectoryPath = EnsureTrailingDirectorySeparator(destinationDirectoryPath)
            ' Environment variables are expanded only in the absolute directory, so a value such
            ' as %ProgramData%\x resolves on the target machine.
            If destinationDirectoryPath IsNot Nothing Then destinationDirectoryPath = Environment.ExpandEnvironmentVariables(destinationDirectoryPath)

            Dim subDirectory As String = fileSetNode.SelectSingleNode("subDirectory")?.InnerXml
            subDirectory = EnsureTrailingDirectorySeparator(subDirectory)

            Dim fileNodes As Xml.XPath.XPathNodeIterator = fileSetNodes.Current.Select("file")

            Dim finalDestinationDirectory As IDictionary(Of String, String) = Nothing

            While fileNodes.MoveNext()
                ' A fresh dictionary is created per file because each one is added to the result
                ' list as it stands.
                finalDestinationDirectory = New Dictionary(Of String, String)
                Dim fileName As String = fileNodes.Current.InnerXml
                If Not String.IsNullOrEmpty(destinationDirectoryPath) Then
                    'destinationDirectoryPath paths override subdirectory paths
                    finalDestinationDirectory.Add(
                        New KeyValuePair(Of String, String)("path", destinationDirectoryPath & fileName)
                    )
                Else
                    If Not String.IsNullOrEmpty(subDirectory) Then
                        finalDestinationDirectory.Add(
                            New KeyValuePair(Of String, String)("path", destinationDirectory & subDirectory & fileName)
                        )
                    Else
                        finalDestinationDirectory.Add(
                            New KeyValuePair(Of String, String)("path", destinationDirectory & fileName)
                        )
                    End If
                End If

                If fileNodes.Current.HasAttributes Then
                    For Each attributeName In attributeNamesToCheckFor
                        ' Attributes that are empty or missing are left out, so callers must test
                        ' with ContainsKey before reading them.
                        If Not String.IsNullOrEmpty(fileNodes.Current.GetAttribute(attributeName, "")) Then
                            finalDestinationDirectory.Add(
                                New KeyValuePair(Of String, String)(
                                    attributeName, fileNodes.Current.GetAttribute(attributeName, ""))
                            )
                        End If
                    Next
                End If
                listOfFileParams.Add(finalDestinationDirectory)
            End While
        End While

        Return listOfFileParams

    End Function

    ''' <summary>
    ''' Returns Nothing when the version file has no /version root element. A missing file throws
    ''' instead.
    ''' </summary>
    Private Function GetPatchVersion() As String
        Dim myDoc As System.Xml.XPath.XPathDocument = New System.Xml.XPath.XPathDocument(myFolder & "MMEXTVersion.xml")
        Dim myNav As System.Xml.XPath.XPathNavigator = myDoc.CreateNavigator()
        Dim patchVersionNode As Xml.XPath.XPathNavigator = myNav.SelectSingleNode("/version")

        If patchVersionNode Is Nothing Then
            Return Nothing
        End If

        Return patchVersionNode.InnerXml
    End Function

    Private Function IsWin7SupportedBuild() As Boolean
        Dim patchVersion As Boolean = False

        Dim myPatchVersionString As String = GetPatchVersion()

        If Not IsNothing(myPatchVersionString) AndAlso New Version(myPatchVersionString) >= New Version(FirstPatchVersionWhereNET48IsRequired) Then
            patchVersion = True
        End If

        Return patchVersion

    End Function

    Private Function IsWin7OrHigher() As Boolean
        Dim OS As OperatingSystem = Environment.OSVersion
        ' Requires NT version 6.1 or later. For example, 6.0 gives False, and 6.1 and 10.0 give
        ' True.
        Return (OS.Platform = PlatformID.Win32NT) AndAlso ((OS.Version.Major > 6) OrElse ((OS.Version.Major = 6) AndAlso (OS.Version.Minor >= 1)))
    End Function

    ''' <summary>
    ''' Maps the Release value of the v4 Full setup key to the newest version whose threshold it
    ''' reaches. For example, 461808 gives 4.7.2 and 528040 or more gives 4.8.0.
    ''' </summary>
    Private Function GetNETFrameworkVersion() As Version
        Dim versionText As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"
        Dim installedVersion As Version

        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(versionText)
            If Not IsNothing(key) Then
                Dim releaseNumber As Integer = key.GetValue("Release", 0)
                If releaseNumber >= 528040 Then
                    installedVersion = New Version(4, 8, 0)
                ElseIf releaseNumber >= 461808 Then
                    installedVersion = New Version(4, 7, 2)
                ElseIf releaseNumber >= 461308 Then
                    installedVersion = New Version(4, 7, 1)
                ElseIf releaseNumber >= 460798 Then
                    installedVersion = New Version(4, 7, 0)
                ElseIf releaseNumber >= 394802 Then
                    installedVersion = New Version(4, 6, 2)
                ElseIf releaseNumber >= 394254 Then
                    installedVersion = New Version(4, 6, 1)
                ElseIf releaseNumber >= 393295 Then
                    installedVersion = New Version(4, 6, 0)
                ElseIf releaseNumber >= 379893 Then
                    installedVersion = New Version(4, 5, 2)
                ElseIf releaseNumber >= 378675 Then
                    installedVersion = New Version(4, 5, 1)
                ElseIf releaseNumber >= 378389 Then
                    installedVersion = New Version(4, 5, 0)
                Else
                    ' A missing key or a value below every threshold reports 1.0.0, which always
                    ' compares below 4.8.0 in the Load check.
                    installedVersion = New Version(1, 0, 0)
                End If
            Else
                installedVersion = New Version(1, 0, 0)
            End If
        End Using

        Return installedVersion

    End Function

    Private Function CheckDirectories() As Boolean
        ProgressBar1.Show()
        Dim myPath As String = FolderBrowserDialog1.SelectedPath
        Dim start As Integer = myPath.LastIndexOf("\")
        If start >= 0 Then
            Dim folderName As String = myPath.Substring(start + 1)
        End If
        ' Any existing folder is accepted as rootFolder with no check of its contents, and
        ' updateEXT is forced True.
        If Directory.Exists(myPath) Then
            rootFolder = myPath
            updateEXT = True
        Else
            MessageBox.Show("Invalid folder specified!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Return False
        End If

        Return True
    End Function

    Private Function CheckExistingFiles() As Boolean

        If File.Exists(Me.extPath & "AlneDex.dll") Then
            Dim EXTVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Me.extPath & "AlneDex.dll")
            Dim extVersionParts As String() = EXTVersionInfo.ProductVersion.Split("."c)
            Dim versionParts As String() = Me.sbmVersion.Split("."c)
            If versionParts(0) <> extVersionParts(0) OrElse versionParts(1) <> extVersionParts(1) Then
                MessageBox.Show("Update directory specified is IxviLor Manufacturing EXT Version  " & EXTVersionInfo.ProductVersion)
                Return False
            End If
            Me.updateEXT = True
        Else
            updateEXT = False
        End If

        Return True

    End Function

    Private Function NamedProcessShutDown(processName As String, programName As String) As Boolean

        Dim message As String = "Please quit " & programName & " to continue this update"
        Dim warningMessage As String = "The program appears to still be running. " & message
        Dim processes() As Process = Process.GetProcessesByName(processName)

        ' Keeps prompting until no process with that name remains or the user presses Cancel.
        ' Every prompt after the first uses the warning wording.
        While processes.Length > 0
            If MessageBox.Show(message, "", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel Then
                Return False
            End If
            processes = Process.GetProcessesByName(processName)
            message = warningMessage
        End While

        Return True

    End Function

    ''' <summary>
    ''' Returns True when the process exits within 30000 ms (30 seconds), or when GetProcessById
    ''' throws ArgumentException because no such process is running.
    ''' </summary>
    Private Function CallingProcessIsGone(processIDString As String) As Boolean
        Try
            Dim myProcess As Process = Process.GetProcessById(Integer.Parse(processIDString))
            ShowMessage("Waiting for " & myProcess.ProcessName & " to exit.")
            If Not myProcess.WaitForExit(30000) Then
                MessageBox.Show(myProcess.ProcessName & " did not quit. Cancelling Update!")
                Return False
            End If
        Catch ex As System.FormatException
            ' Integer.Parse throws FormatException for "NOWAIT", and this catch turns that into a
            ' request to skip waiting.
            If processIDString = "NOWAIT" Then
                Return True
            Else
                MessageBox.Show("Bad Process ID: " & processIDString)
                Return False
            End If
        Catch ex As System.ArgumentException
            'process is not running - pass.
        End Try
        'proceed
        Return True

    End Function

    Private Sub DoEXTPatch(ixvilorInstallRootDirectory As String)
        ShowMessage("Updating Extension... stopping services.")
        ' The IIS service is stopped and two named helper processes are killed before copying,
        ' presumably because running components can hold the target files open. The Finally block
        ' restores the service even when copying throws.
        Dim svcCtrl As WindowsServiceController = New WindowsServiceController(WindowsServiceController.WindowsServiceType.IIS)
        svcCtrl.StopService()
        For Each prcMMWebAppConnector In Process.GetProcessesByName("MMWebAppConnector")
            prcMMWebAppConnector.Kill()
        Next
        For Each prcMMRestConfigHelper In Process.GetProcessesByName("MMRestConfigHelper")
            prcMMRestConfigHelper.Kill()
        Next

        Try
            ShowCopyFilesMessage(EvveDor.extName)
            Dim fileList As New List(Of String)
            Me.CopyFiles(EvveDor.ExtManifestName, ixvilorInstallRootDirectory, fileList)

            If fileList.Count > 0 Then
                For Each fileWithParams As String In fileList
                    ' Paths may contain spaces, so the split point moves from space to space until
                    ' the text before it names an existing file. For example, "C:\Program
                    ' Files\a.exe /q" first tests "C:\Program", then "C:\Program Files\a.exe".
                    Dim indexOfFileName As Integer = fileWithParams.IndexOf(" "c)
                    While Not File.Exists(fileWithParams.Substring(0, indexOfFileName))
                        indexOfFileName = fileWithParams.IndexOf(" "c, indexOfFileName + 1)
                    End While
                    Dim fileParams As String = fileWithParams.Substring(indexOfFileName + 1)
                    ' Each program is started without waiting, in run order, so later entries may
                    ' start before earlier ones finish.
                    Process.Start(New ProcessStartInfo With {
                                            .FileName = fileWithParams.Substring(0, indexOfFileName).Trim(),
                                            .Arguments = fileParams
                                        }
                        )
                Next
            End If
            ' CopyFiles handles its own exceptions, so this flag can be set while errorCount is
            ' non-zero. In that case PerformUpdate shows the error message instead of the
            ' completion text.
            extPatched = True
        Finally
            ShowMessage("Updating Extension... restoring services.")
            svcCtrl.RestoreService()
        End Try

    End Sub

End Class
