Imports System.IO
Imports System.Text.RegularExpressions
Imports IxviLor.Arm.Client
Imports IxviLor.Globals
Imports Microsoft.Win32
Imports System.Configuration
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO.Compression
Imports System.Net
Imports System.ServiceModel.Configuration
Imports System.Web.Configuration

Public Partial Class GarviRex
    ''' <summary>
    ''' Folder the updater reads patch content from. Load first sets it to the executable's folder
    ''' and then rebases it onto the patch subfolder. It always ends with a directory separator,
    ''' because every user appends file names to it directly, as in myFolder &amp; manifestName.
    ''' </summary>
    Private myFolder As String
    ''' <summary>
    ''' Full path of databasemigrationtool.exe inside the patch folder. PerformUpdate and CopyFiles
    ''' test File.Exists on it before running it, so a patch without the tool skips those steps.
    ''' </summary>
    Private dbMigrationToolPath As String
    ''' <summary>
    ''' Name of the patch subfolder. In StandAlone mode it is the folder inside the zip given as
    ''' argument 2, in Integrated mode the first subdirectory beside the executable, and in
    ''' ConfigOnly mode argument 1. When it parses as a GUID, Load deletes that folder on exit.
    ''' </summary>
    Private _patchDirectory As String
    ''' <summary>
    ''' Stays Integrated unless a fourth command-line argument parses as a PatchMode. ConfigOnly
    ''' suppresses file copying, the OS and framework checks and the migration tool, leaving only
    ''' the extension config edits.
    ''' </summary>
    Private _patchMode As PatchMode = PatchMode.Integrated
    ''' <summary>
    ''' Which modules (IxviLor Manufacturing and/or IxviLor Manufacturing EXT) are to be patched.
    ''' </summary>
    Private _patchModules As PatchModules = PatchModules.None
    Private sbmTopVersion As String
    Private sbmVersion As String
    Private patchVersion As String
    ''' <summary>
    ''' Version reported by the remote server's MIMfgVersion.xml. Only a successful fetch in
    ''' SetServerDeploymentType sets it. While it is empty, Azure targets are not marked for update
    ''' in integrated mode, and GetDeployedVersion reads the installed version file instead.
    ''' </summary>
    Private _serverVersion As String
    ''' <summary>
    ''' Set by SetServerDeploymentType, or forced to AzureWebApp in StandAlone mode by the F key. It
    ''' decides whether the web service is patched on local disk with IIS stopped or through Azure
    ''' management and FTP.
    ''' </summary>
    Private _serverDeploymentType As DeploymentType = Nothing
    ''' <summary>
    ''' ConfirmWebService fills the Azure fields from the server selection dialog.
    ''' DoAzureWebServicePatch and CopyZipToWebServicesPatchesDirectory read them, and they stay
    ''' Nothing until a server is confirmed.
    ''' </summary>
    Private _armClient As ArmClient
    Private _resourceName As String
    Private _resourceGroupName As String
    Private _ftpPublishUrl As String
    Private _ftpNetworkCredential As NetworkCredential
    ''' <summary>
    ''' Major.minor hive such as "6.4". SetCurrentVersionHive sets it from the patch version before
    ''' any patching, and DBServerRegistryKeyExists uses it to find the MIConfig file and the
    ''' registry key.
    ''' </summary>
    Private _currentVersionHive As String
    ''' <summary>
    ''' Install root that the manifest destination subdirectories are appended to. CheckDirectories
    ''' and DoIntegratedPatcher store it with a trailing separator so GetDestinationDirectory can
    ''' join paths by plain concatenation.
    ''' </summary>
    Private rootFolder As String
    ''' <summary>
    ''' Component paths that CheckDirectories derives from the folder the user picks. Each ends with
    ''' a separator, because CheckExistingFiles and GetConfigPath append file names to them.
    ''' </summary>
    Private clientPath As String
    Private serverPath As String
    Private adminPath As String
    Private extPath As String
    ''' <summary>
    ''' The directory checks set these flags to say which components are present and should be
    ''' patched. PerformUpdate patches a component only when its flag is True, and closes the form
    ''' with a message when all five are False.
    ''' </summary>
    Private updateClient As Boolean = False
    Private updateWebService As Boolean = False
    Private updateAdmin As Boolean = False
    Private updatePushAlertService As Boolean = False
    Private updateExt As Boolean = False
    ''' <summary>
    ''' Each flag is set only after that component's copy step returns. They are used only to build
    ''' the completion message.
    ''' </summary>
    Private webservicePatched As Boolean = False
    Private pushAlertServicePatched As Boolean = False
    Private adminPatched As Boolean = False
    Private clientPatched As Boolean = False
    Private extPatched As Boolean = False
    ''' <summary>
    ''' Counts failures from CopyFiles and ConfirmWebService. Any nonzero count suppresses the
    ''' migration tool and replaces the success message with an error message.
    ''' </summary>
    Private errorCount As Integer = 0

    ''' <summary>
    ''' File names of the per-component manifests in the patch folder. Each manifest lists the files
    ''' to deploy and the install subdirectory under rootFolder.
    ''' </summary>
    Public Const webserviceManifestName As String = "WebServiceManifest.xml"
    Public Const pushAlertServiceManifestName As String = "PushAlertServiceManifest.xml"
    Public Const adminManifestName As String = "AdminManifest.xml"
    Public Const clientManifestName As String = "ClientManifest.xml"
    Public Const extManifestName As String = "ExtManifest.xml"

    Public Const clientName As String = "Client"
    Public Const webserviceName As String = "Webservice"
    Public Const adminName As String = "Server Administration"
    Public Const pushAlertServiceName As String = "Push Alert Service"
    Public Const qboServiceName As String = "QBO Service"
    Public Const extName As String = "IxviLor Extension"

    Public Const FirstPatchVersionWhereWinXPIsNotSupported As String = "6.4.4.0"
    Public Const FirstPatchVersionWhereNET48IsRequired As String = "6.4.5.0"

    ''' <summary>
    ''' Sets the status label without pumping messages, so the text appears only once the UI thread
    ''' is free again.
    ''' </summary>
    Private Sub SetMessage(message As String)
        Label1.Text = message
    End Sub

    ''' <summary>
    ''' Application.DoEvents lets the label repaint while the caller keeps the UI thread busy with
    ''' synchronous copying and waiting.
    ''' </summary>
    Private Sub ShowMessage(message As String)
        Label1.Text = message
        Application.DoEvents()
    End Sub

    Private Sub ShowUpdatingMessage(programName As String)
        ShowMessage("Updating " & programName & "... ")
    End Sub

    Private Sub ShowCopyFilesMessage(programName As String)
        ShowMessage("Updating " & programName & "...copying files ")
    End Sub

    Private Sub DeterminePatchModules()
        Dim patchFolder As DirectoryInfo = New DirectoryInfo(myFolder)
        Dim manifestFiles As FileInfo() = patchFolder.GetFiles("*manifest.xml")
        Dim manifestNames As String() = manifestFiles.Select(Function(f) f.Name.ToLower()).ToArray()
        Dim hasManufacturing As Boolean = manifestNames.Contains(webserviceManifestName.ToLower())
        Dim hasExtension As Boolean = manifestNames.Contains(extManifestName.ToLower())

        If hasManufacturing AndAlso _patchMode <> PatchMode.ConfigOnly Then
            If Not IsXPSupportedBuild() AndAlso Not IsWinVistaOrHigher() Then
                ' The dialog title falls back to the threshold version when the patch version
                ' cannot be read.
                Dim version As String = If(GetPatchVersion(), FirstPatchVersionWhereWinXPIsNotSupported)
                MessageBox.Show(String.Format("This update cannot be applied to this system. Starting with version {0}, IxviLor Manufacturing is not compatible with Windows XP.", FirstPatchVersionWhereWinXPIsNotSupported),
                                String.Format("{0} update cannot be applied", version), MessageBoxButtons.OK, MessageBoxIcon.Error)
                hasManufacturing = False
            ElseIf IsWin7SupportedBuild() AndAlso Not IsWin7OrHigher() Then
                Dim version As String = If(GetPatchVersion(), FirstPatchVersionWhereNET48IsRequired)
                MessageBox.Show(String.Format("This update cannot be applied to this system. Starting with version {0}, IxviLor Manufacturing is not compatible with Windows XP or Windows Vista.", FirstPatchVersionWhereNET48IsRequired),
                                String.Format("{0} update cannot be applied", version), MessageBoxButtons.OK, MessageBoxIcon.Error)
                hasManufacturing = False
            ElseIf IsWin7SupportedBuild() AndAlso IsWin7OrHigher() AndAlso GetNETFrameworkVersion() < New Version("4.8.0") Then
                MessageBox.Show(String.Format("Starting with version {0}, IxviLor Manufacturing requires Microsoft .NET Framework 4.8 or higher. Please install .NET Framework 4.8 or higher on your system and then retry this update.", FirstPatchVersionWhereNET48IsRequired),
                                "Microsoft .NET Framework 4.8 required", MessageBoxButtons.OK, MessageBoxIcon.Error)
                hasManufacturing = False
            End If
        End If

        ' The extension has no OS checks, only the .NET Framework 4.8 requirement for patches at
        ' or above 6.4.5.0.
        If hasExtension AndAlso _patchMode <> PatchMode.ConfigOnly AndAlso IsWin7SupportedBuild() AndAlso IsWin7OrHigher() AndAlso GetNETFrameworkVersion() < New Version("4.8.0") Then
            MessageBox.Show(String.Format("Starting with version {0}, IxviLor Manufacturing requires Microsoft .NET Framework 4.8 or higher. Please install .NET Framework 4.8 or higher on your system and then retry this update.", FirstPatchVersionWhereNET48IsRequired),
                            "Microsoft .NET Framework 4.8 required", MessageBoxButtons.OK, MessageBoxIcon.Error)
            hasExtension = False
        End If

        ' Maps the two flags onto the enum. None makes Load skip all patching and close the form.
        If hasManufacturing AndAlso Not hasExtension Then
            _patchModules = PatchModules.IxviLorManufacturing
        ElseIf hasExtension AndAlso Not hasManufacturing Then
            _patchModules = PatchModules.IxviLorExtension
        ElseIf hasManufacturing AndAlso hasExtension Then
            _patchModules = PatchModules.All
        Else
            _patchModules = PatchModules.None
        End If
    End Sub

    Private Sub SetVersion()
        patchVersion = GetPatchVersion()
        If patchVersion Is Nothing Then
            MessageBox.Show("Cannot find Patch Version!")
            Me.Close()
            Return
        End If
        Dim versionParts As String() = patchVersion.Split("."c)
        sbmTopVersion = versionParts(0) & "." & versionParts(1)
        sbmVersion = sbmTopVersion & "." & versionParts(2)
    End Sub

    ''' <summary>
    ''' ConfigOnly flow. The default folder comes from the InstallLocation value of the uninstall
    ''' registry entry. If the key or value is missing, the resulting exception falls back to
    ''' argument 2. CheckDirectories(True) only resolves the paths. PerformUpdate runs only when
    ''' updateExt ends up True.
    ''' </summary>
    Private Sub DoConfigFileUpdates(args As String())
        Dim defaultPath As String
        Try
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(UninstallKey)
                defaultPath = key.GetValue("InstallLocation").ToString()
                rootFolder = defaultPath
                updateExt = Directory.Exists(rootFolder)
            End Using
        Catch
            defaultPath = args(2)
        End Try

        SetUpFolderBrowser(defaultPath, True)
        If (FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            If Not CheckDirectories(True) Then Return
        Else
            Me.Close()
            Return
        End If

        If updateExt Then
            PerformUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Integrated flow, started by the installed program. Argument 1 is the caller's process ID or
    ''' NOWAIT, argument 2 the install root, argument 4 the optional server URL and argument 5 an
    ''' optional patch zip. The deployment type is set before the zip copy because the copy target
    ''' depends on it. The copy's Azure branch uploads only once ConfirmWebService has stored a
    ''' publish URL.
    ''' </summary>
    Private Sub DoIntegratedPatcher(args As String())
        If CallingProcessIsGone(args(1)) Then
            SetMessage("Updating...")
            MyBase.Show()
            Me.BringToFront()
            Application.DoEvents()
            rootFolder = EnsureTrailingDirectorySeparator(args(2))
            Dim serverUrl As String = String.Empty
            If args.Length > 4 Then
                serverUrl = args(4)
            End If
            ' An empty URL, when there are fewer than five arguments, makes the deployment
            ' Standard.
            SetServerDeploymentType(serverUrl)
            If args.Length > 5 Then
                If _serverDeploymentType = DeploymentType.AzureWebApp Then
                    ConfirmWebService()
                End If
                CopyZipToWebServicesPatchesDirectory(args(5))
            End If
            DoIntegratedDirectoryChecks()
            PerformUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Keeps a copy of the patch zip beside the web service. For Standard, it overwrites into
    ''' "patches\" under the web service install directory; root "C:\P\" and subdirectory "Srv" give
    ''' "C:\P\Srv\patches\name.zip". For Azure, it uploads to wwwroot/patches/ resolved against the
    ''' FTP publish URL. Relative resolution replaces the URL's last segment unless the URL ends
    ''' with a slash. Nothing is uploaded while no publish URL is stored.
    ''' </summary>
    Private Sub CopyZipToWebServicesPatchesDirectory(zipFilePath As String)
        Select Case _serverDeploymentType
            Case DeploymentType.Standard
                Dim directoryPath As String = GetDestinationRootSubdirectory(Path.Combine(myFolder, webserviceManifestName), rootFolder) & "patches\"
                EnsureDirectory(directoryPath)
                Dim destinationFilePath As String = directoryPath & Path.GetFileName(zipFilePath)

                File.Copy(zipFilePath, destinationFilePath, True)
            Case DeploymentType.AzureWebApp
                If Not String.IsNullOrEmpty(_ftpPublishUrl) Then
                    Dim ftpFilePath = New Uri(New Uri(_ftpPublishUrl), $"wwwroot/patches/{Path.GetFileName(zipFilePath)}").AbsoluteUri
                    FtpUpload(_ftpNetworkCredential, zipFilePath, ftpFilePath)
                End If
        End Select
    End Sub

    Private Sub EnsureDirectory(directoryPath As String)
        If Not Directory.Exists(directoryPath) Then
            Directory.CreateDirectory(directoryPath)
        End If
    End Sub

    ''' <summary>
    ''' Reads /manifest/destinationRootSubdirectory from the named manifest in the patch folder and
    ''' appends it, with a trailing separator, to rootFolder. rootFolder must already end with a
    ''' separator. A manifest without that node makes the InnerXml read throw.
    ''' </summary>
    Private Function GetDestinationDirectory(manifestName As String) As String
        Dim xpathNavigator As XPathDocument = New XPathDocument(myFolder & manifestName)
        Dim destinationDirectory As XPathNavigator = xpathNavigator.CreateNavigator.SelectSingleNode("/manifest/destinationRootSubdirectory")

        Return rootFolder & EnsureTrailingDirectorySeparator(destinationDirectory.InnerXml)
    End Function

    ''' <summary>
    ''' These wrappers test for a marker file or folder in a component's destination directory.
    ''' DoIntegratedDirectoryChecks uses them to detect which components are installed.
    ''' </summary>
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
        updateClient = CheckForFile(clientManifestName, "reports/MIReportsENG.xml")
        updateAdmin = CheckForFile(adminManifestName, "misbmadminhelp_eng.chm")

        If _serverDeploymentType = DeploymentType.AzureWebApp AndAlso Not String.IsNullOrEmpty(_serverVersion) AndAlso New Version(_serverVersion) < New Version(patchVersion) Then
            updateWebService = True
        ElseIf _serverDeploymentType = DeploymentType.AzureWebApp Then
            updateWebService = False
        Else
            updateWebService = CheckForFile(webserviceManifestName, "MIMfgVersion.xml")
        End If

        updatePushAlertService = CheckDirectory(pushAlertServiceManifestName)
    End Sub

    Private Function GetWebServiceVersion() As Version
        Dim webserviceVersion As Version
        Dim webserviceVersionFilePath = GetDestinationDirectory(webserviceManifestName) & "MIMfgVersion.xml"

        If Not File.Exists(webserviceVersionFilePath) Then
            '  Default version: will force the .NET4.8 to be installed
            webserviceVersion = New Version(FirstPatchVersionWhereWinXPIsNotSupported)
        Else
            Dim availableData As String() = File.ReadAllLines(webserviceVersionFilePath)
            'get line containing version strings
            Dim versionString = availableData(1).Substring(9, availableData(1).Length - 19)
            webserviceVersion = New Version(versionString)
        End If

        Return webserviceVersion
    End Function

    Private Function IsWinXPOrHigher() As Boolean
        Dim OS As OperatingSystem = Environment.OSVersion
        Return (OS.Platform = PlatformID.Win32NT AndAlso (OS.Version.Major > 5 OrElse OS.Version.Major = 5 AndAlso OS.Version.Minor >= 1))
    End Function

    ''' <summary>
    ''' Windows Vista is NT 6.0, so any major version of 6 or more on the NT platform counts.
    ''' </summary>
    Private Function IsWinVistaOrHigher() As Boolean
        Dim OS As OperatingSystem = Environment.OSVersion
        Return (OS.Platform = PlatformID.Win32NT AndAlso (OS.Version.Major >= 6))
    End Function

    Private Function IsWin7OrHigher() As Boolean
        Dim OS As OperatingSystem = Environment.OSVersion
        Return (OS.Platform = PlatformID.Win32NT AndAlso (OS.Version.Major > 6 OrElse OS.Version.Major = 6 AndAlso OS.Version.Minor >= 1))
    End Function

    ''' <summary>
    ''' True only when the patch version is known and below 6.4.4.0. A missing version file gives
    ''' False.
    ''' </summary>
    Private Function IsXPSupportedBuild() As Boolean
        Dim xpIsSupported As Boolean = False
        Dim patchVersion As String = GetPatchVersion()
        If (Not IsNothing(patchVersion)) Then
            If New Version(patchVersion) < New Version(FirstPatchVersionWhereWinXPIsNotSupported) Then
                xpIsSupported = True
            End If
        End If
        Return xpIsSupported
    End Function

    Private Function IsWin7SupportedBuild() As Boolean
        Dim win7IsSupported As Boolean = False
        Dim patchVersion As String = GetPatchVersion()
        If (Not IsNothing(patchVersion)) Then
            If New Version(patchVersion) >= New Version(FirstPatchVersionWhereNET48IsRequired) Then
                win7IsSupported = True
            End If
        End If
        Return win7IsSupported
    End Function

    ''' <summary>
    ''' Maps the Release value under the .NET 4 Full setup key to the highest version whose
    ''' threshold it reaches; for example, 461808 gives 4.7.2, which fails the 4.8.0 requirement. A
    ''' missing key, or a Release below every threshold, returns 1.0.0, which compares below any
    ''' real requirement.
    ''' </summary>
    Private Function GetNETFrameworkVersion() As Version
        Dim netFrameworkVersion As Version
        Dim regKey As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"
        Using netRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(regKey)
            If (Not IsNothing(netRegKey)) Then
                Dim netReleaseRegValue As Integer = CInt(netRegKey.GetValue("Release", 0))
                If netReleaseRegValue >= 528040 Then
                    netFrameworkVersion = New Version(4, 8, 0)
                ElseIf netReleaseRegValue >= 461808 Then
                    netFrameworkVersion = New Version(4, 7, 2)
                ElseIf netReleaseRegValue >= 461308 Then
                    netFrameworkVersion = New Version(4, 7, 1)
                ElseIf netReleaseRegValue >= 460798 Then
                    netFrameworkVersion = New Version(4, 7, 0)
                ElseIf netReleaseRegValue >= 394802 Then
                    netFrameworkVersion = New Version(4, 6, 2)
                ElseIf netReleaseRegValue >= 394254 Then
                    netFrameworkVersion = New Version(4, 6, 1)
                ElseIf netReleaseRegValue >= 393295 Then
                    netFrameworkVersion = New Version(4, 6, 0)
                ElseIf netReleaseRegValue >= 379893 Then
                    netFrameworkVersion = New Version(4, 5, 2)
                ElseIf netReleaseRegValue >= 378675 Then
                    netFrameworkVersion = New Version(4, 5, 1)
                ElseIf netReleaseRegValue >= 378389 Then
                    netFrameworkVersion = New Version(4, 5, 0)
                Else
                    '  This is a pre-4.5 version: just return 1.0.0
                    netFrameworkVersion = New Version(1, 0, 0)
                End If
            Else
                netFrameworkVersion = New Version(1, 0, 0)
            End If
        End Using
        Return netFrameworkVersion
    End Function
    ''' <summary>
    ''' Patches components in a fixed order: web service, server admin, client, push alert service,
    ''' extension. Then, if nothing failed, it may run the migration tool and reports the result.
    ''' Because the web service step comes first, cancelling the XP warning returns before any
    ''' component is touched.
    ''' </summary>
    Private Sub PerformUpdate()
        If (updateWebService = False) AndAlso (updateClient = False) AndAlso (updateAdmin = False) AndAlso
                updatePushAlertService = False AndAlso (updateExt = False) Then
            MessageBox.Show("Nothing found to update!")
            Me.Close()
            Return
        End If
        Dim xpIsSupported As Boolean = IsXPSupportedBuild()
        If updateWebService Then
            ' The warning appears only for local servers, when the patch drops XP support and the
            ' installed web service is older than 6.4.5.0. Cancelling returns without patching
            ' anything and without closing the form.
            If _serverDeploymentType = DeploymentType.Standard AndAlso Not xpIsSupported AndAlso GetWebServiceVersion() < New Version(FirstPatchVersionWhereNET48IsRequired) Then
                Using xpDlg As XPWarningDlg = New XPWarningDlg
                    If xpDlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                        MessageBox.Show("Upgrade canceled", "IxviLor Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                End Using
            End If
            ' Azure files are staged in a fresh GUID-named folder under the patch folder, merged
            ' and uploaded there, and then the folder is deleted, ignoring delete errors. An
            ' exception rethrown by DoAzureWebServicePatch leaves this method before the delete
            ' and before the remaining components.
            If _serverDeploymentType = DeploymentType.AzureWebApp Then

                ' Integrated mode asks for the server only in DoIntegratedPatcher, and only when a
                ' zip path was passed.
                If _patchMode <> PatchMode.Integrated Then ConfirmWebService()

                Dim destinationPath = Path.Combine(myFolder, Guid.NewGuid().ToString()).ToString()
                EnsureDirectory(destinationPath)
                DoAzureWebServicePatch(destinationPath)
                Try
                    System.IO.Directory.Delete(destinationPath, True)
                Catch ex As Exception
                End Try
            Else
                DoWebservicePatch(rootFolder)
            End If
        End If
        If updateAdmin Then
            DoAdminPatch(rootFolder)
        End If
        If updateClient Then
            ' The client is patched only on Vista or later, unless the patch still supports XP.
            If xpIsSupported OrElse IsWinVistaOrHigher() Then
                DoClientPatch(rootFolder)
            End If
        End If
        If updatePushAlertService Then
            DoPushAlertServicePatch(rootFolder)
        End If
        ' ConfigOnly skips the extension file copy but still runs the shared config edits against
        ' extPath.
        If updateExt Then
            If _patchMode <> PatchMode.ConfigOnly Then DoEXTPatch(rootFolder)

            SharedConfigEdits.DoConfigFileUpdates(extPath)
        End If
        ' The migration tool runs only when all of these hold: nothing failed, the mode is not
        ' ConfigOnly, the tool is in the patch, the web service was updated or a database server
        ' value exists, and server admin is present. Integrated mode takes admin presence from
        ' detection; StandAlone mode needs its executable in adminPath. The tool gets -U when the
        ' database value exists and -F otherwise, and Start waits for it to exit.
        If errorCount = 0 Then
            Dim dbServerRegistryKeyExists As Boolean = Me.DBServerRegistryKeyExists()
            If (_patchMode <> PatchMode.ConfigOnly) AndAlso (File.Exists(dbMigrationToolPath)) Then
                If updateWebService OrElse dbServerRegistryKeyExists Then
                    If (_patchMode = PatchMode.Integrated AndAlso updateAdmin) OrElse (_patchMode = PatchMode.StandAlone AndAlso
                                                                                       (Not String.IsNullOrEmpty(adminPath)) AndAlso File.Exists(Path.Combine(adminPath, "IxviLor Server Admin.exe"))) Then
                        Start(dbMigrationToolPath, $"{(IIf(dbServerRegistryKeyExists, "-U", "-F"))}")
                    End If
                End If
            End If
            MessageBox.Show(MakeCompletionMessage(), "IxviLor Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("There were errors doing the update: not all files were installed.")
        End If
    End Sub

    ''' <summary>
    ''' Searches rootFolder recursively for the named file, ignoring any directory whose full path
    ''' contains "patches", and returns the highest four-part ProductVersion found. Versions with
    ''' fewer than four parts are ignored, and no match returns 0.0.0.0.
    ''' </summary>
    Private Function GetAssemblyVersion(assemblyName As String) As Version
        Dim highestVersion As Version = New Version(0, 0, 0, 0)
        Dim rootDirectory As DirectoryInfo = New DirectoryInfo(rootFolder)
        For Each assemblyFile As FileInfo In rootDirectory.GetFiles(assemblyName, SearchOption.AllDirectories).Where(Function(f) Not f.Directory.FullName.Contains("patches"))
            Dim versionParts As String() = FileVersionInfo.GetVersionInfo(assemblyFile.FullName).ProductVersion.Split("."c)
            If versionParts?.Length > 3 Then
                Dim fileVersion As Version = New Version(String.Format("{0}.{1}.{2}.{3}", versionParts(0), versionParts(1), versionParts(2), versionParts(3)))
                If fileVersion > highestVersion Then
                    highestVersion = fileVersion
                End If
            End If
        Next
        Return highestVersion
    End Function

    ''' <summary>
    ''' True when a database server value named Value1 is configured. For an installed admin of
    ''' 6.4.7 or later in the 6.4 line, an existing "MIConfig\MIConfig_&lt;hive&gt;.xml" under
    ''' common application data decides on its own: True when its Value1 setting is non-blank.
    ''' Otherwise the hive's registry key is read, first as given and then under the WOW6432NODE
    ''' path. Any exception returns False.
    ''' </summary>
    Private Function DBServerRegistryKeyExists() As Boolean
        Try
            Dim adminVersion As Version = GetAssemblyVersion("IxviLor Server Admin.exe")
            If Not String.IsNullOrWhiteSpace(_currentVersionHive) AndAlso adminVersion.Major = 6 AndAlso adminVersion.Minor = 4 AndAlso adminVersion.Build >= 7 Then
                Dim miConfigPath As String = String.Format("{0}{1}MIConfig{2}MIConfig_{3}.xml",
                                                           Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)?.TrimEnd(Path.DirectorySeparatorChar),
                                                           Path.DirectorySeparatorChar,
                                                           Path.DirectorySeparatorChar,
                                                           _currentVersionHive)
                If File.Exists(miConfigPath) Then
                    Dim miConfig As XDocument = XDocument.Load(miConfigPath)
                    Dim setting As XElement = miConfig?.Descendants("Settings")?.Descendants("Setting")?.FirstOrDefault(Function(p) p.Element("name")?.Value = "Value1")
                    Return Not String.IsNullOrWhiteSpace(setting?.Element("value")?.Value)
                End If
            End If

            Dim regKey As String = "SOFTWARE\\IXVILOR\\SBM\\" & _currentVersionHive
            Dim miRegKey As RegistryKey = Registry.LocalMachine
            miRegKey = miRegKey.OpenSubKey(regKey)
            If miRegKey Is Nothing Then
                miRegKey = Registry.LocalMachine
                ' Substring(8) drops the eight characters of "SOFTWARE", so the rest of the path
                ' follows the WOW6432NODE segment.
                miRegKey = miRegKey.OpenSubKey("SOFTWARE\\WOW6432NODE" & regKey.Substring(8))
            End If
            ' If neither key opened, miRegKey is Nothing here and the call throws, which the Catch
            ' turns into False.
            Using miRegKey
                Return miRegKey.GetValue("Value1") IsNot Nothing
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists each component whose patch step finished. For example, web service plus client gives
    ''' "Update successful. Webservice Updated. Client Updated. ".
    ''' </summary>
    Private Function MakeCompletionMessage() As String
        Dim message As String = "Update successful. "
        If webservicePatched Then
            message &= "Webservice Updated. "
        End If
        If adminPatched Then
            message &= "Server Administration Updated. "
        End If
        If clientPatched Then
            message &= "Client Updated. "
        End If
        If pushAlertServicePatched Then
            message &= "Push Alert Service Updated. "
        End If
        If extPatched Then
            message &= "IxviLor Extension Updated. "
        End If
        Return message
    End Function

    ''' <summary>
    ''' Connects to Azure, lets the user pick the target web app, and keeps its resource group, name
    ''' and FTP publishing details for the Azure patch and the zip upload. Closing the dialog
    ''' without a name or publish URL throws into the Catch. The Catch shows the message and counts
    ''' an error, which suppresses the migration tool and the success message.
    ''' </summary>
    Private Sub ConfirmWebService()
        Try
            _armClient = Task.Run(Function() ArmClient.Create(Application.StartupPath, False)).GetAwaiter.GetResult()
            Using confirmForm As ConfirmServerForm = New ConfirmServerForm(_armClient)
                confirmForm.ShowDialog()
                _resourceGroupName = confirmForm.ResourceGroupName
                _resourceName = confirmForm.ResourceName
                _ftpNetworkCredential = confirmForm.FtpNetworkCredential
                _ftpPublishUrl = confirmForm.FtpPublishUrl
            End Using
            If String.IsNullOrEmpty(_resourceName) OrElse String.IsNullOrEmpty(_ftpPublishUrl) Then
                Throw New ApplicationException("No IxviLor server selected for update.")
            End If
        Catch ex As Exception
            errorCount += 1
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' The form has KeyPreview set, so F or f reaches this handler whichever control has focus. The
    ''' IsCompleted check keeps a second press from calling SetResult again, which would throw.
    ''' </summary>
    Private Sub GarviRex_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If _forceAzureUpdateKeys.Contains(e.KeyChar) Then
            If (_forceAzureUpdateCompletionSource IsNot Nothing AndAlso Not _forceAzureUpdateCompletionSource.Task.IsCompleted) Then
                _forceAzureUpdateCompletionSource.SetResult(True)
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' There is one completion source per form. Once F completes it, every later WaitForKeyPress
    ''' returns True immediately.
    ''' </summary>
    Private ReadOnly _forceAzureUpdateCompletionSource As New TaskCompletionSource(Of Boolean)
    Private ReadOnly _forceAzureUpdateKeys As Char() = New Char() {"f"c, "F"c}
    ''' <summary>
    ''' Number of seconds the StandAlone flow waits for the F key before asking for confirmation.
    ''' </summary>
    Private Const ForceAzureUpdateTimeout As Integer = 3

    ''' <summary>
    ''' Returns True when the key completed the source before the delay ran out, for example F
    ''' pressed one second into the three-second wait. Returns False when the delay task finishes
    ''' first.
    ''' </summary>
    Private Async Function WaitForKeyPress(timeout As TimeSpan) As Task(Of Boolean)
        Dim completed = Await Task.WhenAny(_forceAzureUpdateCompletionSource.Task, Task.Delay(timeout))
        Return completed.Equals(_forceAzureUpdateCompletionSource.Task)
    End Function

    ''' <summary>
    ''' Entry point. It resolves the patch folder from the command line and mode, rebases myFolder
    ''' onto it, and sets the modules and the registry hive. It then hands off to the Integrated,
    ''' ConfigOnly or StandAlone flow. Exceptions from those flows end in the message box here, and
    ''' the form closes at the end.
    ''' </summary>
    Private Async Sub GarviRex_Load(sender As Object, e As EventArgs) Handles Me.Load
        myFolder = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + Path.DirectorySeparatorChar

        Dim copySucceeded As Boolean = False

        Label1.Text = ""
        Label2.Text = ""

        Try
            Dim CmdArguments As String()
            CmdArguments = Environment.GetCommandLineArgs()

            ' GetCommandLineArgs puts the executable path at index 0, so three entries means two
            ' real arguments.
            If CmdArguments.Length < 3 Then
                MessageBox.Show("Wrong number of arguments.")
                Me.Close()
                Return
            End If

            'get patch mode. integrated mode if not specified.
            If CmdArguments.Length > 3 Then
                ' Leading hyphens are trimmed, so "-StandAlone" and "StandAlone" both parse.
                [Enum].TryParse(CmdArguments(3).TrimStart("-"c), _patchMode)
            End If

            ' In StandAlone mode, argument 1 is the zip and argument 2 is the folder inside it to
            ' extract.
            Select Case _patchMode
                Case PatchMode.StandAlone
                    _patchDirectory = CmdArguments(2)
                    Directory.CreateDirectory(Path.Combine(myFolder, _patchDirectory))
                    ShowMessage("Unpacking update files")

                    ' Only entries under the patch folder name are extracted, relative to the
                    ' current directory. Each entry's resolved full path must stay under the
                    ' extraction root. An entry that resolves elsewhere, such as one with ..\
                    ' segments, aborts the whole unpack with an IOException.
                    Using zip As ZipArchive = ZipFile.OpenRead(CmdArguments(1))
                        Dim extractRoot As String = EnsureTrailingDirectorySeparator(Path.GetFullPath(Directory.GetCurrentDirectory()))
                        For Each entry As ZipArchiveEntry In zip.Entries.Where(Function(a) a.FullName.StartsWith(_patchDirectory))
                            Dim entryPath As String = Path.GetFullPath(Path.Combine(extractRoot, entry.FullName))
                            If Not entryPath.StartsWith(extractRoot, StringComparison.OrdinalIgnoreCase) Then
                                Throw New IOException("Invalid entry in update package: " & entry.FullName)
                            End If
                            entry.ExtractToFile(entryPath, True)
                        Next
                    End Using
                    copySucceeded = True
                Case PatchMode.Integrated
                    ' case where the updater is being run from within the distributed 
                    ' patch directory structure. 
                    Dim di As DirectoryInfo = New DirectoryInfo(myFolder)
                    ' The executable's folder must contain the patch as a subdirectory. With none,
                    ' the index throws and the Catch reports it.
                    _patchDirectory = di.GetDirectories()(0).Name
                    copySucceeded = True
                Case PatchMode.ConfigOnly
                    ' ConfigOnly leaves copySucceeded False, so the Finally never deletes its
                    ' folder.
                    _patchDirectory = CmdArguments(1)
            End Select

            ' From here on myFolder points into the patch folder, so every manifest,
            ' MIMfgVersion.xml and tool lookup reads from there.
            myFolder = Path.Combine(myFolder, _patchDirectory) + Path.DirectorySeparatorChar
            dbMigrationToolPath = Path.Combine(myFolder, "databasemigrationtool.exe")

            ' Both calls must come after myFolder is rebased, because they read the manifests and
            ' the patch version from it.
            DeterminePatchModules()
            SetCurrentVersionHive()

            If _patchModules <> PatchModules.None Then
                Select Case _patchMode
                    'do the standard update where the oldFolder is provided
                    Case PatchMode.Integrated
                        SetVersion()
                        DoIntegratedPatcher(CmdArguments)
                    Case PatchMode.ConfigOnly
                        ' In ConfigOnly mode a manufacturing-only patch does nothing; only patches
                        ' that include the extension edit config files.
                        If _patchModules <> PatchModules.IxviLorManufacturing Then
                            SetVersion()
                            DoConfigFileUpdates(CmdArguments)
                        End If
                    Case PatchMode.StandAlone
                        SetVersion()
                        Await DoStandAlonePatcher(CmdArguments(1))
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show("Error Patching. " + ex.Message)
        Finally
            ' Cleanup deletes the patch folder only when copySucceeded is True, the folder name is
            ' a GUID, and it really is the last segment of myFolder; "C:\Upd\<guid>\" yields
            ' "<guid>". Delete errors are ignored.
            If copySucceeded Then
                Dim G As New Guid
                ' if only operating on a temp folder whose name is a GUID, delete it.
                If Guid.TryParse(_patchDirectory, G) Then
                    If Path.GetFileName(Path.GetDirectoryName(myFolder)) = _patchDirectory AndAlso
                            Directory.Exists(myFolder) Then
                        Try
                            Directory.Delete(myFolder, True)
                        Catch
                        End Try
                    End If
                End If
            End If
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' StandAlone flow. It shows the form, waits three seconds for F to force an Azure update, asks
    ''' for confirmation and lets the user pick the install folder. It then works out the deployment
    ''' type, checks installed versions and runs PerformUpdate. If the web service was marked for
    ''' update, it finally copies the zip to the server's patches folder.
    ''' </summary>
    Private Async Function DoStandAlonePatcher(zipFileName As String) As Task
        Me.Show()
        Me.BringToFront()

        Dim forceAzureUpdate = Await WaitForKeyPress(TimeSpan.FromSeconds(ForceAzureUpdateTimeout))

        Dim message As String = Environment.NewLine & Environment.NewLine & "forceAzureUpdate = True" & Environment.NewLine & Environment.NewLine
        ' The doubled braces leave literal {0} and {1} placeholders for String.Format below. The
        ' result reads, for example, "This updater will update IxviLor Manufacturing Extension to
        ' version 6.4.7.0. Proceed?".
        Dim confirmationMessage As String = $"{{0}} {{1}}. {If(forceAzureUpdate, message, "")}Proceed?"


        Select Case _patchModules
            Case PatchModules.IxviLorManufacturing
                confirmationMessage = String.Format(confirmationMessage, "This updater will update the IxviLor Manufacturing Client, Server, and Server Administrator to version", patchVersion)
            Case PatchModules.IxviLorExtension
                confirmationMessage = String.Format(confirmationMessage, "This updater will update IxviLor Manufacturing Extension to version", patchVersion)
            Case PatchModules.All
                confirmationMessage = String.Format(confirmationMessage, "This updater will update the IxviLor Manufacturing Client, Server, Server Administrator, and IxviLor Manufacturing Extension to version", patchVersion)
        End Select
        If (MessageBox.Show(confirmationMessage, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No) Then
            Me.Close()
        Else
            Dim defaultPath As String = String.Empty
            ' For an extension-only patch, the default folder comes from the uninstall registry
            ' entry. It falls back to the fixed path when the key or value is missing.
            If (_patchModules = PatchModules.IxviLorExtension) Then
                Try
                    Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(UninstallKey)
                        defaultPath = key.GetValue("InstallLocation").ToString()
                        rootFolder = defaultPath
                        updateExt = Directory.Exists(rootFolder)
                    End Using
                Catch
                    defaultPath = "C:\Program Files (x86)\IxviLor\IxviLor SBM\IxviLor Manufacturing EXT"
                End Try
            End If

            SetUpFolderBrowser(defaultPath)
            If (FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                If Not CheckDirectories() Then Return
                ' Forcing treats the server as Azure and always marks it for update, without
                ' reading any server URL. PerformUpdate then asks which app to patch.
                If forceAzureUpdate Then
                    _serverDeploymentType = DeploymentType.AzureWebApp
                    updateWebService = True
                Else
                    ' this must mean that the "serverUrl" deployment value is set to [LOCAL]
                    ' in the manifest for the patches included in this patch.
                    Dim configPath = GetConfigPath()
                    ' The server URL comes from the first existing config among client, admin and
                    ' extension. MMUrl takes precedence over ServerURL, and if neither key exists,
                    ' reading .Value throws. No config at all means a local server. A config whose
                    ' executable is missing opens as Nothing and leaves the type unchanged.
                    If (String.IsNullOrEmpty(configPath)) Then
                        _serverDeploymentType = DeploymentType.Standard
                    ElseIf (File.Exists(configPath)) Then
                        Dim config = OpenConfigFile(configPath)
                        If Not config Is Nothing Then
                            If (Not config.AppSettings.Settings("MMUrl") Is Nothing) Then
                                SetServerDeploymentType(config.AppSettings.Settings("MMUrl").Value)
                            Else
                                SetServerDeploymentType(config.AppSettings.Settings("ServerURL").Value)
                            End If
                        End If
                    End If
                End If
                ' Version checks are skipped for extension-only patches. A version mismatch in any
                ' found component returns here without patching.
                If Not _patchModules = PatchModules.IxviLorExtension Then
                    If (Not CheckExistingFiles()) Then Return
                End If
            Else
                Me.Close()
                Return
            End If

            ' Push alert detection needs rootFolder, which CheckDirectories has set by this point.
            If _patchModules <> PatchModules.IxviLorExtension Then updatePushAlertService = CheckDirectory(pushAlertServiceManifestName)
            Me.PerformUpdate()

            ' Runs after PerformUpdate, whose Azure branch calls ConfirmWebService to store the
            ' FTP details this upload needs.
            If updateWebService Then
                CopyZipToWebServicesPatchesDirectory(zipFileName)
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the installed version of a component for the doNotDeployIfNewerThan rule. Client,
    ''' push alert and admin use the highest matching executable version under rootFolder. The
    ''' extension reads its installed MIMfgVersion.xml through a file URI. The web service uses the
    ''' server-reported version, or else its installed MIMfgVersion.xml. A failed read or an unknown
    ''' manifest yields 0.0.0.0.
    ''' </summary>
    Private Function GetDeployedVersion(manifestFileName As String) As Version
        Dim url As UriBuilder = Nothing
        Dim assemblyVersio As Version
        Dim manifestVersion As Version = New Version(0, 0, 0, 0)
        Select Case manifestFileName
            Case clientManifestName
                assemblyVersio = GetAssemblyVersion("IxviLor.SBM.exe")
            Case extManifestName
                url = New UriBuilder(Path.Combine(GetDestinationDirectory(extManifestName), "MIMfgVersion.xml"))
            Case pushAlertServiceManifestName
                assemblyVersio = GetAssemblyVersion("PushAlertService.exe")
            Case webserviceManifestName
                If Not String.IsNullOrEmpty(_serverVersion) Then
                    assemblyVersio = New Version(_serverVersion)
                Else
                    url = New UriBuilder(Path.Combine(GetDestinationDirectory(webserviceManifestName), "MIMfgVersion.xml"))
                End If
            Case adminManifestName
                assemblyVersio = GetAssemblyVersion("IxviLor Server Admin.exe")
            Case Else
                assemblyVersio = manifestVersion
        End Select

        If assemblyVersio Is Nothing Then
            ' Task.Run executes the lookup on the thread pool, and Result blocks until it
            ' finishes.
            Dim getResult = Task.Run(Function() ServerHelper.GetMiMfgVersion(url.Uri)).Result
            If getResult.Success Then
                Return New Version(getResult.Value.Version)
            Else
                Return manifestVersion
            End If
        Else
            Return assemblyVersio
        End If
    End Function

    ''' <summary>
    ''' Deploys one manifest's files from the flat patch folder. Every entry's source is myFolder
    ''' plus the bare file name, so two entries with the same name share one source file. Existing
    ''' files marked overwrite="false" are never replaced; for .config files among them, sections,
    ''' assembly bindings and app settings are merged in from the patch's copy instead. Any
    ''' exception stops the loop at that file, shows the error and counts it, so later files stay
    ''' uncopied.
    ''' </summary>
    Private Sub CopyFiles(manifestFile As String, destinationRootDirectory As String,
Optional ByRef fileList As List(Of String) = Nothing, Optional updateConfigFiles As Boolean = True, Optional toAzureAppService As Boolean = False)
        Dim list As List(Of IDictionary(Of String, String)) = GetFilePathList(myFolder & manifestFile, destinationRootDirectory,
                                                                              toAzureAppService)

        ProgressBar1.Maximum = list.Count
        ProgressBar1.Value = 0

        Dim copiedFiles As Integer = 0
        Try

            ' Installed version, leveled through VERSIONS.LevelVersion, that the
            ' doNotDeployIfNewerThan attributes are compared with.
            Dim currentVersion As Version = VERSIONS.LevelVersion(GetDeployedVersion(manifestFile))

            For Each item In list

                ' doNotDeploy="true" always skips the file. doNotDeployIfNewerThan skips it when
                ' the installed version is at or above the attribute's version, with both leveled
                ' the same way.
                If (item.ContainsKey("doNotDeploy") AndAlso item("doNotDeploy").Equals(Boolean.TrueString, StringComparison.InvariantCultureIgnoreCase)) Then
                    Continue For
                End If
                If (item.ContainsKey("doNotDeployIfNewerThan") AndAlso
                        (currentVersion >= VERSIONS.LevelVersion(item("doNotDeployIfNewerThan")))) Then
                    Continue For
                End If

                Dim destinationFilePath As String = item("path")
                Dim fileName = Path.GetFileName(destinationFilePath)

                ' Read-only is cleared first so that both the merge saves and File.Copy can write
                ' the file.
                If File.Exists(destinationFilePath) Then
                    'remove the read only attribute from the file in case it is set.
                    File.SetAttributes(destinationFilePath, File.GetAttributes(destinationFilePath) And Not FileAttributes.ReadOnly)
                    ' A file marked overwrite="false" is never copied over an existing copy; every
                    ' path through this block ends in Continue For.
                    If item.ContainsKey("overwrite") AndAlso item("overwrite").Equals(Boolean.FalseString, StringComparison.InvariantCultureIgnoreCase) Then
                        If updateConfigFiles AndAlso Path.GetExtension(destinationFilePath).ToLower = ".config" Then
                            Dim addQBOServiceBinding = item.ContainsKey("addQBOServiceBinding") AndAlso
                                item("addQBOServiceBinding").Equals(Boolean.TrueString, StringComparison.InvariantCultureIgnoreCase)
                            Dim sourceFilePath As String = destinationFilePath
                            Dim configFilePath As String = myFolder & fileName
                            ' The merge uses the patch's config as the source and writes into the
                            ' installed one, which is oldConfig. If either file cannot be opened,
                            ' the whole item is skipped, including the Crystal Reports step.
                            If File.Exists(configFilePath) Then
                                Dim oldConfig As Configuration = OpenConfigFile(sourceFilePath)
                                Dim newConfig As Configuration = OpenConfigFile(configFilePath)
                                If oldConfig Is Nothing OrElse newConfig Is Nothing Then Continue For
                                ' A section copy can replace oldConfig through ByRef when it had
                                ' to add a missing section, so the later steps see the reopened
                                ' file.
                                CopyConfigSection("startup", oldConfig, newConfig)

                                CopyConfigSection("httpRuntime", oldConfig, newConfig, "system.web")
                                ' system.webServer comes from the patch, but the installed file
                                ' keeps its own children except security, which comes from the
                                ' patch.
                                CopyConfigSection("system.webServer", oldConfig, newConfig, Nothing, "security")

                                Dim assembliesToCheck = New List(Of String) From {"BouncyCastle.Crypto",
                                    "ExcelDataReader",
                                    "ICSharpCode.SharpZipLib",
                                    "Infragistics4.Shared.v16.2",
                                    "Infragistics4.Shared.v20.1",
                                    "Infragistics4.Win.Misc.v16.2",
                                    "Infragistics4.Win.Misc.v20.1",
                                    "Infragistics4.Win.UltraWinChart.v16.2",
                                    "Infragistics4.Win.UltraWinChart.v20.1",
                                    "Infragistics4.Win.UltraWinDataSource.v16.2",
                                    "Infragistics4.Win.UltraWinDataSource.v20.1",
                                    "Infragistics4.Win.UltraWinEditors.v16.2",
                                    "Infragistics4.Win.UltraWinEditors.v20.1",
                                    "Infragistics4.Win.UltraWinGrid.v16.2",
                                    "Infragistics4.Win.UltraWinGrid.v20.1",
                                    "Infragistics4.Win.UltraWinMaskedEdit.v16.2",
                                    "Infragistics4.Win.UltraWinMaskedEdit.v20.1",
                                    "Infragistics4.Win.UltraWinSchedule.v16.2",
                                    "Infragistics4.Win.UltraWinSchedule.v20.1",
                                    "Infragistics4.Win.UltraWinTabControl.v16.2",
                                    "Infragistics4.Win.UltraWinTabControl.v20.1",
                                    "Infragistics4.Win.UltraWinToolbars.v16.2",
                                    "Infragistics4.Win.UltraWinToolbars.v20.1",
                                    "Infragistics4.Win.UltraWinTree.v16.2",
                                    "Infragistics4.Win.UltraWinTree.v20.1",
                                    "Infragistics4.Win.v16.2",
                                    "Infragistics4.Win.v20.1",
                                    "Microsoft.Azure.Storage.Common",
                                    "Microsoft.Azure.Storage.Blob",
                                    "Microsoft.Azure.Storage.File",
                                    "Microsoft.Azure.KeyVault.Core",
                                    "Microsoft.Owin",
                                    "Microsoft.Owin.Security",
                                    "Microsoft.Owin.Security.Cookies",
                                    "Microsoft.Owin.Security.OAuth",
                                    "Newtonsoft.Json",
                                    "System.Numerics.Vectors",
                                    "System.Runtime.CompilerServices.Unsafe",
                                    "System.Buffers",
                                    "System.Memory",
                                    "System.ValueTuple",
                                    "System.Threading.Tasks.Extensions",
                                    "System.Text.Json",
                                    "System.Diagnostics.DiagnosticSource",
                                    "System.Net.Http.Formatting",
                                    "System.Text.Encodings.Web",
                                    "System.Web.Http"}

                                ' For each listed assembly, the installed config's binding entries
                                ' are replaced by the patch's, or removed when the patch has none.
                                assembliesToCheck.ForEach(Sub(assemblyName) CopyAssemblyBinding(assemblyName, oldConfig, newConfig))

                                Dim settingsToCheck = New List(Of String) From {
                                    "SPTVersionString",
                                    "clientId",
                                    "authorityUri",
                                    "redirectUri",
                                    "apiBase",
                                    "scopes"}

                                ' The two TLS AppContext switch keys are synced only for files
                                ' whose manifest entry sets addSwitchKey.
                                If (item.ContainsKey("addSwitchKey") AndAlso item("addSwitchKey").Equals(Boolean.TrueString, StringComparison.InvariantCultureIgnoreCase)) Then
                                    settingsToCheck.Add("AppContext.SetSwitch:Switch.System.Net.DontEnableSchUseStrongCrypto")
                                    settingsToCheck.Add("AppContext.SetSwitch:Switch.System.Net.DontEnableSystemDefaultTlsVersions")
                                End If

                                ' For each key: present in both, it takes the patch value; present
                                ' only in the installed file, it is removed; present only in the
                                ' patch, it is added.
                                settingsToCheck.ForEach(Sub(keyName) CopyAppSettingsKey(keyName, oldConfig, newConfig))

                                ' Recreates the WSDualHttpBinding_IService binding with
                                ' Int32.MaxValue as the maximum message size. It adds a client
                                ' endpoint of that name only when none exists, so repeated runs
                                ' keep a single endpoint.
                                If addQBOServiceBinding Then
                                    ' add the new qboService binding, if not already present:
                                    Dim serviceModelSectionGroup As ServiceModelSectionGroup = ServiceModelSectionGroup.GetSectionGroup(oldConfig)
                                    Dim bindings As WSDualHttpBindingCollectionElement = serviceModelSectionGroup.Bindings.WSDualHttpBinding
                                    Dim bindingName As String = "WSDualHttpBinding_IService"
                                    ' Name and address are set through properties, as the constructors that take them
                                    ' do, because Mono's System.ServiceModel lacks those constructors.
                                    Dim newBinding As New WSDualHttpBindingElement() With
                                        {.Name = bindingName,
                                         .MaxReceivedMessageSize = 2147483647}
                                    bindings.Bindings.RemoveAt(bindingName)
                                    bindings.Bindings.Add(newBinding)

                                    Dim endpoints As ChannelEndpointElementCollection =
                                        serviceModelSectionGroup.Client.Endpoints
                                    Dim existingMemberNames As List(Of String) = New List(Of String)
                                    For Each ep As ChannelEndpointElement In endpoints
                                        existingMemberNames.Add(ep.Name)
                                    Next

                                    If Not existingMemberNames.Contains(bindingName) Then
                                        Dim xpBinding As ChannelEndpointElement =
                                            New ChannelEndpointElement() With {
                                                .Address = New System.ServiceModel.EndpointAddress(
                                                    "http://localhost:8000/QBOService/service").Uri,
                                                .Contract = "CalvoVan.IService", .Name = bindingName, .Binding = "wsDualHttpBinding", .BindingConfiguration = bindingName}
                                        endpoints.Add(xpBinding)
                                    End If

                                    oldConfig.Save()
                                End If
                            End If

                            ' Runs the migration tool with -CR and the installed config's path,
                            ' and waits for it to exit. Skipped when the patch has no tool.
                            If item.ContainsKey("updateCrystalReportsBinding") AndAlso item("updateCrystalReportsBinding").Equals(Boolean.TrueString, StringComparison.InvariantCultureIgnoreCase) Then
                                If File.Exists(dbMigrationToolPath) Then
                                    Start(dbMigrationToolPath, $"-CR ""{sourceFilePath}""")
                                End If
                            End If
                        End If

                        Continue For
                    End If
                End If

                ' Creates the destination folder so that subdirectories new in this manifest can
                ' be filled.
                If (Not Directory.Exists(Path.GetDirectoryName(destinationFilePath))) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(destinationFilePath))
                End If
                File.Copy(myFolder & fileName, destinationFilePath, True)

                ' Clears read-only on the new copy so later merges and patches can write it.
                File.SetAttributes(destinationFilePath, File.GetAttributes(destinationFilePath) And Not FileAttributes.ReadOnly)

                ' For Azure, the file lands in the staging folder and is then uploaded. Its upload
                ' URL is the staging path with the staging root replaced by the FTP publish URL.
                ' Before upload, the staged MIMfgVersion.xml gets deploymentType="AzureAppService"
                ' on its version element.
                If toAzureAppService Then
                    If fileName = "MIMfgVersion.xml" Then
                        ' add deploymentType attribute
                        Dim xDocument As XDocument = XDocument.Load(destinationFilePath)
                        xDocument.Elements("version").First.Add(New XAttribute("deploymentType", "AzureAppService"))
                        xDocument.Save(destinationFilePath)
                    End If
                    Dim sourcePath As Uri = New Uri(destinationFilePath.Replace(destinationRootDirectory, _ftpPublishUrl))

                    FtpUpload(_ftpNetworkCredential, destinationFilePath, sourcePath.AbsoluteUri)
                End If

                ' Entries with runOrder are inserted at position runOrder minus one, as "path
                ' parameters". Insert needs every earlier position filled: runOrder 1 and then 2
                ' works, but a lone runOrder 2 into an empty list throws and is counted as an
                ' error.
                If (Not fileList Is Nothing) Then
                    If item.ContainsKey("runOrder") AndAlso Not String.IsNullOrEmpty(item("runOrder")) Then
                        Dim ind As Integer = Convert.ToInt32(item("runOrder"))
                        fileList.Insert(ind - 1, String.Format("{0} {1}", destinationFilePath, item("runParameters")))
                    End If
                End If

                ' Only copied files advance the progress bar, so skipped and merged entries leave
                ' it short of Maximum.
                copiedFiles += 1
                ProgressBar1.Value = copiedFiles
                Label2.Text = fileName
                Application.DoEvents()
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            errorCount += 1
        End Try
    End Sub

    ''' <summary>
    ''' Web.config, in any letter case, opens as a web configuration. Any other config opens through
    ''' its executable: "C:\C\IxviLor.SBM.exe.config" maps to "C:\C\IxviLor.SBM.exe". If that
    ''' executable is missing, the result is Nothing.
    ''' </summary>
    Private Function OpenConfigFile(configFilePath As String) As Configuration
        If Path.GetFileName(configFilePath).Equals("Web.config", StringComparison.OrdinalIgnoreCase) Then
            Return OpenWebConfigFile(configFilePath)
        Else
            Dim exeMapPath As String = Path.Combine(Path.GetDirectoryName(configFilePath), Path.GetFileNameWithoutExtension(configFilePath))
            If (File.Exists(exeMapPath)) Then
                Return ConfigurationManager.OpenExeConfiguration(exeMapPath)
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps the file's folder as the virtual root "/" so OpenMappedWebConfiguration reads that
    ''' file. A missing file returns Nothing.
    ''' </summary>
    Private Function OpenWebConfigFile(webConfigFilePath As String) As Configuration
        Dim webConfigFileInfo As FileInfo = New FileInfo(webConfigFilePath)
        If (webConfigFileInfo.Exists) Then
            Dim vDir As New VirtualDirectoryMapping(webConfigFileInfo.DirectoryName, True, webConfigFileInfo.Name)
            Dim fileMap As New WebConfigurationFileMap()
            fileMap.VirtualDirectories.Add("/", vDir)
            Dim webConfig As Configuration = WebConfigurationManager.OpenMappedWebConfiguration(fileMap, "/")
            ' Outside a web host Mono's web configuration opens machine.config: the named file is
            ' then opened on its own.
            If webConfig.FilePath <> webConfigFileInfo.FullName Then Return ConfigurationManager.OpenMappedExeConfiguration(New ExeConfigurationFileMap With {.ExeConfigFilename = webConfigFileInfo.FullName}, ConfigurationUserLevel.None)
            Return webConfig
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Appends a separator unless the string is empty or already ends with one. "C:\P" becomes
    ''' "C:\P\", while "C:\P\" and "" come back unchanged, so an empty subdirectory adds nothing to
    ''' a joined path.
    ''' </summary>
    Private Shared Function EnsureTrailingDirectorySeparator(directory As String) As String
        If directory.Length = 0 Then
            Return directory
        End If
        If directory.Substring(directory.Length - 1) = Path.DirectorySeparatorChar.ToString Then
            Return directory
        End If
        Return directory + Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Convenience function to use in conjunction with a <c>WebServiceManifest.xml</c>
    ''' with a '<c>/manifest/destinationRootSubdirectory</c>' node.
    ''' </summary>
    ''' <param name="manifestPath">Manifest Path</param>
    ''' <param name="destinationRoot">Destination Root Directory</param>
    Private Function GetDestinationRootSubdirectory(manifestPath As String, destinationRoot As String) As String
        ' Both parts end with a separator; root "C:\P" and subdirectory "Srv" give "C:\P\Srv\".
        destinationRoot = EnsureTrailingDirectorySeparator(destinationRoot)
        Dim xpathNavigator As XPathDocument = New XPathDocument(manifestPath)
        Dim destinationRootSubdirectory As XPathNavigator = xpathNavigator.CreateNavigator().SelectSingleNode("/manifest/destinationRootSubdirectory")

        Return destinationRoot & EnsureTrailingDirectorySeparator(destinationRootSubdirectory.InnerXml)
    End Function

    ''' <summary>
    ''' Turns a manifest into one dictionary per file element. Each holds a "path" key plus any
    ''' listed attribute with a non-empty value. A fileSet's destinationAbsoluteDirectoryPath, with
    ''' environment variables expanded, takes precedence. Otherwise the path is the root, the
    ''' manifest's destinationRootSubdirectory and the fileSet subDirectory. For Azure the
    ''' destinationRootSubdirectory is left out, so paths sit directly under the staging folder.
    ''' </summary>
    Private Function GetFilePathList(manifestPath As String, destinationRoot As String, Optional toAzureAppService As Boolean = False) As List(Of IDictionary(Of String, String))
        destinationRoot = EnsureTrailingDirectorySeparator(destinationRoot)
        Dim pathList As List(Of IDictionary(Of String, String)) = New List(Of IDictionary(Of String, String))()

        Dim xpathNavigator As XPathDocument = New XPathDocument(manifestPath)

        Dim nav As XPathNavigator = xpathNavigator.CreateNavigator()

        Dim absoluteDestinationRoot As String = destinationRoot
        If Not toAzureAppService Then
            absoluteDestinationRoot += EnsureTrailingDirectorySeparator(nav.SelectSingleNode("/manifest/destinationRootSubdirectory").InnerXml)
        End If

        Dim includedAttributes As New List(Of String) From {"runOrder", "runParameters", "shortcutName", "startMenuShortcut", "desktopShortcut", "overwrite",
                       "addQBOServiceBinding", "doNotDeploy", "updateCrystalReportsBinding", "addSwitchKey", "doNotDeployIfNewerThan"}

        Dim iterator As XPathNodeIterator = nav.Select("/manifest/fileSet")

        While iterator.MoveNext
            Dim fileSet As XPathNavigator = iterator.Current

            Dim destinationAbsoluteDirectoryPath As String = fileSet.SelectSingleNode("destinationAbsoluteDirectoryPath")?.InnerXml
            If Not destinationAbsoluteDirectoryPath Is Nothing Then
                ' The separator is added before expansion, so "%ProgramData%\X" becomes the
                ' expanded ProgramData path followed by "\X\".
                destinationAbsoluteDirectoryPath = EnsureTrailingDirectorySeparator(destinationAbsoluteDirectoryPath)
                destinationAbsoluteDirectoryPath = Environment.ExpandEnvironmentVariables(destinationAbsoluteDirectoryPath)
            End If

            ' Every fileSet must contain a subDirectory element, even an empty one; without it,
            ' InnerXml is read on Nothing and throws.
            Dim destinationSubDirectory As String =
                    fileSet.SelectSingleNode("subDirectory").InnerXml
            destinationSubDirectory = EnsureTrailingDirectorySeparator(destinationSubDirectory)

            Dim nodeIterator As XPathNodeIterator = iterator.Current.Select("file")
            Dim fileName As String
            Dim pair As IDictionary(Of String, String)
            While nodeIterator.MoveNext

                pair = New Dictionary(Of String, String)
                fileName = nodeIterator.Current.InnerXml
                If Not String.IsNullOrEmpty(destinationAbsoluteDirectoryPath) Then
                    pair.Add(New KeyValuePair(Of String, String)("path", destinationAbsoluteDirectoryPath & fileName))
                Else
                    ' Root "C:\P\", destinationRootSubdirectory "Srv" and subDirectory "bin" place
                    ' "a.dll" at "C:\P\Srv\bin\a.dll". An empty subDirectory places it at
                    ' "C:\P\Srv\a.dll".
                    If Not String.IsNullOrEmpty(destinationSubDirectory) Then
                        pair.Add(New KeyValuePair(Of String, String)("path", absoluteDestinationRoot & destinationSubDirectory & fileName))
                    Else
                        pair.Add(New KeyValuePair(Of String, String)("path", absoluteDestinationRoot & fileName))
                    End If
                End If
                If (nodeIterator.Current.HasAttributes) Then
                    For Each attributeName As String In includedAttributes
                        ' Unlisted attributes, and listed ones with empty values, stay out of the
                        ' dictionary, so CopyFiles' ContainsKey tests treat them as absent.
                        If Not String.IsNullOrEmpty(nodeIterator.Current.GetAttribute(attributeName, "")) Then
                            pair.Add(New KeyValuePair(Of String, String)(attributeName, nodeIterator.Current.GetAttribute(attributeName, "")))
                        End If
                    Next
                End If
                pathList.Add(pair)
            End While
            ' Move onto next node
        End While

        Return pathList
    End Function

    ''' <summary>
    ''' Retrieves the patch version from the MIMfgVersion.xml file that lives at the root of the patch.
    ''' </summary>
    ''' <returns>
    ''' Patch Version. Null if MIMfgVersion.xml was not present or does not contain a parseable version string.
    ''' </returns>
    Private Function GetPatchVersion() As String
        ' The path is built from myFolder, so the result depends on whether Load has already
        ' rebased it onto the patch folder.
        Dim mimfgVersionPath As String = myFolder & "MIMfgVersion.xml"

        If (Not File.Exists(mimfgVersionPath)) Then
            Return Nothing
        End If

        Dim xpathNavigator As XPathDocument = New XPathDocument(mimfgVersionPath)

        Dim versionNode = xpathNavigator.CreateNavigator().SelectSingleNode("/version")

        If (versionNode Is Nothing) Then
            Return Nothing
        End If

        Return versionNode.InnerXml
    End Function

    ''' <summary>
    ''' Preselects the folder dialog. A path that exists wins; otherwise it picks a default under
    ''' Program Files (x86) when that IxviLor SBM folder exists, else under Program Files. The
    ''' default client folder name uses sbmTopVersion, as in "IxviLor SBM 6.4 Client". For patches
    ''' covering all modules, the dialog keeps the designer's settings.
    ''' </summary>
    Private Sub SetUpFolderBrowser(folderPath As String, Optional configOnly As Boolean = False)
        If (configOnly) Then
            FolderBrowserDialog1.Description =
                "Please select the folder where IxviLor Manufacturing EXT is installed..."
            If (Directory.Exists(folderPath)) Then
                FolderBrowserDialog1.SelectedPath = folderPath
            End If
        Else
            Select Case _patchModules
                Case PatchModules.IxviLorExtension
                    FolderBrowserDialog1.Description = "Please select the folder where IxviLor Manufacturing EXT is installed..."
                    If (Directory.Exists(folderPath)) Then
                        FolderBrowserDialog1.SelectedPath = folderPath
                    ElseIf (Directory.Exists("C:\Program Files (x86)\IxviLor\IxviLor SBM")) Then
                        FolderBrowserDialog1.SelectedPath = "C:\Program Files (x86)\IxviLor\IxviLor SBM\IxviLor Manufacturing EXT"
                    Else
                        FolderBrowserDialog1.SelectedPath = "C:\Program Files\IxviLor\IxviLor SBM\IxviLor Manufacturing EXT"
                    End If
                Case PatchModules.None, PatchModules.IxviLorManufacturing
                    FolderBrowserDialog1.Description = "Please select the root folder that the IxviLor Manufacturing Client, Server, Server Admin, or IxviLor Extension is installed..."
                    If (Directory.Exists(folderPath)) Then
                        FolderBrowserDialog1.SelectedPath = folderPath
                    ElseIf (Directory.Exists("C:\Program Files (x86)\IxviLor\IxviLor SBM")) Then
                        FolderBrowserDialog1.SelectedPath = "C:\Program Files (x86)\IxviLor\IxviLor SBM\IxviLor SBM " & sbmTopVersion & " Client"
                    Else
                        FolderBrowserDialog1.SelectedPath = "C:\Program Files\IxviLor\IxviLor SBM\IxviLor SBM " & sbmTopVersion & " Client"
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Works out the client, server, admin and extension paths and rootFolder from the chosen
    ''' folder. It accepts either the parent that holds the versioned subfolders or one of the
    ''' component folders, recognised by name. Example: choosing "...\IxviLor SBM 6.4 Server\Server
    ''' Admin" makes that folder adminPath, serverPath its parent plus "IxviLorWSE\bin\", and
    ''' clientPath and rootFolder come from the grandparent. An unrecognised folder shows an error,
    ''' closes the form and returns False.
    ''' </summary>
    Private Function CheckDirectories(Optional configOnly As Boolean = False) As Boolean
        ProgressBar1.Show()

        Dim selectedPath As String = FolderBrowserDialog1.SelectedPath
        ' The text after the last backslash is the chosen folder's own name, such as "IxviLor SBM
        ' 6.4 Client".
        Dim index As Integer = selectedPath.LastIndexOf("\")
        Dim folderName As String
        If (index >= 0) Then
            folderName = selectedPath.Substring(index + 1)
        Else
            folderName = selectedPath
        End If

        If Directory.Exists(selectedPath & "\IxviLor SBM " & sbmTopVersion & " Client") OrElse
            Directory.Exists(selectedPath & "\IxviLor SBM " & sbmTopVersion & " Server") OrElse Directory.Exists(selectedPath & "\IxviLor Manufacturing EXT\") Then
            'IxviLor SBM Parent

            serverPath = selectedPath & "\IxviLor SBM " & sbmTopVersion & " Server\IxviLorWSE\bin\"
            adminPath = selectedPath & "\IxviLor SBM " & sbmTopVersion & " Server\Server Admin\"
            clientPath = selectedPath & "\IxviLor SBM " & sbmTopVersion & " Client\"
            extPath = selectedPath & "\IxviLor Manufacturing EXT\"
            rootFolder = EnsureTrailingDirectorySeparator(selectedPath)
        ElseIf folderName.ToUpper().Contains("SBM " & sbmTopVersion & " CLIENT") Then
            'IxviLor Client Only
            clientPath = selectedPath & Path.DirectorySeparatorChar
            ' In config-only mode the paths are resolved but no component is marked for update.
            If Not configOnly Then
                If (_patchModules = PatchModules.IxviLorManufacturing OrElse _patchModules = PatchModules.None) Then
                    updateClient = True
                End If
            End If
            selectedPath = Directory.GetParent(selectedPath).FullName
            serverPath = selectedPath & "\IxviLor SBM " & sbmTopVersion & " Server\IxviLorWSE\bin\"
            adminPath = selectedPath & "\IxviLor SBM " & sbmTopVersion & " Server\Server Admin\"
            extPath = selectedPath & "\IxviLor Manufacturing EXT\"
            rootFolder = EnsureTrailingDirectorySeparator(selectedPath)
        ElseIf folderName.ToUpper.Contains("SERVER ADMIN") Then
            ' Server Administration
            adminPath = selectedPath & Path.DirectorySeparatorChar
            If Not configOnly Then
                If (_patchModules = PatchModules.IxviLorManufacturing OrElse _patchModules = PatchModules.None) Then
                    updateAdmin = True
                End If
            End If
            serverPath = Directory.GetParent(selectedPath).FullName & "\IxviLorWSE\bin\"
            clientPath = Directory.GetParent(selectedPath).Parent.FullName & "\IxviLor SBM " & sbmTopVersion & " Client\"
            extPath = Directory.GetParent(selectedPath).Parent.FullName & "\IxviLor Manufacturing EXT\"
            rootFolder = EnsureTrailingDirectorySeparator(Directory.GetParent(selectedPath).Parent.FullName)
        ElseIf folderName.ToUpper().Contains("SBM " & sbmTopVersion & " SERVER") Then
            serverPath = selectedPath & "\IxviLorWSE\bin\"
            adminPath = selectedPath & "\Server Admin\"
            clientPath = Directory.GetParent(selectedPath).FullName & "\IxviLor SBM " & sbmTopVersion & " Client\"
            extPath = Directory.GetParent(selectedPath).FullName & "\IxviLor Manufacturing EXT\"
            rootFolder = EnsureTrailingDirectorySeparator(Directory.GetParent(selectedPath).FullName)
        ElseIf folderName.ToUpper = "IXVILOR MANUFACTURING EXT" Then
            'IxviLor Extension
            extPath = selectedPath & Path.DirectorySeparatorChar
            serverPath = Directory.GetParent(selectedPath).FullName & "\IxviLor SBM " & sbmTopVersion & " Server\IxviLorWSE\bin\"
            adminPath = Directory.GetParent(selectedPath).FullName & "\IxviLor SBM " & sbmTopVersion & " Server\Server Admin\"
            clientPath = Directory.GetParent(selectedPath).FullName & "\IxviLor SBM " & sbmTopVersion & " Client\"
            rootFolder = EnsureTrailingDirectorySeparator(Directory.GetParent(selectedPath).FullName)
        Else
            MessageBox.Show("Invalid folder specified!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Return False
        End If

        ' The extension is marked only for extension-only patches or when no module was found. For
        ' all-module patches, updateExt keeps whatever value it already has.
        If Directory.Exists(extPath) Then
            If _patchModules = PatchModules.IxviLorExtension OrElse _patchModules = PatchModules.None Then
                updateExt = True
            End If
        End If
        Return True
    End Function

    Private Function CheckExistingFiles() As Boolean
        Dim s() As String
        If Not updateWebService Then
            If _serverDeploymentType = DeploymentType.Standard AndAlso (File.Exists(serverPath & "IxviLor.Source.dll")) Then
                Dim fvi As FileVersionInfo
                fvi = FileVersionInfo.GetVersionInfo(serverPath & "IxviLor.Source.dll")
                Dim w() As String = fvi.ProductVersion.Split(".")
                s = sbmVersion.Split(".")
                If s(0) <> w(0) OrElse s(1) <> w(1) Then
                    MessageBox.Show("Update directory specified is " & "SBM Version " & fvi.ProductVersion)
                    Return False
                Else
                    updateWebService = True
                End If
            ElseIf Not updateWebService AndAlso _serverDeploymentType = DeploymentType.AzureWebApp AndAlso Not String.IsNullOrEmpty(_serverVersion) AndAlso New Version(_serverVersion) < New Version(patchVersion) Then
                updateWebService = True
            End If
        End If

        If (File.Exists(adminPath & "IxviLor Server Admin.exe")) Then
            Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(adminPath & "IxviLor Server Admin.exe")
            Dim w() As String = fvi.ProductVersion.Split(".")
            s = sbmVersion.Split(".")
            If s(0) <> w(0) OrElse s(1) <> w(1) Then
                MessageBox.Show("Update directory specified is " & "SBM Version " & fvi.ProductVersion)
                Return False
            Else
                updateAdmin = True
            End If
        Else
            updateAdmin = False
        End If

        If (File.Exists(clientPath & "IxviLor.SBM.exe")) Then
            Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(clientPath & "IxviLor.SBM.exe")
            Dim w() As String = fvi.ProductVersion.Split(".")
            s = sbmVersion.Split(".")
            If s(0) <> w(0) OrElse s(1) <> w(1) Then
                MessageBox.Show("Update directory specified is " & "SBM Version " & fvi.ProductVersion)
                Return False
            Else
                updateClient = True
            End If
        Else
            updateClient = False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Loops while any process with the given name (without extension) is running, asking the user
    ''' to quit it. After the first prompt, the message says the program is still running. OK
    ''' re-checks; Cancel returns False and the caller skips that component. When nothing is running
    ''' it returns True without prompting.
    ''' </summary>
    Private Function NamedProcessShutDown(ProcessName As String, ProgramName As String) As Boolean
        Dim m As String
        m = "Please quit " & ProgramName & " to continue this update"
        Dim n As String
        n = "The program appears to still be running. " & m
        Dim running() As Process
        running = Process.GetProcessesByName(ProcessName)
        While running.Length > 0
            If MessageBox.Show(m, "", MessageBoxButtons.OKCancel) = System.Windows.Forms.DialogResult.Cancel Then
                Return False
            Else
                running = Process.GetProcessesByName(ProcessName)
                m = n
            End If
        End While
        Return True
    End Function

    ''' <summary>
    ''' Waits up to 30 seconds for the launching process to exit so its files can be replaced. A
    ''' non-numeric ID returns True only for NOWAIT. An ID with no running process raises
    ''' ArgumentException, which counts as gone. A timeout returns False, and the integrated update
    ''' then does nothing.
    ''' </summary>
    Private Function CallingProcessIsGone(processIDString As String) As Boolean
        Try
            Dim p As Process = Process.GetProcessById(Integer.Parse(processIDString))
            ShowMessage("Waiting for " & p.ProcessName & " to exit.")
            If Not p.WaitForExit(30000) Then
                MessageBox.Show(p.ProcessName & " did not quit. Cancelling Update!")
                Return False
            End If
        Catch ex As FormatException
            If processIDString = "NOWAIT" Then
                Return True
            Else
                MessageBox.Show("Bad Process ID: " & processIDString)
                Return False
            End If
        Catch ex As ArgumentException
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Stops the Azure web app, downloads its live Web.config into the staging root, deploys over
    ''' FTP, and always restarts the app. A Web.config entry with an empty subDirectory and
    ''' overwrite="false" points at that download, so it is merged there. CopyFiles handles its own
    ''' errors, so exceptions kept here come from other steps such as the download. They are
    ''' rethrown only after the restart.
    ''' </summary>
    Private Sub DoAzureWebServicePatch(tempInstallPath As String)

        ShowMessage("Updating " & _resourceName & "... stopping services.")
        ' Task.Run with GetResult blocks until the management call finishes.
        Task.Run(Function() _armClient.StopWebApp(_resourceGroupName, _resourceName)).GetAwaiter.GetResult()
        Dim originalException As Exception = Nothing
        Try
            ShowCopyFilesMessage(_resourceName)
            FtpDownload(_ftpNetworkCredential, _ftpPublishUrl & "/Web.config", Path.Combine(tempInstallPath, "Web.config"))
            CopyFiles(webserviceManifestName, tempInstallPath, toAzureAppService:=True)
            webservicePatched = True
        Catch ex As Exception
            originalException = ex
        Finally
            ShowMessage("Updating " & _resourceName & "... restoring services.")
            Task.Run(Function() _armClient.StartWebApp(_resourceGroupName, _resourceName)).GetAwaiter.GetResult()
        End Try

        If Not originalException Is Nothing Then
            Throw originalException
        End If
    End Sub

    ''' <summary>
    ''' Stops IIS through the service controller, copies the web service files, and restores IIS in
    ''' Finally even when copying throws.
    ''' </summary>
    Private Sub DoWebservicePatch(ixvilorInstallRootDirectory As String)
        ShowMessage("Updating Webservice... stopping services.")

        Dim controller As WindowsServiceController = New WindowsServiceController(WindowsServiceController.WindowsServiceType.IIS)
        controller.StopService()
        Try
            ShowCopyFilesMessage(webserviceName)
            CopyFiles(webserviceManifestName, ixvilorInstallRootDirectory)
            webservicePatched = True
        Finally
            ShowMessage("Updating Webservice... restoring services.")
            controller.RestoreService()
        End Try

    End Sub

    Private Sub DoAdminPatch(ixvilorInstallRootDirectory As String)
        ShowUpdatingMessage(adminName)
        ' Skips the admin files, with no error counted, when the user cancels the prompt to close
        ' the admin program.
        If NamedProcessShutDown("IxviLor Server Admin", adminName) Then
            ShowCopyFilesMessage(adminName)
            CopyFiles(adminManifestName, ixvilorInstallRootDirectory)
            adminPatched = True
        End If
    End Sub

    ''' <summary>
    ''' The QBO service is stopped before the running-program prompts and restored in every case.
    ''' The three programs are checked in order, and cancelling one skips the rest and the client
    ''' copy.
    ''' </summary>
    Private Sub DoClientPatch(ixvilorInstallRootDirectory As String)
        ShowUpdatingMessage(clientName)
        Dim qboServiceController As WindowsServiceController =
                  New WindowsServiceController(WindowsServiceController.WindowsServiceType.QBOService)
        ShowMessage("Updating QBO Service... stopping service.")
        qboServiceController.StopService()
        Try
            If (NamedProcessShutDown("IxviLor.SBM", "IxviLor Manufacturing Client") AndAlso
                NamedProcessShutDown("IxviLorWorthBarcodeManager", "IxviLor Worth Barcode Manager") AndAlso
                NamedProcessShutDown("MMQBOWinService", qboServiceName)) Then
                CopyFiles(clientManifestName, ixvilorInstallRootDirectory)
                clientPatched = True
            End If
        Finally
            ShowMessage("Updating QBO Service... restoring services.")
            qboServiceController.RestoreService()
        End Try
    End Sub

    ''' <summary>
    ''' Stops IIS and kills the web app connector and REST config helper processes without
    ''' prompting. It copies the extension files with config merging off, then runs the manifest's
    ''' runOrder programs one at a time, each to completion. IIS is restored in Finally.
    ''' </summary>
    Private Sub DoEXTPatch(ixvilorInstallRootDirectory As String)
        ShowMessage("Updating IxviLor Extension... stopping services.")
        Dim webServiceController As WindowsServiceController =
                New WindowsServiceController(WindowsServiceController.WindowsServiceType.IIS)
        webServiceController.StopService()

        Dim webAppConnectorList() As Process = Process.GetProcessesByName("MMWebAppConnector")

        Dim i As Integer
        For i = 0 To webAppConnectorList.Length - 1 Step 1
            webAppConnectorList(i).Kill()
        Next i

        Dim restConfigHelperList() As Process = Process.GetProcessesByName("MMRestConfigHelper")

        Dim j As Integer
        For j = 0 To restConfigHelperList.Length - 1 Step 1
            restConfigHelperList(j).Kill()
        Next j

        Try
            ShowCopyFilesMessage(extName)
            Dim fileList As List(Of String) = New List(Of String)
            CopyFiles(extManifestName, ixvilorInstallRootDirectory, fileList, False)

            Dim hyphenIndex As Integer

            If fileList.Count > 0 Then
                ' Each entry is split at its last hyphen into program and arguments;
                ' "C:\E\setup.exe -i" gives "C:\E\setup.exe" (trimmed) and "-i". An entry with no hyphen
                ' makes Substring throw, and that exception leaves this method after the Finally.
                For Each pFile In fileList
                    hyphenIndex = pFile.LastIndexOf("-")
                    Start(pFile.Substring(0, hyphenIndex).Trim(), pFile.Substring(hyphenIndex))
                Next
            End If

            extPatched = True
        Finally
            ShowMessage("Updating IxviLor Extension... restoring services.")
            webServiceController.RestoreService()
        End Try
    End Sub

    ''' <summary>
    ''' The target comes first in the parameter list: the section, optionally inside a group, is
    ''' copied from sourceConfig into targetConfig. If the source has it, the target's copy is
    ''' replaced; if the target lacks it, it is appended on disk and targetConfig is reopened
    ''' through ByRef. If the source lacks it, the target's copy is removed. With a sub-node name,
    ''' only that child comes from the source; the target's other children are kept.
    ''' </summary>
    Private Sub CopyConfigSection(configSectionName As String, ByRef targetConfig As Configuration, sourceConfig As Configuration,
                                  Optional configSectionGroupName As String = Nothing,
                                  Optional configSectionSubNodeName As String = Nothing)
        Dim pathToSection As String
        If configSectionGroupName Is Nothing Then
            pathToSection = configSectionName
        Else
            pathToSection = $"{configSectionGroupName}/{configSectionName}"
        End If
        Dim currentSection = targetConfig.GetSection(pathToSection)
        Dim newSection = sourceConfig.GetSection(pathToSection)
        Dim rawConfig As String = newSection?.SectionInformation.GetRawXml
        If Not rawConfig Is Nothing Then
            ' create Xelement from raw configuration string
            Dim configElement As XElement = XElement.Parse(rawConfig)

            If configSectionSubNodeName IsNot Nothing Then
                ' check current config section (if any) for the ignored section
                Dim currentConfigElement As XElement = If(currentSection?.SectionInformation.GetRawXml Is Nothing,
                                                          Nothing,
                                                          XElement.Parse(currentSection.SectionInformation.GetRawXml))
                If currentConfigElement IsNot Nothing Then
                    For Each element As XElement In currentConfigElement.Elements.Where(
                                                                    Function(elem As XElement) elem.Name <>
                                                                    configSectionSubNodeName)
                        ' Target children other than the named sub-node overwrite same-named
                        ' children of the source copy, or are added when the source copy lacks
                        ' them.
                        If (configElement.Element(element.Name) Is Nothing) Then
                            configElement.Add(element)
                        Else
                            configElement.Element(element.Name).ReplaceWith(element)
                        End If
                    Next
                End If
            End If

            If (currentSection Is Nothing) Then
                ' need to add new section to the target config file. 

                ' load the target config file into an XDocument
                Const configElementName = "configuration"
                ' The section is added by editing the file as XML, saving it, and reopening it;
                ' the caller's variable then refers to the reopened object.
                Dim document As XDocument = XDocument.Load(targetConfig.FilePath)
                Dim xelemConfig As XElement = document.Element(configElementName)

                If xelemConfig IsNot Nothing Then
                    ' add new section XElement to the target config XDocument
                    xelemConfig.Add(configElement)

                    ' save the xdocument to the target config file.
                    document.Save(targetConfig.FilePath)

                    ' open the Configuration object
                    targetConfig = OpenConfigFile(targetConfig.FilePath)
                End If
            Else
                ' Replaces the target section with the merged XML and saves immediately.
                currentSection.SectionInformation.SetRawXml(configElement.ToString())
                targetConfig.Save()
            End If
        Else
            If Not currentSection?.SectionInformation.GetRawXml Is Nothing Then
                If configSectionGroupName IsNot Nothing Then
                    targetConfig.SectionGroups(configSectionGroupName).Sections.Remove(configSectionName)
                Else
                    targetConfig.Sections.Remove(configSectionName)
                End If
                targetConfig.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the &lt;assemblyBinding&gt; element denoted by assemblyName Then ensures that this element
    ''' is placed in the "runtime" element in the &lt;configuration&gt; node of the intended target config.
    ''' </summary>
    ''' <param name="assemblyName">The name of the assembly, denoted in the &lt;name&gt; attribute of the &lt;assemblyIdentity&gt; element</param>
    ''' <param name="targetConfig"></param>
    ''' <param name="sourceConfig"></param>
    Private Sub CopyAssemblyBinding(assemblyName As String, ByRef targetConfig As System.Configuration.Configuration, sourceConfig As System.Configuration.Configuration)
        ' Replaces one assembly's dependentAssembly entries in the target's runtime section with
        ' the source's, matching the assemblyIdentity name case-insensitively. When the source has
        ' none, the target's entries are just removed. When either runtime section has no raw XML,
        ' an empty assemblyBinding in the asm.v1 namespace stands in for it.
        Dim sourceAssemblyBindingElement As XElement
        Dim targetAssemblyBindingElement As XElement

        Const assemblyIdentityName As String = "assemblyIdentity"
        Dim isMatchingElement As Func(Of XElement, Boolean) =
            Function(elem As XElement) As Boolean
                Return (
                    elem.Name.LocalName = assemblyIdentityName _
                    AndAlso String.Equals(elem.Attribute("name")?.Value, assemblyName, StringComparison.OrdinalIgnoreCase))
            End Function


        Dim runTimeSectionName As String = "runtime"
        Dim targetRuntimeSection As ConfigurationSection = targetConfig.Sections(runTimeSectionName)
        Dim sourceRuntimeSection As ConfigurationSection = sourceConfig.Sections(runTimeSectionName)

        Dim targetRuntimeXML As String = targetRuntimeSection.SectionInformation.GetRawXml()
        Dim sourceRuntimeXML As String = sourceRuntimeSection.SectionInformation.GetRawXml()
        ' Mono keeps no raw XML for the runtime section: the runtime element of the config file
        ' itself is then read, and the target's is written back to its file below.
        Dim targetDocument As XDocument = If(targetRuntimeXML Is Nothing, XDocument.Load(targetConfig.FilePath), Nothing)
        Dim targetFileRuntime As XElement = targetDocument?.Root.Element("runtime")
        targetRuntimeXML = If(targetFileRuntime?.ToString(), targetRuntimeXML)
        sourceRuntimeXML = If(sourceRuntimeXML, XDocument.Load(sourceConfig.FilePath).Root.Element("runtime")?.ToString())

        ' there may not be a "runtime" element in the target or source file's
        ' "configuration" element. If this is the case, replace the "null"
        ' (not available) raw XML with a valid XML fragment.
        If targetRuntimeXML Is Nothing OrElse sourceRuntimeXML Is Nothing Then
            Dim xEmptyRuntime As New XElement("runtime")
            Dim namespaceName As XNamespace = "urn:schemas-microsoft-com:asm.v1"

            xEmptyRuntime.Add(New XElement($"{{{namespaceName.NamespaceName}}}assemblyBinding"))

            If targetRuntimeXML Is Nothing Then
                targetRuntimeXML = xEmptyRuntime.ToString()
            End If

            If sourceRuntimeXML Is Nothing Then
                sourceRuntimeXML = xEmptyRuntime.ToString()
            End If
        End If

        Dim xDocTarget As XElement = XElement.Parse(targetRuntimeXML)
        Dim xDocSource As XElement = XElement.Parse(sourceRuntimeXML)

        ' in both the source and target, get the root-level "assemblyBinding" element.
        targetAssemblyBindingElement = xDocTarget.Elements.FirstOrDefault(Function(elem As XElement) elem.Name.LocalName = "assemblyBinding")
        sourceAssemblyBindingElement = xDocSource.Elements.FirstOrDefault(Function(elem As XElement) elem.Name.LocalName = "assemblyBinding")

        ' remove any instance of the assembly binding for the assembly from the target.
        For Each elem As XElement In
            targetAssemblyBindingElement.Elements.
                Where(Function(elm As XElement) elm.Name.LocalName = "dependentAssembly")

            ' Removing before adding means a binding present in both ends up once, in the source's
            ' form.
            If elem.Elements.Any(isMatchingElement) Then
                elem.Remove()
            End If
        Next

        ' add any instance of the assembly binding for the assembly from the source.
        For Each elem As XElement In
            sourceAssemblyBindingElement.Elements.
                Where(Function(elm As XElement) elm.Name.LocalName = "dependentAssembly")

            If (elem.Elements.Any(isMatchingElement)) Then
                ' Adding an element that already has a parent copies it into the target tree and
                ' leaves the source tree unchanged.
                targetAssemblyBindingElement.Add(elem)
            End If
        Next

        If targetFileRuntime IsNot Nothing Then
            targetFileRuntime.ReplaceWith(xDocTarget)
            targetDocument.Save(targetConfig.FilePath)
            ' Reopened, so that the later saves of this configuration keep the edited element.
            targetConfig = OpenConfigFile(targetConfig.FilePath)
            Return
        End If
        targetRuntimeSection.SectionInformation.SetRawXml(xDocTarget.ToString())
        ' Modified mode writes only the settings that changed.
        targetConfig.Save(ConfigurationSaveMode.Modified)
    End Sub

    ''' <summary>
    ''' Example: SPTVersionString present in both with different values takes the source value.
    ''' Present only in the target, it is removed; present only in the source, it is added. Absent
    ''' from both, the method returns without saving.
    ''' </summary>
    Private Sub CopyAppSettingsKey(keyName As String, ByRef targetConfig As System.Configuration.Configuration, sourceConfig As System.Configuration.Configuration)
        Dim keysTarget As KeyValueConfigurationCollection = targetConfig.AppSettings.Settings
        Dim keysSource As KeyValueConfigurationCollection = sourceConfig.AppSettings.Settings

        Dim existsInTarget As Boolean = keysTarget(keyName) IsNot Nothing
        Dim existsInSource As Boolean = keysSource(keyName) IsNot Nothing

        If existsInTarget Then
            If existsInSource Then
                'update the keyvalue in the target.
                keysTarget(keyName).Value = keysSource(keyName).Value
            Else
                'remove the key from the target.
                keysTarget.Remove(keyName)
            End If
        Else
            If Not existsInSource Then Exit Sub
            'add the key to the target.
            keysTarget.Add(keyName, keysSource(keyName).Value)
        End If
        targetConfig.Save(ConfigurationSaveMode.Modified)
    End Sub

    ''' <summary>
    ''' Stops the push alert Windows service and waits for the PushAlertService process to be
    ''' closed. It then copies the files and restores the service in every case.
    ''' </summary>
    Public Sub DoPushAlertServicePatch(ixvilorInstallRootDirectory As String)
        ShowMessage("Updating Push Alert Service... stopping service.")
        Dim controller As WindowsServiceController = New WindowsServiceController(WindowsServiceController.WindowsServiceType.PushAlertService)
        controller.StopService()
        Try
            If NamedProcessShutDown("PushAlertService", pushAlertServiceName) Then
                CopyFiles(pushAlertServiceManifestName, ixvilorInstallRootDirectory)
                pushAlertServicePatched = True
            End If
        Finally
            ShowMessage("Updating Push Alert Service... restoring services.")
            controller.RestoreService()
        End Try
    End Sub

    ''' <summary>
    ''' Runs a program and waits for it to exit. The path must be non-blank and exist, and must
    ''' match a drive-letter or UNC path ending in an extension of two to six word characters, such
    ''' as "C:\Tools\x.exe", or be rooted where the separator is "/". Any failure, launch errors
    ''' included, shows a message box instead of throwing. The returned Process has already been
    ''' closed and disposed.
    ''' </summary>
    Private Shared Function Start(Optional filePath As String = Nothing, Optional args As String = Nothing) As Process
        Dim p As New Process
        Try
            If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentNullException
            If Not File.Exists(filePath) Then Throw New FileNotFoundException
            If Not Regex.IsMatch(filePath, "([A-Z]:\\[^/:\*\?<>\|]+\.\w{2,6})|(\\{2}[^/:\*\?<>\|]+\.\w{2,6})") AndAlso Not (Path.DirectorySeparatorChar = "/"c AndAlso Path.IsPathRooted(filePath)) Then Throw New FormatException
            'start a new process
            p.StartInfo.FileName = filePath
            p.StartInfo.Arguments = args
            p.Start()
            'and wait for it to finish...
            p.WaitForExit()
        Catch exUnknown As Exception
            MsgBox(String.Format("Unable to open file. {0} {1} {2}", filePath, Environment.NewLine, exUnknown.Message), MsgBoxStyle.Exclamation)
            Return p
        Finally
            ' ..and then clean it up
            If p IsNot Nothing Then p.Close()
            If p IsNot Nothing Then p.Dispose()
        End Try
        Return p
    End Function

    Private Sub SetCurrentVersionHive()
        Dim patchVersion = GetPatchVersion()
        If Not patchVersion Is Nothing Then
            Dim version = New Version(patchVersion)
            _currentVersionHive = $"{version.Major}.{version.Minor}"
        Else
            _currentVersionHive = DefaultRegistryHiveVersion
        End If
    End Sub

    Private Function GetClientInstallPath(currentVersionHive As String) As String
        Dim xelement As XDocument = Nothing
        If Not String.IsNullOrWhiteSpace(currentVersionHive) Then
            Dim miConfigPath As String = String.Format("{0}{1}MIConfig{2}MIConfig_{3}.xml",
                            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)?.TrimEnd(
                                    Path.DirectorySeparatorChar),
                            Path.DirectorySeparatorChar,
                            Path.DirectorySeparatorChar,
                            currentVersionHive)
            If (File.Exists(miConfigPath)) Then xelement = XDocument.Load(miConfigPath)

        End If

        Dim clientPath As String = xelement?.Descendants("Settings")?.Descendants("Setting")?.FirstOrDefault(Function(p)
            Return p.Element("name")?.Value =
            "ClientInstallDir"
        End Function)?.Element("value")?.Value?.Replace("\\", "\")
        If Not String.IsNullOrEmpty(clientPath) Then
            Return clientPath
        Else
            Dim regKey As String = "SOFTWARE\\IXVILOR\\SBM\\" & DefaultRegistryHiveVersion

            Dim miRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(regKey, True)

            If miRegKey Is Nothing Then
                Dim wow64regKey = "SOFTWARE\\WOW6432NODE" & regKey.Substring(8)
                miRegKey = Registry.LocalMachine.OpenSubKey(wow64regKey, True)
            End If
            If Not miRegKey Is Nothing Then clientPath = miRegKey.GetValue("ClientInstallDir").ToString()
            Return clientPath
        End If
    End Function


    ''' <summary>
    ''' An empty URL or [LOCAL] means a local server. Otherwise it fetches MIMfgVersion.xml from the
    ''' URL with its path replaced, so any path in serverUrl is dropped, and stores the reported
    ''' deployment type and version. A server that reports Standard from an azurewebsites.net
    ''' address is treated as Azure. A failed fetch leaves the type as it was.
    ''' </summary>
    Private Sub SetServerDeploymentType(serverUrl As String)
        If String.IsNullOrEmpty(serverUrl) OrElse serverUrl = "[LOCAL]" Then
            _serverDeploymentType = DeploymentType.Standard
        Else
            Dim webServiceLocaltion As New UriBuilder(serverUrl) With {
                           .Path = "MIMfgVersion.xml"
                       }
            Dim getResult = Task.Run(Function() ServerHelper.GetMiMfgVersion(webServiceLocaltion.Uri)).Result
            If getResult.Success Then
                _serverDeploymentType = getResult.Value.DeploymentType
                _serverVersion = getResult.Value.Version
            End If

            ' If the server reports a standard deployment but the serverUrl is an
            ' Azure address, we assume an Azure WebApp.
            If getResult.Success AndAlso _serverDeploymentType = DeploymentType.Standard AndAlso
                   serverUrl.Contains(AzureDomain) Then
                _serverDeploymentType = DeploymentType.AzureWebApp
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uploads one file with FTP STOR over TLS. Whatever scheme the URL carries is replaced by ftp
    ''' first.
    ''' </summary>
    Private Shared Sub FtpUpload(ByVal networkCredential As ICredentials, ByVal sourcePath As String, ByVal destinationUrl As String)
        ' We use WebRequest.Create to get a WebRequest ...
        ' ... so that we can create an FtpWebRequest from it
        Dim request As FtpWebRequest = WebRequest.Create(New UriBuilder(destinationUrl) With {.Scheme = Uri.UriSchemeFtp}.Uri)

        ' Now we can set FTP-specific properties

        request.Credentials = networkCredential
        request.EnableSsl = True
        request.Method = "STOR"
        request.KeepAlive = True

        Using estream As Stream = File.OpenRead(sourcePath)
            Using dstream As Stream = request.GetRequestStream
                estream.CopyTo(dstream)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Downloads one file with FTP RETR over TLS into destinationPath, replacing the URL's scheme
    ''' with ftp as the upload does.
    ''' </summary>
    Private Shared Sub FtpDownload(ByVal networkCredential As ICredentials, ByVal sourceUrl As String, ByVal destinationPath As String)
        ' We use WebRequest.Create to get a WebRequest ...
        ' ... so that we can create an FtpWebRequest from it
        Dim request As FtpWebRequest = WebRequest.Create(New UriBuilder(sourceUrl) With {.Scheme = Uri.UriSchemeFtp}.Uri)

        ' Now we can set FTP-specific properties
        request.Credentials = networkCredential
        request.EnableSsl = True
        request.Method = "RETR"
        request.KeepAlive = True

        Using response As FtpWebResponse = request.GetResponse
            Dim sstream As Stream = response.GetResponseStream()
            Using fstream As FileStream = File.OpenWrite(destinationPath)
                sstream.CopyTo(fstream)
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Returns the first existing config among client, admin and extension, in that order, or an
    ''' empty string when none exists.
    ''' </summary>
    Private Function GetConfigPath() As String
        Dim configPath As String = IO.Path.Combine(clientPath, ClientConfigName)

        If File.Exists(configPath) Then
            Return configPath
        End If

        configPath = Path.Combine(adminPath, AdminConfigName)

        If File.Exists(configPath) Then
            Return configPath
        End If

        configPath = IO.Path.Combine(extPath, ExtConfigName)

        If File.Exists(configPath) Then
            Return configPath
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Azure host suffix that SetServerDeploymentType looks for in the server URL.
    ''' </summary>
    Private Const AzureDomain As String = "azurewebsites.net"
    Private Const ClientConfigName As String = "IxviLor.SBM.exe.config"
    Private Const AdminConfigName As String = "IxviLor Server Admin.exe.config"
    Private Const ExtConfigName As String = "web.config"

    ''' <summary>
    ''' Registry path of the uninstall entry whose InstallLocation value gives the default extension
    ''' folder.
    ''' </summary>
    Private Const UninstallKey As String = "SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Uninstall\\{C0A1B736-BE74-49E1-B477-D236150892EA}"
    ''' <summary>
    ''' Hive used when the patch version cannot be read.
    ''' </summary>
    Public Const DefaultRegistryHiveVersion As String = "6.4"
End Class
