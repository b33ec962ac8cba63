Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit

Public Class EvveDorTests
    Implements IDisposable

    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "evvedor-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly pkg As String = Path.Combine(work, "pkg") & Path.DirectorySeparatorChar
    Private ReadOnly install As String = Path.Combine(work, "install")

    Public Sub New()
        Directory.CreateDirectory(pkg)
        Directory.CreateDirectory(install)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(work, True)
    End Sub

    ' A step that fails shows a message box, which would wait for a click: this timer closes it.
    Private WithEvents closer As System.Windows.Forms.Timer

    Private Sub CloseMessageBoxes(sender As Object, e As EventArgs) Handles closer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) TypeOf f IsNot Global.EvveDor.EvveDor).ToList()
            box.Close()
        Next
    End Sub

    ' The form with its folder set as Load sets it, and the private steps called as Load calls them.
    Private Function NewUpdater() As Global.EvveDor.EvveDor
        closer = New System.Windows.Forms.Timer With {.Interval = 500, .Enabled = True}
        Dim form As New Global.EvveDor.EvveDor()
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
            zip.AddEntry(Global.EvveDor.EvveDor.ExtManifestName, manifest.ToString())
            For Each name As String In files
                zip.AddEntry(name, name)
            Next
            zip.Save(zipName)
        End Using
        Directory.SetCurrentDirectory(pkg)
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(zipName)
            zip.ExtractSelectedEntries("name != EvveDor.exe AND name != Ionic.Zip.dll", Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
        End Using
    End Sub

    <Fact>
    Public Sub ExtensionFilesLandWhereTheManifestSays()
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
        File.WriteAllText(Path.Combine(install, "EXT", "keep.cfg"), "site settings")

        CallStep(NewUpdater(), "CopyFiles", Global.EvveDor.EvveDor.ExtManifestName, install, New List(Of String))

        Assert.True(File.Exists(Path.Combine(install, "EXT", "bin", "AlneDex.dll")))
        Assert.True(File.Exists(Path.Combine(install, "EXT", "web.config")))
        Assert.Equal("site settings", File.ReadAllText(Path.Combine(install, "EXT", "keep.cfg")))
        Assert.True(File.Exists(Path.Combine(work, "abs", "tool.txt")))
    End Sub

    <Fact>
    Public Sub PostInstallProgramsAreListedInRunOrderWithTheirParameters()
        UnpackExtension(
            <manifest>
                <destinationRootSubdirectory>EXT</destinationRootSubdirectory>
                <fileSet>
                    <file runOrder="1" runParameters="-first">setup1.sh</file>
                    <file>readme.txt</file>
                    <file runOrder="2" runParameters="-second">setup2.sh</file>
                </fileSet>
            </manifest>, "setup1.sh", "readme.txt", "setup2.sh")
        Dim fileList As New List(Of String)

        CallStep(NewUpdater(), "CopyFiles", Global.EvveDor.EvveDor.ExtManifestName, install, fileList)

        Dim ext As String = Path.Combine(install, "EXT") & Path.DirectorySeparatorChar
        Assert.Equal({ext & "setup1.sh -first", ext & "setup2.sh -second"}, fileList)
    End Sub

End Class
