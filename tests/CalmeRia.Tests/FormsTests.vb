Imports System.Globalization
Imports System.Reflection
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

    ''' <summary>Peachtree's application and item exporter, late-bound by the finder: Export writes one stock item and one assembly.</summary>
    Public Class PeachtreeItemExporter
        Private _file As String
        Public Function CreateExporter(type As Short) As Object
            Return Me
        End Function
        Public Sub ClearExportFieldList()
        End Sub
        Public Sub AddToExportFieldList(field As Integer)
        End Sub
        Public Sub SetFileType(type As Integer)
        End Sub
        Public Sub SetFilename(file As String)
            _file = file
        End Sub
        Public Sub SetFilterValue(field As Integer, kind As Integer, fromValue As String, toValue As String)
        End Sub
        Public Sub Export()
            IO.File.WriteAllText(_file, "<PAW_Items><PAW_Item><ID>BOLT</ID><Class_Description>Stock item</Class_Description></PAW_Item>" &
                                        "<PAW_Item><ID>FRAME</ID><Class_Description>Assembly</Class_Description></PAW_Item></PAW_Items>")
        End Sub
    End Class

    ''' <summary>The Peachtree finder in pick mode, noting the items it would add instead of adding them.</summary>
    Private Class PeachtreeImportFinder
        Inherits MISPTItemFinder
        Public ReadOnly Added As New List(Of String)
        Public Sub New()
            MyBase.New(MIAccountingItemFinder.FinderMODE.fmPickItems)
            ' The connector's own constructor needs the key service: only its base part is built, and it exports through the stand-in.
            Dim peachtree = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(MISPTInterface)), MISPTInterface)
            GetType(MIAccountingInterface).GetConstructor(Type.EmptyTypes).Invoke(peachtree, Nothing)
            GetType(MISPTInterface).GetField("PeachtreeInstance", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(peachtree, New PeachtreeItemExporter())
            acctXfc = peachtree
            ' The finder's texts are found by its own assembly, not by this one.
            rmLocal = New Resources.ResourceManager("CalmeRia.SPTResENG", GetType(MISPTItemFinder).Assembly)
        End Sub
        Protected Overrides Function AddSBMItem(itemName As String, fullName As String, itemType As gItemType, descr As String, reorderLevel As Double, ByRef ignoreErrors As Boolean, Optional track As gItemTrack = gItemTrack.NONE) As Boolean
            Added.Add(itemName)
            Return True
        End Function
    End Class

    <Fact>
    Public Sub PeachtreeImportRangeAddsEachItemOnce()
        Dim options As DataTable = CType(NewOptionsRow(gAcctModules.None, "").List, DataView).Table
        options.Columns.Add("lotTrackSw", GetType(Boolean), "false")
        IxviLor.ClientGlobals.MIConfigManager.Options = options.Rows(0)
        ' The finder's data components have no server here and say so in message boxes, which the timer closes.
        Using closer As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
            AddHandler closer.Tick, Sub()
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                            box.Close()
                                        Next
                                    End Sub
            Try
                Using finder As New PeachtreeImportFinder
                    GetType(MISPTItemFinder).GetMethod("ImportRange", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(finder, Nothing)
                    ' The stock pass and the assembly pass read the same export: each item is added by one of them.
                    Assert.Equal({"BOLT", "FRAME"}, finder.Added)
                End Using
            Finally
                IxviLor.ClientGlobals.MIConfigManager.Options = Nothing
                MISession.setCurrentSession(Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>Peachtree's application as the company list sees it: the companies under a data folder are its subfolders.</summary>
    Public Class PeachtreeCompanyList
        Public Property DataPath As String
        Public Function GetCompanyInfoList(path As String) As List(Of IO.DirectoryInfo)
            Return New IO.DirectoryInfo(path).GetDirectories().ToList()
        End Function
    End Class

    <Fact>
    Public Sub PeachtreeBrowseCompaniesListsTheChosenFolder()
        NewOptionsRow(gAcctModules.None, "")
        Dim root As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim dataFolder As String = IO.Directory.CreateDirectory(IO.Path.Combine(root, "Data", "Other Co")).Parent.FullName
        Dim chosen As String = IO.Directory.CreateDirectory(IO.Path.Combine(root, "Chosen", "Bolt Works")).Parent.FullName
        Dim peachtree = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(MISPTInterface)), MISPTInterface)
        GetType(MIAccountingInterface).GetConstructor(Type.EmptyTypes).Invoke(peachtree, Nothing)
        GetType(MISPTInterface).GetField("PeachtreeInstance", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(peachtree, New PeachtreeCompanyList With {.DataPath = dataFolder})
        peachtree.rmLocal = New Resources.ResourceManager("CalmeRia.SPTResENG", GetType(MISPTInterface).Assembly)
        ' The timer closes the not-found message and, in the folder dialog, picks the chosen folder and presses OK.
        Using picker As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
            AddHandler picker.Tick, Sub()
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).ToList()
                                            Dim tree As Control = box.Controls.Cast(Of Control)().FirstOrDefault(Function(c) TypeOf c Is TreeView)
                                            If tree Is Nothing Then
                                                box.Close()
                                            Else
                                                CType(tree.GetType().GetField("parentDialog", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tree), FolderBrowserDialog).SelectedPath = chosen
                                                box.AcceptButton.PerformClick()
                                            End If
                                        Next
                                    End Sub
            Try
                Assert.Equal({"Bolt Works"}, peachtree.BrowseCompanies().Cast(Of String)())
            Finally
                MISession.setCurrentSession(Nothing)
                IO.Directory.Delete(root, True)
            End Try
        End Using
    End Sub

End Class
