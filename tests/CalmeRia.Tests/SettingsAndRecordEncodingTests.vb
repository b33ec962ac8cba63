' Tests connector code that runs without an accounting system: per-org configuration settings, and
' the encoding of account values into a record byte buffer. The constructor points the shared app
' settings at a fresh temporary config file. Dispose restores the previous settings, clears the
' session and options, and deletes the file, so saved settings never reach the real config. UseOrg
' switches the current session to a given org with a single licence.
Imports CalmeRia
Imports IxviLor.ClientGlobals
Imports IxviLor.Globals
Imports Xunit

''' <summary>Intacct's per-org settings and Simply's record encoding, which need no accounting system.</summary>
Public Class SettingsAndRecordEncodingTests
    Implements IDisposable

    Private ReadOnly _config As String = IO.Path.GetTempFileName()
    ''' <summary>
    ''' Captured before the constructor swaps in the temporary settings, so that Dispose can put the
    ''' original back.
    ''' </summary>
    Private ReadOnly _settings As MIAppSettings = MIConfigManager.AppSettings

    Public Sub New()
        IO.File.WriteAllText(_config, "<configuration><appSettings/></configuration>")
        MIConfigManager.AppSettings = New MIAppSettings(_config)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MISession.setCurrentSession(Nothing)
        MIConfigManager.Options = Nothing
        MIConfigManager.AppSettings = _settings
        IO.File.Delete(_config)
    End Sub

    Private Shared Sub UseOrg(org As String, Optional licence As gLicenseTypes = gLicenseTypes.AcctIntacct)
        MISession.setCurrentSession(New MISession(org, "USER1", "pw", "ENG", "MILANG", Nothing, "",
                                                  New ArrayList From {New LicenseInfo(licence, False, 5, Date.Today)}))
    End Sub

    <Fact>
    Public Sub OrgSettingsKeepOrgsWhoseIdsOverlap()
        UseOrg("ORG1")
        MIIntacctInterface.SaveConfigSetting("IntacctLocationId", MIIntacctInterface.BuildConfigSetting("100"))
        ' ORG is a prefix of ORG1. The value saved under ORG1 must not be found for ORG, and
        ' saving ORG's own value must not overwrite ORG1's, as the final check shows.
        UseOrg("ORG")
        Assert.Equal("", MIIntacctInterface.ParseConfigSetting("IntacctLocationId"))
        MIIntacctInterface.SaveConfigSetting("IntacctLocationId", MIIntacctInterface.BuildConfigSetting("200"))
        Assert.Equal("200", MIIntacctInterface.ParseConfigSetting("IntacctLocationId"))
        UseOrg("ORG1")
        Assert.Equal("100", MIIntacctInterface.ParseConfigSetting("IntacctLocationId"))
    End Sub

    <Fact>
    Public Sub SimplyAccountNumbersKeepTheirValueAndRange()
        UseOrg("ACME", gLicenseTypes.AcctSimply)
        Dim options As New DataTable("MIOPTN")
        options.Columns.Add("optXml")
        MIConfigManager.Options = options.Rows.Add("")
        Dim simply As New LorsaNix
        Dim buf(3999) As Byte
        ' Numeric columns arrive as Decimal.
        simply.SetBufValue("tAccount", "lId", buf, 15005000D)
        simply.SetBufValue("tAccount", "nAcctClass", buf, 6D)
        ' The Decimal written in comes back as a value that converts to the same integer and
        ' short, so neither field loses or rescales it.
        Assert.Equal(15005000, CInt(simply.GetBufValue("tAccount", "lId", buf)))
        Assert.Equal(6S, CShort(simply.GetBufValue("tAccount", "nAcctClass", buf)))
        ' Account 19995 is stored as 19995000: it lies in the 1000s (assets), not the 2000s.
        Assert.Equal("Cash", simply.GetAccountTypeDisplayName(19995000, "A"c, 1))
    End Sub

End Class
