' Exercises the GarviRex updater in two ways. It runs the updater as its own process, copied with
' its libraries into a temporary app folder and launched under mono with a zip path, a patch
' folder name and an optional mode. It also runs it in-process, by building its form and invoking
' private steps through reflection once the folder fields Load would set are filled. xUnit makes a
' fresh instance per test, so each test gets its own work folder with app and install below it,
' made in the constructor and removed in Dispose. In-process steps rely on a timer to close
' message boxes, while process runs are bounded by timeouts.
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit

Public Class GarviRexTests
    Implements IDisposable

    ''' <summary>
    ''' The Guid in "N" format gives 32 hex digits with no hyphens, so separate test instances do
    ''' not share a folder. Everything the tests write lives below it, so one recursive delete
    ''' cleans up.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "garvirex-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' app receives the updater's files and is its working folder, so patch folders it unpacks,
    ''' such as p1, appear here. install is the destination root handed to in-process steps and the
    ''' place their output is checked.
    ''' </summary>
    Private ReadOnly app As String = Path.Combine(work, "app")
    Private ReadOnly install As String = Path.Combine(work, "install")

    Public Sub New()
        ' Both folders must exist first: StartUpdater copies into app without creating it, and the
        ' steps write below install.
        Directory.CreateDirectory(app)
        Directory.CreateDirectory(install)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The True flag deletes recursively, taking the zip, the unpacked patch folders and
        ' everything copied into install along with the work folder.
        Directory.Delete(work, True)
    End Sub

    ''' <summary>
    ''' Takes alternating entry names and contents, so ("p1/a.txt", "a") makes one entry; an odd
    ''' count makes entries(i + 1) run past the array and throw. The path is fixed at
    ''' work/patch.zip, so each test builds one zip. Names are stored as given, ".." included, which
    ''' the refusal test relies on.
    ''' </summary>
    Private Function MakeZip(ParamArray entries() As String) As String
        Dim zipPath As String = Path.Combine(work, "patch.zip")
        Using zip As ZipArchive = ZipFile.Open(zipPath, ZipArchiveMode.Create)
            For i As Integer = 0 To entries.Length - 1 Step 2
                ' The writer is disposed before the next CreateEntry because a ZipArchive in
                ' Create mode allows only one entry stream open at a time; disposing it also
                ' flushes the text into the entry.
                Using w As New StreamWriter(zip.CreateEntry(entries(i)).Open())
                    w.Write(entries(i + 1))
                End Using
            Next
        End Using
        Return zipPath
    End Function

    ' Runs the built updater from its own folder with the given command line, as the installed program starts it.
    Private Function StartUpdater(ParamArray args() As String) As Process
        ' Copies every .dll and every file whose name starts with GarviRex.exe, which takes in
        ' GarviRex.exe.config too, from the test's output folder into app, overwriting earlier
        ' copies.
        For Each file As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If file.EndsWith(".dll") OrElse Path.GetFileName(file).StartsWith("GarviRex.exe") Then
                IO.File.Copy(file, Path.Combine(app, Path.GetFileName(file)), True)
            End If
        Next
        ' Arguments are joined with single spaces after the program name, so StartUpdater(zipPath,
        ' "p1") runs "mono GarviRex.exe <zip> p1". Since the working folder is app, the relative
        ' name p1 resolves to app/p1. The caller owns and disposes the returned Process.
        Return Process.Start(New ProcessStartInfo("mono", "GarviRex.exe " & String.Join(" ", args)) With {.WorkingDirectory = app, .UseShellExecute = False})
    End Function

    ' A step that fails shows a message box, which would wait for a click: this timer closes it.
    Private WithEvents closer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Closes every open form except the updater's own, so only dialogs such as message boxes go.
    ''' ToList copies the list first because closing a form removes it from Application.OpenForms,
    ''' which would break the enumeration.
    ''' </summary>
    Private Sub CloseMessageBoxes(sender As Object, e As EventArgs) Handles closer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) TypeOf f IsNot Global.GarviRex.GarviRex).ToList()
            box.Close()
        Next
    End Sub

    ' Calls one of the form's private steps as Load calls it, with the folders Load sets.
    Private Function CallStep(patchFolder As String, name As String, ParamArray args() As Object) As Object
        ' Assigning a new timer to the WithEvents field wires CloseMessageBoxes through Handles. A
        ' Windows Forms timer ticks only while a message loop runs; a message box runs its own
        ' modal loop, so the tick reaches the box about half a second after it opens, while the
        ' step is blocked on it.
        closer = New System.Windows.Forms.Timer With {.Interval = 500, .Enabled = True}
        ' Creating the form does not show it, so Load never runs; the fields it would set are
        ' filled by hand below.
        Dim form As New Global.GarviRex.GarviRex()
        Dim formType As Type = GetType(Global.GarviRex.GarviRex)
        ' Fields are found by name: if one is renamed, GetField returns Nothing and SetValue
        ' throws NullReferenceException. Both folders are given a trailing separator.
        formType.GetField("myFolder", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, patchFolder & Path.DirectorySeparatorChar)
        formType.GetField("rootFolder", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, install & Path.DirectorySeparatorChar)
        ' Invoke passes args positionally, so their count and types must match the step's
        ' parameters. An exception inside the step arrives wrapped in TargetInvocationException.
        ' The form is returned so a test can read its private fields afterwards.
        formType.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
        Return form
    End Function

    <Fact>
    Public Sub StandAloneModeUnpacksThePatchAndItsManifestPlacesTheFiles()
        Dim zipPath As String = MakeZip(
            "p1/ExtManifest.xml",
            <manifest>
                <destinationRootSubdirectory>EXT</destinationRootSubdirectory>
                <fileSet><subDirectory>bin</subDirectory><file>AlneDex.dll</file></fileSet>
                <fileSet><subDirectory></subDirectory><file>web.config</file><file doNotDeployIfNewerThan="6.4.5.0">old.txt</file></fileSet>
            </manifest>.ToString(),
            "p1/AlneDex.dll", "dll", "p1/web.config", "<configuration/>", "p1/old.txt", "old")
        ' Created empty up front so the first run's emptiness check means something: the folder
        ' exists either way, and only unpacking puts files in it.
        Dim patchFolder As String = Path.Combine(app, "p1")
        Directory.CreateDirectory(patchFolder)

        ' Without a mode the updater runs integrated on the folder beside it and unpacks nothing.
        Using p As Process = StartUpdater(zipPath, "p1")
            ' WaitForExit returns False after 60 seconds instead of hanging, so a stuck updater
            ' fails the assert.
            Assert.True(p.WaitForExit(60000))
        End Using
        Assert.Empty(Directory.GetFiles(patchFolder))
        Using p As Process = StartUpdater(zipPath, "p1", "-StandAlone")
            Assert.True(p.WaitForExit(60000))
        End Using
        ' Entries unpack relative to app, the working folder, so p1/ExtManifest.xml lands in the
        ' folder checked here.
        Assert.True(File.Exists(Path.Combine(patchFolder, "ExtManifest.xml")))

        Directory.CreateDirectory(Path.Combine(install, "EXT"))
        File.WriteAllText(Path.Combine(install, "EXT", "MIMfgVersion.xml"), "<version>6.4.5</version>")
        ' CopyFiles runs in-process, reading ExtManifest.xml from the patch folder set on the form
        ' and placing files under install/EXT, the manifest's destinationRootSubdirectory.
        CallStep(patchFolder, "CopyFiles", "ExtManifest.xml", install, Nothing, False, False)

        ' A fileSet with subDirectory bin puts its file under EXT/bin with its content unchanged;
        ' an empty subDirectory leaves the file directly in EXT.
        Assert.Equal("dll", File.ReadAllText(Path.Combine(install, "EXT", "bin", "AlneDex.dll")))
        Assert.True(File.Exists(Path.Combine(install, "EXT", "web.config")))
        ' Installed 6.4.5 is leveled to 6.4.5.0, so the file is not deployed over it.
        Assert.False(File.Exists(Path.Combine(install, "EXT", "old.txt")))
    End Sub

    <Fact>
    Public Sub ZipEntryThatClimbsOutOfTheRootIsRefused()
        ' The second entry resolves from app as app/p1/../../evil.txt, which is work/evil.txt,
        ' outside the folder being unpacked into. a.txt is an ordinary entry.
        Dim zipPath As String = MakeZip("p1/a.txt", "a", "p1/../../evil.txt", "evil")
        Using p As Process = StartUpdater(zipPath, "p1", "StandAlone")
            Try
                Dim deadline As DateTime = DateTime.Now.AddSeconds(60)
                ' Polls every 100 ms for up to 60 seconds, because the process is not expected to
                ' exit; a.txt appearing shows the zip was opened and unpacking began.
                While Not File.Exists(Path.Combine(app, "p1", "a.txt")) AndAlso DateTime.Now < deadline
                    Thread.Sleep(100)
                End While
                Assert.True(File.Exists(Path.Combine(app, "p1", "a.txt")))
                ' The refusal is shown as an error message, so the updater stays open.
                Assert.False(p.WaitForExit(3000))
                ' Had the path been followed, the file would sit here in work, two levels above
                ' p1.
                Assert.False(File.Exists(Path.Combine(work, "evil.txt")))
            Finally
                ' Killed in Finally so that, even after a failed assert, the updater held open by
                ' its message box does not keep running once the test ends and its folder is
                ' deleted.
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub InstalledConfigTakesTheListedSettingsFromThePatch()
        Dim patchFolder As String = Path.Combine(work, "patch")
        Dim client As String = Path.Combine(install, "Client")
        Directory.CreateDirectory(patchFolder)
        Directory.CreateDirectory(client)
        Const exeName As String = "IxviLorWorthBarcodeManager.exe"
        File.WriteAllText(Path.Combine(patchFolder, exeName), "")
        File.WriteAllText(Path.Combine(client, exeName), "")
        Dim configPath As String = Path.Combine(client, exeName & ".config")
        Call <configuration><appSettings>
                                <add key="ServerURL" value="http://installed/"/>
                                <add key="SPTVersionString" value="old"/>
                                <add key="scopes" value="old scope"/>
                            </appSettings><runtime><assemblyBinding xmlns="urn:schemas-microsoft-com:asm.v1">
                                <dependentAssembly><assemblyIdentity name="Site.Plugin"/><bindingRedirect newVersion="2.0.0.0"/></dependentAssembly>
                                <dependentAssembly><assemblyIdentity name="Newtonsoft.Json"/><bindingRedirect newVersion="12.0.0.0"/></dependentAssembly>
                            </assemblyBinding></runtime></configuration>.Save(configPath)
        Call <configuration><appSettings>
                                <add key="ServerURL" value="http://patch/"/>
                                <add key="scopes" value="new scope"/>
                                <add key="apiBase" value="https://management.azure.com/"/>
                            </appSettings><runtime><assemblyBinding xmlns="urn:schemas-microsoft-com:asm.v1">
                                <dependentAssembly><assemblyIdentity name="Newtonsoft.Json"/><bindingRedirect newVersion="13.0.0.0"/></dependentAssembly>
                            </assemblyBinding></runtime></configuration>.Save(Path.Combine(patchFolder, exeName & ".config"))
        ' overwrite="false" keeps the installed config from simply being replaced; the asserts
        ' below show a merge instead, in install/Client, per destinationRootSubdirectory.
        File.WriteAllText(Path.Combine(patchFolder, "ClientManifest.xml"),
            <manifest>
                <destinationRootSubdirectory>Client</destinationRootSubdirectory>
                <fileSet><subDirectory></subDirectory><file overwrite="false"><%= exeName %>.config</file></fileSet>
            </manifest>.ToString())

        CallStep(patchFolder, "CopyFiles", "ClientManifest.xml", install, Nothing, True, False)

        ' Per key: ServerURL keeps the installed value though the patch has another, scopes takes
        ' the patch's value, apiBase is added from the patch, and SPTVersionString, absent from
        ' the patch, is dropped. ToDictionary throws on a repeated key, so a setting written twice
        ' also fails.
        Dim settings = XElement.Load(configPath).Element("appSettings").Elements("add").ToDictionary(Function(a) a.Attribute("key").Value, Function(a) a.Attribute("value").Value)
        Assert.Equal("http://installed/", settings("ServerURL"))
        Assert.Equal("new scope", settings("scopes"))
        Assert.Equal("https://management.azure.com/", settings("apiBase"))
        Assert.False(settings.ContainsKey("SPTVersionString"))
        ' The patch's redirect replaces the installed one for a listed assembly; the site's own stays.
        Dim asm As XNamespace = "urn:schemas-microsoft-com:asm.v1"
        Dim redirects = XElement.Load(configPath).Descendants(asm + "dependentAssembly").ToDictionary(
            Function(d) d.Element(asm + "assemblyIdentity").Attribute("name").Value, Function(d) d.Element(asm + "bindingRedirect").Attribute("newVersion").Value)
        Assert.Equal("13.0.0.0", redirects("Newtonsoft.Json"))
        Assert.Equal("2.0.0.0", redirects("Site.Plugin"))
    End Sub

    ' A manifest whose name differs from the expected one only in letter case is the same file on Windows.
    <Fact>
    Public Sub ManifestIsFoundWhateverTheCaseOfItsName()
        Dim patchFolder As String = Path.Combine(work, "patch")
        Directory.CreateDirectory(patchFolder)
        ' Only Extmanifest.xml exists, with a lowercase m, yet the step must still recognise it.
        File.WriteAllText(Path.Combine(patchFolder, "Extmanifest.xml"), "<manifest/>")
        Dim form As Object = CallStep(patchFolder, "DeterminePatchModules")
        ' The outcome is read from the private _patchModules field of the returned form, and its
        ' text must be IxviLorExtension.
        Assert.Equal("IxviLorExtension", GetType(Global.GarviRex.GarviRex).GetField("_patchModules", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form).ToString())
    End Sub

    ' With no Windows service manager here, stopping IIS finds no service; the extension's files are
    ' copied and its post-install program, at a path rooted the way this platform roots it, is run.
    <Fact>
    Public Sub ExtensionPatchRunsItsPostInstallProgram()
        Dim patchFolder As String = Path.Combine(work, "patch")
        Directory.CreateDirectory(patchFolder)
        File.WriteAllText(Path.Combine(patchFolder, "ExtManifest.xml"),
            <manifest>
                <destinationRootSubdirectory>EXT</destinationRootSubdirectory>
                <fileSet><subDirectory></subDirectory><file runOrder="1" runParameters="-installed">setup.sh</file></fileSet>
            </manifest>.ToString())
        ' The script writes its arguments to a file named after its own path plus .ran. Because $0
        ' is the path it was started by, finding the .ran file in install/EXT shows the copied
        ' script ran, with runParameters as its arguments.
        File.WriteAllText(Path.Combine(patchFolder, "setup.sh"), "#!/bin/sh" & vbLf & "echo ""$@"" > ""$0.ran""" & vbLf)
        ' WriteAllText creates the script without the execute bit, so chmod adds it; WaitForExit
        ' makes sure that is done before the step runs.
        Process.Start("chmod", "+x """ & Path.Combine(patchFolder, "setup.sh") & """").WaitForExit()

        CallStep(patchFolder, "DoEXTPatch", install)

        ' Trim drops the newline echo adds.
        Assert.Equal("-installed", File.ReadAllText(Path.Combine(install, "EXT", "setup.sh.ran")).Trim())
    End Sub

    ' ConfigOnly: the site's web.config (not machine.config) and the program's config get the
    ' redirects and keep their own.
    <Fact>
    Public Sub ConfigOnlyAddsTheRedirectsAndKeepsTheOthers()
        Dim asm As XNamespace = "urn:schemas-microsoft-com:asm.v1"
        Directory.CreateDirectory(Path.Combine(install, "bin"))
        ' The empty program file in bin sits beside its config, the second of the two configs
        ' updated.
        File.WriteAllText(Path.Combine(install, "bin", "MMWebAppConnector.exe"), "")
        Dim configs As String() = {Path.Combine(install, "web.config"), Path.Combine(install, "bin", "MMWebAppConnector.exe.config")}
        For Each config As String In configs
            Call <configuration><runtime><assemblyBinding xmlns="urn:schemas-microsoft-com:asm.v1">
                                              <dependentAssembly><assemblyIdentity name="Site.Plugin"/><bindingRedirect newVersion="2.0.0.0"/></dependentAssembly>
                                              <dependentAssembly><assemblyIdentity name="Newtonsoft.Json"/><bindingRedirect newVersion="11.0.0.0"/></dependentAssembly>
                                          </assemblyBinding></runtime></configuration>.Save(config)
        Next

        ' A shared method called directly with the install root; no form or reflection is needed.
        Global.GarviRex.SharedConfigEdits.DoConfigFileUpdates(install)

        For Each config As String In configs
            ' ToDictionary also fails if the old Newtonsoft.Json entry was kept beside the new one.
            Dim redirects = XElement.Load(config).Descendants(asm + "dependentAssembly").ToDictionary(
                Function(d) d.Element(asm + "assemblyIdentity").Attribute("name").Value, Function(d) d.Element(asm + "bindingRedirect").Attribute("newVersion").Value)
            Assert.Equal("2.0.0.0", redirects("Site.Plugin"))
            Assert.Equal("13.0.0.0", redirects("Newtonsoft.Json"))
            Assert.Equal("4.2.2.0", redirects("Microsoft.Owin"))
        Next
    End Sub

End Class
