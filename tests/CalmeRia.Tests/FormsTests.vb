Imports System.Globalization
Imports System.Windows.Forms
Imports CalmeRia
Imports IxviLor.Client.MIEditControl
Imports IxviLor.Globals
Imports Xunit

''' <summary>006's dialogs open on the Infragistics stand-in: a finder, and an options panel with its editors.</summary>
Public Class FormsTests

    <Fact>
    Public Sub VendorFinderAndOptionsPanelOpen()
        Application.CurrentCulture = New CultureInfo("en-US")
        Threading.Thread.CurrentThread.CurrentCulture = Application.CurrentCulture
        MISession.setCurrentSession(New MISession("ACME", "USER1", "pw", "ENG", "MILANG", Nothing, "", Nothing))
        IxviLor.ClientGlobals.MIConfigManager.InitXml()
        Dim options As New DataTable("MIOPTN")
        options.Columns.Add("acctModule", GetType(Integer))
        options.Columns.Add("optXml")
        options.Rows.Add(gAcctModules.None, "")
        Dim optionsRow As CurrencyManager = CType(New BindingContext().Item(options), CurrencyManager)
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

End Class
