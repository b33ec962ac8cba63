' Tests the updater form's extension install steps without showing the form. Files are packed into
' a zip with a manifest and unpacked into a package folder. The private CopyFiles step is then
' invoked by reflection to copy them under the install folder. One test runs the built updater as
' a separate process to see a post-install program start, and another calls the shared config
' editor on two config files. Each test gets its own temporary work folder with package and
' install subfolders. Dispose deletes that folder after moving the current directory out of it,
' because unpacking switches into the package folder.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit

Public Class EvveDorTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID suffix keeps concurrent or leftover runs from sharing a folder.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "evvedor-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' pkg ends with a directory separator because the tests build file paths by concatenating
    ''' names onto it.
    ''' </summary>
    Private ReadOnly pkg As String = Path.Combine(work, "pkg") & Path.DirectorySeparatorChar
    Private ReadOnly install As String = Path.Combine(work, "install")

    Public Sub New()
        Directory.CreateDirectory(pkg)
        Directory.CreateDirectory(install)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The current directory may still be the package folder, which could block deleting it.
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(work, True)
    End Sub

    ' A step that fails shows a message box, which would wait for a click: this timer closes it.
    Private WithEvents closer As System.Windows.Forms.Timer

    Private Sub CloseMessageBoxes(sender As Object, e As EventArgs) Handles closer.Tick
        ' Closes every open form except the updater itself, so only dialogs that a step raises are
        ' dismissed.
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) TypeOf f IsNot Global.EvveDor.EvveDor).ToList()
            box.Close()
        Next
    End Sub

    ' The form with its folder set as Load sets it, and the private steps called as Load calls them.
    Private Function NewUpdater() As Global.EvveDor.EvveDor
        ' The timer is started before the form is created, so it is already running when a step
        ' raises a dialog; each call replaces the previous timer through WithEvents.
        closer = New System.Windows.Forms.Timer With {.Interval = 500, .Enabled = True}
        Dim form As New Global.EvveDor.EvveDor()
        ' Load never runs, so the package folder it would set is written directly.
        GetType(Global.EvveDor.EvveDor).GetField("myFolder", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, pkg)
        Return form
    End Function

    Private Shared Sub CallStep(form As Global.EvveDor.EvveDor, name As String, ParamArray args() As Object)
        GetType(Global.EvveDor.EvveDor).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Sub

    ' Packs the manifest and the named files into a zip and unpacks it the way Load does.
    Private Sub UnpackExtension(manifest As XElement, ParamArray files() As String)
        Dim zipName As String = Path.Combine(work, "ext.zip")
        Using zip As New Ionic.Zip.ZipFile()
            ' Each packed file's content is just its own name; only the manifest holds real XML.
            zip.AddEntry(Global.EvveDor.EvveDor.ExtManifestName, manifest.ToString())
            For Each name As String In files
                zip.AddEntry(name, name)
            Next
            zip.Save(zipName)
        End Using
        ' Extraction without a target folder writes into the current directory, hence the switch
        ' to the package folder.
        Directory.SetCurrentDirectory(pkg)
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(zipName)
            ' The updater and the zip library are left out as Load leaves them out, which the
            ' first test checks for EvveDor.exe.
            zip.ExtractSelectedEntries("name != EvveDor.exe AND name != Ionic.Zip.dll", Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
        End Using
    End Sub

    <Fact>
    Public Sub ExtensionFilesLandWhereTheManifestSays()
        ' The last file set's absolute destination names this variable, so setting it to a folder
        ' under the work folder checks that it is expanded.
        Environment.SetEnvironmentVariable("EVVEDOR_TEST_ABS", Path.Combine(work, "abs"))
        UnpackExtension(
            <manifest>
                <destinationRootSubdirectory>EXT</destinationRootSubdirectory>
                <fileSet><subDirectory>bin</subDirectory><file>AlneDex.dll</file></fileSet>
                <fileSet><file>web.config</file><file overwrite="false">keep.cfg</file></fileSet>
                <fileSet><subDirectory>bin</subDirectory><destinationAbsoluteDirectoryPath>%EVVEDOR_TEST_ABS%</destinationAbsoluteDirectoryPath><file>tool.txt</file></fileSet>
            </manifest>, "AlneDex.dll", "web.config", "keep.cfg", "tool.txt", "EvveDor.exe")
        Assert.False(File.Exists(pkg & "EvveDor.exe"))
        Directory.CreateDirectory(Path.Combine(install, "EXT"))
        ' A keep.cfg already in place and marked overwrite=false must keep its content through the
        ' copy.
        File.WriteAllText(Path.Combine(install, "EXT", "keep.cfg"), "site settings")

        CallStep(NewUpdater(), "CopyFiles", Global.EvveDor.EvveDor.ExtManifestName, install, New List(Of String))

        Assert.True(File.Exists(Path.Combine(install, "EXT", "bin", "AlneDex.dll")))
        Assert.True(File.Exists(Path.Combine(install, "EXT", "web.config")))
        Assert.Equal("site settings", File.ReadAllText(Path.Combine(install, "EXT", "keep.cfg")))
        ' tool.txt lands in the expanded absolute path and not under EXT/bin, so the absolute path
        ' takes precedence over the root and subdirectory.
        Assert.True(File.Exists(Path.Combine(work, "abs", "tool.txt")))
    End Sub

    ' Run orders may come out of order or with gaps, and a program may have no parameters.
    <Fact>
    Public Sub PostInstallProgramsAreListedInRunOrderWithTheirParameters()
        UnpackExtension(
            <manifest>
                <destinationRootSubdirectory>EXT</destinationRootSubdirectory>
                <fileSet>
                    <file runOrder="5" runParameters="-a -b">setup5.sh</file>
                    <file runOrder="1" runParameters="-first">setup1.sh</file>
                    <file>readme.txt</file>
                    <file runOrder="2" runParameters="-second">setup2.sh</file>
                    <file runOrder="3">setup3.sh</file>
                </fileSet>
            </manifest>, "setup5.sh", "setup1.sh", "readme.txt", "setup2.sh", "setup3.sh")
        Dim fileList As New List(Of String)

        CallStep(NewUpdater(), "CopyFiles", Global.EvveDor.EvveDor.ExtManifestName, install, fileList)

        Dim ext As String = Path.Combine(install, "EXT") & Path.DirectorySeparatorChar
        ' Entries follow runOrder 1, 2, 3, 5, and each is the path, a space, then the parameters.
        ' setup3.sh has no parameters, so its entry ends in a bare space, and readme.txt has no
        ' runOrder and is not listed.
        Assert.Equal({ext & "setup1.sh -first", ext & "setup2.sh -second", ext & "setup3.sh ", ext & "setup5.sh -a -b"}, fileList)
    End Sub

    ' Started by the main program (NOWAIT, install root): with no Windows service manager here, stopping
    ' IIS finds no service, and the patch copies its files and starts its post-install program.
    <Fact>
    Public Sub IntegratedPatchStartsItsPostInstallProgram()
        ' The manifest is saved straight into the package folder rather than zipped, since the
        ' process run below reads that folder as it stands.
        Call <manifest>
                 <destinationRootSubdirectory>EXT</destinationRootSubdirectory>
                 <fileSet><file runOrder="1" runParameters="-installed">setup.sh</file></fileSet>
             </manifest>.Save(pkg & Global.EvveDor.EvveDor.ExtManifestName)
        File.WriteAllText(pkg & "MMEXTVersion.xml", "<version>1.0.1.0</version>")
        ' The script writes its arguments to a file named after itself plus .ran, and the test
        ' polls for that file as proof that the script ran from the install folder.
        File.WriteAllText(pkg & "setup.sh", "#!/bin/sh" & vbLf & "echo ""$@"" > ""$0.ran""" & vbLf)
        Process.Start("chmod", "+x """ & pkg & "setup.sh""").WaitForExit()
        For Each name As String In {"EvveDor.exe", "DotNetZip.dll"}
            ' The built updater and its zip library are copied beside the package so that mono can
            ' run it from there.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), pkg & name)
        Next
        Directory.CreateDirectory(Path.Combine(install, "EXT"))

        Dim ran As String = Path.Combine(install, "EXT", "setup.sh.ran")
        Using p As Process = Process.Start(New ProcessStartInfo("mono", "EvveDor.exe NOWAIT """ & install & """") With {.WorkingDirectory = pkg, .UseShellExecute = False})
            Try
                Dim deadline As DateTime = DateTime.Now.AddSeconds(60)
                ' Polls for up to 60 seconds for the marker file; if it never appears, ReadAllText
                ' throws and the test fails.
                While Not File.Exists(ran) AndAlso DateTime.Now < deadline
                    Threading.Thread.Sleep(100)
                End While
                Assert.Equal("-installed", File.ReadAllText(ran).Trim())
            Finally
                ' The updater ends on its completion message, which waits for a click.
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub

    ' ConfigOnly: the site's web.config and the program's config get the redirect and keep their own.
    <Fact>
    Public Sub ConfigOnlyAddsTheRedirectAndKeepsTheOthers()
        Dim asm As XNamespace = "urn:schemas-microsoft-com:asm.v1"
        Directory.CreateDirectory(Path.Combine(install, "bin"))
        File.WriteAllText(Path.Combine(install, "bin", "MMWebAppConnector.exe"), "")
        Dim configs As String() = {Path.Combine(install, "web.config"), Path.Combine(install, "bin", "MMWebAppConnector.exe.config")}
        For Each config As String In configs
            Call <configuration><runtime><assemblyBinding xmlns="urn:schemas-microsoft-com:asm.v1">
                                              <dependentAssembly><assemblyIdentity name="Site.Plugin"/><bindingRedirect newVersion="2.0.0.0"/></dependentAssembly>
                                              <dependentAssembly><assemblyIdentity name="Newtonsoft.Json"/><bindingRedirect newVersion="11.0.0.0"/></dependentAssembly>
                                          </assemblyBinding></runtime></configuration>.Save(config)
        Next

        ' Both configs start with a redirect for another assembly and an older Newtonsoft.Json
        ' redirect. After the update, the other redirect must be kept and Newtonsoft.Json must
        ' point at 12.0.0.0.
        Global.EvveDor.SharedConfigEdits.DoConfigFileUpdates(install)

        For Each config As String In configs
            ' ToDictionary also fails if the old Newtonsoft.Json entry was kept beside the new one.
            Dim redirects = XElement.Load(config).Descendants(asm + "dependentAssembly").ToDictionary(
                Function(d) d.Element(asm + "assemblyIdentity").Attribute("name").Value, Function(d) d.Element(asm + "bindingRedirect").Attribute("newVersion").Value)
            Assert.Equal("2.0.0.0", redirects("Site.Plugin"))
            Assert.Equal("12.0.0.0", redirects("Newtonsoft.Json"))
        Next
    End Sub

End Class
