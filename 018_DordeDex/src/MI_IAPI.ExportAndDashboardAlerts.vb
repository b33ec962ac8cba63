Imports System.Collections.Generic
Imports System.Xml
Imports MIStandardTableDefs.MIStandardTableDefs
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals

Imports IxviLor.ClientGlobals.DataGridCtl
Imports IxviLor.Client.MIUltraDataGrid

Imports IxviLor.SharedGlobals.MIQuery
Imports IxviLor.SharedGlobals
Imports DordeDex.Util
Imports System.Xml.XPath

Partial Public Class MI_IAPI

#Region "Export Data Functionality"

    ''' <summary>
    ''' Returns Nothing and records an error when logon fails, the table is unknown to srcStdTbls,
    ''' the search reports errors, or anything throws; callers must check for Nothing and read the
    ''' errors.
    ''' </summary>
    Public Function ReadExportData(tableName As String, whereClause As String) As DataTable
        ClearErrors()
        Dim ret As DataTable
        Dim didLogin As Boolean = False
        If Not loggedOn Then
            If Logon(False) Then
                didLogin = True
            Else
                Return Nothing
            End If
        End If

        Try
            ' Only tables already defined in srcStdTbls.DS can be read; the check runs before any
            ' server search.
            If Not srcStdTbls.DS.Tables.Contains(tableName) Then
                AddError(String.Format("Cannot read table {0}!", tableName))
                Return Nothing
            End If

            ' The MIOPTN table is handed back as it is, not copied, so the caller shares the table
            ' srcStdTbls holds and no columns are removed from it; Finally still logs off after
            ' this Return.
            If tableName = "MIOPTN" Then
                ' Options table does not exist on server so it is handled as a special case below
                ' if we don't return here it is going to end up searching for the table on the server and that will return an error
                ret = srcStdTbls.DS.Tables("MIOPTN")
                Return ret
            End If

            ' Fills the DataSet table for tableName with rows matching whereClause, as the copy
            ' below shows; failures land in srcStdTbls.ErrorTable instead of being thrown, so they
            ' are moved into this object's error list and checked straight away.
            srcStdTbls.FindByRecSearch(tableName, whereClause, -1, Nothing, Nothing, False, 5, True, False)
            ConvertErrors(srcStdTbls.ErrorTable)

            If CheckForErrors() Then
                Return Nothing
            End If

            ' The key is cleared only while copying so that the copy carries no primary key
            ' constraint and later column removal is not blocked by it; the key is then put back
            ' on the cached table so srcStdTbls keeps working with it.
            Dim primKeys As DataColumn() = srcStdTbls.DS.Tables(tableName).PrimaryKey
            srcStdTbls.DS.Tables(tableName).PrimaryKey = Nothing
            ret = srcStdTbls.DS.Tables(tableName).Copy()
            srcStdTbls.DS.Tables(tableName).PrimaryKey = primKeys

            ' Remove any encrypted columns from the return table
            Dim myTbl As DataTable = IxviLor.TblDefManager.MITblDefManager.GetTableDef(tableName, True)
            If myTbl IsNot Nothing Then
                For Each myRow As Object In myTbl.Rows
                    ' Drops rowver and rcheck (compared in lower case), text columns, columns
                    ' whose ATTRIBUTES has an E, and columns with D but no K. Example: ATTRIBUTES
                    ' "xD" is removed, but "KD" is kept because K is found at index 0, which is
                    ' not < 0.
                    If myRow("COLUMN_NAME").ToString.ToLower.Equals("rowver") _
                        OrElse myRow("COLUMN_NAME").ToString.ToLower.Equals("rcheck") _
                        OrElse myRow("TYPE_NAME").ToString.ToLower.Equals("text") _
                        OrElse myRow("ATTRIBUTES").ToString.LastIndexOf("E") >= 0 _
                        OrElse (myRow("ATTRIBUTES").ToString.LastIndexOf("K") < 0 _
                        AndAlso myRow("ATTRIBUTES").ToString.LastIndexOf("D") > 0) Then ' K record flags the primary key. (D record flags anything deprecated)
                        Dim col As DataColumn = ret.Columns(myRow("COLUMN_NAME").ToString())
                        ' The table definition can list fields the search did not return, so a
                        ' missing column is skipped rather than removed.
                        If col IsNot Nothing Then ret.Columns.Remove(col)
                    End If
                Next
            End If

            Return ret

        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If didLogin Then DoLogoff()
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes. First it clones dt with every column retyped to String so formatted
    ''' text can be stored. Then it builds a second clone typed from what row 0 produced and imports
    ''' the rows into it. With zero rows no types are recorded, so the result has only string
    ''' columns. formatting may be Nothing, in which case no alternative Boolean labels are used.
    ''' </summary>
    Private Function formattedDataTable(dt As DataTable, tableName As String, formatting As DataTableFormatting) As DataTable

        ' makes a new table from the source table with all the columns set to string types
        Dim stringTypeTable As DataTable = dt.Clone()
        ' Null-safe read: with no formatting object the Boolean labels stay Nothing and are passed
        ' on like that.
        Dim alternativeBooleanLabels As Dictionary(Of Boolean, String) = If(formatting IsNot Nothing, formatting.alternativeBooleanLabels, Nothing)

        For Each c As DataColumn In stringTypeTable.Columns
            ' Changing DataType is allowed here because the clone has no rows yet.
            c.DataType = GetType(String)
        Next
        Dim colTypeHash As New Dictionary(Of String, Type)
        ' Caption pass. A standard grid definition wins and sets a caption only if its override
        ' header is not blank. An unbound column definition comes next. Otherwise only custom
        ' fields (a custFld name, or field attributes with C or $) get IXVILOR_NAME as caption, and
        ' only when a field definition was found.
        For Each col As DataColumn In stringTypeTable.Columns
            ' in case the col name is fully qualified (e.g. [miitem],wom.description), we need it in its short form ('description')
            Dim colName As String = col.ColumnName.Replace("[", "").Replace("]", "")

            Dim colDef As DataGridCtl = GetStandardColDef(tableName, colName)
            If colDef IsNot Nothing Then
                If colDef.OverrideColHeaderName.Trim.Length > 0 Then col.Caption = colDef.OverrideColHeaderName
            Else
                Dim unboundColDef As UnboundColumn = GetUnboundColDef(tableName, colName)
                If unboundColDef IsNot Nothing Then
                    col.Caption = unboundColDef.columnCaption
                Else
                    Dim myField As DataRow = IxviLor.TblDefManager.MITblDefManager.GetFieldDef(dt.TableName, colName, True)
                    If colName.StartsWith("custFld") OrElse colName.Contains(">custFld") OrElse
                        (myField IsNot Nothing AndAlso (myField("ATTRIBUTES").ToString.Contains("C") OrElse myField("ATTRIBUTES").ToString.Contains("$"))) Then
                        If myField IsNot Nothing Then col.Caption = CType(myField("IXVILOR_NAME"), String)
                    End If
                End If
            End If
        Next

        ' Dim of Rows.Count - 1 makes the loop run zero times on an empty table.
        Dim maxRowCount As Integer = dt.Rows.Count - 1
        For rowx As Integer = 0 To maxRowCount
            Dim newRow As DataRow = stringTypeTable.NewRow
            For Each col As DataColumn In stringTypeTable.Columns
                Dim colName As String = col.ColumnName
                Dim colHandled As Boolean = False

                Dim colName2 As String = colName.Replace("[", "").Replace("]", "") ' in case the col name is fully qualified (e.g. [miitem],wom.description), we need it in its short form ('description')

                ' Uses the same lookup order as the caption pass, so each column is formatted by
                ' the same definition that gave it its caption.
                Dim colDef As DataGridCtl = GetStandardColDef(tableName, colName2)
                If colDef IsNot Nothing Then
                    colHandled = True
                    ' try to recast any that might not already be cast correctly..
                    Dim fmtVal As Object = FormattedColValue(dt.Rows(rowx), dt.Columns(colName), Nothing, colDef.DecimalPrecisionFld, Nothing, alternativeBooleanLabels)
                    ' Column types are decided from the first row only; later rows are stored as
                    ' text and converted into that type when imported at the end.
                    If rowx = 0 Then
                        If Not IsDBNull(fmtVal) Then
                            ' dates with all zeros are interpreted as datatime and can stumble the csv export
                            If (New String() {"date", "datetime", "time"}.Contains(colDef.DecimalPrecisionFld) AndAlso IsDate(fmtVal)) Then
                                colTypeHash(col.ColumnName) = GetType(DateTime)
                            Else
                                colTypeHash(col.ColumnName) = fmtVal.GetType()
                            End If
                        Else
                            ' A null in row 0 leaves the column as String even if later rows hold
                            ' numbers or dates.
                            colTypeHash(col.ColumnName) = GetType(String)
                        End If
                    End If
                    newRow(col.ColumnName) = fmtVal
                Else
                    Dim unboundColDef As UnboundColumn = GetUnboundColDef(tableName, colName2)
                    If unboundColDef IsNot Nothing Then
                        colHandled = True
                        Dim fmtVal As Object = FormattedColValue(dt.Rows(rowx), dt.Columns(colName), Nothing, unboundColDef.columnFormat, unboundColDef.dataType, alternativeBooleanLabels)
                        If rowx = 0 Then
                            colTypeHash(col.ColumnName) = If(Not IsDBNull(fmtVal), fmtVal.GetType(), GetType(String))
                        End If
                        newRow(col.ColumnName) = fmtVal
                    Else
                        Dim myField As DataRow = IxviLor.TblDefManager.MITblDefManager.GetFieldDef(dt.TableName, colName2, True)
                        If colName2.StartsWith("custFld") OrElse colName2.Contains(">custFld") OrElse
                            (myField IsNot Nothing AndAlso (myField("ATTRIBUTES").ToString.Contains("C") OrElse myField("ATTRIBUTES").ToString.Contains("$"))) Then
                            colHandled = True
                            ' Custom fields are formatted with the field definition row and a
                            ' fixed "0" in the format slot, unlike the other two paths, which pass
                            ' their own definitions' settings.
                            Dim fmtVal As Object = FormattedColValue(dt.Rows(rowx), dt.Columns(colName), myField, "0", Nothing, alternativeBooleanLabels)
                            If rowx = 0 Then
                                colTypeHash(col.ColumnName) = If(Not IsDBNull(fmtVal), fmtVal.GetType(), GetType(String))
                            End If
                            newRow(col.ColumnName) = fmtVal
                        End If
                    End If
                End If

                ' Columns with no definition keep their raw value, which the String column stores
                ' as text, and get no entry in colTypeHash, so they stay String in the result.
                If Not colHandled Then
                    newRow(col.ColumnName) = dt.Rows(rowx)(col.ColumnName)
                End If
            Next
            stringTypeTable.Rows.Add(newRow)
        Next

        ' Market requested the ability to export grid data to MS Excel, with the option to apply currency and date data type formatting, to 
        ' automatically apply those MS Excel-specific formats to the fields in the CSV file so that the data import automatically.

        ' In understanding the issue, makes the export file more automated.  So, for example, if the export was usually brought into
        ' MS Excel, what used to happen was the spreadsheet interrogates the CSV import file data, infers the formatting and stamps in
        ' its default way.  The users want to import the data and have the spreadsheet interrogate the columns and assume 
        ' the date format instead of having to right-click and change the column to "date format", etc.

        ' It is important to point out that the grid dropdowns continue to show the data exports without the applied settings.

        Dim returnTable As DataTable = stringTypeTable.Clone()
        ' Only columns seen in row 0 are retyped. Example: a column whose row 0 value passed the
        ' date check becomes DateTime with a default of DateTime.MinValue, while one whose row 0
        ' was null stays String.
        For Each colTypePair As KeyValuePair(Of String, Type) In colTypeHash
            If colTypePair.Value Is GetType(DateTime) Then
                ' default value is the reference date : Date.MinValue = 12:00:00 AM Monday, January 1, 0001
                returnTable.Columns(colTypePair.Key).DefaultValue = DateTime.MinValue
            End If
            returnTable.Columns(colTypePair.Key).DataType = colTypePair.Value
        Next

        For Each r As DataRow In stringTypeTable.Rows
            ' ImportRow copies each row into the retyped schema, so every stored string must
            ' convert to its column's new type.
            returnTable.ImportRow(r)
        Next

        Return returnTable

    End Function

    ''' <summary>
    ''' Returns Nothing when the table has no grid column definitions or none has DatabaseFieldName
    ''' equal to colName; with duplicates the first match wins.
    ''' </summary>
    Public Function GetStandardColDef(ByVal tableName As String, ByVal colName As String) As IxviLor.ClientGlobals.DataGridCtl

        ' the input table name is that used in the source UI XML file. For the default config it's guaranteed to equal the physical table name
        ' in the customized/user path, some table names are user-defined and several underlying tables could show up as the same name
        ' thus the table's field index/position is used to match to a specific table's def
        ' this function assumes that this has also been taken care of at the UI layer
        Dim colDefCollection As IEnumerable = ConversionUtilities.ConvertToIEnumerable(standardTableDefs.tableGridColDefs(tableName))
        ' The converted collection is Nothing for tables with no grid definitions, which the
        ' callers treat as "no standard definition".
        If colDefCollection Is Nothing Then Return Nothing

        Return (From colDef As IxviLor.ClientGlobals.DataGridCtl
                In colDefCollection
                Where colDef.ColumnName = colName
            ).FirstOrDefault()

    End Function

    ''' <summary>
    ''' Same lookup as GetStandardColDef but over the table's unbound grid columns, matched on
    ''' columnName; returns Nothing if there are none or no match.
    ''' </summary>
    Friend Function GetUnboundColDef(ByVal tableName As String, ByVal colName As String) As IxviLor.Client.MIUltraDataGrid.UnboundColumn

        ' the input table name is that used in the source UI XML file. For the default config it's guaranteed to equal the physical table name
        ' in the customized/user path, some table names are user-defined and several underlying tables could show up as the same name
        ' thus the table's field index/position is used to match to a specific table's def
        ' this function assumes that this has also been taken care of at the UI layer
        Dim colDefCollection As IxviLor.Client.MIUltraDataGrid.UnboundColumn() = standardTableDefs.GetTableGridUnboundColumns(tableName)
        If colDefCollection Is Nothing Then Return Nothing

        Return (From colDef As IxviLor.Client.MIUltraDataGrid.UnboundColumn
                In colDefCollection
                Where colDef.columnName = colName
            ).FirstOrDefault()

    End Function

#End Region

#Region "Dashboard Alert Functionality"

    ''' <summary>
    ''' Reads the current user's MIUSER row through a read-only, one-row source and hands its config
    ''' XML to MIConfigManager.InitXml. It returns False and records an error when no row is found
    ''' or anything throws. The exception text itself is not kept, only the user id.
    ''' </summary>
    Private Function loadUserConfig() As Boolean
        Try
            Using userSource As New IxviLor.Client.MISourceComponent.MISourceComponent()
                Dim userStruct As New IxviLor.Client.MISourceComponent.MyStructureClass()
                userStruct.TableName = "MIUSER"
                userStruct.IsReadOnly = True
                userStruct.PageSize = 1
                ' Single quotes in the user id are doubled so it stays inside the quoted literal;
                ' for example ab'c becomes 'ab''c'.
                userStruct.TableFilter = String.Format("userId = '{0}'", Replace(connection.userId, "'", "''"))
                userSource.ListCollection.Add(userStruct)
                userSource.CreateDataSet(False, False)
                If userSource.DS.Tables("MIUSER").Rows.Count > 0 Then
                    MIConfigManager.InitXml(CStr(userSource.DS.Tables("MIUSER").Rows(0)("config")))
                    Return True
                End If
                AddError(String.Format("No user record found for {0}!", connection.userId))
                Return False
            End Using
        Catch ex As Exception
            AddError(String.Format("Error while loading record for {0}!", connection.userId))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes MIConfigManager.UserConfig back into the config column of the user's MIUSER row; all
    ''' failures are reported through AddError, never thrown.
    ''' </summary>
    Private Sub saveUserConfig()
        Try
            If MIConfigManager.UserConfig Is Nothing Then
                AddError("User Config not loaded!")
                Return
            End If
            ' Saves only when the loaded layout belongs to this connection's user. If LayoutInfo
            ' is Nothing the call yields Nothing, which compares as an empty string, so the method
            ' also returns unless userId is empty.
            If MIConfigManager.LayoutInfo?.GetUsername() <> connection.userId Then
                Return
            End If
            Using userSource As New IxviLor.Client.MISourceComponent.MISourceComponent()
                Dim userStruct As New IxviLor.Client.MISourceComponent.MyStructureClass()
                userStruct.TableName = "MIUSER"
                ' Unlike loadUserConfig, the source is opened writable so Update can save the
                ' changed config column.
                userStruct.IsReadOnly = False
                userStruct.PageSize = 1
                userStruct.TableFilter = String.Format("userId = '{0}'", Replace(connection.userId, "'", "''"))
                userSource.ListCollection.Add(userStruct)
                userSource.CreateDataSet(False, False)
                If userSource.DS.Tables("MIUSER").Rows.Count > 0 Then
                    userSource.DS.Tables("MIUSER").Rows(0)("config") = MIConfigManager.UserConfig.OuterXml
                    userSource.Update()
                Else
                    AddError(String.Format("Can't update user config - no user record found for {0}!", connection.userId))
                End If
            End Using
        Catch ex As Exception
            AddError(String.Format("Error while saving config for {0}!", connection.userId))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the saved element for the alert when the user's config has one. Otherwise it returns
    ''' the default alert XML parsed into its own XmlDocument, which is not attached to UserConfig
    ''' until UpdateDashboardElement copies it in. It returns Nothing and records an error when
    ''' neither exists, or Nothing alone when the config load fails.
    ''' </summary>
    Private Function getDashElement(dashboardAlertID As String, Optional loadConfigFirst As Boolean = False) As XmlElement
        If loadConfigFirst AndAlso Not loadUserConfig() Then
            Return Nothing
        End If

        Dim rootElement As XmlElement = MIConfigManager.UserConfig?.DocumentElement
        ' The indexers pick the first child element with that name, and the null-conditional chain
        ' treats a missing config, dashboards node or alert node alike.
        If rootElement?("dashboards")?(dashboardAlertID) Is Nothing Then
            Dim defaultAlertXml As String = MIQuery.GetDefaultAlertXML(dashboardAlertID, True)
            If defaultAlertXml IsNot Nothing Then
                Dim alertDoc As New XmlDocument()
                alertDoc.LoadXml(defaultAlertXml)
                Return alertDoc.DocumentElement
            Else
                AddError("Dashboard alert ID not found!")
                Return Nothing
            End If
        Else
            Return rootElement("dashboards")(dashboardAlertID)
        End If
    End Function

    ''' <summary>
    ''' Builds the filter text for one alert grid from three sources joined with AND: the saved
    ''' advanced query, the grid's own filter attribute, and status exclusions. It returns Nothing
    ''' when no config, table, tag or matching grid is found. XML or query errors are not caught
    ''' here and reach the caller.
    ''' </summary>
    Private Function GetAlertAdvancedFilter(tableName As String, tag As String) As String
        If MIConfigManager.UserConfig Is Nothing Then
            MIConfigManager.LoadUserConfig(True)
        End If

        If MIConfigManager.UserConfig Is Nothing Or String.IsNullOrWhiteSpace(tableName) Or String.IsNullOrWhiteSpace(tag) Then
            Return Nothing
        End If

        Dim escapedTag As String = tag.Replace("""", "&quot;")
        ' The grid is matched on both table and tag attributes under the IxviLorDesktop form; the
        ' first match in document order is used.
        Dim alertGrid As XmlElement = CType(MIConfigManager.UserConfig("userConfig").SelectSingleNode($"//SBMLayoutInfo/user/forms/form[@name=""IxviLorDesktop""]/grids/grid[@name=""AlertDataGrid""][@table=""{tableName}""][@tag=""{escapedTag}""]"), XmlElement)
        If alertGrid Is Nothing Then
            Return Nothing
        End If

        Dim filter As String = String.Empty
        Dim advancedFilterCriteria As String = alertGrid.GetAttribute("advancedFilterCriteria")
        Dim criteriaDoc As New XmlDocument()
        Dim hideClosedOrders, hideInactiveRecords As Boolean
        Dim statusFilters As List(Of String)
        Dim gridFilter As String

        If Not String.IsNullOrEmpty(advancedFilterCriteria) Then
            criteriaDoc.LoadXml(advancedFilterCriteria)
            If criteriaDoc?.DocumentElement IsNot Nothing Then
                Dim exportedQuery As XmlNode = criteriaDoc.DocumentElement.SelectSingleNode("//exportedQuery")
                If exportedQuery IsNot Nothing Then
                    With exportedQuery
                        Dim queryEngine As New MIQueryEngine(tableName, Nothing, CStr(MISession.getCurrentSession()?.sUserId))
                        ' Single requires exactly one filterParts child under exportedQuery; none
                        ' or several throw.
                        Dim filterPartsNode As XmlNode = .ChildNodes.Cast(Of XmlNode)().Single(Function(node) node.Name = "filterParts")
                        For Each filterPartNode As XmlNode In filterPartsNode.ChildNodes.Cast(Of XmlNode)().Where(Function(node) node.Name = "filterPart")
                            Dim criteria As New FilterCriteria()
                            criteria.FromXml(filterPartNode)
                            queryEngine.GetCriteriaList().Add(criteria)
                        Next
                        ' Placeholders in the constructed filter are replaced before it is
                        ' returned, so the result can be used as is.
                        filter = queryEngine.ReplacePlaceHolders(queryEngine.ConstructFilter())
                    End With
                End If
            End If
        End If

        ' TryParse leaves the flags False when the attribute is missing or not a Boolean.
        Boolean.TryParse(alertGrid.GetAttribute("hideClosedOrders"), hideClosedOrders)
        Boolean.TryParse(alertGrid.GetAttribute("hideInactiveRecords"), hideInactiveRecords)
        statusFilters = New List(Of String)

        If hideClosedOrders Then
            ' Tables not listed get no status exclusion. Detail tables exclude on the header's
            ' status through a bracketed lookup, while header tables compare their own column with
            ' 2.
            Select Case tableName
                Case "MIPOH"
                    statusFilters.Add(String.Format("{0}.poStatus <> ", tableName) & CStr(2))
                Case "MIPOD"
                    statusFilters.Add("[pohId,pohRev@MIPOH>poStatus] <> " & CStr(2))
                Case "MIWOH"
                    statusFilters.Add(String.Format("{0}.status <> ", tableName) & CStr(2))
                Case "MIWOD"
                    statusFilters.Add("[wohId@MIWOH>status] <> " & CStr(2))
                Case "MIMOH"
                    statusFilters.Add(String.Format("{0}.moStat <> ", tableName) & CStr(2))
                Case "MIMOMD", "MIMORD"
                    statusFilters.Add("[mohId@MIMOH>moStat] <> " & CStr(2))
            End Select
        End If

        ' The inactive-record exclusion applies only to MIITEM, comparing status with 1.
        If hideInactiveRecords And tableName = "MIITEM" Then
            statusFilters.Add(String.Format("{0}.status <> ", tableName) & CStr(1))
        End If

        gridFilter = alertGrid.GetAttribute("filter")
        ' The grid filter is skipped when its text already appears anywhere in the query filter,
        ' so it is not added twice.
        If Not String.IsNullOrWhiteSpace(gridFilter) And Not filter.Contains(gridFilter) Then
            If Not String.IsNullOrWhiteSpace(filter) Then
                filter += String.Format(" AND {0}", gridFilter)
            Else
                filter += String.Format("{0}", gridFilter)
            End If
        End If

        ' Example for MIPOH with query "a = 1", grid filter "b = 2" and hideClosedOrders set: "a =
        ' 1 AND b = 2 AND MIPOH.poStatus <> 2".
        If statusFilters.Any() Then
            If Not String.IsNullOrWhiteSpace(filter) Then
                filter += String.Format(" AND {0}", String.Join(" AND ", statusFilters))
            Else
                filter += String.Format("{0}", String.Join(" AND ", statusFilters))
            End If
        End If

        Return filter
    End Function

    ''' <summary>
    ''' Reloads the user config first, so any unsaved in-memory changes are replaced by the stored
    ''' record before this alert is updated and saved. Nothing happens when the alert cannot be
    ''' found.
    ''' </summary>
    Public Sub UpdateDashboardAlert(alertID As String, includeInMultiChartView As Boolean)
        Dim dashElement As XmlElement = getDashElement(alertID, True)
        If dashElement IsNot Nothing Then
            UpdateDashboardElement(dashElement, includeInMultiChartView)
            MIConfigManager.SaveUserConfig()
        End If
    End Sub

    Public Sub UpdateAllDashboardAlerts(includeInMultiChartView As Boolean)
        Dim dashElements As IEnumerable(Of XmlElement) = GetDashboardElements()
        If dashElements IsNot Nothing Then
            ' Only alerts that already have a chart element are touched; the config is not
            ' reloaded beforehand and is saved once after the loop.
            For Each dashElement As XmlElement In dashElements.Where(Function(dashElem) dashElem("chart") IsNot Nothing)
                UpdateDashboardElement(dashElement, includeInMultiChartView)
            Next
            MIConfigManager.SaveUserConfig()
        End If
    End Sub

    ''' <summary>
    ''' Sets chart/includeInMultiChartView, creating either element when missing; CStr gives "True"
    ''' or "False". It then copies the alert's inner XML into the dashboards node of UserConfig
    ''' under the same element name. That node must exist, since nothing here creates it.
    ''' </summary>
    Private Sub UpdateDashboardElement(dashElement As XmlElement, includeInMultiChartView As Boolean)
        If dashElement("chart") Is Nothing Then
            dashElement.AppendChild(dashElement.OwnerDocument.CreateElement("chart"))
        End If
        If dashElement("chart")("includeInMultiChartView") Is Nothing Then
            dashElement("chart").AppendChild(dashElement.OwnerDocument.CreateElement("includeInMultiChartView"))
        End If
        dashElement("chart")("includeInMultiChartView").InnerText = CStr(includeInMultiChartView)

        ' An element taken from a default alert document is not part of UserConfig, so its content
        ' must be copied in here for the save to keep it; only child content is copied, not
        ' attributes.
        Dim savedElement As XmlElement = MIConfigManager.UserConfig.DocumentElement("dashboards")(dashElement.Name)
        If savedElement IsNot Nothing Then
            savedElement.InnerXml = dashElement.InnerXml
            Return
        End If
        savedElement = MIConfigManager.UserConfig.CreateElement(dashElement.Name)
        savedElement.InnerXml = dashElement.InnerXml
        MIConfigManager.UserConfig.DocumentElement("dashboards").AppendChild(savedElement)
    End Sub

    ''' <summary>
    ''' Returns one DashboardAlertInfo per element from GetDashboardElements, or Nothing when logon
    ''' fails, there are no elements, or building an entry throws; uses the same logon and logoff
    ''' handling as ReadExportData.
    ''' </summary>
    Public Function GetDashboardAlerts() As List(Of DashboardAlertInfo)
        ClearErrors()
        Dim didLogin As Boolean = False
        If Not loggedOn Then
            If Logon(False) Then
                didLogin = True
            Else
                Return Nothing
            End If
        End If

        Try
            Dim dashElements As IEnumerable(Of XmlElement) = GetDashboardElements()
            If dashElements Is Nothing Then
                Return Nothing
            End If

            Dim alerts As New List(Of DashboardAlertInfo)
            For Each dashElement As XmlElement In dashElements
                alerts.Add(getDashboardAlertInfo(dashElement))
            Next
            Return alerts

        Catch ex As Exception
            AddError(ex.Message)
            Return Nothing
        Finally
            If didLogin Then DoLogoff()
        End Try
    End Function

#End Region

End Class
