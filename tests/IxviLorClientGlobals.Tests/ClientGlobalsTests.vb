' Checks shared client helpers against in-memory state. These cover the error and e-mail dialogs,
' driven through their named controls, and licence checks against a session set by NewSession.
' They also cover user configuration written to XML and read back, numeric formats that depend on
' options and the cost permission, app.config editing, file-extension checks and resource text
' substitution. The constructor fixes en-US culture and clears the session along with
' MIConfigManager's UserConfig, Options and HomeCCD. Each test therefore starts from defaults and
' the English texts the assertions compare against.
Imports System.Data
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.ClientGlobals
Imports IxviLor.Globals
Imports Xunit

Public Class ClientGlobalsTests

    Public Sub New()
        ' The resources are English (ResENG): the forms pick them by Application.CurrentCulture,
        ' the formats follow the thread's culture.
        Application.CurrentCulture = New CultureInfo("en-US")
        Threading.Thread.CurrentThread.CurrentCulture = Application.CurrentCulture
        ' With no session, CheckLicense returns False, as the licence test relies on before it
        ' calls NewSession.
        MISession.setCurrentSession(Nothing)
        MIConfigManager.UserConfig = Nothing
        MIConfigManager.Options = Nothing
        MIConfigManager.HomeCCD = Nothing
    End Sub

    Private Shared Function NewSession(Optional licenses As ArrayList = Nothing, Optional perms() As Boolean = Nothing) As MISession
        ' Omitted licences and permissions are passed on as Nothing.
        Dim session As New MISession("ACME", "USER1", "pw", "ENG", "MILANG", perms, "", licenses)
        MISession.setCurrentSession(session)
        Return session
    End Function

    <Fact>
    Public Sub MIShowErrorsListsEveryRowOfTheErrorTable()
        Dim errors As New IxviLor.Server.MIError
        errors.InsertErrRow(gErrLevels.gWarning, "MIITEM", "Item", "A100", "Item A100 has no cost.")
        ' The second row is the severe one, with extra arguments 0 and "Delete failed".
        errors.InsertErrRow(gErrLevels.gSevere, "MIITEM", "Item", "B200", "Item B200 is in use.", 0, "Delete failed")
        Using dlg As New MIShowErrors(errors.errTable, "Import")
            dlg.Show()
            ' Pending messages are processed after Show so the dialog has finished loading its
            ' grid before the rows are read.
            Application.DoEvents()
            Dim grid = CType(dlg.Controls("ErrorsGrid"), UltraGrid)
            Assert.True(grid.Visible)
            Assert.False(dlg.Controls("errorText").Visible)
            ' Rows appear in the order they were inserted.
            Assert.Equal(2, grid.Rows.Count)
            Assert.Equal("Item A100 has no cost.", grid.Rows(0).Cells("ERRMSG").Text)
            Assert.Equal("Item B200 is in use.", grid.Rows(1).Cells("ERRMSG").Text)
            ' The most severe row sets the title; the detail columns wait for Details >>.
            Assert.Equal(gErrLevels.gSevere, dlg.highestPriority)
            ' The title is the caption passed in, "Import", followed by " Error".
            Assert.Equal("Import Error", dlg.Text)
            Assert.Equal("Message", grid.DisplayLayout.Bands(0).Columns("ERRMSG").Header.Caption)
            Assert.True(grid.DisplayLayout.Bands(0).Columns("EXCEPTION_MSG").Hidden)
            ' One click on Details shows the hidden detail columns and switches the button text to
            ' "Details <<".
            CType(dlg.Controls("btnDetails"), Button).PerformClick()
            Assert.False(grid.DisplayLayout.Bands(0).Columns("EXCEPTION_MSG").Hidden)
            Assert.Equal("Details <<", dlg.Controls("btnDetails").Text)
        End Using
    End Sub

    <Fact>
    Public Sub MIEmailFormReturnsItsFieldsOnSendAndTheGivenValuesOnCancel()
        Dim attachments As New ArrayList From {"/tmp/po1.pdf"}
        ' The body is given with <br>, which the text box shows as a line break. On Send it comes
        ' back with <br> again.
        Using form As New MIEmailForm("a@example.com", "cc@example.com", "", "PO 1", "Hello<br>World", attachments, False)
            form.Show()
            Assert.Equal("Hello" & vbCrLf & "World", form.Controls("txtBody").Text)
            form.Controls("txtTo").Text = "b@example.com"
            form.Controls("txtSubject").Text = "PO 1 revised"
            CType(form.Controls("chkReadReceipt"), CheckBox).Checked = True
            CType(form.Controls("BtnSend"), Button).PerformClick()
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.Equal("b@example.com", form.emailTo)
            Assert.Equal("PO 1 revised", form.emailSubject)
            Assert.Equal("Hello<br>World", form.emailBody)
            ' The read receipt is returned as the string "True", not a Boolean.
            Assert.Equal("True", form.emailReadReceipt)
            Assert.Equal({"/tmp/po1.pdf"}, form.attachments.ToArray())
        End Using
        ' On Cancel the values given to the constructor are returned, and the edit to txtTo is
        ' discarded.
        Using form As New MIEmailForm("a@example.com", "cc@example.com", "", "PO 1", "Hello<br>World", attachments, False)
            form.Show()
            form.Controls("txtTo").Text = "b@example.com"
            CType(form.Controls("btnCancel"), Button).PerformClick()
            Assert.Equal(DialogResult.Cancel, form.DialogResult)
            Assert.Equal("a@example.com", form.emailTo)
            Assert.Equal("Hello<br>World", form.emailBody)
        End Using
    End Sub

    <Fact>
    Public Sub CheckLicenseRefusesALicenceTheSessionLacksOrHasLetExpire()
        Assert.False(MIPermissions.CheckLicense(gLicenseTypes.BinTracking, False))
        ' BinTracking is valid until today, while SLT expired yesterday.
        NewSession(New ArrayList From {New LicenseInfo(gLicenseTypes.BinTracking, False, 5, Date.Today),
                                       New LicenseInfo(gLicenseTypes.SLT, True, 5, Date.Today.AddDays(-1))})
        Assert.True(MIPermissions.CheckLicense(gLicenseTypes.BinTracking, False))
        ' Neither licence is in the session's list, so both checks return False.
        Assert.False(MIPermissions.CheckLicense(MIPermissions.Permissions.LotTracking, False))
        Assert.False(MIPermissions.CheckLicense(MIPermissions.Permissions.EXTLicense, False))
        ' CheckLicense2 returns Nothing for a valid licence and a message otherwise. Its texts
        ' differ for an expired licence and one the session does not have.
        Assert.Null(MIPermissions.CheckLicense2(gLicenseTypes.BinTracking))
        Assert.Equal("Your 21 license has expired.", MIPermissions.CheckLicense2(gLicenseTypes.SLT))
        Assert.Equal("This requires a 28 license.", MIPermissions.CheckLicense2(gLicenseTypes.EXT))
    End Sub

    <Fact>
    Public Sub MIConfigManagerWritesAUserOptionAndReadsItBackFromItsXml()
        Dim saved As String = Nothing
        ' The handler keeps the XML from each save, and SetPageSize triggers a save.
        Dim save As MIConfigManager.SaveUserConfigTriggerEventHandler = Sub() saved = MIConfigManager.UserConfig.OuterXml
        AddHandler MIConfigManager.SaveUserConfigTrigger, save
        Try
            MIConfigManager.InitXml()
            ' Without a pageSize entry in the XML, the page size falls back to 25.
            Assert.Equal(25, MIConfigManager.GetPageSize())
            MIConfigManager.SetPageSize(50)
            Assert.Contains("<pageSize>50</pageSize>", saved)
            MIConfigManager.InitXml(saved)
            Assert.Equal(50, MIConfigManager.GetPageSize())
            ' Removing the setting also fires the save, so the reloaded XML no longer has pageSize
            ' and reads back the default of 25.
            MIConfigManager.RemoveUserConfigSetting("pageSize")
            MIConfigManager.InitXml(saved)
            Assert.Equal(25, MIConfigManager.GetPageSize())
        Finally
            RemoveHandler MIConfigManager.SaveUserConfigTrigger, save
        End Try
    End Sub

    <Fact>
    Public Sub UILayoutInfoSavesAFormLayoutAndRestoresIt()
        NewSession()
        MIConfigManager.InitXml()
        Dim layout As New UILayoutInfo()
        Using frm As New Form With {.Name = "frmItems", .StartPosition = FormStartPosition.Manual}
            frm.SetBounds(30, 40, 500, 400)
            layout.SetFormLayoutInfo(frm)
        End Using
        ' Save writes into MIConfigManager.UserConfig. Reloading from its OuterXml shows the
        ' layout survives a round trip through XML text.
        layout.Save()

        MIConfigManager.InitXml(MIConfigManager.UserConfig.OuterXml)
        layout = New UILayoutInfo()
        ' A manual start position keeps the restored location from being overridden when the form
        ' is placed.
        Using frm As New Form With {.Name = "frmItems", .StartPosition = FormStartPosition.Manual}
            layout.GetFormLayoutInfo(frm)
            Assert.Equal(New Rectangle(30, 40, 500, 400), frm.Bounds)
        End Using
    End Sub

    <Fact>
    Public Sub GetNumericFormatsGroupsDigitsAndHidesMoneyWithoutTheCostPermission()
        Dim options As New DataTable
        options.Columns.Add("mdec", GetType(Integer))
        options.Rows.Add(3)
        ' The options row sets mdec to 3. The "mdec" format then shows three decimals ($12.500),
        ' while format "2" shows two (1,234,567.50).
        MIConfigManager.Options = options.Rows(0)
        Dim fmt As String = Nothing, mask As String = Nothing

        MIUtils.GetNumericFormats("2", fmt, mask, False)
        Assert.Equal("-nnnnnnnnnnn.nn", mask)
        Assert.Equal("1,234,567.50", MIUtils.FormatValue("2", 1234567.5))

        ' The 90 permissions all start False, so money values are masked as a dollar sign and
        ' fourteen asterisks.
        Dim perms(89) As Boolean
        NewSession(Nothing, perms)
        Assert.Equal("$" & New String("*"c, 14), MIUtils.FormatValue("mdec", 12.5))
        ' The permission is set after the session is created, and the next format expects costs to
        ' be shown.
        perms(IxviLor.Globals.gPermissions.ShowCosts) = True
        MIUtils.GetNumericFormats("mdec", fmt, mask, False)
        Assert.Equal("{LOC}$-nnnnnnnnnnn.nnn", mask)
        Assert.Equal("$12.500", MIUtils.FormatValue("mdec", 12.5))
    End Sub

    <Fact>
    Public Sub MIAppSettingsAddsASettingToAMissingFileOrOneWithoutAppSettings()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "appsettings-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            Dim bare As String = IO.Path.Combine(dir, "bare.config")
            IO.File.WriteAllText(bare, "<configuration><startup/></configuration>")
            ' The first file does not exist and the second has no appSettings section. Each gets
            ' the setting, which is read back as "50" through a fresh instance.
            For Each config As String In {IO.Path.Combine(dir, "new.config"), bare}
                Call New MIAppSettings(config).SetAppsetting("PageSize", "50")
                Assert.Equal("50", New MIAppSettings(config).GetAppSetting("PageSize"))
            Next
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub IsValidFileRefusesAPathWithAnotherExtension()
        Assert.True(MIUtils.IsValidFile("C:\Reports\po1.pdf", "pdf", False))
        ' A mismatched extension raises FormatException instead of returning False.
        Assert.Throws(Of FormatException)(Function() MIUtils.IsValidFile("C:\Reports\po1.exe", "pdf", False))
    End Sub

    <Fact>
    Public Sub MessageReplaceFillsThePlaceholdersOfAResourceText()
        ' The English resources come from the assembly that holds MIUtils. The two values fill the
        ' text's placeholders in order.
        Dim rm As New System.Resources.ResourceManager("IxviLor.ClientGlobals.ResENG", GetType(MIUtils).Assembly)
        Assert.Equal("Error: Database version (6.3.0.0) is wrong. The program is expecting database version (6.4.7.5).",
                     MIUtils.MessageReplace(rm, "IxviLorLogin.BadVersion", {"6.3.0.0", "6.4.7.5"}))
    End Sub

End Class
