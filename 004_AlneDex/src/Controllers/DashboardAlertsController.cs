/*
 * Serves the dashboard's alert endpoints, each working through the APISession that SetupSession
 * returns for the request. The chart endpoint turns an alert ID, the "[All]" marker or a custom
 * chart layout into a list of alert IDs, then returns each alert's grouped rows. The grid endpoint
 * combines the alert's where clause with client filters, saves any new sort and applies the saved
 * column layout. It returns one page of rows with column labels and page row indexes, plus, when
 * paging one record at a time, the record and header record used by action buttons. The export
 * endpoint writes the filtered rows to an Excel workbook, and the remaining endpoints list alerts
 * and set their multi-chart flag. Every endpoint touches the session only when it is non-null and
 * reports failures, including exceptions, as BadRequest.
 */
using DordeDex;
using AlneDex.Classes;
using AlneDex.Filters;
using AlneDex.Models;
using AlneDex.Models.DashboardAlerts;
using AlneDex.Models.Errors;
using AlneDex.Models.Query;
using NPOI.SS.UserModel;
using NPOI.XSSF.UserModel;
using System;
using System.Collections.Generic;
using System.Data;
using System.Dynamic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Reflection;
using System.Web.Http;

namespace AlneDex.Controllers
{
    /// <summary>
    /// Each endpoint keeps message and statusCode as running locals, starting at "Failure" and
    /// BadRequest. SetupSession may change them through ref, and the endpoint overwrites them on
    /// success or error before handing them to Response, which comes from BaseMMController.
    /// </summary>
    public class DashboardAlertsController : BaseMMController
    {
        [UseStaThread]
        [HttpGet]
        [ValidateModelState]
        [Route("api/DashboardChart")]
        public HttpResponseMessage GetDashboardChartData(string dashboardAlertID = "[All]")
        {
            string message = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> dashboardChartData = new List<ExpandoObject>();
            APISession session = SetupSession(ref statusCode, ref message);

            // A blank dashboardAlertID skips all work, so the response carries whatever message
            // and status SetupSession left, with an empty list.
            if (session != null && !string.IsNullOrWhiteSpace(dashboardAlertID))
            {
                try
                {
                    // Holds the alert IDs to chart, in the order they will appear in the response.
                    // The three branches below fill it from all flagged alerts, from a saved
                    // layout, or from the single ID given.
                    List<string> selectedAlerts = new List<string>();

                    // "[All]" is also the parameter's default, so a request without it charts
                    // every alert whose IncludeInMultiChartView flag is set.
                    if (dashboardAlertID == "[All]")
                    {
                        session.GetDashboardAlerts()
                            .Where(alert => alert.IncludeInMultiChartView)
                            .ToList()
                            .ForEach(alert => selectedAlerts.Add(alert.ID));
                    }
                    else if (dashboardAlertID.StartsWith("CustomChartLayout"))
                    {
                        // SingleOrDefault throws if two layouts share the ID, and the catch below
                        // turns that into a BadRequest with the exception text. An unknown layout
                        // ID leaves selectedAlerts empty and ends in an OK response with no chart
                        // data.
                        DashboardChartLayoutInfo layout = session.GetDashboardChartLayouts()
                            .SingleOrDefault(l => l.ID == dashboardAlertID);

                        if (layout != null)
                        {
                            layout.IncludedCharts
                                .ToList()
                                .ForEach(alert => selectedAlerts.Add(alert.ID));
                        }
                    }
                    else
                    {
                        selectedAlerts.Add(dashboardAlertID);
                    }

                    // With nothing selected the request still succeeds: the else branch reports OK
                    // with an empty list, for example when no alert has the multi-chart flag set.
                    if (selectedAlerts.Any())
                    {
                        // Each successful alert ends with continue, while any failure falls
                        // through to the break at the bottom, so processing stops at the first bad
                        // alert. Alerts already added stay in the list, but the failure's status
                        // and message replace the earlier OK. For example, with three alerts where
                        // the second has no GroupBy, the response holds the first alert's data
                        // with BadRequest and "Chart configuration for ... was not found!".
                        foreach (string alertId in selectedAlerts)
                        {
                            DashboardAlertDetailsInfo details = session.GetDashboardAlertDetails(alertId);
                            if (details != null)
                            {
                                // A chart needs a grouping column. The same GroupBy value is
                                // passed to ReadTable as its last argument.
                                if (details.GroupBy.ToString().Length > 0)
                                {
                                    DataTable dataTable = session.ReadTable(details.TableName, details.WhereClause, -1, new DataTableFormatting(), details.GroupBy);
                                    if (dataTable != null)
                                    {
                                        // Set on every successful alert, so only a later failure
                                        // can turn the result back to BadRequest.
                                        message = QuerySuccessful;
                                        statusCode = HttpStatusCode.OK;

                                        // The display name prefers the column caption from the
                                        // returned table and falls back to the raw GroupBy name
                                        // when the table has no such column.
                                        if (dataTable.Columns.Contains(details.GroupBy))
                                        {
                                            details.GroupByDisplayName = dataTable.Columns[details.GroupBy].Caption;
                                        }
                                        else
                                        {
                                            details.GroupByDisplayName = details.GroupBy;
                                        }

                                        // Each entry in the response is one object with two keys,
                                        // dashboardDetails and chartData, added through the
                                        // dictionary view so the key names are set at run time.
                                        dynamic alertData = new ExpandoObject();

                                        IDictionary<string, object> alertDataDict = alertData;
                                        alertDataDict.Add(new KeyValuePair<string, object>("dashboardDetails", details));

                                        List<ExpandoObject> chartData = new List<ExpandoObject>();

                                        foreach (DataRow row in dataTable.Rows)
                                        {
                                            dynamic chartRecord = new ExpandoObject();

                                            // We are not using any 'Update' method so just cast chartRecord to an
                                            // IDictionary to be able to add key/value pairs to the ExpandoObject
                                            // without including them as properties of the class.
                                            IDictionary<string, object> updates = chartRecord;

                                            // Every column of the row becomes one key of the
                                            // record. A DBNull value gives "(Unselected)", a null
                                            // or empty result of the string cast gives "(Empty)",
                                            // and a non-empty string is kept as it is.
                                            for (int index = 0; index < row.ItemArray.Length; ++index)
                                            {
                                                string rowValue;

                                                if (Convert.IsDBNull(row[index]))
                                                {
                                                    rowValue = "(Unselected)";
                                                }
                                                else if (string.IsNullOrEmpty(row[index] as string))
                                                {
                                                    rowValue = "(Empty)";
                                                }
                                                else
                                                {
                                                    rowValue = row[index] as string;
                                                }

                                                // Keys use each column's ColumnName; the caption is
                                                // only used for GroupByDisplayName above.
                                                updates.Add(new KeyValuePair<string, object>(dataTable.Columns[index].ColumnName, rowValue));
                                            }

                                            chartData.Add(chartRecord);
                                        }

                                        alertDataDict.Add(new KeyValuePair<string, object>("chartData", chartData));
                                        dashboardChartData.Add(alertData);
                                        continue;
                                    }

                                    // Reached only when ReadTable returned null, since the success
                                    // path ends with continue.
                                    statusCode = HttpStatusCode.BadRequest;
                                    message = string.Format("There was an error while retrieving dashboard data for {0}.", details.DisplayName);
                                }
                                else
                                {
                                    statusCode = HttpStatusCode.BadRequest;
                                    message = string.Format("Chart configuration for {0} was not found!", details.DisplayName);
                                }
                            }
                            else
                            {
                                statusCode = HttpStatusCode.BadRequest;
                                message = string.Format("There was an error while retrieving dashboard details for {0}.", alertId);
                            }

                            // Every failure branch reaches this break, which ends the loop after
                            // the first alert that could not be charted.
                            break;
                        }
                    }
                    else
                    {
                        message = QuerySuccessful;
                        statusCode = HttpStatusCode.OK;
                    }
                }
                catch (Exception ex)
                {
                    // Any exception, including one from SingleOrDefault or ReadTable, becomes
                    // BadRequest with the exception message, while dashboardChartData keeps the
                    // alerts added so far.
                    statusCode = HttpStatusCode.BadRequest;
                    message = ex.Message;
                }
            }

            return Response(statusCode, message, dashboardChartData);
        }

