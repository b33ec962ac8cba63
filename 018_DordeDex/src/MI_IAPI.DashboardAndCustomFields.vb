Imports System.IO
Imports System.Xml
Imports CalmeRia
Imports IxviLor
Imports IxviLor.OptionalBusinessModules
Imports IxviLor.SharedGlobals
Imports IxviLor.TblDefManager
Imports IxviLor.GlobalFiles

Imports g = IxviLor.ClientGlobals

Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Diagnostics.CodeAnalysis


Partial Public Class MI_IAPI

    ''' <summary>
    ''' Gathers every alert the dashboard can show: four built-in alerts followed by each child
    ''' of the user config's dashboards element whose name starts with CustomAlert. Returns
    ''' Nothing when loadUserConfig fails, and only the built-in lookups remain when there is no
    ''' dashboards element. The result is a deferred LINQ query, so getDashElement runs and the
    ''' config is read when the caller enumerates it, not when this method returns.
    ''' </summary>
    Private Function GetDashboardElements() As IEnumerable(Of XmlElement)
        If Not loadUserConfig() Then
            Return Nothing
        End If

        ' Range(1, 4) yields 1 through 4, so the names built are DefaultAlert1, DefaultAlert2,
        ' DefaultAlert3 and DefaultAlert4.
        Return Enumerable.Range(1, 4).Select(Function(n As Integer)
                                                 Return Me.getDashElement(String.Format("{0}{1}", "DefaultAlert", n), False)
                                             End Function).
            Concat(If(ClientGlobals.MIConfigManager.UserConfig?.DocumentElement?("dashboards") Is Nothing,
                      Enumerable.Empty(Of XmlElement)(),
                      ClientGlobals.MIConfigManager.
                          UserConfig.
                          DocumentElement.
                          Item("dashboards").
                          ChildNodes.
                          Cast(Of XmlElement).
                          Where(Function(xmlE As XmlElement) As Boolean
                                    ' This is a prefix match, so CustomAlert7 and
                                    ' CustomAlertSales both qualify, while CustomChartLayout
                                    ' entries in the same element are left to
                                    ' GetDashboardChartLayouts.
                                    Return xmlE.Name.StartsWith("CustomAlert")
                                End Function)))
    End Function

    ''' <summary>
    ''' Maps one alert element to its summary, and a Nothing element gives Nothing. The element
    ''' must have a displayName child, since its InnerText is read without a null check. The
    ''' alert counts as charted only when it has a chart child.
    ''' </summary>
    Private Function getDashboardAlertInfo(dashElement As XmlElement) As DashboardAlertInfo
        If dashElement Is Nothing Then
            Return Nothing
        End If

        Return New DashboardAlertInfo With
        {
           .ID = dashElement.Name,
           .DisplayName = dashElement("displayName").InnerText,
           .HasChartConfig = dashElement("chart") IsNot Nothing,
           .IncludeInMultiChartView = CBool(If(dashElement("chart")?("includeInMultiChartView")?.InnerText, False))
        }
    End Function

    ''' <summary>
    ''' Lists every CustomChartLayout entry in the user config together with the charted alerts
    ''' it references. Errors are recorded through AddError and yield Nothing.
    ''' </summary>
    Public Function GetDashboardChartLayouts() As List(Of DashboardChartLayoutInfo)
        ' Errors from earlier calls are cleared, so AddError below reports only this call's
        ' failure.
        ClearErrors()

        ' Records whether this call opened the session, so the Finally block logs off only in
        ' that case and a caller's existing session stays open.
        Dim doLogOff As Boolean = False
        If Not loggedOn Then
            ' If logon fails, the method returns before the Try, so no logoff is attempted.
            If Not Logon(False) Then
                Return Nothing
            End If

            doLogOff = True
        End If

        Try
            ' An early Return inside the Try still runs the Finally block, so a session opened
            ' above is still closed.
            If Not loadUserConfig() Then
                Return Nothing
            End If

            Dim chartLayoutsElements As IEnumerable(Of XmlElement) =
                If(ClientGlobals.MIConfigManager.UserConfig?.DocumentElement?("dashboards") Is Nothing,
                   Enumerable.Empty(Of XmlElement),
                   ClientGlobals.MIConfigManager.
                       UserConfig.
                       DocumentElement.
                       Item("dashboards").
                           ChildNodes.
                           Cast(Of XmlElement).
                           Where(Function(xmlE As XmlElement) As Boolean
                                     Return xmlE.Name.StartsWith("CustomChartLayout")
                                 End Function))

            Dim ret As New List(Of DashboardChartLayoutInfo)

            For Each xmlE As XmlElement In chartLayoutsElements

                Dim chartLayout As New DashboardChartLayoutInfo
                chartLayout.ID = xmlE.Name

                ' A layout without includedCharts keeps IncludedCharts as Nothing, while one
                ' that has the element but no usable alerts gets an empty list, so callers can
                ' tell the two apart.
                Dim includedCharts As XmlElement = xmlE("includedCharts")

                If includedCharts IsNot Nothing Then
                    chartLayout.IncludedCharts = New List(Of DashboardAlertInfo)

                    For Each chartInfoE As XmlNode In includedCharts.ChildNodes

                        ' Each child names its alert through an alertID attribute, and a
                        ' missing attribute passes Nothing to getDashElement. The same False
                        ' flag is used as in GetDashboardElements, after loadUserConfig has
                        ' already run in this call.
                        Dim dashboardE As XmlElement = getDashElement(chartInfoE.Attributes("alertID")?.Value, False)

                        If dashboardE IsNot Nothing Then

                            Dim alertInfo As DashboardAlertInfo = getDashboardAlertInfo(dashboardE)

                            ' Alerts that cannot be found, or that have no chart element, are
                            ' dropped from the layout without failing it.
                            If alertInfo.HasChartConfig Then
                                chartLayout.IncludedCharts.Add(alertInfo)
                            End If
                        End If

                    Next
                End If

                ' Every layout is returned, even when all of its referenced charts were
                ' dropped.
                ret.Add(chartLayout)

            Next

            Return ret
        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If doLogOff Then
                Me.DoLogoff()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds the full description of one alert, including a where clause assembled from the
    ''' alert's saved filter parts plus any advanced filter stored for its table and display
    ''' name. Returns Nothing when the alert cannot be found or any step throws; in the second
    ''' case the message is added via AddError.
    ''' </summary>
    Public Function GetDashboardAlertDetails(dashboardAlertID As String) _
             As DashboardAlertDetailsInfo
        ClearErrors()

        Dim doLogOff As Boolean = False
        If Not loggedOn Then
            If Not Logon(False) Then
                Return Nothing
            End If

            doLogOff = True
        End If

        Try

            ' True is passed here, whereas GetDashboardChartLayouts passes False after calling
            ' loadUserConfig itself.
            Dim dashboardE As XmlElement = getDashElement(dashboardAlertID, True)

            If dashboardE Is Nothing Then
                Return Nothing
            End If

            Dim ret As New DashboardAlertDetailsInfo

            ret.AlertID = dashboardAlertID
            ret.PageSize = ClientGlobals.MIConfigManager.GetPageSize(True)

            ret.DisplayName = dashboardE("displayName").InnerText
            ret.Actions = If(dashboardE("actions")?.InnerText, "")

            ' Optional chart settings default as follows: actions and groupBy empty, legend
            ' shown, chart type doughnut, and not included in the multi-chart view.
            Dim chartE As XmlElement = dashboardE("chart")
            ret.GroupBy = If(chartE?("groupBy")?.InnerText, "")
            ' Convert.ToBoolean accepts True and False in any letter case; any other text
            ' throws and ends in the Catch.
            ret.ShowLegend = Convert.ToBoolean(If(chartE?("showLegend")?.InnerText, Boolean.TrueString))
            ret.ChartType = If(chartE?("type")?.InnerText, "doughnut")
            ret.IncludeInMultiChartView = Convert.ToBoolean(If(chartE?("includeInMultiChartView")?.InnerText, Boolean.FalseString))

            Dim exportedQueryE As XmlElement = dashboardE("exportedQuery")

            ' Single requires exactly one tableName child. None or several throw, as does a
            ' missing exportedQuery element, and the method then returns Nothing with the
            ' error recorded.
            ret.TableName = (From node As XmlNode In exportedQueryE.ChildNodes
                    Where node.Name = "tableName").Single.InnerText

            ' The engine is tied to this table and to the current session's user id, or to
            ' Nothing when there is no session; it collects the criteria added below.
            Dim queryEngine As New MIQuery.MIQueryEngine(ret.TableName,
                                                 Nothing,
                                                 MISession.getCurrentSession()?.sUserId)

            Dim filterPartsNode As XmlNode =
                (From node As XmlNode In exportedQueryE.ChildNodes
                 Where node.Name = "filterParts").Single

            ' Only filterPart children become criteria. They are taken in document order, each
            ' parsed by FilterCriteria.FromXml and appended to the engine's criteria list
            ' before the filter is built.
            For Each filterPartNode In filterPartsNode.ChildNodes.Cast(Of XmlNode) _
                .Where(Function(node As XmlNode)
                           Return node.Name = "filterPart"
                       End Function)

                Dim filterCriteria As MIQuery.FilterCriteria = New MIQuery.FilterCriteria
                filterCriteria.FromXml(filterPartNode)
                queryEngine.GetCriteriaList().Add(filterCriteria)

            Next

            ' ConstructFilter combines the collected criteria, and ReplacePlaceHolders then
            ' substitutes placeholders in that text; the result can be empty when there are no
            ' filter parts.
            ret.WhereClause = queryEngine.ReplacePlaceHolders(queryEngine.ConstructFilter())

            exportedQueryE = Nothing

            ' The advanced filter is looked up by table and display name and joined with AND.
            ' For example, a built clause qty > 0 and an advanced filter loc = 'A' give qty >
            ' 0 AND loc = 'A'. With an empty built clause, the advanced filter is used alone.
            Dim lclAdvancedFilter As String = GetAlertAdvancedFilter(ret.TableName, ret.DisplayName)
            If Not String.IsNullOrWhiteSpace(lclAdvancedFilter) Then
                If Not String.IsNullOrWhiteSpace(ret.WhereClause) Then
                    ret.WhereClause &= String.Format(" AND {0}", lclAdvancedFilter)
                Else
                    ret.WhereClause &= String.Format("{0}", lclAdvancedFilter)
                End If
            End If

            Return ret
        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If doLogOff Then
                Me.DoLogoff()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the saved column layout and sort for one alert's grid. loadConfigFirst is passed
    ''' on to getDashElement and also decides whether LayoutInfo is reloaded, so passing False
    ''' skips that reload.
    ''' </summary>
    Public Function GetDashboardAlertGridInfo(dashboardAlertID As String,
                                              Optional loadConfigFirst As Boolean = True) _
             As DashboardAlertGridInfo
        ClearErrors()

        Dim doLogOff As Boolean = False
        If Not loggedOn Then
            If Not Logon(False) Then
                Return Nothing
            End If

            doLogOff = True
        End If

        Try

            Dim dashboardE As XmlElement = getDashElement(dashboardAlertID, loadConfigFirst)

            If dashboardE Is Nothing Then
                Return Nothing
            End If

            If loadConfigFirst Then
                ClientGlobals.MIConfigManager.LayoutInfo.Reload()
            End If

            Dim ret As New DashboardAlertGridInfo

            Dim gridE As XmlElement = dashboardE("grid")

            ' Columns stays Nothing when the alert has no grid element or no columns element.
            If gridE IsNot Nothing Then
                Dim columnsE As XmlElement = gridE("columns")

                If columnsE IsNot Nothing Then
                    ret.Columns = New List(Of DashboardAlertGridColumnInfo)

                    For Each colE As XmlNode In columnsE.ChildNodes

                        Dim columnInfo As DashboardAlertGridColumnInfo =
                            New DashboardAlertGridColumnInfo With
                            {
                                .Name = colE.Attributes("name")?.Value,
                                .Position = CInt(If(colE.Attributes("position")?.Value, -1))
                            }

                        ret.Columns.Add(columnInfo)

                    Next
                End If
            End If

            ' Display name and table name together identify the alert's grid node in the
            ' layout info, the same key UpdateAlertGridSort writes under.
            Dim dashboardName As String = dashboardE.SelectSingleNode("./displayName")?.InnerText
            Dim tableName As String = dashboardE.SelectSingleNode("./exportedQuery/tableName")?.InnerText

            ' The grid node is looked up only when both names are present; otherwise Sort
            ' stays unset.
            If Not String.IsNullOrEmpty(dashboardName) And
                    Not String.IsNullOrEmpty(tableName) Then

                Dim gridNode As XmlElement =
                    ClientGlobals.MIConfigManager.LayoutInfo.FindGridNode("IxviLorDesktop",
                                                                          "AlertDataGrid",
                                                                          tableName,
                                                                          dashboardName,
                                                                          False)

                Dim grouping As String = gridNode?.GetAttribute("grouping")
                If Not String.IsNullOrEmpty(grouping) Then

                    ' Parses the grouping attribute with | between entries and : between a
                    ' field and its direction, mapping the words Ascending and Descending to
                    ' SortDirection. Sort stays unset when the grid node is missing or its
                    ' grouping is empty.
                    ret.Sort = AlertSort.Deserialize(grouping,
                                       New Dictionary(Of String, SortDirection) From
                                       {
                                           {"Ascending", SortDirection.Ascending},
                                           {"Descending", SortDirection.Descending}
                                        },
                                       "|",
                                       ":")

                End If

            End If

            Return ret
        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If doLogOff Then
                Me.DoLogoff()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Saves a new sort for one alert's grid into the layout info and persists it. Nothing is
    ''' returned. Failures are only recorded via AddError, and an unknown alert, or one without
    ''' both a display name and a table name, is skipped with no error.
    ''' </summary>
    Public Sub UpdateAlertGridSort(dashboardAlertID As String,
                                   sort As AlertSort)
        ClearErrors()

        Dim doLogOff As Boolean = False
        If Not loggedOn Then
            If Not Logon(False) Then
                Return
            End If

            doLogOff = True
        End If

        Try
            loadUserConfig()
            ClientGlobals.MIConfigManager.LayoutInfo.Reload()
            ' dashboardAlertID is used directly as an XPath step below the dashboards element,
            ' so it must be a valid element name.
            Dim dashboardE As XmlElement =
                ClientGlobals.MIConfigManager.UserConfig.SelectSingleNode(
                    String.Format("//dashboards/{0}", dashboardAlertID))

            ' A built-in alert the user has never customised is not in the user config. Its
            ' default XML is therefore loaded into a standalone document, used only to read
            ' the display name and table name, and that document is never saved.
            If dashboardE Is Nothing Then
                Dim dashboardXML As String = MIQuery.GetDefaultAlertXML(dashboardAlertID, True)

                If String.IsNullOrEmpty(dashboardXML) Then
                    Return
                End If

                Dim p_xmlD As XmlDocument = New XmlDocument
                p_xmlD.LoadXml(dashboardXML)

                dashboardE = p_xmlD.DocumentElement
            End If

            Dim dashboardName As String = dashboardE.SelectSingleNode("./displayName")?.InnerText
            Dim tableName As String = dashboardE.SelectSingleNode("./exportedQuery/tableName")?.InnerText

            ' Without both names the grid node key is incomplete, so the method returns
            ' without writing anything.
            If String.IsNullOrEmpty(dashboardName) Or
                String.IsNullOrEmpty(tableName) Then
                Return
            End If

            Dim gridNode As XmlElement =
                ClientGlobals.MIConfigManager.LayoutInfo.FindGridNode("IxviLorDesktop",
                                                                      "AlertDataGrid",
                                                                      tableName,
                                                                      dashboardName,
                                                                      False)
            If gridNode Is Nothing Then
                'To prevent the layout file adding a '0' position for each gridControl that
                'the very first time this method runs.
                'In other words, each gridControl with a position of '0' in the layout file is
                'a column that has been moved;
                'we don't want to add a '0' position for columns that have not been moved by the user,
                'especially if there are lots of columns.
                For Each col As ClientGlobals.DataGridCtl In _standardTableDefs.tableGridColDefs(tableName)
                    ' Columns hidden by default are skipped, so only visible columns reach
                    ' FindColumnNode.
                    If Not col.HiddenByDefault Then
                        ' Called with True for every visible column of the table, in the order
                        ' tableGridColDefs gives them, before the grid node is looked up
                        ' again.
                        ClientGlobals.MIConfigManager.LayoutInfo.FindColumnNode("IxviLorDesktop",
                            "AlertDataGrid",
                            tableName,
                            dashboardName,
                            col.ColumnName,
                            True)
                    End If

                Next
                ' If this second lookup still returns Nothing, SetAttribute below throws and
                ' the error is recorded through the Catch.
                gridNode =
                    ClientGlobals.MIConfigManager.LayoutInfo.FindGridNode("IxviLorDesktop",
                                                                          "AlertDataGrid",
                                                                          tableName,
                                                                          dashboardName,
                                                                          False)
            End If

            ' Two attributes are written: grouping, which GetDashboardAlertGridInfo parses
            ' back into a sort, and sort, whose directions are written with the codes ASC and
            ' DEC from the map below.
            gridNode.SetAttribute("grouping", sort.SerializeForGrouping(Nothing))
            gridNode.SetAttribute("sort", sort.Serialize(New Dictionary(Of SortDirection, String) From
                {
                    {SortDirection.Ascending, "ASC"},
                    {SortDirection.Descending, "DEC"}
                }))

            ' Nothing reaches the layout file until Save; an exception before this point
            ' leaves the change in memory only.
            ClientGlobals.MIConfigManager.LayoutInfo.Save()

        Catch ex As Exception
            AddError(ex.Message)
        Finally
            If doLogOff Then
                Me.DoLogoff()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the custom field definitions data set. A session is opened only when a
    ''' connection object exists and no one is logged on. Exceptions yield Nothing, and the
    ''' message is added via AddError.
    ''' </summary>
    Public Function GetCustomFieldDefs() As DataSet
        ClearErrors()

        Dim doLogOff As Boolean = False
        If connection IsNot Nothing Then
            If Not loggedOn Then
                If Not Logon(False) Then
                    Return Nothing
                End If

                doLogOff = True
            End If
        End If

        Try
            Return MITblDefManager.GetCustomFieldDefsDS()
        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If doLogOff Then
                Me.DoLogoff()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the table definition for tableId, using the same logon and exception handling as
    ''' GetCustomFieldDefs.
    ''' </summary>
    Public Function GetFieldDefs(tableId As String) As DataTable
        ClearErrors()

        Dim doLogOff As Boolean = False
        If connection IsNot Nothing Then
            If Not loggedOn Then
                If Not Logon(False) Then
                    Return Nothing
                End If

                doLogOff = True
            End If
        End If

        Try
            Return MITblDefManager.GetTableDef(tableId, True)
        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If doLogOff Then
                Me.DoLogoff()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Lists the tables that can carry custom fields and that the current user may access, as
    ''' id and description pairs. The list is read from the presents list on the tblLoc field
    ''' definition in MIFLDS.
    ''' </summary>
    Public Function GetCustomFieldTables() As IEnumerable(Of CustomFieldTableInfo)
        ClearErrors()

        Dim doLogOff As Boolean = False
        If connection IsNot Nothing Then
            If Not loggedOn Then
                If Not Logon(False) Then
                    Return Nothing
                End If

                doLogOff = True
            End If
        End If

        Try
            Dim strTableName As String
            Dim strTableDesc As String

            Dim arrTables As New List(Of CustomFieldTableInfo)

            Dim fldDef As DataRow =
                MITblDefManager.GetFieldDef("MIFLDS", "tblLoc", False)
            ' A missing field definition or PRESENTS_LIST value throws here, and the method
            ' returns Nothing.
            Dim presentsListString As String = fldDef.Item("PRESENTS_LIST")

            Dim arrPresentsTables() As String = presentsListString.Split(","c)
            ' Presents list is like: "tblLoc","tblWarehouse","tblGrow","tblFDist","tblSrep","tblDistC","tblCust","tblSour","tblLabr","tblGlAcc","tblGlPrj","tblItem"

            For Each strTableName In arrPresentsTables _
                .Select(Function(p As String)
                            ' Splitting on commas keeps each name's quotes, so spaces are
                            ' trimmed first and double quotes second; an entry of space,
                            ' quote, tblItem, quote becomes tblItem.
                            Return p.Trim.Trim(""""c)
                        End Function).ToArray

                ' Tables the user lacks permission for are left out, as are tables whose
                ' description comes back empty.
                If ClientGlobals.MIPermissions.CheckPermissionForTable(
                        strTableName,
                        False) Then

                    strTableDesc = MITblDefManager.GetTableDesc(strTableName, False)

                    If Not String.IsNullOrEmpty(strTableName) And
                        Not String.IsNullOrEmpty(strTableDesc) Then

                        arrTables.Add(New CustomFieldTableInfo With {
                            .tableId = strTableName,
                            .tableName = strTableDesc})

                    End If
                End If

            Next

            Return arrTables
        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If doLogOff Then
                Me.DoLogoff()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Describes every custom field defined for tableName: its id, label, type and display
    ''' order, plus a default value, mask, numeric formatting or presents choices depending on
    ''' the type. Unlike the methods above, it neither clears errors nor logs on, and exceptions
    ''' propagate to the caller.
    ''' </summary>
    Public Function GetCustomFieldsMetadata(tableName As String) As CustomFieldMetadata()
        Dim singleQuoteRgx As Regex = New Regex("^""|""$")
        Dim arrCusFieldNames As ArrayList = New ArrayList()

        Dim lclFieldDefs As List(Of CustomFieldMetadata) = New List(Of CustomFieldMetadata)
        Dim lclFieldDef As CustomFieldMetadata

        ' Ids are collected first, and each row is then fetched again by its custFld name, so
        ' the output follows the order GetFLDSRowsForTable returns. For example, fldId 3 gives
        ' the name custFld3.
        For Each row As DataRow In MITblDefManager.GetFLDSRowsForTable(tableName, True)
            arrCusFieldNames.Add("custFld" & row("fldId"))
        Next

        For Each fieldName As String In arrCusFieldNames

            lclFieldDef = New CustomFieldMetadata()
            Dim row As DataRow = MITblDefManager.GetFLDSRow(tableName, fieldName)
            lclFieldDef.id = "custFld" & row("fldId")
            lclFieldDef.description = row("label")
            lclFieldDef.type = CType(row("type"), IxviLor.Globals.gCustomFieldTypes)
            lclFieldDef.order = row("dispOrd")

            ' Blank or whitespace defaults and masks become Nothing, so the typed parses below
            ' fail and leave defaultValue unset.
            Dim defVal As String = row("dflt")
            defVal = If(Not String.IsNullOrWhiteSpace(defVal), defVal, Nothing)
            Dim mask As String = row("mask")
            mask = If(Not String.IsNullOrWhiteSpace(mask), mask, Nothing)
            ' Types without a Case here keep only id, description, type and order.
            Select Case row("type")

                Case IxviLor.Globals.gCustomFieldTypes.gText
                    lclFieldDef.defaultValue = defVal
                    lclFieldDef.mask = mask
                Case IxviLor.Globals.gCustomFieldTypes.gCustFldCodeType,
                     IxviLor.Globals.gCustomFieldTypes.gCustFldNoteTypeFull,
                     IxviLor.Globals.gCustomFieldTypes.gCustFldNoteTypeMini,
                     IxviLor.Globals.gCustomFieldTypes.gMultiLineText
                    lclFieldDef.defaultValue = defVal

                Case IxviLor.Globals.gCustomFieldTypes.gNumeric
                    ' The decimal column is turned into a formatting value by
                    ' GetNumericFormatting.
                    lclFieldDef.formatting =
                        GetNumericFormatting(row("decimal"))

                    Dim defaultNumericValue As Decimal
                    ' Decimal.TryParse reads the default using the current culture's number
                    ' format; a default that does not parse leaves defaultValue unset.
                    If Decimal.TryParse(defVal, defaultNumericValue) Then
                        lclFieldDef.defaultValue = defaultNumericValue
                    End If

                Case IxviLor.Globals.gCustomFieldTypes.gInt
                    Dim defaultIntegerValue As Integer
                    If Integer.TryParse(defVal, defaultIntegerValue) Then
                        lclFieldDef.defaultValue = defaultIntegerValue
                    End If

                Case IxviLor.Globals.gCustomFieldTypes.gBool ' custom.b_bool
                    'converting specific type string into boolean value
                    Dim defaultBooleanValue As Boolean
                    ' Boolean.TryParse accepts only True or False in any letter case, so a
                    ' default such as 1 or Y leaves defaultValue unset.
                    If Boolean.TryParse(defVal, defaultBooleanValue) Then
                        lclFieldDef.defaultValue = defaultBooleanValue
                    End If

                Case IxviLor.Globals.gCustomFieldTypes.gDateTime
                    lclFieldDef.mask = mask
                    Dim defaultDateTimeValue As Date
                    ' Date.TryParse reads the default using the current culture; text that
                    ' does not parse leaves no default.
                    If Date.TryParse(defVal, defaultDateTimeValue) Then
                        lclFieldDef.defaultValue = defaultDateTimeValue
                    End If

                Case IxviLor.Globals.gCustomFieldTypes.gList
                    ' pList is split on commas with quotes left in place. GetPresentsTupleList
                    ' turns each entry into a label and integer pair, and both arrays keep the
                    ' same order, so presentsList(i) matches presentsValues(i).
                    Dim arrPresentsList() As String = CStr(row("pList")).Split(","c)
                    ' Presents list is like: "MADISION","CANADA","USA","BRAZIL","NIGERIA"

                    Dim res As List(Of Tuple(Of String, Integer)) = arrPresentsList.Select(AddressOf GetPresentsTupleList).ToList

                    lclFieldDef.presentsList = res.Select(Function(p) p.Item1).ToArray
                    lclFieldDef.presentsValues = res.Select(Function(p) p.Item2).ToArray

                    ' For presents fields the default stays the raw text and is not matched
                    ' against the values.
                    lclFieldDef.defaultValue = defVal
            End Select
            lclFieldDefs.Add(lclFieldDef)

        Next
        Return lclFieldDefs.ToArray()
    End Function


    ''' <summary>
    ''' Maps a count of decimal places to a formatting value. Counts above 9 return the number
    ''' 6; 9, 8 and 7 return the strings tdec, mdec and qdec; anything lower, including 0 or
    ''' negative counts, is returned unchanged. So 12 gives 6 and 4 gives 4, and the return type
    ''' is Object because it can be either a number or a string.
    ''' </summary>
    Private Function GetNumericFormatting(precision As Integer) As Object
        Select Case precision
            Case Is > 9
                Return 6
            Case 9 : Return "tdec"
            Case 8 : Return "mdec"
            Case 7 : Return "qdec"
            Case Else
                Return precision
        End Select
    End Function

    ''' <summary>
    ''' Reports what dispensing qty of itemNo at location would require, by calling
    ''' CheckDirectTransactionRequirements with the dispense transaction type; AutoBuild
    ''' defaults to on here.
    ''' </summary>
    Public Function CheckDispenseItemRequirements(itemNo As String, qty As Decimal,
                                                  location As String, Optional binNo As String = Nothing,
                                                  Optional reverse As Boolean = False, Optional jobId As String = Nothing,
                                                  Optional AutoBuild As IxviLor.Globals.gAutoBuild = IxviLor.Globals.gAutoBuild.ALWAYS) As List(Of ItemInfo)
        Return CheckDirectTransactionRequirements(IxviLor.Globals.gTransTypes.DISPENSE_STK, itemNo, Nothing, qty, location, binNo, reverse, AutoBuild,
                                                  Nothing, Nothing, Nothing, jobId)
    End Function

    ''' <summary>
    ''' Runs the same check for scrapping, with AutoBuild defaulting to off.
    ''' </summary>
    Public Function CheckScrapItemRequirements(itemNo As String, qty As Decimal,
                                                  location As String, Optional binNo As String = Nothing,
                                                  Optional reverse As Boolean = False, Optional jobId As String = Nothing,
                                                  Optional AutoBuild As IxviLor.Globals.gAutoBuild = IxviLor.Globals.gAutoBuild.NEVER) As List(Of ItemInfo)
        Return CheckDirectTransactionRequirements(IxviLor.Globals.gTransTypes.WASTE_STK, itemNo, Nothing, qty, location, binNo, reverse, AutoBuild,
                                                  Nothing, Nothing, Nothing, jobId)
    End Function

    ''' <summary>
    ''' Runs the same check for a move from fromLocation to toLocation. AutoBuild is always on,
    ''' and toLocation and toBinNo fill the destination arguments that the dispense and scrap
    ''' checks leave as Nothing.
    ''' </summary>
    Public Function CheckMoveItemRequirements(itemNo As String, qty As Decimal, fromLocation As String,
                                              toLocation As String, Optional binNo As String = Nothing, Optional toBinNo As String = Nothing,
                                              Optional reverse As Boolean = False, Optional jobId As String = Nothing) As List(Of ItemInfo)
        Return CheckDirectTransactionRequirements(IxviLor.Globals.gTransTypes.MOVE_STK, itemNo, Nothing, qty, fromLocation, binNo, reverse,
                                                  IxviLor.Globals.gAutoBuild.ALWAYS, toLocation, toBinNo, Nothing, jobId)
    End Function

End Class
