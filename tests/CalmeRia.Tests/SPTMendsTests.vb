Imports System.Globalization
Imports System.Windows.Forms
Imports CalmeRia
Imports IxviLor.Globals
Imports Xunit

''' <summary>The Peachtree (Sage 50 US) screens that run without the accounting program.</summary>
Public Class SPTMendsTests

    <Fact>
    Public Sub OptionsPanelShowsThePrecisionStoredInItsRow()
        Application.CurrentCulture = New CultureInfo("en-US")
        Threading.Thread.CurrentThread.CurrentCulture = Application.CurrentCulture
        MISession.setCurrentSession(New MISession("ACME", "USER1", "pw", "ENG", "MILANG", Nothing, "", Nothing))
        IxviLor.ClientGlobals.MIConfigManager.InitXml()
        Dim options As New DataTable("MIOPTN")
        options.Columns.Add("acctModule", GetType(Integer))
        options.Columns.Add("optXml")
        options.Rows.Add(gAcctModules.FORTEG5, "<options><glTotalDec>4</glTotalDec><glQtyDec>3</glQtyDec><glUnitDec>0</glUnitDec></options>")
        Dim optionsRow As CurrencyManager = CType(New BindingContext().Item(options), CurrencyManager)
        ' The options the program runs on hold no precision; the panel edits the row it is given.
        Dim loaded As DataTable = options.Clone()
        IxviLor.ClientGlobals.MIConfigManager.Options = loaded.Rows.Add(gAcctModules.None, "<options/>")
        Try
            Using panel As New MISPTOptions(Nothing, optionsRow)
                Dim precision = Function(name As String) CType(panel.Controls.Find(name, True).Single(), ComboBox).SelectedIndex
                Assert.Equal(4, precision("glTotalDec"))
                Assert.Equal(3, precision("glQtyDec"))
                Assert.Equal(0, precision("glUnitDec"))
            End Using
        Finally
            IxviLor.ClientGlobals.MIConfigManager.Options = Nothing
            MISession.setCurrentSession(Nothing)
        End Try
    End Sub

End Class