        [UseStaThread]
        [HttpPost]
        [ValidateModelState]
        [Route("api/DashboardAlertData")]
        public HttpResponseMessage GetDashboardAlertData([FromBody] DashboardAlertQuery data)
        {
            string message = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> queryResults = new List<ExpandoObject>();
            APISession session = SetupSession(ref statusCode, ref message);

            // Only an Unauthorized status from SetupSession stops the request here. A null session
            // with another status skips the work inside the try and returns the message and status
            // SetupSession left, with an empty list.
            if (statusCode != HttpStatusCode.Unauthorized)
            {
                try
                {
                    if (session != null)
                    {
                        // Each failed lookup below returns at once with its own message; only
                        // exceptions and a null session reach the shared Response at the end.
                        DashboardAlertDetailsInfo details = session.GetDashboardAlertDetails(data.DashboardAlertID);
                        if (details != null)
                        {
                            string tableName = details.TableName.ToString();
                            TableDef table = GetTableDef(tableName);
                            if (table != null)
                            {
                                if (table.Queryable)
                                {
                                    // This single result object collects, in order,
                                    // dashboardDetails, sort, columns, prevPageRowIndex,
                                    // nextPageRowIndex, actionRecord, headerActionRecord and
                                    // queryResults, and it is returned as the only element of the
                                    // list.
                                    dynamic queryResult = new ExpandoObject();

                                    // We are not using any 'Update' method so just cast queryResult to an
                                    // IDictionary to be able to add key/value pairs to the ExpandoObject
                                    // without including them as properties of the class.
                                    IDictionary<string, object> updates = queryResult;
                                    updates.Add(new KeyValuePair<string, object>("dashboardDetails", details));

                                    // The page size always comes from the alert's saved details,
                                    // overriding any page size the client sent in QueryOptions.
                                    data.QueryOptions.PageSize = details.PageSize;
                                    string whereClause = details.WhereClause.ToString();

                                    // The client filter is converted from formatted values and
                                    // ANDed with the alert's own where clause. Each side is
                                    // parenthesised so an OR inside one cannot change the other:
                                    // "a = 1 OR a = 2" and "b = 3" give "(a = 1 OR a = 2) AND (b =
                                    // 3)". An empty built filter leaves the alert clause
                                    // unchanged.
                                    if (data.Filter != null)
                                    {
                                        string filter = BuildFilter(PrepareFilterFromFormattedValues(session, tableName, data.Filter));
                                        if (filter.Length > 0)
                                        {
                                            if (whereClause.Length > 0)
                                            {
                                                whereClause = string.Format("({0}) AND ({1})", whereClause, filter);
                                            }
                                            else
                                            {
                                                whereClause = filter;
                                            }
                                        }
                                    }

                                    // Stays null unless paging is one record at a time. In that
                                    // mode GetKeys turns the client's PageKeys into key values
                                    // using the one-row mapTable, and those keys are passed to
                                    // Query to select the record.
                                    object[] pageKeys = null;

                                    // Get a data table just to get the columns and primary keys
                                    DataTable mapTable = session.GetTable(tableName, true, 1);
                                    session.SetStandardColDefs(table.Mapping, tableName);

                                    if (data.QueryOptions?.PagingType == PagingType.OneRecord)
                                    {
                                        pageKeys = session.GetKeys(table.Mapping, data.QueryOptions?.PageKeys, mapTable, MapFormat.NoFormattedValues, true, tableName);
                                    }

                                    // Save updated sort
                                    if (data.HasSort)
                                    {
                                        // A client-supplied sort is saved before the grid info is
                                        // read back, so the saved sort returned and passed to
                                        // Query below already includes it. Any direction other
                                        // than Ascending is stored as Descending.
                                        AlertSort alertSorts = new AlertSort();
                                        alertSorts.AddRange(data.Sort.Select(p => new AlertColumnSort
                                        {
                                            columnId = p.ColumnId,
                                            direction = p.Direction == AlneDex.Models.Query.SortDirection.Ascending ? DordeDex.SortDirection.Ascending : DordeDex.SortDirection.Descending
                                        }));

                                        session.UpdateAlertGridSort(data.DashboardAlertID, alertSorts);
                                    }

                                    // Get grid info with saved sort
                                    DashboardAlertGridInfo gridInfo = session.GetDashboardAlertGridInfo(data.DashboardAlertID, true);

                                    // Make a copy of the table mapping
                                    Dictionary<string, TableColDef> mapping = table.Mapping.ToDictionary(
                                        kvPair => kvPair.Key,
                                        kvPair => new TableColDef(kvPair.Value)
                                    );

                                    // Get saved dashboard column layout
                                    if (gridInfo?.Columns != null)
                                    {
                                        // Each saved layout column either sets the position of the
                                        // mapped column with the same DBName or is added under its
                                        // own name as an extra column. FirstOrDefault returns a
                                        // default pair whose Value is null when nothing matches,
                                        // and that is what the null check detects.
                                        foreach (DashboardAlertGridColumnInfo dashGridCol in gridInfo.Columns)
                                        {
                                            var column = mapping.FirstOrDefault(map => map.Value.DBName == dashGridCol.Name).Value;
                                            if (column != null)
                                            {
                                                // Only columns named in the layout get a position
                                                // here. The steps after the loop hide every column
                                                // whose position is -1 and then sort by position, so
                                                // with nonnegative layout positions the hidden
                                                // columns come first in the rebuilt dictionary. That
                                                // dictionary's order later decides the order of the
                                                // columns list.
                                                column.ColumnPosition = dashGridCol.Position;
                                            }
                                            else
                                            {
                                                // Add properties not associated with the table mapping
                                                mapping.Add(
                                                    dashGridCol.Name,
                                                    new TableColDef(dashGridCol.Name, false, 0, false, false, dashGridCol.Position, false)
                                                );
                                            }
                                        }

                                        // Hide any columns not included in the saved dashboard layout
                                        mapping
                                            .Where(kvPair => kvPair.Value.ColumnPosition == -1)
                                            .ToList()
                                            .ForEach(kvPair => kvPair.Value.IsHidden = true);

                                        // Reorder the column mappings to reflect the saved user layout
                                        mapping = mapping
                                            .OrderBy(map => map.Value.ColumnPosition)
                                            .ToDictionary(kvPair => kvPair.Key, kvPair => kvPair.Value);
                                    }

                                    // Add sort info to the result
                                    if (gridInfo?.Sort != null && gridInfo?.Sort.Count > 0)
                                    {
                                        // The sort returned to the client is the saved one just
                                        // read back, converted to the query model's types. With no
                                        // saved sort, an empty sequence is sent so the sort key is
                                        // always present.
                                        updates.Add(new KeyValuePair<string, object>("sort", gridInfo.Sort.Select(p => new AlneDex.Models.Query.ColumnSort
                                        {
                                            ColumnId = p.columnId,
                                            Direction = p.direction == DordeDex.SortDirection.Ascending ? AlneDex.Models.Query.SortDirection.Ascending : AlneDex.Models.Query.SortDirection.Descending
                                        })));
                                    }
                                    else
                                    {
                                        updates.Add(new KeyValuePair<string, object>("sort", Enumerable.Empty<AlertColumnSort>()));
                                    }

                                    DataTable queryTable = null;

                                    // Query fills queryTable through ref, and the columns list and
                                    // page row indexes below read it, so they must come after this
                                    // call. Query receives the reordered mapping and the saved
                                    // sort.
                                    List<ExpandoObject> queryRows = Query(session, tableName, mapping, whereClause, data.QueryOptions, ref queryTable, null,
                                        MapFormat.NoFormattedValues, new DataTableFormatting(), pageKeys, mapTable, gridInfo?.Sort);

                                    List<AlertColumn> alertColumns = new List<AlertColumn>();
                                    // Columns are listed in the mapping's order, using DBName as
                                    // the ID and the caption from the queried table as the label.
                                    // Mapping entries whose DBName is not a column of queryTable
                                    // are left out of the list.
                                    foreach (KeyValuePair<string, TableColDef> kvPair in mapping)
                                    {
                                        if (queryTable.Columns.Contains(kvPair.Value.DBName))
                                        {
                                            alertColumns.Add(new AlertColumn()
                                            {
                                                ColumnId = kvPair.Value.DBName,
                                                ColumnLabel = queryTable.Columns[kvPair.Value.DBName].Caption,
                                                IsHidden = kvPair.Value.IsHidden
                                            });
                                        }
                                    }

                                    updates.Add(new KeyValuePair<string, object>("columns", alertColumns));

                                    // Row indexes are zero-based: with 25 rows lastRowIndex is 24,
                                    // and an empty table gives 0, so prev and next both stay 0.
                                    int lastRowIndex = queryTable != null && queryTable.Rows.Count > 0 ? queryTable.Rows.Count - 1 : 0;
                                    int prevRowIndex = 0;
                                    int nextRowIndex = lastRowIndex;

                                    // Page indexes are searched for only when the table's default
                                    // view has a sort and paging is not one record at a time.
                                    // Otherwise prev is 0 and next is the last row index.
                                    if (!string.IsNullOrEmpty(queryTable?.DefaultView.Sort))
                                    {
                                        if (data.QueryOptions?.PagingType != PagingType.OneRecord && queryTable.Rows.Count > 0)
                                        {
                                            // ApplyDefaultSort on a view with no Sort orders the
                                            // rows by primary key. So dataView[0] and
                                            // dataView[lastRowIndex] hold the rows with the lowest
                                            // and highest keys, and their key values are collected
                                            // into firstPK and lastPK.
                                            DataView dataView = new DataView(queryTable)
                                            {
                                                ApplyDefaultSort = true
                                            };

                                            DataColumn[] tablePK = queryTable.PrimaryKey;
                                            object[] firstPK = new object[tablePK.Length];
                                            object[] lastPK = new object[tablePK.Length];

                                            for (int pkIndex = 0; pkIndex < tablePK.Length; pkIndex++)
                                            {
                                                firstPK[pkIndex] = dataView[0].Row[tablePK[pkIndex]];
                                                lastPK[pkIndex] = dataView[lastRowIndex].Row[tablePK[pkIndex]];
                                            }

                                            // Both key sets are then looked up in the table's
                                            // sorted default view. A negative result for the first
                                            // key is raised to 0, and a negative result for the
                                            // last key falls back to lastRowIndex, so neither
                                            // index sent is negative.
                                            prevRowIndex = Math.Max(queryTable.DefaultView.FindByColumnValues(firstPK, tablePK), 0);
                                            nextRowIndex = queryTable.DefaultView.FindByColumnValues(lastPK, tablePK);

                                            if (nextRowIndex < 0)
                                            {
                                                nextRowIndex = lastRowIndex;
                                            }
                                        }
                                    }

                                    updates.Add(new KeyValuePair<string, object>("prevPageRowIndex", prevRowIndex));
                                    updates.Add(new KeyValuePair<string, object>("nextPageRowIndex", nextRowIndex));


                                    dynamic actionRecord = null;
                                    dynamic headerActionRecord = null;

                                    // Action records are fetched only when the page has rows, the
                                    // alert defines actions, and paging is one record at a time
                                    // with page keys; otherwise both are sent as null.
                                    if (queryRows.Any() && details.Actions.Length > 0)
                                    {
                                        if (data.QueryOptions?.PagingType == PagingType.OneRecord && pageKeys.Length != 0)
                                        {
                                            // A page key has value and the grid is Paging By Record
                                            // Get the parent details directly.
                                            List<ExpandoObject> recordResults = Query(session, tableName, table.Mapping, whereClause,
                                                data.QueryOptions, ref queryTable, null, MapFormat.NoEnums, null,
                                                pageKeys, null, null);

                                            if (recordResults != null)
                                            {
                                                actionRecord = recordResults.FirstOrDefault();

                                                // This is needed to fill in any ActionButtonInfo tokens with the detail context
                                                if (new[] { "MIMOH", "MIWOH", "MIPOH" }.Contains(tableName))
                                                {
                                                    headerActionRecord = actionRecord;
                                                }
                                                else if (new[] { "MIMORD", "MIMOMD", "MIWOD", "MIPOD" }.Contains(tableName))
                                                {
                                                    // The ActionButton might be singular to Header only, in that case get the Header record too
                                                    string headerTableName;
                                                    string headerPKName;

                                                    // Detail tables map to their header table and header
                                                    // key column: MIWOD to MIWOH by wohId, MIPOD to
                                                    // MIPOH by pohId, and both MIMORD and MIMOMD to
                                                    // MIMOH by mohId.
                                                    if (tableName == "MIWOD")
                                                    {
                                                        headerTableName = "MIWOH";
                                                        headerPKName = "wohId";
                                                    }
                                                    else if (tableName == "MIPOD")
                                                    {
                                                        headerTableName = "MIPOH";
                                                        headerPKName = "pohId";
                                                    }
                                                    else
                                                    {
                                                        headerTableName = "MIMOH";
                                                        headerPKName = "mohId";
                                                    }

                                                    TableDef headerTable = GetTableDef(headerTableName);
                                                    if (headerTable != null && headerTable.Queryable)
                                                    {
                                                        // The header is found by comparing its key column
                                                        // with the first page key as a quoted literal, with
                                                        // single quotes doubled. For example, a key of AB'1
                                                        // gives MIWOH.wohId = 'AB''1'; the first page key is
                                                        // used as the header's ID.
                                                        string headerWhereClause = string.Format("{0}.{1} = '{2}'", headerTableName, headerPKName, pageKeys[0]?.ToString().Replace("'", "''"));

                                                        List<ExpandoObject> headerResults = Query(session, headerTableName, headerTable.Mapping, headerWhereClause, data.QueryOptions,
                                                            ref queryTable, null, MapFormat.NoEnums, null, new[] { pageKeys[0] }, null, null);

                                                        // If the header table is missing or not queryable,
                                                        // or its query returns nothing, headerActionRecord
                                                        // stays null while actionRecord is still sent.
                                                        if (headerResults != null)
                                                        {
                                                            headerActionRecord = headerResults.FirstOrDefault();
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }

                                    updates.Add(new KeyValuePair<string, object>("actionRecord", actionRecord));
                                    updates.Add(new KeyValuePair<string, object>("headerActionRecord", headerActionRecord));

                                    updates.Add(new KeyValuePair<string, object>("queryResults", queryRows));
                                    queryResults.Add(queryResult);

                                    // Success returns straight from here; the shared Response
                                    // after the catch is reached only on an exception or when the
                                    // session is null.
                                    message = QuerySuccessful;
                                    statusCode = HttpStatusCode.OK;
                                    return Response(statusCode, message, queryResults);
                                }

                                return Response(HttpStatusCode.BadRequest, "Table is not Queryable");
                            }

                            return Response(HttpStatusCode.BadRequest, "Invalid Table");
                        }

                        return Response(HttpStatusCode.BadRequest, "Error retrieving dashboard alert details");
                    }
                }
                catch (Exception ex)
                {
                    // The exception text becomes the message, and queryResults is still empty
                    // because the result object is added only at the very end.
                    statusCode = HttpStatusCode.BadRequest;
                    message = ex.Message;
                }
            }

            return Response(statusCode, message, queryResults);
        }

		[UseStaThread]
        [HttpPost]
        [ValidateModelState]
        [Route("api/DashboardAlertData/Export")]
        public HttpResponseMessage ExportDashboardAlertData([FromBody] DashboardAlertQuery queryData)
        {
            string message = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;
            APISession session = SetupSession(ref statusCode, ref message);

            // Failures in the export return a bare HttpResponseMessage instead of using Response,
            // with the text in ReasonPhrase and no body. An Unauthorized result from SetupSession
            // is also reported as BadRequest.
            if (statusCode == HttpStatusCode.Unauthorized || session == null)
            {
                return new HttpResponseMessage(HttpStatusCode.BadRequest)
                {
                    ReasonPhrase = message
                };
            }

            try
            {
                DashboardAlertDetailsInfo details = session.GetDashboardAlertDetails(queryData.DashboardAlertID);
                if (details == null)
                {
                    return new HttpResponseMessage(HttpStatusCode.BadRequest)
                    {
                        ReasonPhrase = "Error retrieving dashboard alert details"
                    };
                }

                string tableName = details.TableName.ToString();
                TableDef table = GetTableDef(tableName);
                if (table == null)
                {
                    return new HttpResponseMessage(HttpStatusCode.BadRequest)
                    {
                        ReasonPhrase = "Invalid Table"
                    };
                }

                if (!table.Queryable)
                {
                    return new HttpResponseMessage(HttpStatusCode.BadRequest)
                    {
                        ReasonPhrase = "Table is not Queryable"
                    };
                }

                // The where clause is built the same way as in GetDashboardAlertData, but no
                // paging, sort or column layout is applied; ReadExportData receives only the table
                // name and the combined clause.
                string whereClause = details.WhereClause.ToString();

                if (queryData.Filter != null)
                {
                    string filter = BuildFilter(PrepareFilterFromFormattedValues(session, tableName, queryData.Filter));
                    if (filter.Length > 0)
                    {
                        if (whereClause.Length > 0)
                        {
                            whereClause = string.Format("({0}) AND ({1})", whereClause, filter);
                        }
                        else
                        {
                            whereClause = filter;
                        }
                    }
                }

                DataTable results = session.ReadExportData(tableName, whereClause);

                // The workbook has one sheet named after the table. Row 0 holds the DataTable
                // column names (not captions), and each data row i is written to sheet row i + 1.
                XSSFWorkbook workbook = new XSSFWorkbook();
                ISheet sheet = workbook.CreateSheet(tableName);
                IRow headerRow = sheet.CreateRow(0);

                // Add column headers
                for (int colIndex = 0; colIndex < results.Columns.Count; colIndex++)
                {
                    string columnName = results.Columns[colIndex].ColumnName;
                    headerRow.CreateCell(colIndex).SetCellValue(columnName);
                }

                // Add data rows
                for (int rowIndex = 0; rowIndex < results.Rows.Count; rowIndex++)
                {
                    IRow dataRow = sheet.CreateRow(rowIndex + 1);
                    DataRow sourceRow = results.Rows[rowIndex];

                    for (int colIndex = 0; colIndex < results.Columns.Count; colIndex++)
                    {
                        string columnName = results.Columns[colIndex].ColumnName;
                        Type columnType = results.Columns[colIndex].DataType;
                        ICell cell = dataRow.CreateCell(colIndex);

                        // Every cell is written as text. DBNull becomes an empty string, and
                        // DateTime uses the current culture's short date pattern "d". Decimal and
                        // double values keep at most four decimals with trailing zeros dropped, so
                        // 12.345678 gives "12.3457" and 5.0 gives "5"; other types use ToString.
                        object value = sourceRow[columnName];
                        string stringValue;

                        if (Convert.IsDBNull(value))
                        {
                            stringValue = "";
                        }
                        else if (columnType == typeof(DateTime))
                        {
                            stringValue = ((DateTime)value).ToString("d");
                        }
                        else if (columnType == typeof(decimal))
                        {
                            stringValue = ((decimal)value).ToString("0.####");
                        }
                        else if (columnType == typeof(double))
                        {
                            stringValue = ((double)value).ToString("0.####");
                        }
                        else
                        {
                            stringValue = value.ToString();
                        }

                        cell.SetCellValue(stringValue);
                    }
                }

                {
                    // leaveOpen keeps the MemoryStream open after Write so ToArray can read the
                    // finished workbook. The bytes are sent as an xlsx attachment that is always
                    // named Alerts.xlsx, whatever the alert or table.
                    using (MemoryStream stream = new MemoryStream())
                    {
                        workbook.Write(stream, leaveOpen: true);
                        stream.Flush();
                        stream.Seek(0, SeekOrigin.Begin);

                        var byteContent = new ByteArrayContent(stream.ToArray())
                        {
                            Headers =
                            {
                                ContentType = new MediaTypeHeaderValue("application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"),
                                ContentDisposition = new ContentDispositionHeaderValue("attachment")
                                {
                                    FileName = "Alerts.xlsx"
                                }
                            }
                        };

                        return new HttpResponseMessage(HttpStatusCode.OK)
                        {
                            Content = byteContent
                        };
                    }
                }

            }
            catch (Exception)
            {
                // Any exception during the export is reported with the message variable as
                // SetupSession left it, rather than the exception text.
                return new HttpResponseMessage(HttpStatusCode.BadRequest)
                {
                    ReasonPhrase = message
                };
            }
        }

		[UseStaThread]
        [HttpGet]
        [ValidateModelState]
        [Route("api/DashboardAlerts")]
        public HttpResponseMessage GetDashboardAlerts()
        {
            string message = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> alerts = new List<ExpandoObject>();
            APISession session = SetupSession(ref statusCode, ref message);

            if (session != null)
            {
                List<DashboardAlertInfo> dashAlerts = null;

                try
                {
                    // A null list from GetDashboardAlerts is treated as an error: it keeps the
                    // BadRequest status and gets its own message. An empty list succeeds with no
                    // alerts.
                    dashAlerts = session.GetDashboardAlerts();
                    if (dashAlerts != null)
                    {
                        message = QuerySuccessful;
                        statusCode = HttpStatusCode.OK;

                        foreach (DashboardAlertInfo alert in dashAlerts)
                        {
                            // Each alert becomes an expando built by AsDictionary with binding
                            // flags that select public instance members declared on the type
                            // itself, not inherited ones.
                            IDictionary<string, object> alertRecord = alert.AsDictionary(BindingFlags.DeclaredOnly | BindingFlags.Instance | BindingFlags.Public);
                            alerts.Add(alertRecord.ToExpando());
                        }
                    }
                    else
                    {
                        message = "There was an error while retrieving dashboard alerts.";
                    }
                }
                catch (Exception ex)
                {
                    statusCode = HttpStatusCode.BadRequest;
                    message = ex.Message;
                }
            }

            return Response(statusCode, message, alerts);
        }



        [UseStaThread]
        [HttpPost]
        [ValidateModelState]
        [Route("api/DashboardAlert")]
        public HttpResponseMessage UpdateDashboardAlertRecord([FromBody] DashboardAlertDefinition data)
        {
            string message = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;
            APISession session = SetupSession(ref statusCode, ref message);

            if (session != null)
            {
                try
                {
                    // Only the alert's ID and its IncludeInMultiChartView flag are passed to the
                    // session. On Failure, the message comes from the first session error after
                    // ordering by informational; OrderBy is stable, so errors with equal values
                    // keep their order. With no errors recorded, the response stays "Failure" with
                    // BadRequest.
                    if (session.UpdateDashboardAlert(data.ID, data.IncludeInMultiChartView) == APISession.APIResult.FAILURE)
                    {
                        if (session.Errors.Count > 0)
                            message = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                    else
                    {
                        // Success is reported with the message "Valid" and no data, unlike the
                        // query endpoints, which use QuerySuccessful.
                        message = "Valid";
                        statusCode = HttpStatusCode.OK;
                    }
                }
                catch (Exception ex)
                {
                    statusCode = HttpStatusCode.BadRequest;
                    message = ex.Message;
                }
            }

            return Response(statusCode, message);
        }


        [UseStaThread]
        [HttpPost]
        [ValidateModelState]
        [Route("api/UpdateAllDashboardAlerts")]
        public HttpResponseMessage UpdateAllDashboardAlerts([FromBody] DashboardAlertDefinition data)
        {
            string message = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;
            APISession session = SetupSession(ref statusCode, ref message);

            if (session != null)
            {
                try
                {
                    // Applies one IncludeInMultiChartView value to every alert in a single session
                    // call. Errors and success are reported the same way as in
                    // UpdateDashboardAlertRecord.
                    if (session.UpdateAllDashboardAlerts(data.IncludeInMultiChartView) == APISession.APIResult.FAILURE)
                    {
                        if (session.Errors.Count > 0)
                            message = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                    else
                    {
                        message = "Valid";
                        statusCode = HttpStatusCode.OK;
                    }
                }
                catch (Exception ex)
                {
                    statusCode = HttpStatusCode.BadRequest;
                    message = ex.Message;
                }
            }

            return Response(statusCode, message);
        }
    }
}
