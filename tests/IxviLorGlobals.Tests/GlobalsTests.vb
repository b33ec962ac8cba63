' Tests of IxviLor.Globals: settings kept in a machine-wide XML file, the process manager's job
' tracking and id counter, SQL Server version naming, and per-thread sessions. The settings test
' makes its calls in a new AppDomain so that MISettings starts afresh. It sends the results back
' through that domain's data slots and then puts the machine's own config file back.
Imports System.IO
Imports System.Xml.Linq
Imports IxviLor.Globals
Imports Xunit

Public Class GlobalsTests

    ''' <summary>Runs in an application domain of its own, where MISettings starts afresh.</summary>
    Private Shared Sub SetReadAndRemoveOnAFirstRun()
        MISettings.SetValue(MISettings.SettingName.Value98, "first")
        MISettings.SetValue(MISettings.SettingName.Value98, "second")
        ' The callback runs in the other domain, so its results come back through SetData. This
        ' read follows two writes, so it shows that the later value replaces the earlier one.
        AppDomain.CurrentDomain.SetData("read", MISettings.GetValue(MISettings.SettingName.Value98))
        ' The file is read before RemoveSetting, so the saved text still holds Value98.
        AppDomain.CurrentDomain.SetData("saved", File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "MIConfig", "MIConfig_6.4.xml")))
        MISettings.RemoveSetting(MISettings.SettingName.Value98)
        AppDomain.CurrentDomain.SetData("removed", MISettings.GetValue(MISettings.SettingName.Value98))
    End Sub

    <Fact>
    Public Sub MISettingsWritesASettingToTheConfigFileItCreatesAndReadsItBack()
        ' The run that finds no MIConfig_6.4.xml creates it; the file of this machine is put back.
        Dim configPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "MIConfig", "MIConfig_6.4.xml")
        ' The machine's file is kept as raw bytes so that Finally can write it back unchanged;
        ' Nothing means there was no file to restore.
        Dim kept As Byte() = If(File.Exists(configPath), File.ReadAllBytes(configPath), Nothing)
        File.Delete(configPath)
        ' Passing the current setup information lets the new domain load the same assemblies and
        ' run the shared callback.
        Dim firstRun As AppDomain = AppDomain.CreateDomain("FirstRun", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            firstRun.DoCallBack(AddressOf SetReadAndRemoveOnAFirstRun)
            Assert.Equal("second", firstRun.GetData("read"))
            Dim saved = XDocument.Parse(CStr(firstRun.GetData("saved"))).Descendants("Setting").Single(Function(s) s.Element("name").Value = "Value98")
            Assert.Equal("second", saved.Element("value").Value)
            ' The lastUpdated text ends with the value that was overwritten, here "first".
            Assert.EndsWith("previous value: first", saved.Element("lastUpdated").Value)
            Assert.Null(firstRun.GetData("removed"))
        Finally
            AppDomain.Unload(firstRun)
            ' A file is written back only if one existed before; otherwise the file created by the
            ' run stays in place.
            If kept IsNot Nothing Then File.WriteAllBytes(configPath, kept)
        End Try
    End Sub

    <Fact>
    Public Sub MIProcessManagerTracksAJobUntilItIsCanceled()
        Assert.True(MIProcessManager.AddName("Test|Job1"))
        ' A second AddName for a name already tracked returns False.
        Assert.False(MIProcessManager.AddName("Test|Job1"))
        Threading.Thread.Sleep(1)
        Assert.True(MIProcessManager.UpdateStatus("Test|Job1", 40, "Loading"))
        Assert.Equal({"Loading", "40"}, MIProcessManager.GetInfoAndPercents("Test|Job1"))
        Assert.True(MIProcessManager.SetProcessCanceled("Test|Job1"))
        Threading.Thread.Sleep(1)
        ' Once the job is canceled, updates are refused and the info lookup returns Nothing.
        Assert.False(MIProcessManager.UpdateStatus("Test|Job1", 50, "Still loading"))
        Assert.Null(MIProcessManager.GetInfoAndPercents("Test|Job1"))
    End Sub

    <Fact>
    Public Sub MIProcessManagerGetNextIdCarriesIntoANewDigit()
        Dim id = "AB09"
        ' The id is changed in place. "09" becomes "10" within the length limit of 6, and "99"
        ' grows to "100" within 3. "ABC" has no digits, so the call returns False and the id stays
        ' as it was.
        Assert.True(MIProcessManager.GetNextId(id, 6))
        Assert.Equal("AB10", id)
        id = "99"
        Assert.True(MIProcessManager.GetNextId(id, 3))
        Assert.Equal("100", id)
        id = "ABC"
        Assert.False(MIProcessManager.GetNextId(id, 6))
        Assert.Equal("ABC", id)
    End Sub

    <Fact>
    Public Sub SqlServerVersionsNamesTheServerFromItsProductVersion()
        Assert.Equal("SQL Server 2019", SqlServerVersions.GetVersion("15.0.2000.5").Name)
        ' The minor part counts: 10.50 names 2008 R2, not 2008.
        Assert.Equal("SQL Server 2008 R2", SqlServerVersions.GetVersion("10.50.1600.1").Name)
        ' Unrecognised text returns the shared UndefinedVersion instance itself.
        Assert.Same(SqlServerVersions.UndefinedVersion, SqlServerVersions.GetVersion("unknown"))
        Assert.Equal("SQL Server 2016", SqlServerVersions.GetVersion(852).Name)
    End Sub

    <Fact>
    Public Sub MISessionIsKeptPerThread()
        Dim session As New MISession("ORG1", "U1", "", "ENG", "MILANG")
        MISession.setCurrentSession(session)
        Dim other As Object = session
        ' The other thread reads its own session slot. `other` starts as the session, so Nothing
        ' proves the read ran and found none.
        Dim t As New Threading.Thread(Sub() other = MISession.getCurrentSession())
        t.Start()
        t.Join()
        Assert.Same(session, MISession.getCurrentSession())
        Assert.Null(other)
        ' The session is cleared so later tests on this thread don't inherit it.
        MISession.setCurrentSession(Nothing)
    End Sub
End Class
