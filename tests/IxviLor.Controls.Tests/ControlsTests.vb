' Drives the client's controls on real forms, under a fixed en-US culture and a session with no
' server: the grid, its find toolbar, the finder, the query engine and builder, the check-box
' grid, the edit control, the permissions tree and the pivot grid. Shared helpers build a four-row
' MIITEM DataSet, grid column definitions, table definitions loaded through a temp file, and a
' source component that holds a given DataSet without reading. Tests that may raise message boxes
' run a timer that closes them and can count them, so a refusal can be asserted. Each test
' instance reruns the constructor, resetting culture, session, configuration and custom fields.
Imports System.Data
Imports System.Globalization
Imports System.Windows.Forms
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MIEditControl
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.Client.MIUltraDataGrid
Imports IxviLor.Globals
Imports IxviLor.NetControlLibrary
Imports IxviLor.SharedGlobals
Imports IxviLor.TblDefManager
Imports Xunit

Public Class ControlsTests

    Public Sub New()
        ' Fixing the culture makes numbers, dates typed as text and built filters come out the
        ' same on any machine.
        Application.CurrentCulture = New CultureInfo("en-US")
        Threading.Thread.CurrentThread.CurrentCulture = Application.CurrentCulture
        ' A session with no server URL; the pivot test replaces it with one that carries a
        ' 128-entry Boolean array.
        MISession.setCurrentSession(New MISession("ACME", "USER1", "pw", "ENG", "MILANG", Nothing, "", Nothing))
        MIConfigManager.InitXml()
        ' Clears custom field definitions, which the custom-field test sets on the shared manager,
        ' so they do not carry into other tests.
        MITblDefManager.SetCustomFieldDefs(Nothing)
    End Sub

    Private Shared Function Items() As DataSet
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("MIITEM")
        t.Columns.Add("itemId", GetType(String))
        t.Columns.Add("descr", GetType(String))
        t.Columns.Add("qty", GetType(Decimal))
        t.Columns.Add("extra", GetType(Decimal))
        ' Only A200 has a nonzero extra, so qty plus extra differs from qty on that row alone;
        ' B300's apostrophe exercises quoting.
        t.Rows.Add("A100", "Hex bolt", 10D, 0D)
        t.Rows.Add("A200", "Bolt cutter", 2D, 5D)
        t.Rows.Add("B300", "O'Brien washer", 7D, 0D)
        t.Rows.Add("C400", "Carriage bolt", 1D, 0D)
        Return ds
    End Function

    Private Shared Function Col(column As String) As DataGridCtl
        ' Only the table and column are set; the rest of the column definition is empty or
        ' Nothing.
        Return New DataGridCtl("MIITEM", column, "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "")
    End Function

    <Fact>
    Public Sub MIUltraDataGridShowsTheRowsOfItsTable()
        Using f As New Form, grid As New MIUltraDataGrid
            f.Controls.Add(grid)
            f.Show()
            ' Columns are listed as qty, itemId, descr; the grid is expected to show them in that
            ' order and to hide extra, which is not listed.
            grid.SetContext(Items(), "MIITEM", {Col("qty"), Col("itemId"), Col("descr")})
            ' DoEvents lets the grid finish its layout before its columns are read.
            Application.DoEvents()
            Assert.Equal({"qty", "itemId", "descr"}, VisibleColumns(grid))
            Assert.True(grid.DisplayLayout.Bands(0).Columns("extra").Hidden)
        End Using
    End Sub

    Private Shared Function VisibleColumns(grid As MIUltraDataGrid) As String()
        ' Visible columns of the top band, sorted by header position and given by key.
        Return grid.DisplayLayout.Bands(0).Columns.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridColumn)().Where(Function(c) Not c.Hidden).OrderBy(Function(c) c.Header.VisiblePosition).Select(Function(c) c.Key).ToArray()
    End Function

    <Fact>
    Public Sub MIUltraDataGridRestoresTheColumnOrderTheUserSaved()
        ' The second form and grid below repeat these names; the test expects the second grid to
        ' come up with the layout the first one kept.
        Using f As New Form With {.Name = "ItemsForm"}, grid As New MIUltraDataGrid With {.Name = "ItemsGrid"}
            f.Controls.Add(grid)
            f.Show()
            grid.SetContext(Items(), "MIITEM", {Col("itemId"), Col("descr"), Col("qty")})
            ' The user drags qty to the first place; the grid saves its layout.
            Dim view As DataGridView = grid.Controls.OfType(Of DataGridView)().Single()
            ' The move is made on the inner DataGridView, as a user's drag would be.
            view.Columns("qty").DisplayIndex = view.Columns("itemId").DisplayIndex
            Application.DoEvents()
            Assert.Equal({"itemId", "qty", "descr"}, VisibleColumns(grid))
        End Using
        Using f As New Form With {.Name = "ItemsForm"}, grid As New MIUltraDataGrid With {.Name = "ItemsGrid"}
            f.Controls.Add(grid)
            f.Show()
            grid.SetContext(Items(), "MIITEM", {Col("itemId"), Col("descr"), Col("qty")})
            Application.DoEvents()
            Assert.Equal({"itemId", "qty", "descr"}, VisibleColumns(grid))
        End Using
    End Sub

    <Fact>
    Public Sub MIUltraDataGridAddsATablesCustomFieldsAsColumns()
        ' Custom field definitions: one numeric field with two decimals for MIITEM and one text
        ' field for another table, which the MIITEM grid must ignore.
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
        ' The data carries the field's column, named custFld plus the field number.
        ds.Tables("MIITEM").Columns.Add("custFld7", GetType(Decimal))
        Using f As New Form, grid As New MIUltraDataGrid
            f.Controls.Add(grid)
            f.Show()
            grid.SetContext(ds, "MIITEM", {Col("itemId")})
            Dim custom As DataGridCtl = grid.ColDefs.Single(Function(c) c.ColumnName.StartsWith("custFld"))
            Assert.Equal("custFld7", custom.ColumnName)
            Assert.Equal("2", custom.DecimalPrecisionFld)
            ' Two definitions in all: the listed itemId and the added custom field.
            Assert.Equal(2, grid.ColDefs.Length)
        End Using
    End Sub

    <Fact>
    Public Sub MIUltraDataGridStoresTheDatePickedInItsDateStringField()
        LoadItemDefs()
        Dim ds As DataSet = Items()
        Dim t As DataTable = ds.Tables("MIITEM")
        t.Columns.Add("shipDate", GetType(String))
        ' shipDate holds its date as text in yyyyMMdd form.
        t.Rows(0)("shipDate") = "20240105"
        ' The timer closes any message box raised while the cell is edited.
        Using closer As System.Windows.Forms.Timer = BoxCloser(), f As New Form, grid As New MIUltraDataGrid
            f.Controls.Add(grid)
            f.Show()
            grid.SetContext(ds, "MIITEM", {Col("itemId"), Col("shipDate")})
            Dim view As DataGridView = grid.Controls.OfType(Of DataGridView)().Single()
            ' The user shows the date column through the column chooser, picks 3 February 2024 in it
            ' and leaves the cell.
            grid.DisplayLayout.Bands(0).Columns("shipDate_dateunbound").Hidden = False
            ' The date column is an unbound column named after the text field plus _dateunbound,
            ' for a field marked D in its definition.
            grid.ActiveCell = grid.Rows(0).Cells("shipDate_dateunbound")
            grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            ' The edit goes through the inner view's editing control; under the en-US culture the
            ' text is read month first.
            view.EditingControl.Text = "2/3/2024"
            grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
            ' Leaving the cell writes the picked date back into the text field as yyyyMMdd.
            Assert.Equal("20240203", t.Rows(0)("shipDate"))
        End Using
    End Sub

    Private Shared Function Criteria(field As String, type As String, op As String, text As String) As MIQuery.FilterCriteria
        ' fieldValue repeats the field name, and the compare type Value tests against the literal
        ' testText rather than another field or the current user.
        Return New MIQuery.FilterCriteria With {.fieldName = field, .fieldValue = field, .fieldType = type, .opCompareType = "Value", .opValue = op, .testText = text}
    End Function

    Private Shared Function Logic(word As String, type As String) As MIQuery.FilterCriteria
        ' Parentheses and connectives are criteria too, carrying only their text and a type such
        ' as OPENPAREN or LOGIC.
        Return New MIQuery.FilterCriteria With {.displayCriteria = word, .queryCriteria = word, .fieldType = type}
    End Function

    <Fact>
    Public Sub QueryEngineBuildsAFilterThatSelectsTheMatchingRows()
        ' forDSExpression asks for DataTable expression syntax, and the built filter is then run
        ' through Select.
        Dim engine As New MIQuery.MIQueryEngine("MIITEM", Nothing) With {.forDSExpression = True}
        Dim contains As MIQuery.FilterCriteria = Criteria("descr", "String", "Contains", " bolt ")
        Dim sum As MIQuery.FilterCriteria = Criteria("qty", "Numeric", ">", "6")
        ' The extra field is added to qty on the left side, so the condition reads qty + extra >
        ' 6.
        sum.extraLeftSideMathCriteria.Add(New MIQuery.MathCriteria With {.OperatorValue = "+", .FieldValue = "extra"})
        Dim name As MIQuery.FilterCriteria = Criteria("descr", "String", "=", "O'Brien washer")
        For Each c In {contains, sum, name}
            ' SetQueryFilter checks each leaf and builds its part; each of the three must return
            ' True.
            Assert.True(engine.SetQueryFilter(c))
        Next
        ' The list fixes the grouping: (contains AND sum) OR name.
        engine.SetCriteriaList(New List(Of MIQuery.FilterCriteria) From {Logic("(", "OPENPAREN"), contains, Logic("AND", "LOGIC"), sum, Logic(")", "CLOSEPAREN"), Logic("OR", "LOGIC"), name})

        Dim filter As String = engine.ConstructFilter()
        ' The padded text is trimmed to bolt, and the apostrophe in the name is doubled.
        Assert.Equal("( [descr] LIKE '%bolt%' AND [qty] + [extra] > 6 ) OR [descr] = 'O''Brien washer'", filter)
        Dim found = Items().Tables("MIITEM").Select(filter, "itemId").Select(Function(r) CStr(r("itemId")))
        ' A100: Hex bolt contains bolt and 10 + 0 > 6. A200: Bolt cutter matches, as LIKE is not
        ' case sensitive by default, and 2 + 5 = 7 > 6. B300 matches by name. C400 contains bolt,
        ' but 1 + 0 is not over 6.
        Assert.Equal({"A100", "A200", "B300"}, found.ToArray())

        ' The saved query (MIQueryBuilder's export) gives the same filter when read back.
        Dim doc As New Xml.XmlDocument
        Dim parts As Xml.XmlElement = doc.CreateElement("filterParts")
        doc.AppendChild(parts)
        ' Every criterion, connectives included, writes itself as a child of filterParts.
        For Each c As MIQuery.FilterCriteria In engine.GetCriteriaList()
            c.ToXml(doc, parts)
        Next
        ' The second engine gets no SetQueryFilter calls, so its filter must come from what
        ' FromXml restores.
        Dim reread As New MIQuery.MIQueryEngine("MIITEM", Nothing)
        For Each node As Xml.XmlNode In parts.ChildNodes
            Dim c As New MIQuery.FilterCriteria
            c.FromXml(node)
            reread.GetCriteriaList().Add(c)
        Next
        Assert.Equal(filter, reread.ConstructFilter())
        ' Index 3 is the qty condition, after the open parenthesis, contains and AND; its added
        ' field must survive the round trip.
        Assert.Equal("extra", CType(reread.GetCriteriaList()(3), MIQuery.FilterCriteria).extraLeftSideMathCriteria.Single().FieldValue)
    End Sub

    <Fact>
    Public Sub QueryEngineRejectsAValueThatDoesNotFitTheField()
        Dim engine As New MIQuery.MIQueryEngine("MIITEM", Nothing)
        Dim raised As Boolean = False
        AddHandler engine.InvalidQuery, Sub() raised = True
        ' "many" cannot be read as a number, so the engine refuses it and raises InvalidQuery.
        Assert.False(engine.SetQueryFilter(Criteria("qty", "Numeric", ">", "many")))
        Assert.True(raised)
    End Sub

    <Fact>
    Public Sub QueryEngineLeavesTheCurrentUserForLaterUnlessAskedToCalculate()
        Dim user As New MIQuery.FilterCriteria With {.fieldValue = "userId", .fieldType = "String", .opCompareType = "CurrentUser", .opValue = "="}
        ' The third argument is the name that fills a current-user placeholder; its apostrophe
        ' checks quoting.
        Dim engine As New MIQuery.MIQueryEngine("MIITEM", Nothing, "O'Neil")
        engine.SetQueryFilter(user)
        engine.GetCriteriaList().Add(user)
        ' Without calculateImmediate the built filter holds a placeholder, and ReplacePlaceHolders
        ' fills it with the engine's name, quote doubled.
        Assert.Equal("[userId] = 'O''Neil'", engine.ReplacePlaceHolders(engine.ConstructFilter()))
        engine.calculateImmediate = True
        ' SetQueryFilter is run again after the switch; this time the session's user, USER1, goes
        ' straight into the filter.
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
            ' The first string is the base filter and the last the finder's filter; the Boolean
            ' flags choose toolbar parts, the find box among them.
            bar.SetContext(grid, "qty > 0", True, False, True, False, True, False, True, True, False, "itemId <> 'B300'")
            ' GetFilter wraps each part in parentheses and joins them with AND.
            Assert.Equal("(qty > 0) AND (itemId <> 'B300')", bar.GetFilter("MIITEM"))
            Assert.Equal("MIITEM", bar.TableName)
            Dim findBar As ToolStrip = bar.Controls.OfType(Of ToolStrip)().Single(Function(s) s.Name = "FindToolBar")
            Assert.True(findBar.Visible)
            Assert.True(findBar.Items("FindComboBox").Visible)
            bar.Count = 45
            ' 45 rows at 20 a page is 20, 20 and 5, so 3 pages.
            Assert.Equal(3, bar.GetPageCount(20))
        End Using
    End Sub

    ''' <summary>MIITEM's field definitions (names shown to the user, types, the key).</summary>
    Private Shared Sub LoadItemDefs()
        Dim defs As New DataSet("TableDefs")
        Dim def As DataTable = defs.Tables.Add("MIITEM")
        ' Definition columns; the rows below fill the first seven, leaving the mask and
        ' presents-list columns empty.
        For Each c In {"COLUMN_NAME", "TYPE_NAME", "LENGTH", "SCALE", "ATTRIBUTES", "IXVILOR_NAME", "NULLABLE", "MASK", "PRESENTS_LIST", "PRESENTS_VALUES"}
            def.Columns.Add(c)
        Next
        ' ATTRIBUTES: K marks the key and D the text-stored date field shipDate; IXVILOR_NAME
        ' holds the name shown to the user.
        def.Rows.Add("itemId", "char", "20", "0", "K", "Item", "0")
        def.Rows.Add("descr", "char", "60", "0", "", "Description", "1")
        def.Rows.Add("qty", "numeric", "18", "4", "", "Stock Qty", "1")
        def.Rows.Add("extra", "numeric", "18", "4", "H", "Extra", "1")
        def.Rows.Add("shipDate", "char", "8", "0", "D", "Ship Date", "1")
        def.ExtendedProperties("DESCRIPTION") = "Items"
        ' An order's cost in functional currency and, marked "X", in the source currency.
        Dim order As DataTable = def.Clone()
        order.TableName = "MIORDR"
        defs.Tables.Add(order)
        order.Rows.Add("cost", "numeric", "18", "4", "", "Cost", "1")
        order.Rows.Add("srcCost", "numeric", "18", "4", "X", "Source Cost", "1")
        Dim file As String = IO.Path.GetTempFileName()
        defs.WriteXml(file, XmlWriteMode.WriteSchema)
        MITblDefManager.LoadFromXML(file)
        ' The file is removed as soon as the manager has loaded it.
        IO.File.Delete(file)
    End Sub

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        ' Searches all descendants; Single throws unless exactly one control has the name.
        Return CType(parent.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Closes, and counts, the message boxes that open: the source component's (with no
    ''' application server here) and the forms' own.</summary>
    Private Shared Function BoxCloser(Optional counted As Action = Nothing) As System.Windows.Forms.Timer
        ' A Windows Forms timer ticks on the UI thread, so it fires only while messages are
        ' pumped, including inside a modal box's own loop, which is how it reaches a box that
        ' blocks the test.
        Dim closer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    ' ToList takes a snapshot, since closing a box removes it from
                                    ' OpenForms during the loop; only forms whose type name
                                    ' contains MessageBox are closed, each counted once.
                                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                                        counted?.Invoke()
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        Return closer
    End Function

    Private Shared Function SourceOf(ds As DataSet, table As String) As MISourceComponent
        ' The component gets a fresh list with one table plus the caller's DataSet, so it has data
        ' without any server read.
        Dim source As New MISourceComponent With {.ListCollection = New MyColClass}
        source.ListCollection.Add(New MyStructureClass With {.TableName = table})
        source.DS = ds
        Return source
    End Function

    <Fact>
    Public Sub FinderShowsTheCallersRowsFindsByKeyAndReturnsTheSelectedKey()
        LoadItemDefs()
        Dim ds As DataSet = Items()
        ' itemId becomes the primary key; the finder's found value is expected to be that key.
        ds.Tables("MIITEM").PrimaryKey = {ds.Tables("MIITEM").Columns("itemId")}
        Dim info As New IxviLor.ClientGlobals.ClassInfoFinder With {.FinderDataTable = "MIITEM", .DisplayFields = {"itemId", "descr"}}
        Using finder As New IxviLor.Finder("", info, ds)
            finder.Show()
            Application.DoEvents()
            Dim grid As MIUltraDataGrid = Find(Of MIUltraDataGrid)(finder, "MiUltraDataGrid1")
            Assert.Equal(4, grid.Rows.Count)
            Dim selectButton As Button = Find(Of Button)(finder, "btnSelect")
            ' The select button must lie fully inside its parent, and that parent must fill the
            ' finder's client area.
            Assert.True(selectButton.Parent.ClientRectangle.Contains(selectButton.Bounds))
            Assert.Equal(finder.ClientSize, selectButton.Parent.Size)

            ' Typing "A" in the find box and clicking Find narrows the rows to the keys starting with A.
            Dim bar As ToolStrip = Find(Of ToolStrip)(finder, "FindToolBar")
            bar.Items("FindComboBox").Text = "A"
            bar.Items("FindButton").PerformClick()
            Assert.Equal({"A100", "A200"}, grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow)().Select(Function(r) CStr(r.Cells("itemId").Value)))

            ' After the narrowing, row 1 is A200.
            grid.ActiveRow = grid.Rows(1)
            selectButton.PerformClick()
            Assert.Equal(DialogResult.OK, finder.DialogResult)
            ' FoundValue is an array holding the selected row's key.
            Assert.Equal({"A200"}, finder.FoundValue)
        End Using
    End Sub

    <Fact>
    Public Sub QueryBuilderBuildsTheFilterOfTheCriteriaAddedAndRefusesNone()
        LoadItemDefs()
        ' The list is thread-static: the program's UI thread has it, the test's thread gets its own.
        ContextManager.ManagedForms = New ArrayList
        Dim shown As Integer = 0
        ' shown counts every box the timer closes, so a refusal shows as exactly one more.
        Using closer As System.Windows.Forms.Timer = BoxCloser(Sub() shown += 1)
            Dim source As MISourceComponent = SourceOf(Items(), "MIITEM")
            Using qb As New GallaLio.MIQueryBuilder("MIITEM")
                qb.SetContext(source, "MIITEM", Nothing, "Filter", True, Nothing, True)
                qb.Show()
                ' Nothing added yet: Done says why and leaves the builder open.
                Dim before As Integer = shown
                Find(Of Button)(qb, "btnDone").PerformClick()
                ' Done with no criteria must show one box and leave DialogResult short of OK.
                Assert.Equal(before + 1, shown)
                Assert.NotEqual(DialogResult.OK, qb.DialogResult)

                Dim field As Infragistics.Win.UltraWinEditors.UltraComboEditor = Find(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(qb, "cmbFieldName")
                ' The field chosen decides which controls are used: text fields take
                ' cmbStringOperator and testValue, numbers cmbNumOperator and testNumValue.
                field.Value = "descr"
                Find(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(qb, "cmbStringOperator").Value = "Contains"
                Find(Of Control)(qb, "testValue").Text = "bolt"
                Find(Of Button)(qb, "btnAdd").PerformClick()
                ' AND goes between the two conditions, which gives "... AND [qty] > 5".
                Find(Of Button)(qb, "btnAND").PerformClick()
                field.Value = "qty"
                Find(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(qb, "cmbNumOperator").Value = ">"
                Find(Of Infragistics.Win.UltraWinEditors.UltraNumericEditor)(qb, "testNumValue").Value = 5
                Find(Of Button)(qb, "btnAdd").PerformClick()
                Find(Of Button)(qb, "btnDone").PerformClick()

                Assert.Equal(DialogResult.OK, qb.DialogResult)
                Assert.Equal("[descr] LIKE '%bolt%' AND [qty] > 5", qb.queryString)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub QueryBuilderRefusesTwoDateConditionsWithNoConnectiveBetween()
        LoadItemDefs()
        ContextManager.ManagedForms = New ArrayList
        Dim shown As Integer = 0
        Using closer As System.Windows.Forms.Timer = BoxCloser(Sub() shown += 1)
            Dim source As MISourceComponent = SourceOf(Items(), "MIITEM")
            ' An ISO date: text marked "D" in its definition.
            source.DS.Tables("MIITEM").Columns.Add("shipDate", GetType(String))
            Using qb As New GallaLio.MIQueryBuilder("MIITEM")
                qb.SetContext(source, "MIITEM", Nothing, "Filter", True, Nothing, True)
                qb.Show()
                Find(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(qb, "cmbFieldName").Value = "shipDate"
                Find(Of Infragistics.Win.UltraWinEditors.UltraComboEditor)(qb, "cmbNumOperator").Value = ">"
                ' The date field takes the numeric operator list and its value from datePicker.
                Find(Of Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)(qb, "datePicker").Value = New Date(2026, 1, 5)
                Find(Of Button)(qb, "btnAdd").PerformClick()
                ' Adding the same condition twice leaves two date conditions with no connective
                ' between them, which Done must refuse.
                Find(Of Button)(qb, "btnAdd").PerformClick()
                Dim before As Integer = shown
                Find(Of Button)(qb, "btnDone").PerformClick()
                Assert.Equal(before + 1, shown)
                Assert.NotEqual(DialogResult.OK, qb.DialogResult)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub QueryBuilderLooksUpASavedReportFilterWithoutAddingToTheUserConfig()
        ' Finds the Sales report's node under the user configuration's report settings.
        Dim reports As Xml.XmlElement = MIConfigManager.GetUserConfigSubNode("reports", MIConfigManager.GetUserConfigSettingNode("reportParamSettings"))
        Dim report As Xml.XmlElement = MIConfigManager.GetUserConfigNamedSubNode("Sales", "report", reports)
        ' No saved filter info exists for fromDate, so the lookup returns Nothing.
        Assert.Null(GallaLio.MIQueryBuilder.ReportFilterInfoNode("Sales", "fromDate"))
        ' The lookup must not have created a parameters node under the report.
        Assert.Null(report("parameters"))
    End Sub

    <Fact>
    Public Sub EditControlConvertersShowAnUnsetValueAsEmptyTextAndTakeText()
        Dim info As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(IxviLor.Client.MIEditControl.ClassInfo))
        Dim finder As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(IxviLor.Client.MIEditControl.ClassInfoFinder))
        ' A Nothing value converts to empty text for both edit-control info types.
        Assert.Equal("", info.ConvertTo(Nothing, GetType(String)))
        Assert.Equal("", finder.ConvertTo(Nothing, GetType(String)))
        Assert.True(info.CanConvertFrom(GetType(String)))
    End Sub

    <Fact>
    Public Sub CheckBoxGridWritesAToggleToTheFieldOfItsRow()
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("OPTS")
        t.Columns.Add("a", GetType(Boolean))
        t.Columns.Add("b", GetType(Boolean))
        t.Rows.Add(False, False)
        Using closer As System.Windows.Forms.Timer = BoxCloser()
            Dim source As MISourceComponent = SourceOf(ds, "OPTS")
            Using f As New Form, grid As New IxviLor.Client.MICheckBoxGrid.MICheckBoxGrid
                f.Controls.Add(grid)
                f.Show()
                ' "gone" is not in the table, so it has no row and b's row is row 1.
                grid.SetContext(source, "OPTS", {"gone", "a", "b"}, {"Option", "On"})
                grid.ShowGrid()
                ' The user ticks b's box.
                grid.CurrentCell = New DataGridCell(1, 1)
                ' The tick is made in the grid's own checkboxTable; the grid must carry it to
                ' column b of the source row and leave a False.
                CType(grid.DataSource, DataSet).Tables("checkboxTable").Rows(1)("setting") = True
                Assert.Equal({False, True}, {CBool(t.Rows(0)("a")), CBool(t.Rows(0)("b"))})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EditControlShowsAndReturnsItsValue()
        Using f As New Form, edit As New MIEditControl
            ' TextBox makes the control show its value in a text box child.
            edit.ControlInfo.controlType = ControlType.TextBox
            f.Controls.Add(edit)
            f.Show()
            edit.ValueData = "Hex bolt"
            Assert.Equal("Hex bolt", CStr(edit.ValueData))
            ' Some visible child control must show the value as its text.
            Assert.Contains(edit.Controls.Cast(Of Control)(), Function(c) c.Visible AndAlso c.Text = "Hex bolt")
        End Using
    End Sub

    ''' <summary>Node texts are the names themselves (the product's node captions are not shipped).</summary>
    Private Class NodeNames
        Inherits Resources.ResourceManager
        Public Overrides Function GetString(name As String) As String
            ' Returns the resource name without its PTreeNode. prefix, so each node's caption is
            ' its own name.
            Return name.Substring("PTreeNode.".Length)
        End Function
    End Class

    <Fact>
    Public Sub PermissionsTreeShowsTheRightsOfTheRowItSwitchesTo()
        Dim users As New DataTable
        users.Columns.Add("permissions", GetType(Byte()))
        ' Bit 1 (Setup Modify) forces bit 2 (Setup View), which the rules then grey.
        Dim granted(32) As Byte
        ' granted has 33 bytes; a value of 2 in byte 0 sets bit 1.
        granted(0) = 2
        users.Rows.Add(granted)
        ' The second row has 33 bytes and grants nothing.
        users.Rows.Add(New Byte(32) {})
        Using f As New Form, tree As New IxviLor.Client.MIPermissionsTree.MIPermissionsTree
            f.Controls.Add(tree)
            f.Show()
            ' The tree is built from the first row's rights.
            tree.BuildTree(New NodeNames, Nothing, users.DefaultView(0))
            Dim view As TreeNode = tree.Nodes("Setup").Nodes("View")
            Assert.True(view.Checked)
            ' Switching to the second row must refresh the check marks, clearing View.
            tree.UpdateTree(users.DefaultView(1))
            Assert.False(view.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub PivotGridShowsFunctionalAmountsAsStoredAndConvertsSourceAmounts()
        ' This session carries a 128-entry Boolean array where the constructor's has Nothing.
        MISession.setCurrentSession(New MISession("ACME", "USER1", "pw", "ENG", "MILANG", New Boolean(127) {}, "", Nothing))
        LoadItemDefs()
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("MIORDR")
        t.Columns.Add("cost", GetType(Decimal))
        t.Columns.Add("srcCost", GetType(Decimal))
        t.Rows.Add(100D, 80D)
        ' Both amount columns get the same definition, with the format argument $2.
        Dim amount As Func(Of String, DataGridCtl) = Function(c) New DataGridCtl("MIORDR", c, "$2", False, Nothing, Nothing, Nothing, Nothing, Nothing, "")
        Using closer As System.Windows.Forms.Timer = BoxCloser(), f As New Form, grid As New IxviLor.Client.MIPivotDataGrid.MIPivotDataGrid
            f.Controls.Add(grid)
            grid.SetContext(SourceOf(ds, "MIORDR"), "MIORDR", New String(,) {{"cost", "srcCost"}}, {amount("cost"), amount("srcCost")})
            grid.ShowGrid()
            ' The functional view at a rate of 1.25: the functional cost shows as stored, the source cost 80 as 100.
            grid.ResetCurrencyStyleToFunctional(1.25)
            ' cost stays at 100; srcCost 80 times 1.25 also gives 100.
            Assert.Equal({100D, 100D}, {CDec(grid.Rows(0).Cells("cost").Value), CDec(grid.Rows(0).Cells("srcCost").Value)})
            ' A source amount not yet entered stays empty.
            t.Rows(0)("srcCost") = DBNull.Value
            grid.UpdateGrid()
            ' UpdateGrid rereads the row; an empty source amount is not converted and stays
            ' DBNull.
            Assert.Equal(DBNull.Value, grid.Rows(0).Cells("srcCost").Value)
        End Using
    End Sub

End Class
