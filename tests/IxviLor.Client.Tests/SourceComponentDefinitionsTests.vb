' Checks how the source component and its designer dialogs cope with table definitions that do not
' match. Definitions for MIITEM, MIPO and MIPOD are loaded through a temp file, each naming an
' undefined lookup table. One test expects a local read that fails to leave the existing DataSet
' as it was. The other expects the compose and implicit-list dialogs to open on saved settings
' that name a detail no longer listed, and to give empty lookups for the undefined table.
Imports System.IO
Imports IxviLor.Client.MISourceComponent
Imports Xunit

''' <summary>
''' MIPO lists the detail MIPOD, and both name a lookup table, MIGONE, that has no definition.
''' </summary>
Public Class SourceComponentDefinitionsTests
    Implements IDisposable

    Private ReadOnly _tableDefs As String = Path.GetTempFileName()

    Public Sub New()
        Dim defs As New DataSet("TableDefs")
        ' Each table gets the key itemId, one index on it, and a foreign key to MIGONE, which has
        ' no definition of its own.
        For Each name As String In {"MIITEM", "MIPO", "MIPOD"}
            Dim def As DataTable = defs.Tables.Add(name)
            def.Columns.Add("COLUMN_NAME", GetType(String))
            def.Columns.Add("TYPE_NAME", GetType(String))
            def.Columns.Add("ATTRIBUTES", GetType(String))
            def.Rows.Add("itemId", "char", "K")
            def.ExtendedProperties("INDEXES") = "itemId"
            def.ExtendedProperties("FK_LIST") = "itemId@MIGONE"
        Next
        defs.Tables("MIPO").ExtendedProperties("EXPLICIT_LIST") = "MIPOD"
        defs.WriteXml(_tableDefs, XmlWriteMode.WriteSchema)
        IxviLor.TblDefManager.MITblDefManager.LoadFromXML(_tableDefs)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IxviLor.Globals.MISession.setCurrentSession(Nothing)
        File.Delete(_tableDefs)
    End Sub

    <Fact>
    Public Sub ReadThatTheSourceRefusesKeepsTheDataSet()
        IxviLor.Globals.MISession.setCurrentSession(New IxviLor.Globals.MISession("ACME", "bob", "secret", "ENG", "MILANG", aServerURL:="[LOCAL]"))
        Dim component As New MISourceComponent()
        component.ListCollection.Add(New MyStructureClass With {.TableName = "MIITEM", .PageSize = 25})
        component.CreateDesignerDS()
        ' OLD-1 marks the DataSet that the refused read must leave alone.
        component.DS.Tables("MIITEM").Rows.Add("OLD-1")

        ' The local read is expected to fail and fill ErrorTable, and DS must keep its old row
        ' instead of being replaced or cleared.
        component.CreateDataSet(silent:=True)

        Assert.NotEqual(0, component.ErrorTable.Rows.Count)
        Assert.Equal("OLD-1", component.DS.Tables("MIITEM").Rows(0)("itemId"))
    End Sub

    <Fact>
    Public Sub DesignerDialogsOpenOnSettingsTheDefinitionsNoLongerMatch()
        ' The saved settings still name MIPOOLD, a detail no longer in MIPO's explicit list.
        Dim settings As New MyColClass
        Dim po As New MyStructureClass With {.TableName = "MIPO"}
        ' The three per-detail lists are filled in step, with one entry each for MIPOD and
        ' MIPOOLD.
        For Each detail As String In {"MIPOD", "MIPOOLD"}
            po.ExplicitList.Add(New MyNameClass With {.MyName = detail})
            po.ExplicitIsReadOnly.Add(New MyReadOnlyClass)
            po.ExpImplicitList.Add(New MyNameClass With {.MyName = ""})
        Next
        settings.Add(po)

        ' Building and disposing the compose dialog is the whole check: it must not throw on the
        ' stale detail.
        Using compose As New AutoCompose(settings, False)
        End Using
        Using implicits As New AutoImplicit(settings)
            ' Lookups of the undefined MIGONE give empty entries for both the master and its
            ' detail.
            Assert.Empty(CType(implicits.SelectImp("MIPO"), Hashtable)("itemId@MIGONE"))
            Assert.Empty(CType(implicits.SelectExpImp("MIPOD"), Hashtable)("itemId@MIGONE"))
        End Using
    End Sub

End Class
