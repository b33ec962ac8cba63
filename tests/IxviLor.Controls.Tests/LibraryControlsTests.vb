' Drives library controls on real forms and checks what they show. A finder must preselect the row
' that matches its initial value. A custom-fields panel must build the row for a table's custom
' field and dispose it when its context is set again. A process check's polling status must flip
' once it is disposed. The finder test loads MIBORD's definitions through MITblDefManager before
' building the in-memory table, so the definitions and the data must agree on the table and key
' names.
Imports System.Data
Imports System.Windows.Forms
Imports IxviLor.Client.MIUltraDataGrid
Imports IxviLor.Globals
Imports IxviLor.TblDefManager
Imports Xunit

Partial Public Class ControlsTests

    ''' <summary>MIBORD's field definitions: its three key fields.</summary>
    Private Shared Sub LoadRoutingDefs()
        ' The definitions are written with their schema to a temporary file because LoadFromXML
        ' takes a file path; the file is deleted as soon as it has been loaded.
        Dim defs As New DataSet("TableDefs")
        Dim def As DataTable = defs.Tables.Add("MIBORD")
        For Each c In {"COLUMN_NAME", "TYPE_NAME", "LENGTH", "SCALE", "ATTRIBUTES", "IXVILOR_NAME", "NULLABLE", "MASK", "PRESENTS_LIST", "PRESENTS_VALUES"}
            def.Columns.Add(c)
        Next
        For Each field In {"bomItem", "bomRev", "opCode"}
            ' Each key field is a char column of length 20, scale 0, attribute "K" and NULLABLE
            ' "0", with its own name as IXVILOR_NAME. Only seven values are given, so MASK,
            ' PRESENTS_LIST and PRESENTS_VALUES stay null.
            def.Rows.Add(field, "char", "20", "0", "K", field, "0")
        Next
        Dim file As String = IO.Path.GetTempFileName()
        defs.WriteXml(file, XmlWriteMode.WriteSchema)
        MITblDefManager.LoadFromXML(file)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub FinderPreselectsTheRowOfItsInitialValues()
        LoadItemDefs()
        Dim ds As DataSet = Items()
        ds.Tables("MIITEM").PrimaryKey = {ds.Tables("MIITEM").Columns("itemId")}
        ' A filter expression as the initial value, with a numeric return field.
        Dim info As New IxviLor.ClientGlobals.ClassInfoFinder With {.FinderDataTable = "MIITEM", .DisplayFields = {"itemId", "qty"}, .ReturnFields = {"qty"}}
        ' The expected row is A200, the item whose descr matches the filter, even though the
        ' return field is qty and not the key.
        Using finder As New IxviLor.Finder("descr = 'Bolt cutter'", info, ds)
            finder.Show()
            Assert.Equal("A200", CStr(Find(Of MIUltraDataGrid)(finder, "MiUltraDataGrid1").ActiveRow.Cells("itemId").Value))
        End Using

        ' The routing table: item, revision and operation.
        LoadRoutingDefs()
        ds = New DataSet
        Dim t As DataTable = ds.Tables.Add("MIBORD")
        For Each c In {"bomItem", "bomRev", "opCode"}
            t.Columns.Add(c, GetType(String))
        Next
        ' The three rows share P1, and two also share B. A finder matching only the first one or
        ' two key values would land on an earlier row instead of B/20.
        t.PrimaryKey = {t.Columns(0), t.Columns(1), t.Columns(2)}
        t.Rows.Add("P1", "A", "10")
        t.Rows.Add("P1", "B", "10")
        t.Rows.Add("P1", "B", "20")
        info = New IxviLor.ClientGlobals.ClassInfoFinder With {.FinderDataTable = "MIBORD", .DisplayFields = {"bomItem", "bomRev", "opCode"}}
        ' The initial value is given as an array of key values in key order.
        Using finder As New IxviLor.Finder({"P1", "B", "20"}, info, ds)
            finder.Show()
            Dim row = Find(Of MIUltraDataGrid)(finder, "MiUltraDataGrid1").ActiveRow
            Assert.Equal({"B", "20"}, {CStr(row.Cells("bomRev").Value), CStr(row.Cells("opCode").Value)})
        End Using
    End Sub

    <Fact>
    Public Sub CustomFieldsPanelShowsATablesFieldsAndDisposesTheOldOnes()
        Dim flds As New DataTable("MIFLDS")
        For Each c In {"tblLoc", "fldId", "type"}
            flds.Columns.Add(c, GetType(Integer))
        Next
        flds.Columns.Add("label", GetType(String))
        flds.Columns.Add("mask", GetType(String))
        ' One text custom field, number 7, on MIITEM with a null mask. The data table gets the
        ' matching custFld7 column.
        flds.Rows.Add(gCustFldTables.MIITEM, 7, gCustomFieldTypes.gText, "Colour", DBNull.Value)
        MITblDefManager.SetCustomFieldDefs(flds)
        Dim ds As DataSet = Items()
        ds.Tables("MIITEM").Columns.Add("custFld7", GetType(String))
        ' MISUPL has no custom fields, so the first context set below builds no field rows.
        ds.Tables.Add("MISUPL")
        Using closer As System.Windows.Forms.Timer = BoxCloser(), f As New Form, fields As New MICustomFieldsPanel
            f.Controls.Add(fields)
            f.Show()
            Dim source = SourceOf(ds, "MIITEM")
            ' A table with no custom fields, then one with a text field that has no mask.
            fields.SetContext(source, "MISUPL")
            fields.SetContext(source, "MIITEM")
            ' Single() fails if anything from the MISUPL context was left in MainPanel alongside
            ' the MIITEM row.
            Dim row As Control = Find(Of Panel)(fields, "MainPanel").Controls.Cast(Of Control).Single()
            Assert.Single(row.Controls.OfType(Of Infragistics.Win.UltraWinEditors.UltraTextEditor))
            ' Setting the same context again rebuilds the rows, and the earlier row control must
            ' end up disposed, not just detached.
            fields.SetContext(source, "MIITEM")
            Assert.True(row.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ProcessCheckStopsPollingWhenDisposed()
        Using closer As System.Windows.Forms.Timer = BoxCloser()
            ' The check's timer is already running right after construction; TimerStatus reports
            ' it as the string "True" or "False".
            Dim check As New ProcessCheck(New IxviLor.Client.MISourceComponent.MISourceComponent, "Import", "", 60000)
            Assert.Equal("True", check.TimerStatus)
            check.Dispose()
            Assert.Equal("False", check.TimerStatus)
        End Using
    End Sub

End Class
