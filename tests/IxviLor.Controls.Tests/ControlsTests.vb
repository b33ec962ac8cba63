Imports System.Data
Imports System.Globalization
Imports System.Windows.Forms
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MIUltraDataGrid
Imports IxviLor.Globals
Imports IxviLor.NetControlLibrary
Imports IxviLor.SharedGlobals
Imports IxviLor.TblDefManager
Imports Xunit

Public Class ControlsTests

    Public Sub New()
        Application.CurrentCulture = New CultureInfo("en-US")
        Threading.Thread.CurrentThread.CurrentCulture = Application.CurrentCulture
        MISession.setCurrentSession(New MISession("ACME", "USER1", "pw", "ENG", "MILANG", Nothing, "", Nothing))
        MIConfigManager.InitXml()
        MITblDefManager.SetCustomFieldDefs(Nothing)
    End Sub

    Private Shared Function Items() As DataSet
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("MIITEM")
        t.Columns.Add("itemId", GetType(String))
        t.Columns.Add("descr", GetType(String))
        t.Columns.Add("qty", GetType(Decimal))
        t.Columns.Add("extra", GetType(Decimal))
        t.Rows.Add("A100", "Hex bolt", 10D, 0D)
        t.Rows.Add("A200", "Bolt cutter", 2D, 5D)
        t.Rows.Add("B300", "O'Brien washer", 7D, 0D)
        t.Rows.Add("C400", "Carriage bolt", 1D, 0D)
        Return ds
    End Function

    Private Shared Function Col(column As String) As DataGridCtl
        Return New DataGridCtl("MIITEM", column, "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "")
    End Function

    <Fact>
    Public Sub MIUltraDataGridShowsTheRowsOfItsTable()
        Using f As New Form, grid As New MIUltraDataGrid
            f.Controls.Add(grid)
            f.Show()
            grid.SetContext(Items(), "MIITEM", {Col("itemId"), Col("descr"), Col("qty")})
            Application.DoEvents()
            Assert.Equal(4, grid.Rows.Count)
            Assert.Equal("Bolt cutter", CStr(grid.Rows(1).Cells("descr").Value))
        End Using
    End Sub

    <Fact>
    Public Sub MIUltraDataGridAddsATablesCustomFieldsAsColumns()
        Dim flds As New DataTable("MIFLDS")
        flds.Columns.Add("tblLoc", GetType(Integer))
        flds.Columns.Add("fldId", GetType(Integer))
        flds.Columns.Add("type", GetType(Integer))
        flds.Columns.Add("label", GetType(String))
        flds.Columns.Add("dispOrd", GetType(Integer))
        flds.Columns.Add("decimal", GetType(Integer))
        flds.Rows.Add(gCustFldTables.MIITEM, 7, gCustomFieldTypes.gNumeric, "Weight", 1, 2)
        flds.Rows.Add(gCustFldTables.MISUPL, 8, gCustomFieldTypes.gText, "Region", 1, DBNull.Value)
        MITblDefManager.SetCustomFieldDefs(flds)
        Dim ds As DataSet = Items()
        ds.Tables("MIITEM").Columns.Add("custFld7", GetType(Decimal))
        Using f As New Form, grid As New MIUltraDataGrid
            f.Controls.Add(grid)
            f.Show()
            grid.SetContext(ds, "MIITEM", {Col("itemId")})
            Dim custom As DataGridCtl = grid.ColDefs.Single(Function(c) c.ColumnName.StartsWith("custFld"))
            Assert.Equal("custFld7", custom.ColumnName)
            Assert.Equal("2", custom.DecimalPrecisionFld)
            Assert.Equal(2, grid.ColDefs.Length)
        End Using
    End Sub

    Private Shared Function Criteria(field As String, type As String, op As String, text As String) As MIQuery.FilterCriteria
        Return New MIQuery.FilterCriteria With {.fieldName = field, .fieldValue = field, .fieldType = type, .opCompareType = "Value", .opValue = op, .testText = text}
    End Function

    Private Shared Function Logic(word As String, type As String) As MIQuery.FilterCriteria
        Return New MIQuery.FilterCriteria With {.displayCriteria = word, .queryCriteria = word, .fieldType = type}
    End Function

    <Fact>
    Public Sub QueryEngineBuildsAFilterThatSelectsTheMatchingRows()
        Dim engine As New MIQuery.MIQueryEngine("MIITEM", Nothing) With {.forDSExpression = True}
        Dim contains As MIQuery.FilterCriteria = Criteria("descr", "String", "Contains", " bolt ")
        Dim sum As MIQuery.FilterCriteria = Criteria("qty", "Numeric", ">", "6")
        sum.extraLeftSideMathCriteria.Add(New MIQuery.MathCriteria With {.OperatorValue = "+", .FieldValue = "extra"})
        Dim name As MIQuery.FilterCriteria = Criteria("descr", "String", "=", "O'Brien washer")
        For Each c In {contains, sum, name}
            Assert.True(engine.SetQueryFilter(c))
        Next
        engine.SetCriteriaList(New List(Of MIQuery.FilterCriteria) From {Logic("(", "OPENPAREN"), contains, Logic("AND", "LOGIC"), sum, Logic(")", "CLOSEPAREN"), Logic("OR", "LOGIC"), name})

        Dim filter As String = engine.ConstructFilter()
        Assert.Equal("( [descr] LIKE '%bolt%' AND [qty] + [extra] > 6 ) OR [descr] = 'O''Brien washer'", filter)
        Dim found = Items().Tables("MIITEM").Select(filter, "itemId").Select(Function(r) CStr(r("itemId")))
        Assert.Equal({"A100", "A200", "B300"}, found.ToArray())

        ' The saved query (MIQueryBuilder's export) gives the same filter when read back.
        Dim doc As New Xml.XmlDocument
        Dim parts As Xml.XmlElement = doc.CreateElement("filterParts")
        doc.AppendChild(parts)
        For Each c As MIQuery.FilterCriteria In engine.GetCriteriaList()
            c.ToXml(doc, parts)
        Next
        Dim reread As New MIQuery.MIQueryEngine("MIITEM", Nothing)
        For Each node As Xml.XmlNode In parts.ChildNodes
            Dim c As New MIQuery.FilterCriteria
            c.FromXml(node)
            reread.GetCriteriaList().Add(c)
        Next
        Assert.Equal(filter, reread.ConstructFilter())
        Assert.Equal("extra", CType(reread.GetCriteriaList()(3), MIQuery.FilterCriteria).extraLeftSideMathCriteria.Single().FieldValue)
    End Sub

    <Fact>
    Public Sub QueryEngineRejectsAValueThatDoesNotFitTheField()
        Dim engine As New MIQuery.MIQueryEngine("MIITEM", Nothing)
        Dim raised As Boolean = False
        AddHandler engine.InvalidQuery, Sub() raised = True
        Assert.False(engine.SetQueryFilter(Criteria("qty", "Numeric", ">", "many")))
        Assert.True(raised)
    End Sub

    <Fact>
    Public Sub QueryEngineLeavesTheCurrentUserForLaterUnlessAskedToCalculate()
        Dim user As New MIQuery.FilterCriteria With {.fieldValue = "userId", .fieldType = "String", .opCompareType = "CurrentUser", .opValue = "="}
        Dim engine As New MIQuery.MIQueryEngine("MIITEM", Nothing, "O'Neil")
        engine.SetQueryFilter(user)
        engine.GetCriteriaList().Add(user)
        Assert.Equal("[userId] = 'O''Neil'", engine.ReplacePlaceHolders(engine.ConstructFilter()))
        engine.calculateImmediate = True
        engine.SetQueryFilter(user)
        Assert.Equal("[userId] = 'USER1'", engine.ConstructFilter())
    End Sub

    <Fact>
    Public Sub FindToolbarJoinsTheFinderFilterAndShowsTheFindBox()
        Using f As New Form, grid As New MIUltraDataGrid, bar As New FindToolbar
            f.Controls.Add(grid)
            f.Controls.Add(bar)
            f.Show()
            grid.SetContext(Items(), "MIITEM", {Col("itemId")})
            bar.SetContext(grid, "qty > 0", True, False, True, False, True, False, True, True, False, "itemId <> 'B300'")
            Assert.Equal("(qty > 0) AND (itemId <> 'B300')", bar.GetFilter("MIITEM"))
            Assert.Equal("MIITEM", bar.TableName)
            Dim findBar As ToolStrip = bar.Controls.OfType(Of ToolStrip)().Single(Function(s) s.Name = "FindToolBar")
            Assert.True(findBar.Visible)
            Assert.True(findBar.Items("FindComboBox").Visible)
            bar.Count = 45
            Assert.Equal(3, bar.GetPageCount(20))
        End Using
    End Sub

End Class
