Imports System.Globalization
Imports System.Windows.Forms
Imports CalmeRia
Imports IxviLor.Client.MIEditControl
Imports IxviLor.Globals
Imports Xunit

''' <summary>006's dialogs open on the Infragistics stand-in: a finder, and options panels with their editors.</summary>
Public Class FormsTests

    ''' <summary>Opens a session and returns the options row that a panel edits.</summary>
    Private Shared Function NewOptionsRow(acctModule As gAcctModules, optXml As String) As CurrencyManager
        Application.CurrentCulture = New CultureInfo("en-US")
        Threading.Thread.CurrentThread.CurrentCulture = Application.CurrentCulture
        MISession.setCurrentSession(New MISession("ACME", "USER1", "pw", "ENG", "MILANG", Nothing, "", Nothing))
        IxviLor.ClientGlobals.MIConfigManager.InitXml()
        Dim options As New DataTable("MIOPTN")
        options.Columns.Add("acctModule", GetType(Integer))
        options.Columns.Add("optXml")
        options.Rows.Add(acctModule, optXml)
        Return CType(New BindingContext().Item(options), CurrencyManager)
    End Function

    <Fact>
    Public Sub VendorFinderAndOptionsPanelOpen()
        Dim optionsRow As CurrencyManager = NewOptionsRow(gAcctModules.None, "")
        Try
            Using finder As New MIAccountingVendorFinder, host As New Form, panel As New MIAccountingOptions(Nothing, optionsRow)
                Dim findType As Control = finder.Controls.Find("findType", True).Single()
                ' Without a connector (none is had without its licence) Load picks "All" and closes the finder.
                finder.Show()
                Assert.Equal("All", CType(findType, Infragistics.Win.UltraWinEditors.UltraComboEditor).Value)
                Assert.False(finder.Visible)
                host.Controls.Add(panel)
                host.Show()
                Assert.Equal(5, panel.Controls.OfType(Of MIEditControl)().Count(Function(c) c.Visible))
            End Using
        Finally
            MISession.setCurrentSession(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub PeachtreeOptionsPanelShowsThePrecisionStoredInItsRow()
        Dim optionsRow As CurrencyManager = NewOptionsRow(gAcctModules.FORTEG5, "<options><glTotalDec>4</glTotalDec><glQtyDec>3</glQtyDec><glUnitDec>0</glUnitDec></options>")
        ' The options the program runs on hold no precision; the panel edits the row it is given.
        Dim loaded As DataTable = CType(optionsRow.List, DataView).Table.Clone()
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
