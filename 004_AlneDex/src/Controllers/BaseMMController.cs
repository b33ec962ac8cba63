/*
 * Serves as the shared base for Web API controllers that expose named database tables over HTTP.
 * It holds the catalogue of table and process definitions, resolves the caller's session from the
 * Authorization header, and turns session reads, writes and process calls into JSON responses. A
 * typical call runs SetupSession first. It then converts client filters with a PrepareFilter
 * variant, joins them into a filter string with BuildFilter, and reads or writes through the
 * session. The returned DataTables are reshaped into ExpandoObject lists by a
 * FormatDataTableForResults overload and wrapped by Response. Rows in the component's ErrorTable
 * decide the status code and message, and the component is disposed only after its tables have
 * been formatted.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Dynamic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Text.RegularExpressions;
using System.Web.Http;

using Toolkit;

using IxviLor.Client.MISTransactionLogComponent;
using IxviLor.Client.MISourceComponent;
using AlneDex.Classes;
using AlneDex.Models.Errors;
using AlneDex.Models.Query;
using IxviLor;
using IxviLor.ClientGlobals;
using IxviLor.Globals;
using DordeDex;

namespace AlneDex.Controllers {
    /// <summary>
    /// Keeps no state beyond the two definition dictionaries, which every instance builds anew.
    /// Each request helper starts from BadRequest with the message "Failure", and only a valid
    /// session together with an empty error table moves the result to OK.
    /// </summary>
    public class BaseMMController : ApiController {

        /// <summary>
        /// Keyed by the name callers use; the first constructor argument becomes TableName. The
        /// MASTER and DETAILS keys reuse a base table name such as MIITEM, so a lookup by a
        /// dataset's table name reaches only the plain entry. No entry enables key generation, so
        /// GeneratableID stays null throughout. Every entry whose update, delete and insert flags
        /// are all true also carries a generic mapping, and MIJOBD carries one without those flags.
        /// </summary>
        private readonly Dictionary<string, TableDef> _availableTables = new Dictionary<string, TableDef> {
	        {"MIBINQ", new TableDef("MIBINQ", "Bins", true, false, false, false, false, Mappings.MIBINQ)},
	        {"MIBLOC", new TableDef("MIBLOC", "BillOfMaterialLocationDetails", true, false, false, false, false, Mappings.MIBLOC)},
	        {"MIBOMD", new TableDef("MIBOMD", "BillOfMaterialDetails", true, true, true, true, false, Mappings.MIBOMD, GenericMappings.MIBOMD)},
	        {"MIBORD", new TableDef("MIBORD", "BillOfMaterialRoutingDetails", true, true, true, true, false, Mappings.MIBORD, GenericMappings.MIBORD)},
	        {"MIBOMH", new TableDef("MIBOMH", "BillsOfMaterial", true, true, true, true, false, Mappings.MIBOMH, GenericMappings.MIBOMH)},
	        {"MIDLOC", new TableDef("MIDLOC", "Locations", true, false, false, false, false, Mappings.MIDLOC)},
	        {"MIICST", new TableDef("MIICST", "ItemReceiptCostTable", true, false, false, false, false, Mappings.MIICST)},
	        {"MIILOC", new TableDef("MIILOC", "ItemLocationDetails", true, false, false, false, false, Mappings.MIILOC)},
	        {"MIITEM", new TableDef("MIITEM", "Items", true, true, true, true, false, Mappings.MIITEM, GenericMappings.MIITEM)},
	        {"MIJOBD", new TableDef("MIJOBD", "JobDetails", true, false, false, false, false, Mappings.MIJOBD, GenericMappings.MIJOBD)},
	        {"MIJOBH", new TableDef("MIJOBH", "Jobs", true, true, true, true, false, Mappings.MIJOBH, GenericMappings.MIJOBH)},
	        {"MILOGD", new TableDef("MILOGD", "MasterLogDetails", true, false, false, false, false, Mappings.MILOGD)},
	        {"MILOGH", new TableDef("MILOGH", "MasterLog", true, false, false, false, false, Mappings.MILOGH)},
	        {"MIMOH", new TableDef("MIMOH", "ManufacturingOrderHeaders", true, true, true, true, false, Mappings.MIMOH, GenericMappings.MIMOH)},
	        {"MIMOMD", new TableDef("MIMOMD", "ManufacturingOrderDetails", true, true, true, true, false, Mappings.MIMOMD, GenericMappings.MIMOMD)},
	        {"MIMORD", new TableDef("MIMORD", "ManufacturingOrderRoutings", true, true, true, true, false, Mappings.MIMORD, GenericMappings.MIMORD)},
	        {"MIMOWC", new TableDef("MIMOWC", "WorkCenters", true, false, false, false, false, Mappings.MIMOWC)},
	        {"MIMOWCC", new TableDef("MIMOWCC", "WorkCenterClasses", true, false, false, false, false, Mappings.MIMOWCC)},
	        {"MIMOWR", new TableDef("MIMOWR", "WorkCenterRoutes", true, false, false, false, false, Mappings.MIMOWR)},
	        {"MIPIBH", new TableDef("MIPIBH", "PhysicalInventoryHeaders", true, false, false, false, false, Mappings.MIPIBH)},
	        {"MIPOC", new TableDef("MIPOC", "PurchaseOrderAdditionalCosts", true, true, true, true, false, Mappings.MIPOC, GenericMappings.MIPOC)},
	        {"MIPOCV", new TableDef("MIPOCV", "PurchaseOrderAdditionalCostsTaxes", true, true, true, true, false, Mappings.MIPOCV, GenericMappings.MIPOCV)},
	        {"MIPOD", new TableDef("MIPOD", "PurchaseOrderDetails", true, true, true, true, false, Mappings.MIPOD, GenericMappings.MIPOD)},
	        {"MIPODC", new TableDef("MIPODC", "PurchaseOrderDetailAdditionalCosts", true, true, true, true, false, Mappings.MIPODC, GenericMappings.MIPODC)},
	        {"MIPOH", new TableDef("MIPOH", "PurchaseOrders", true, true, true, true, false, Mappings.MIPOH, GenericMappings.MIPOH)},
	        {"MIPOHX", new TableDef("MIPOHX", "PurchaseOrderExtensions", true, true, true, true, false, Mappings.MIPOHX, GenericMappings.MIPOHX)},
	        {"MIPORCVR", new TableDef("MIPORCVR", "PurchaseOrderRecievers", true, false, false, false, false, Mappings.MIPORCVR)},
	        {"MISLHIST", new TableDef("MISLHIST", "SerialLotTrackingHistory", true, false, false, false, false, Mappings.MISLHIST)},
	        {"MISLND", new TableDef("MISLND", "SerialLotNumberLocationDetails", true, false, false, false, false, Mappings.MISLND)},
	        {"MISLNH", new TableDef("MISLNH", "SerialLotNumbers", true, true, true, true, false, Mappings.MISLNH, GenericMappings.MISLNH)},
	        {"MISLTD", new TableDef("MISLTD", "SerialLotTrackingLogDetail", true, false, false, false, false, Mappings.MISLTD)},
	        {"MISLTH", new TableDef("MISLTH", "SerialLotTrackingLogHeader", true, false, false, false, false, Mappings.MISLTH)},
	        {"MISUPL", new TableDef("MISUPL", "Suppliers", true, false, false, false, false, Mappings.MISUPL)},
	        {"MITOOL", new TableDef("MITOOL", "Tools", true, false, false, false, false, Mappings.MITOOL)},
	        {"MIWOD", new TableDef("MIWOD", "WorkOrderDetails", true, true, true, true, false, Mappings.MIWOD, GenericMappings.MIWOD)},
	        {"MIWOH", new TableDef("MIWOH", "WorkOrders", true, true, true, true, false, Mappings.MIWOH, GenericMappings.MIWOH)},
	        {"MISCHID", new TableDef("MISCHID", "Schedules", true, false, false, false, false, Mappings.MISCHID)},
	        {"MIITEMMASTER", new TableDef("MIITEM", "ItemsMasterfiles", true, true, true, true, false, Mappings.MIITEMMASTER, GenericMappings.MIITEMMASTER)},
	        {"MIJOBHMASTER", new TableDef("MIJOBH", "JobsMasterfiles", true, true, true, true, false, Mappings.MIJOBHMASTER, GenericMappings.MIJOBHMASTER)},
	        {"MIJOBHDETAILS", new TableDef("MIJOBH", "JobsMasterfileDetails", true, true, true, true, false, Mappings.MIJOBHDETAILS, GenericMappings.MIJOBHDETAILS)},
	        {"MIBOMHMASTER", new TableDef("MIBOMH", "BomsMasterfiles", true, true, true, true, false, Mappings.MIBOMHMASTER, GenericMappings.MIBOMHMASTER)},
	        {"MIBOMHDETAILS", new TableDef("MIBOMH", "BomsMasterfileDetails", true, true, true, true, false, Mappings.MIBOMHDETAILS, GenericMappings.MIBOMHDETAILS)},
	        {"MIBOMDMASTER", new TableDef("MIBOMD", "BomdMasterfiles", true, true, true, true, false, Mappings.MIBOMDMASTER, GenericMappings.MIBOMDMASTER)},
	        {"MIBOMDAMASTER", new TableDef("MIBOMDA", "BomdaMasterfiles", true, true, true, true, false, Mappings.MIBOMDAMASTER, GenericMappings.MIBOMDAMASTER)},
	        {"MIBORDMASTER", new TableDef("MIBORD", "BordMasterfiles", true, true, true, true, false, Mappings.MIBORDMASTER, GenericMappings.MIBORDMASTER)},
	        {"MIILOCMASTER", new TableDef("MIILOC", "ItemLocationsMasterfiles", true, true, true, true, false, Mappings.MIILOCMASTER, GenericMappings.MIILOCMASTER)},
        };

        /// <summary>
        /// Lists the tables accepted by process calls. Entries without an initializer keep the
        /// ProcessTableDef defaults: no explicit tables, page size -1 and the single operation 0.
        /// MIMOH names its two detail tables, pages one record at a time and accepts operations 0
        /// and 1. MIJOBH accepts operations 1, 2 and 3.
        /// </summary>
        private readonly Dictionary<string, ProcessTableDef> _availableProcessTables = new Dictionary<string, ProcessTableDef> {
	        {"MIMOH", new ProcessTableDef("MIMOH", "ManufacturingOrderHeaders", ProcessMappings.MIMOH){ExplicitTables = new []{"MIMOMD", "MIMORD"}, PageSize = 1, AvailableOperations = new []{0,1}}},
	        {"MIPOH", new ProcessTableDef("MIPOH", "PurchaseOrderHeaders", ProcessMappings.MIPOH)},
	        {"MIXMOPC", new ProcessTableDef("MIXMOPC", "MOProcess", ProcessMappings.MIXMOPC)},
	        {"MIXWOPC", new ProcessTableDef("MIXWOPC", "WOProcess", ProcessMappings.MIXWOPC)},
	        {"MIXCHK", new ProcessTableDef("MIXCHK", "MiscProcess", ProcessMappings.MIXCHK)},
	        {"MIJOBH", new ProcessTableDef("MIJOBH", "JobCostDetails", ProcessMappings.MIJOBH){AvailableOperations = new []{1, 2, 3}}}
        };
        
        /// <summary>
        /// Describes one exposed table: its database name, its external name, which operations it
        /// permits, and the column mappings used to translate between client field names and
        /// database columns.
        /// </summary>
        protected class TableDef {
            public TableDef(string tableName, string externalTableName, bool queryable, bool updateable, bool deleteable 
	            , bool insertable, bool canGenerateKeys, Dictionary<string, TableColDef> mapping, Dictionary<string, GenericTableColDef> genericMapping = null, string generatableID=null) {
                // TableName is stored uppercased, but GetTableDef matches on dictionary keys and
                // external names rather than on this field, so it serves mainly as the response
                // name in GenericDatabase mode.
                TableName = tableName.ToUpper();
                ExternalTableName = externalTableName;
                Queryable = queryable;
                Updateable = updateable;
                Deleteable = deleteable;
                Insertable = insertable;
                CanGenerateKeys = canGenerateKeys;
                Mapping = mapping;
                GenericMapping = genericMapping;
                // GenericLookup inverts the generic mapping from description to database key,
                // which PrepareFilter uses in GenericMapping mode to translate a client field into
                // a column. ToDictionary throws ArgumentException on repeated descriptions, so
                // descriptions must be unique within one mapping for the table to be built at all.
                if (genericMapping != null) {
                    GenericLookup = genericMapping.ToDictionary(x=>x.Value.ColumnDescription, x=>x.Key);
                }
                // The three checks bind key generation to a generatable ID. Without generation no
                // ID may be given; with generation an ID is required and must be a key of the
                // column mapping. Any violation aborts construction, which for the field
                // initializer means the controller itself cannot be created.
                if (!canGenerateKeys && !string.IsNullOrEmpty(generatableID)) throw new ArgumentException("generatable ID cannot be provided if the table does not allow key generation");
                if (canGenerateKeys && string.IsNullOrEmpty(generatableID)) throw new ArgumentException("generatable ID must be supplied if the table is allowed to generate keys");
                if (canGenerateKeys && !mapping.ContainsKey(generatableID)) throw new ArgumentException("If the table can generate keys the key field must exist in the mapping");
                GeneratableID = generatableID;
            }

            public readonly string TableName;
            public readonly string ExternalTableName;
            public readonly bool Queryable;
            public readonly bool Updateable;
            public readonly bool Deleteable;
            public readonly bool Insertable;
            public readonly bool CanGenerateKeys;
            public readonly string GeneratableID;
            public readonly Dictionary<string, TableColDef> Mapping;
            public readonly Dictionary<string, GenericTableColDef> GenericMapping;
            public readonly Dictionary<string, string> GenericLookup;
        }

        /// <summary>
        /// Describes a table accepted by process calls, with its column mapping and a reverse
        /// lookup. The three settable properties let catalogue entries override paging, operations
        /// and the detail tables sent along.
        /// </summary>
        public class ProcessTableDef {
            public ProcessTableDef(string tableName, string externalTableName, Dictionary<string, ProcessTableColDef> processTableColDefs) {
                TableName = tableName;
                ExternalTableName = externalTableName;
                Mapping = processTableColDefs;
                // Lookup maps each database column name back to its mapping key. As with TableDef,
                // a repeated DBName makes ToDictionary throw and the definition cannot be built.
                Lookup = processTableColDefs.ToDictionary(x => x.Value.DBName, x => x.Key);
            }

            public readonly string TableName;
            public readonly string ExternalTableName;
            public readonly Dictionary<string, ProcessTableColDef> Mapping;
            public readonly Dictionary<string, string> Lookup;
            /// <summary>
            /// An empty array rather than null, so callers may enumerate it without a null check.
            /// </summary>
            public string[] ExplicitTables { get; set; } = new string[0];
            /// <summary>
            /// -1 is the value kept by every process table that does not set a page size.
            /// </summary>
            public int PageSize { get; set; } = -1;
            /// <summary>
            /// new int[1] holds one element of value 0, so an unconfigured process table accepts
            /// operation 0 alone.
            /// </summary>
            public int[] AvailableOperations { get; set; } = new int[1];
        }

        protected const string QuerySuccessful = "Query Successful";
        protected static string TRANSACTION_SUCCESSFUL = "Transaction Successful";

        /// <summary>
        /// Resolves a table by catalogue key first, then by external name, both without regard to
        /// case. For example, "items" uppercases to "ITEMS", misses the keys, and then matches the
        /// MIITEM entry through "Items". When nothing matches it returns null, and callers such as
        /// FormatDataSetsForResults skip that table.
        /// </summary>
        protected TableDef GetTableDef(string tableName) {
            if (_availableTables.ContainsKey(tableName.ToUpper())) {
                return _availableTables[tableName.ToUpper()];
            }
            foreach (var k in _availableTables) {
                if (k.Value.ExternalTableName.ToUpper() == tableName.ToUpper()) {
                    return k.Value;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the cached session for the request, or null with code and message set to
        /// Unauthorized. On success code and message are left untouched, so each caller's preset
        /// failure values survive until the caller overwrites them. The header's first value is
        /// used verbatim as the cache token, with no scheme prefix removed.
        /// </summary>
        protected APISession SetupSession(ref HttpStatusCode code, ref string message) {
            IEnumerable<string> enumerable;
            if (!ActionContext.Request.Headers.TryGetValues("Authorization", out enumerable)) {
                code = HttpStatusCode.Unauthorized;
                message = "User is not authorized";
                return null;
            }
            string token = enumerable.FirstOrDefault();
            // A token with no cached session yields null here, and the caller reports "User is not
            // logged in".
            APISession api = Cache.GetCacheInstance().GetSession(token);
            if (api == null) {
                code = HttpStatusCode.Unauthorized;
                message = "User is not logged in";
            }
            else if (!api.IsLoggedIn()) {
                code = HttpStatusCode.Unauthorized;
                message = "User is not logged in";
                api = null;
                // A session that exists but is no longer logged in is evicted from the cache, so
                // the next request with the same token fails at the null check instead.
                Cache.GetCacheInstance().RemoveSessionFromCache(token);
            }
            return api;
        }

        /// <summary>
        /// Appends the same object the single-argument overload builds to a list the caller already
        /// holds.
        /// </summary>
        protected void BuildBinSLTResponse(ref List<ExpandoObject> res, APISession api) {
            var t = BuildBinSLTResponse(api);
            res.Add(t);
        }
        /// <summary>
        /// Reports what the client must supply next and where the last transaction landed. Bin and
        /// serial/lot prompts are raised only when the session both prefers the prompt and needs
        /// the data. The log range, date and user are copied from the session's last
        /// transaction-log info.
        /// </summary>
        protected ExpandoObject BuildBinSLTResponse(APISession api) {
            dynamic neededResources = new ExpandoObject();
            neededResources.PromptForBins = api.PromptForBins && api.NeedsBins;
            neededResources.PromptForSLT = api.PromptForSL && api.needsSLT;
            neededResources.TransactionLogRange = new ExpandoObject();
            neededResources.TransactionLogRange.Start = api.LastTransLogInfo.entry1;
            neededResources.TransactionLogRange.End = api.LastTransLogInfo.entry2;
            neededResources.TransactionDate = api.LastTransLogInfo.transactionDate;
            neededResources.UserId = api.LastTransLogInfo.userId;
            return neededResources;
        }

        #region Responses
        /// <summary>
        /// Wraps raw bytes with a fixed image/png content type and the default 200 status of a new
        /// HttpResponseMessage.
        /// </summary>
        public HttpResponseMessage Response(ByteArrayContent bytes) {
            var response = new HttpResponseMessage();
            response.Content = bytes;
            response.Content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("image/png");
            return response;
        }

        /// <summary>
        /// The status shown in the JSON body is derived from the HTTP code, while the overload
        /// below takes a separate status string for the body.
        /// </summary>
        public HttpResponseMessage Response(HttpStatusCode code, string message, List<DomainErrorModel> errors = null) {
            var result1 = new Results(code, message).AddDomainErrors(errors);
            return SerializeResponse(code, result1);
        }
        
        public HttpResponseMessage Response(HttpStatusCode code, string status, string message, List<DomainErrorModel> errors = null) {
            var result1 = new Results(status, message).AddDomainErrors(errors);
            return SerializeResponse(code, result1);
        }

        /// <summary>
        /// The data overloads differ only in the shape they hand to Results: a flat list, lists
        /// keyed by table name, or raw values paired with a column map.
        /// </summary>
        public HttpResponseMessage Response(HttpStatusCode code, string message, List<ExpandoObject> data, List<DomainErrorModel> errors = null, SerializationOptions serializationOptions = null) {
            var result1 = new Results(code, message, data);
            result1.AddDomainErrors(errors);
            return SerializeResponse(code, result1, serializationOptions);
        }

        public HttpResponseMessage Response(HttpStatusCode code, string message, Dictionary<string, List<ExpandoObject>> data, List<DomainErrorModel> errors = null, SerializationOptions serializationOptions = null) {
            var result1 = new Results(code, message, data);
            result1.AddDomainErrors(errors);
            return SerializeResponse(code, result1, serializationOptions);
        }
        
        public HttpResponseMessage Response(HttpStatusCode code, string message, Object[] data, Dictionary<string, TableColDef> map, List<DomainErrorModel> errors = null, SerializationOptions serializationOptions = null) {
            var result1 = new Results(code, message, map, data);
            result1.AddDomainErrors(errors);
            return SerializeResponse(code, result1, serializationOptions);
        }

        /// <summary>
        /// Virtual, so a derived controller can change how every Response overload is written. Null
        /// options become default options, and the body is always sent as UTF-8 JSON with the given
        /// status code.
        /// </summary>
        protected virtual HttpResponseMessage SerializeResponse(HttpStatusCode code, Results result1, SerializationOptions serializationOptions=null) {
            serializationOptions = serializationOptions ?? new SerializationOptions();
            return new HttpResponseMessage(code) {
                Content = new StringContent(result1.Serialize(new ResultsSerializer(serializationOptions)), System.Text.Encoding.UTF8, "application/json")
            };
        }
        #endregion

        /// <summary>
        /// Same two-stage lookup as GetTableDef: the uppercased name is tried as a key, then
        /// compared with each external name, and null comes back on no match.
        /// </summary>
        public ProcessTableDef GetProcessTableDef(string tableName) {
            if (_availableProcessTables.ContainsKey(tableName.ToUpper())) {
                return _availableProcessTables[tableName.ToUpper()];
            }
            foreach (var k in _availableProcessTables) {
                if (k.Value.ExternalTableName.ToUpper() == tableName.ToUpper()) {
                    return k.Value;
                }
            }
            return null;
        }

        #region FormattingForResults

        /// <summary>
        /// Flattens each row of the table's DefaultView into an ExpandoObject. In the two table
        /// formats the mapping drives the output, and mapping entries whose column is absent are
        /// skipped. In the other four formats every column of the table is emitted. A null table
        /// yields an empty list.
        /// </summary>
        private static List<ExpandoObject> FormatDataTableForResults(Dictionary<string, TableColDef> resultSetDef, DataTable dt, MapFormat maptype, APISession api = null) {
            var data = new List<ExpandoObject>();
            if (dt == null) { return data; }
            // Both table-format and column-format calls require ID and Description keys in the
            // mapping, even when those columns are not in the table.
            if (!resultSetDef.ContainsKey("ID") || !resultSetDef.ContainsKey("Description")) {
                throw new ArgumentException("Mapping is missing ID and/or Description column(s)");
            }
            // Iterating DefaultView rather than Rows makes the row order follow the sort that
            // Query sets on the view just before calling this.
            foreach (DataRowView r in dt.DefaultView) {
                dynamic record = new ExpandoObject();
                var data1 = record as IDictionary<string, Object>;
                if (maptype == MapFormat.DatabaseTable || maptype == MapFormat.MappingTable) {
                    foreach (var k in resultSetDef) {
                        if (!dt.Columns.Contains(k.Value.DBName)) continue;
                        // DatabaseTable mode names the property by the mapping key. MappingTable
                        // mode uses the column caption, falling back to the key when the caption
                        // is empty.
                        var key = maptype == MapFormat.DatabaseTable || dt.Columns[k.Value.DBName].Caption.Length == 0 ? k.Key : dt.Columns[k.Value.DBName].Caption;
                        var keyType = "";
                        var cnt = 0;
                        // Two mapping entries can resolve to the same caption. For example, if two
                        // entries both carry the caption "Qty", the first becomes "Qty" and the
                        // second "Qty|Copy (1)", so no value is lost.
                        while (data1.ContainsKey(key + keyType)) {
                            cnt++;
                            keyType = $"|Copy ({cnt})";
                        }
                        key += keyType;
                        if (!data1.ContainsKey(key)) {
                            var obj = r[k.Value.DBName];
                            // The mapping's own standard column definition wins, and the session
                            // is asked only when it has none. With no session and no definition,
                            // the value is passed through unformatted.
                            var col = k.Value.StandardColumnDef ?? api?.GetStandardColDef(dt.TableName, k.Value.DBName);
                            if ( col != null && SharedMethods.IsDate(obj) ) //explicitly a date
                            {
                                // Date values are reformatted as short strings according to the
                                // column's DecimalPrecisionFld: "date" keeps the date, "time"
                                // keeps the time, and "datetime" joins both with a space. Any
                                // other setting leaves the original value.
                                switch (col.DecimalPrecisionFld) {
                                    case "date":   // date
                                        obj = Convert.ToDateTime(obj).ToShortDateString();
                                        break;
                                    case "datetime":   // datetime
                                        obj = $"{Convert.ToDateTime(obj).ToShortDateString()} {Convert.ToDateTime(obj).ToShortTimeString()}";
                                        break;
                                    case "time":   // time
                                        obj = Convert.ToDateTime(obj).ToShortTimeString();
                                        break;
                                }
                            }
                            data1.Add(key, obj);
                        }
                    }
                }
                else {
                    // Column-driven formats emit every table column. The two Mapping formats
                    // rename a column to its mapping key when one matches, and otherwise keep the
                    // column name or caption.
                    foreach (DataColumn c in dt.Columns) {
                        string columnId;
                        switch (maptype) {
                            case MapFormat.DatabaseName:
                                columnId = c.ColumnName;
                                break;
                            case MapFormat.MappingName:
                                columnId = GetMapName(resultSetDef, c.ColumnName) ?? c.ColumnName;
                                break;
                            case MapFormat.DatabaseColumn:
                                columnId = c.Caption;
                                break;
                            case MapFormat.MappingColumn:
                                columnId = GetMapName(resultSetDef, c.ColumnName) ?? c.Caption;
                                break;
                            default:
                                throw new ArgumentException("Invalid Map Format Specified");
                        }

                        // On a clash the column name is appended in parentheses. For example,
                        // columns itemA and itemB both captioned "Item" become "Item" and
                        // "Item(itemB)". A second clash on the suffixed name drops that column.
                        if (data1.ContainsKey(columnId)) {
                            columnId = columnId + $"({c.ColumnName})";
                        }

                        if (!data1.ContainsKey(columnId)) {
                            data1.Add(columnId, r[c.ColumnName]);
                        }
                    }
                }
                data.Add(record);
            }
            return data;
        }

        /// <summary>
        /// Generic form used by the create, update, batch and query helpers. It emits the mapped
        /// columns, then every join field, then any custom-field columns. A null table yields an
        /// empty list before joinFields is split.
        /// </summary>
        private static List<ExpandoObject> FormatDataTableForResults(Dictionary<string, GenericTableColDef> resultSetDef, List<string> includedFields, string joinFields, DataTable dt, MapFormat maptype) {
            var data = new List<ExpandoObject>();
            if (dt == null) { return data; }
            // Join fields arrive semicolon-separated. Empty pieces, such as those produced by ""
            // or a trailing ";", are skipped below.
            var joinFieldArr = joinFields.Split(';');
            foreach (DataRow r in dt.Rows) {
                dynamic record = new ExpandoObject();
                var data1 = record as IDictionary<string, Object>;
                foreach (var k in resultSetDef) {
                    string columnId;
                    switch (maptype) {
                        case MapFormat.GenericDatabase:
                            columnId = k.Key;
                            break;
                        case MapFormat.GenericMapping:
                            columnId = k.Value.ColumnDescription;
                            break;
                        default:
                            throw new ArgumentException("Invalid Map Format Specified");
                    }

                    // An empty includedFields list means all columns. Otherwise only the listed
                    // names are kept, except that key columns are always returned so the client
                    // can still address the record.
                    if (includedFields.Count != 0 && !includedFields.Contains(columnId) && !k.Value.IsKey)                    
                        continue;
                    
                    data1.Add(columnId, r[k.Key]);
                }
                foreach (var joinField in joinFieldArr) {
                    if(!string.IsNullOrEmpty(joinField)) { data1.Add(joinField, r[joinField]); }
                }
                // Columns whose names begin with "custFld" are not in the static mapping and are
                // picked up from the table itself. They are named by column name or caption to
                // match the requested format.
                foreach (DataColumn c in r.Table.Columns) {
                    if (c.ColumnName.StartsWith("custFld")) { //include custom fields
                        string columnId;
                        switch (maptype) {
                            case MapFormat.GenericDatabase:
                                columnId = c.ColumnName;
                                break;
                            case MapFormat.GenericMapping:
                                columnId = c.Caption;
                                break;
                            default:
                                throw new ArgumentException("Invalid Map Format Specified");
                        }
                        
                        if (includedFields.Count != 0 && !includedFields.Contains(columnId))
                            continue;
                        var columnKey = columnId;
                        // A custom field whose name is already taken gets a numeric suffix through
                        // GetNextPropertyId instead of being dropped.
                        if (data1.ContainsKey(columnKey)) {
                            columnKey = GetNextPropertyId(columnKey, data1);
                        }
                        data1.Add(columnKey, r[c.ColumnName]);
                    }
                }
                data.Add(record);
            }

            return data;
        }

        /// <summary>
        /// Appends the smallest counter from 0 upward that is still free. For example, with "Note"
        /// and "Note0" present, "Note" becomes "Note1". The bare name is never returned.
        /// </summary>
        private static string GetNextPropertyId(string propertyId, IDictionary<string, object> dictionary) {
            var count = 0;
            var id = $"{propertyId}{count}";
            while (dictionary.ContainsKey(id)) {
                id = $"{propertyId}{++count}";
            }
            return id;
        }

        /// <summary>
        /// Brackets are stripped first, so "[MIITEM@descr]" matches a mapping whose DBName is
        /// MIITEM@descr. The first matching entry's key is returned, and null means the caller
        /// falls back to the column's own name.
        /// </summary>
        private static string GetMapName(Dictionary<string, TableColDef> resultSetDef, string columnName) {
            if (columnName == null) { return null; }
            columnName = columnName.Replace("[", "").Replace("]", "");
            foreach (var x in resultSetDef) {
                if (x.Value.DBName == columnName) return x.Key;
            }
            return null;
        }
        #endregion
        /// <summary>
        /// Plain DatabaseTable-style conversion over Rows, not DefaultView, with no renaming, date
        /// formatting or clash handling. It also demands ID and Description in the mapping.
        /// </summary>
        protected static List<ExpandoObject> FormatDataTableForResults(Dictionary<string, TableColDef> resultSetDef, DataTable dt) {
            var data = new List<ExpandoObject>();
            if (dt == null) { return data; }
            if (!resultSetDef.ContainsKey("ID") || !resultSetDef.ContainsKey("Description")) { throw new ArgumentException("Mapping is missing ID and/or Description column(s)"); }
            foreach (DataRow r in dt.Rows) {
                dynamic record = new ExpandoObject();
                var data1 = record as IDictionary<string, Object>;
                foreach (var k in resultSetDef) {
                    if (!dt.Columns.Contains(k.Value.DBName)) { continue; }
                    data1.Add(k.Key, r[k.Value.DBName]);
                }

                data.Add(record);
            }

            return data;
        }
        /// <summary>
        /// Used for process and dataset results. Each mapping key present in the table is emitted
        /// under the key or under its description. Unlike the other overloads, a null table is not
        /// accepted here.
        /// </summary>
        protected static List<ExpandoObject> FormatDataTableForResults(Dictionary<string, GenericTableColDef> resultSetDef, DataTable dt, MapFormat mapType) {
            var data = new List<ExpandoObject>();

            foreach (DataRow r in dt.Rows) {
                // Rows marked Deleted are skipped, because reading their current values throws
                // DeletedRowInaccessibleException.
                if (r.RowState == DataRowState.Deleted) continue;
                dynamic record = new ExpandoObject();
                var data1 = record as IDictionary<string, Object>;
                foreach (var k in resultSetDef) {
                    switch (mapType) {
                        case MapFormat.GenericDatabase:
                            if (dt.Columns.Contains(k.Key)) { data1.Add(k.Key, r[k.Key]); }
                            break;
                        case MapFormat.GenericMapping:
                            if (dt.Columns.Contains(k.Key)) { data1.Add(k.Value.ColumnDescription, r[k.Key]); }
                            break;
                        default:
                            throw new ArgumentException("Invalid Map Type");
                    }
                }

                data.Add(record);
            }

            return data;
        }
        /// <summary>
        /// The definition is a dynamic object whose ID and Description members name columns. Its
        /// comma-separated CustomColumns string lists further member names, each of which also
        /// names a column.
        /// </summary>
        protected static List<ExpandoObject> FormatDataTableForResults(dynamic resultSetDef, DataTable dt) {
            var data = new List<ExpandoObject>();
            foreach (DataRow r in dt.Rows) {
                dynamic record = new ExpandoObject();
                record.ID = r[resultSetDef.ID];
                record.Description = r[resultSetDef.Description];
                var data1 = record as IDictionary<string, Object>;
                if (resultSetDef.CustomColumns != "") {
                    foreach (var c in ((string) resultSetDef.CustomColumns).Split(',')) {
                        // A custom column whose member is missing or not a string is skipped
                        // rather than failing the whole row.
                        var ind = ((IDictionary<string, Object>) resultSetDef)[c] as string;
                        if (ind == null) { continue; }
                        data1.Add(c, r[ind]);
                    }
                }

                data.Add(record);
            }

            return data;
        }
        
        /// <summary>
        /// Only the first error row is consulted. Priority 1 gives BadRequest, and any other
        /// priority, or no error at all, gives OK.
        /// </summary>
        public HttpStatusCode GetHttpStatusCodeFromResults(MISourceComponent src) {
            if (src.ErrorTable.Rows.Count == 0) { return HttpStatusCode.OK; }
            var priority = (int)src.ErrorTable.Rows[0].ItemArray[0];
            if (priority == 1) { return HttpStatusCode.BadRequest; }
            return HttpStatusCode.OK;
        }
        
        /// <summary>
        /// Maps the first error row's priority to a word: 1 is Error, 2 Informational and 3
        /// Warning. No rows gives "Success", and an unknown priority gives an empty string.
        /// </summary>
        public string GetStatusStringFromResults(MISourceComponent src) {
            if (src.ErrorTable.Rows.Count == 0) { return "Success"; }

            var priority = (int)src.ErrorTable.Rows[0].ItemArray[0];
            if (priority == 1) { return "Error"; }
            if (priority == 2) { return "Informational"; }
            if (priority == 3) { return "Warning"; }

            return "";
        }

        /// <summary>
        /// Returns the first error's message with its exception text appended after " - " when
        /// present, or "Valid" when there are no errors.
        /// </summary>
        public string GetStatusMessageFromResults(MISourceComponent src) {
            var str = "Valid";

            if (src.ErrorTable.Rows.Count != 0) {
                str = src.ErrorTable.Rows[0]["ERRMSG"].ToString();
                if (src.ErrorTable.Rows[0]["EXCEPTION_MSG"].ToString().Length > 0) {
                    str += " - " + src.ErrorTable.Rows[0]["EXCEPTION_MSG"];
                }
            }

            return str;
        }

        /// <summary>
        /// Filters an in-memory table using OR-separated groups of AND conditions. A row is kept
        /// when every condition in at least one group holds. For example, A AND B OR C splits into
        /// the groups [A,B] and [C]. A null or empty filter returns the original table itself, not
        /// a copy.
        /// </summary>
        public DataTable FilterDataTable(DataTable table, List<SubQuery> filter, ExpandoObject mapping) {
            IDictionary<string, object> map = mapping;
            if (filter == null || filter.Count == 0) { return table; }
            var subQueries = new List<List<SubQuery>>();
            var tempFilter = new List<SubQuery>();
            foreach (var sq in filter) {
                //for each OR we advance our subQueries list
                if (sq.Operand == SearchOperand.OR) {
                    // The OR entry starts a new group and its Operand is rewritten to AND on the
                    // caller's own SubQuery object, so the caller's list changes. If the first
                    // entry carries OR, an empty group is added first, and an empty group passes
                    // every row.
                    subQueries.Add(tempFilter);
                    tempFilter = new List<SubQuery>();
                    sq.Operand = SearchOperand.AND;
                }

                tempFilter.Add(sq);
            }

            subQueries.Add(tempFilter);

            // Clone copies only the schema, so the result starts empty and ImportRow copies in
            // each matching row.
            var dt = table.Clone();
            foreach (DataRow r in table.Rows) {
                var rowIn = false;
                foreach (var queries in subQueries) {
                    if (rowIn) continue; //If the row is already in, it is not needed.
                    var testTrue = true;
                    foreach (var q in queries) {
                        if (!testTrue) continue; //if a test has failed, we don't need to run anymore of the tests on the queries
                        if (!TestQuery(r, q, map)) {
                            testTrue = false;
                        }
                    }
                    if (testTrue) {
                        rowIn = true;
                    }

                }
                if(rowIn)
                    dt.ImportRow(r);
            }

            return dt;

        }

        /// <summary>
        /// Evaluates one condition against a row. The map turns the query field into a column name,
        /// and a field not in the map throws KeyNotFoundException. A search type not listed here,
        /// such as IN, never matches. Null cells read as an empty string for the text tests.
        /// </summary>
        private bool TestQuery(DataRow row, SubQuery query, IDictionary<string, object> map) {
            var match = false;
            switch (query.SearchType) {
                case SearchType.ISNOTNULL:
                    match = row[map[query.Field].ToString()] != DBNull.Value;
                    break;
                case SearchType.CONTAINS:
                    match = Toolkit.Extensions.Contains(row[map[query.Field].ToString()].ToString(), query.SearchString, StringComparison.InvariantCultureIgnoreCase);
                    break;
                case SearchType.EXACT:
                    match = row[map[query.Field].ToString()].ToString() == query.SearchString;
                    break;
                case SearchType.GREATERTHAN:
                    // The ordering tests compare text, not numbers, under invariant culture and
                    // ignoring case. For example, "10" sorts before "9", so "10" GREATERTHAN "9"
                    // is false.
                    match = string.Compare(row[map[query.Field].ToString()].ToString(), query.SearchString, StringComparison.InvariantCultureIgnoreCase) > 0;
                    break;
                case SearchType.GREATERTHANOREQUAL:
                    match = string.Compare(row[map[query.Field].ToString()].ToString(), query.SearchString, StringComparison.InvariantCultureIgnoreCase) >= 0;
                    break;
                case SearchType.ISNULL:
                    match = row[map[query.Field].ToString()] == DBNull.Value;
                    break;
                case SearchType.LESSTHAN:
                    match = string.Compare(row[map[query.Field].ToString()].ToString(), query.SearchString, StringComparison.InvariantCultureIgnoreCase) < 0;
                    break;
                case SearchType.LESSTHANOREQUAL:
                    match = string.Compare(row[map[query.Field].ToString()].ToString(), query.SearchString, StringComparison.InvariantCultureIgnoreCase) <= 0;
                    break;
                case SearchType.NOTEQUAL:
                    match = row[map[query.Field].ToString()].ToString() != query.SearchString;
                    break;
                case SearchType.STARTSWTIH:
                    // Unlike CONTAINS, this test and the EXACT and NOTEQUAL tests are
                    // case-sensitive.
                    match = row[map[query.Field].ToString()].ToString().StartsWith(query.SearchString);
                    break;
            }

            return match;
        }

        #region SingleCallImplentations

        /// <summary>
        /// Runs one session query in DatabaseTable format. Filter fields are translated through the
        /// mapping first, and a field missing from the mapping throws before any read. Without a
        /// session the Unauthorized code and message from SetupSession are returned with null data.
        /// </summary>
        protected HttpResponseMessage GetFilteredTable(string tableName, Dictionary<string, TableColDef> resultMapping, InternalQuery data, string joinFields = "") {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            List<ExpandoObject> results = null;
            var api = SetupSession(ref code, ref message);
            if (api != null) {
                var filter = PrepareFilter(data.Filter, resultMapping);
                results = Query(api, tableName, resultMapping, joinFields, filter, data.QueryOptions);
                message = QuerySuccessful;
                code = HttpStatusCode.OK;
            }

            return Response(code, message, results);
        }

        /// <summary>
        /// Asks the session for new key values and returns them paired with the mapping. Without a
        /// session an empty array goes back with the SetupSession result.
        /// </summary>
        protected HttpResponseMessage GenerateKeys(string table, Dictionary<string,TableColDef> mapping) {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            var api = SetupSession(ref code, ref message);
            var dt = new object[] { };
            if (api != null) {
                dt = api.GenerateKeys(table, mapping);
                // The session signals failure by returning a single element holding that exact
                // text. The text becomes the message, and the code stays BadRequest.
                if (dt.Length == 1 && dt[0]?.ToString() == "Failed to generate Keys") {
                    message = dt[0].ToString();                    
                } else {
                    message = "Valid";
                    code = HttpStatusCode.OK; 
                }
            }
            
            return Response(code, message, dt, mapping);
        }

        /// <summary>
        /// Creates one record through the session and returns the created table in the requested
        /// format. When the session is missing, src is null and the Unauthorized result from
        /// SetupSession stays in place.
        /// </summary>
        protected HttpResponseMessage GenericCreate(string table, Dictionary<string,TableColDef> mapping, MapFormat mapType, ExpandoObject record, bool returnErrorObjects = false) {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            var api = SetupSession(ref code, ref message);
            List<DomainErrorModel> errors = null;
            // A using statement tolerates a null resource, so a missing session needs no separate
            // branch. The response is built inside the block, before the component is disposed.
            using (var src = api?.GenericCreate(table, record, mapping, mapType)) {
                if (src?.ErrorTable.Rows.Count > 0) {
                    // Every error row is appended to "Failure" on its own line as "code - message
                    // - exception". For example, one row gives "Failure", a newline, then "12 -
                    // Bad item - " when the exception text is empty.
                    message = src.ErrorTable.Rows.Cast<DataRow>()
                        .Aggregate(message, (current, errRow) => current + $"{Environment.NewLine}{errRow["ERRCODE"]} - {errRow["ERRMSG"]} - {errRow["EXCEPTION_MSG"]}");

                    // Structured error objects are built only on request, and the response
                    // otherwise carries a null error list.
                    if (returnErrorObjects) errors = CreateErrorList(src.ErrorTable);
                } else if (src != null) {
                    message = "Valid";
                    code = HttpStatusCode.OK;
                }
                return Response(code, message, FormatDataTableForResults(mapping, src?.DS?.Tables[table], mapType), errors);
            }
        }
        
        /// <summary>
        /// Generic-mapping form of create. The lookup from description to column is handed to the
        /// session so client fields can be translated before the insert.
        /// </summary>
        protected HttpResponseMessage GenericCreate(string table, Dictionary<string, GenericTableColDef> mapping, Dictionary<string,string>lookup, MapFormat mapType, ExpandoObject record, bool returnErrorObjects = false) {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            var api = SetupSession(ref code, ref message);
            List<DomainErrorModel> errors = null;
            using (var src = api?.GenericCreate(table, record, mapping, lookup,  mapType)) {

                if (src?.ErrorTable.Rows.Count > 0) {
                    message = src.ErrorTable.Rows.Cast<DataRow>()
                        .Aggregate(message, (current, errRow) => current + $"{Environment.NewLine}{errRow["ERRCODE"]} - {errRow["ERRMSG"]} - {errRow["EXCEPTION_MSG"]}");

                    if (returnErrorObjects) errors = CreateErrorList(src.ErrorTable);
                } else if (src != null) {
                    message = "Valid";
                    code = HttpStatusCode.OK;
                }
                // An empty included-field list and no join fields return every mapped column, plus
                // any custom-field columns present.
                return Response(code, message, FormatDataTableForResults(mapping, new List<string>(), "", src?.DS?.Tables[table], mapType), errors);
            }
        }

        /// <summary>
        /// Deletes one record. mapType only steers how the session reads the record; the response
        /// uses the plain overload, which also needs ID and Description in the mapping whenever the
        /// table is present.
        /// </summary>
        protected HttpResponseMessage GenericDelete(string table, Dictionary<string,TableColDef> mapping, ExpandoObject record, MapFormat mapType = MapFormat.DatabaseTable, bool returnErrorObjects = false) {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            var api = SetupSession(ref code, ref message);
            List<DomainErrorModel> errors = null;
            using (var src = api?.GenericDelete(table, record, mapping,  mapType)) {
                if (src?.ErrorTable.Rows.Count > 0) {
                    message = src.ErrorTable.Rows.Cast<DataRow>().
                        Aggregate(message, (current, errRow) => current + $"{Environment.NewLine}{errRow["ERRCODE"]} - {errRow["ERRMSG"]} - {errRow["EXCEPTION_MSG"]}");

                    if (returnErrorObjects) errors = CreateErrorList(src.ErrorTable);
                } else if (src != null) {
                    message = "Valid";
                    code = HttpStatusCode.OK;
                }
                // The deleted table is reported with mapping keys whatever mapType was passed.
                return Response(code, message, FormatDataTableForResults(mapping, src?.DS?.Tables[table]), errors);
            }

        }

        protected HttpResponseMessage GenericDelete(string table, Dictionary<string, GenericTableColDef> mapping, Dictionary<string,string> lookup, ExpandoObject record, MapFormat mapType = MapFormat.DatabaseTable, bool returnErrorObjects = false) {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            var api = SetupSession(ref code, ref message);
            List<DomainErrorModel> errors = null;
            using (var src = api?.GenericDelete(table, record, mapping, lookup, mapType)) {
                if (src?.ErrorTable.Rows.Count > 0) {
                    // Only rows with a nonzero priority or a named table reach the message. The
                    // code still stays BadRequest whenever any error row exists, and the
                    // structured error list includes every row.
                    message = src.ErrorTable.Rows.Cast<DataRow>().Where(x => x["PRIORITY"].ToString() != "0" || !string.IsNullOrWhiteSpace(x["TABLE"].ToString()))
                        .Aggregate(message, (current, errRow) => current + $"{Environment.NewLine}{errRow["ERRCODE"]} - {errRow["ERRMSG"]} - {errRow["EXCEPTION_MSG"]}");

                    if (returnErrorObjects) errors = CreateErrorList(src.ErrorTable);
                } else if (src != null) {
                    message = "Valid";
                    code = HttpStatusCode.OK;
                }
                // Without a component, a bare response is returned with the SetupSession code and
                // message and no data.
                return src == null ? Response(code, message) : Response(code, message, FormatDataTableForResults(mapping, src.DS?.Tables[table], mapType), errors);
            }

        }
        
        /// <summary>
        /// Same flow as GenericCreate, with the session performing an update and the table
        /// formatted in the requested format.
        /// </summary>
        protected HttpResponseMessage GenericUpdate(string table, Dictionary<string,TableColDef> mapping, MapFormat mapType, ExpandoObject record, bool returnErrorObjects = false) {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            var api = SetupSession(ref code, ref message);
            List<DomainErrorModel> errors = null;
            using (var src = api?.GenericUpdate(table, record, mapping, mapType)) {

                if (src?.ErrorTable.Rows.Count > 0) {
                    message = src.ErrorTable.Rows.Cast<DataRow>()
                        .Aggregate(message, (current, errRow) => current + $"{Environment.NewLine}{errRow["ERRCODE"]} - {errRow["ERRMSG"]} - {errRow["EXCEPTION_MSG"]}");

                    if (returnErrorObjects) errors = CreateErrorList(src.ErrorTable);
                } else if (src != null) {
                    message = "Valid";
                    code = HttpStatusCode.OK;
                }
                return Response(code, message, FormatDataTableForResults(mapping, src?.DS?.Tables[table], mapType), errors);
            }

        }
        
        /// <summary>
        /// Generic-mapping form of update, with the same error aggregation and the same all-columns
        /// result shape as the generic create.
        /// </summary>
        protected HttpResponseMessage GenericUpdate(string table, Dictionary<string,GenericTableColDef> mapping, Dictionary<string, string> lookup, MapFormat mapType, ExpandoObject record, bool returnErrorObjects = false) {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            var api = SetupSession(ref code, ref message);
            List<DomainErrorModel> errors = null;
            using (var src = api?.GenericUpdate(table, record, mapping, lookup, mapType)) {

                if (src?.ErrorTable.Rows.Count > 0) {
                    message = src.ErrorTable.Rows.Cast<DataRow>()
                        .Aggregate(message, (current, errRow) => current + $"{Environment.NewLine}{errRow["ERRCODE"]} - {errRow["ERRMSG"]} - {errRow["EXCEPTION_MSG"]}");

                    if (returnErrorObjects) errors = CreateErrorList(src.ErrorTable);
                } else if (src != null) {
                    message = "Valid";
                    code = HttpStatusCode.OK;
                }
                return Response(code, message, FormatDataTableForResults(mapping, new List<string>(), "", src?.DS?.Tables[table], mapType), errors);
            }
        }
        
        /// <summary>
        /// Applies many records in one session call and reports a single combined outcome. Any
        /// error row keeps the whole response at BadRequest.
        /// </summary>
        protected HttpResponseMessage GenericBatchUpdate(string table, Dictionary<string, GenericTableColDef> mapping, Dictionary<string, string> lookup, MapFormat mapType, IEnumerable<ExpandoObject> records, bool returnErrorObjects = false) {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            var api = SetupSession(ref code, ref message);
            List<DomainErrorModel> errors = null;
            MISourceComponent src = null;
            if (api != null) {
                src = api.GenericBatchUpdate(table, records, mapping, lookup, mapType);
                if (src.ErrorTable.Rows.Count > 0) {
                    message = src.ErrorTable.Rows.Cast<DataRow>()
                        .Aggregate(message, (current, errRow) => current + $"{Environment.NewLine}{errRow["ERRCODE"]} - {errRow["ERRMSG"]} - {errRow["EXCEPTION_MSG"]}");

                    if (returnErrorObjects) errors = CreateErrorList(src.ErrorTable);
                } else {
                    message = "Valid";
                    code = HttpStatusCode.OK;
                }
            }
            // The response is built before disposal because formatting reads src.DS. Disposing
            // first would hand the formatter a released component.
            var response = Response(code, message, FormatDataTableForResults(mapping, new List<string>(), "", src?.DS?.Tables[table], mapType), errors);
            src?.Dispose();
            return response;
        }

        /// <summary>
        /// Copies each client query into a new SubQuery with the field replaced by its database
        /// column, so the caller's objects are left unchanged. By default an unknown field makes
        /// the mapping indexer throw KeyNotFoundException. With ignoreBadMappings the field is
        /// silently dropped instead.
        /// </summary>
        protected static IList<SubQuery> PrepareFilter(List<SubQuery> data, Dictionary<string, TableColDef> mapping, bool ignoreBadMappings = false) {
            IList<SubQuery> subQueries = new List<SubQuery>();
            if (data != null) {
                foreach (var q in data) {
                    var subQuery = new SubQuery {
                        SearchString = q.SearchString,
                        SearchType = q.SearchType,
                        Operand = q.Operand
                    };
                    if (!ignoreBadMappings || mapping.ContainsKey(q.Field)) {
                        var d = mapping[q.Field];
                        subQuery.Field = d.DBName;
                        subQueries.Add(subQuery);
                    }
                }
            }

            return subQueries;
        }
        
        /// <summary>
        /// In GenericDatabase mode a field is accepted only if it is already a column name in the
        /// lookup's values. In GenericMapping mode a description is translated to its column.
        /// Fields that fail either test are dropped, and any other format throws.
        /// </summary>
        protected static IList<SubQuery> PrepareFilter(List<SubQuery> data, Dictionary<string, string> lookupDictionary, MapFormat mapType) {
            IList<SubQuery> subQueries = new List<SubQuery>();
            if (data != null) {
                foreach (var q in data) {
                    var subQuery = new SubQuery {
                        SearchString = q.SearchString,
                        SearchType = q.SearchType,
                        Operand = q.Operand
                    };
                    switch (mapType) {
                        case MapFormat.GenericDatabase: if (lookupDictionary.ContainsValue(q.Field)) { subQuery.Field = q.Field; } break;
                        case MapFormat.GenericMapping: if (lookupDictionary.ContainsKey(q.Field)) { subQuery.Field = lookupDictionary[q.Field]; } break;
                        default: throw new ArgumentException("Invalid MapFormat");
                    }
                    if(!string.IsNullOrWhiteSpace(subQuery.Field)) subQueries.Add(subQuery);
                }
            }

            return subQueries;
        }
        
        /// <summary>
        /// Converts filters written with display-formatted values. Each search string is passed
        /// through the session to recover its stored form, and fields lose their brackets. A null
        /// session or a null list yields an empty result.
        /// </summary>
        protected static IList<SubQuery> PrepareFilterFromFormattedValues(APISession api, string tableName, List<SubQuery> formattedFilters) {
            IList<SubQuery> subQueries = new List<SubQuery>();
            if (formattedFilters != null && api != null) {
                foreach (var q in formattedFilters) {
                    var field = q.Field.Replace("[", "").Replace("]","");
                    string sqlColumn = null;
                    // Custom fields, named directly or after a ">" prefix, are converted to SQL
                    // column expressions by the session. Other fields pass through by name.
                    if (field.StartsWith("custFld") || field.Contains(">custFld")) {
                        sqlColumn = api.ConvertFieldToSQL(tableName, field);
                    }

                    var subQuery = new SubQuery {
                        Field = sqlColumn ?? field,
                        SearchString = api.GetUnformattedColValue(tableName, field, q.SearchString),
                        SearchType = q.SearchType,
                        Operand = q.Operand
                    };
                    subQueries.Add(subQuery);
                }
            }

            return subQueries;
        }
        
        /// <summary>
        /// Convenience form that builds the filter string and discards the raw table. Passing the
        /// caller's joinFields through, even "", stops the full overload from deriving them from
        /// the mapping.
        /// </summary>
        protected List<ExpandoObject> Query(APISession api, string tableName, Dictionary<string, TableColDef> resultSetDef, string joinFields, IList<SubQuery> filters, QueryOptions queryOptions, MapFormat mapType = MapFormat.DatabaseTable, DataTableFormatting formatting = null) {            
            var filter = BuildFilter(filters);
            DataTable dtResults = null;
            
            return Query(api, tableName, resultSetDef, filter, queryOptions, ref dtResults, joinFields: joinFields, mapType: mapType, formatting: formatting);
        }
        
        /// <summary>
        /// Reads one page through the session, sorts the table's view, and formats it. dtResults
        /// receives the table read, and the component is disposed in the finally block only after
        /// formatting. A null session returns null.
        /// </summary>
        protected List<ExpandoObject> Query(APISession api, string tableName, Dictionary<string, TableColDef> resultSetDef, string filter, QueryOptions queryOptions, ref DataTable dtResults, string joinFields = null, MapFormat mapType = MapFormat.DatabaseTable, DataTableFormatting formatting = null, object[] keys = null, DataTable tableStructure = null, AlertSort sort = null) {
            List<ExpandoObject> data = null;
            if (api != null) {

                // When no join fields are given, every mapped column whose DBName contains "@" is
                // requested. For example, DBNames "itemId" and "a@b" give "a@b".
                if (joinFields == null) {
                    joinFields = string.Join(";", resultSetDef.Where(kvp => kvp.Value.DBName.Contains("@")).Select(kvp => kvp.Value.DBName));
                }

                // Missing options mean the first page of 25 rows.
                var pagingType = queryOptions?.PagingType ?? PagingType.First;
                var pageSize = queryOptions?.PageSize ?? 25;
                MISourceComponent src = null;
                try {
                    switch (pagingType) {
                        case PagingType.First:
                            src = api.ReadFirst(tableName, pageSize, filter, joinFields, formatting);
                            break;
                        case PagingType.Last:
                            src = api.ReadLast(tableName, pageSize, filter, joinFields, formatting );
                            break;
                        case PagingType.Next:
                            // Paging from a position needs the keys of the boundary record. Keys
                            // supplied by the caller win; otherwise they are built from the
                            // client's PageKeys through the mapping.
                            keys = keys ?? api.GetKeys(resultSetDef, queryOptions?.PageKeys, tableStructure, mapType, true, tableName);
                            src = api.ReadNext(tableName, keys, pageSize, filter, joinFields: joinFields, formatting: formatting);
                            break;
                        case PagingType.Previous:
                            keys = keys ?? api.GetKeys(resultSetDef, queryOptions?.PageKeys, tableStructure, mapType, true, tableName);
                            src = api.ReadPrevious(tableName, keys, pageSize, filter, joinFields: joinFields, formatting: formatting);
                            break;
                        case PagingType.OneRecord:
                            keys = keys ?? api.GetKeys(resultSetDef, queryOptions?.PageKeys, tableStructure, mapType, true, tableName);
                            src = api.ReadOne(tableName, keys, joinFields, formatting);
                            break;
                    }

                    var dt = src.DS.Tables[tableName];
                    var defaultViewSort = sort != null ? sort.Serialize(null) : "";
                    // For the pages read from a position or from the end, each primary-key column
                    // not already sorted ascending is appended ascending. For example, no sort
                    // with a primary key of itemId and locId gives "itemId ASC,locId ASC".
                    if (new[] { PagingType.Last, PagingType.Next, PagingType.Previous }.Contains(pagingType)) {
                        var keySort = string.Join(",", dt.PrimaryKey.Where(col => !defaultViewSort.Contains($"{col.ColumnName} ASC")).Select(col => $"{col.ColumnName} ASC"));
                        if (keySort.Length > 0) {
                            defaultViewSort = defaultViewSort + (defaultViewSort.Length > 0 ? "," : "") + keySort;
                        }
                    }
                    // The view sort must be in place before formatting, because the table
                    // formatter walks DefaultView.
                    dt.DefaultView.Sort = defaultViewSort;
                    dtResults = dt;

                    data = FormatDataTableForResults(resultSetDef, dt, mapType, api);
                }
                finally {
                    src?.Dispose();
                }
            }

            return data;
        }
        
        /// <summary>
        /// Runs a multi-table process call and returns every non-empty result table keyed by name.
        /// A component with error rows can still succeed when its most severe row is only
        /// informational or a warning.
        /// </summary>
        protected HttpResponseMessage GenericProcess(string tableName, ExpandoObject record, Dictionary<string, ProcessTableColDef> mapping, Dictionary<string, string> lookup, MapFormat mapType = MapFormat.GenericMapping, List<SLTInfo> sltInfos = null, int op=0, string[] explicitTables = null, int pageSize = 0, bool returnErrorObjects = false) {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            var api = SetupSession(ref code, ref message);
            List<DomainErrorModel> errors = null;
            using (var src = api?.GenericProcess(tableName, record, mapping, lookup, mapType, sltInfos, op, explicitTables, pageSize)) {               
                if (src?.ErrorTable.Rows.Count > 0) {
                    var errMessage = "";
                    var severity = gErrLevels.gInformational;
                    foreach (DataRow errRow in src.ErrorTable.Rows) {
                        // The smallest priority value seen is kept, starting from gInformational,
                        // and that value counts as the most severe.
                        var currentSeverity = (gErrLevels) errRow["Priority"];
                        if (currentSeverity < severity) {
                            severity = currentSeverity;
                        }
                        errMessage = $"{errMessage}{Environment.NewLine}{errRow["ERRCODE"]} - {errRow["ERRMSG"]} - {errRow["EXCEPTION_MSG"]}";
                    }
                    if (returnErrorObjects) errors = CreateErrorList(src.ErrorTable);
                    // Informational or warning rows give OK with "Valid (With Messages)" followed
                    // by the collected lines. Any more severe row keeps BadRequest with the lines
                    // appended after "Failure".
                    if (severity == gErrLevels.gInformational || severity == gErrLevels.gWarning) {
                        message = $"Valid (With Messages){errMessage}";
                        code = HttpStatusCode.OK;
                    }
                    else {
                        message = $"{message}{Environment.NewLine}{errMessage}";
                    }
                }
                else if (src != null) {
                    message = "Valid";
                    code = HttpStatusCode.OK;
                }

                // With no component all three datasets are null, so the response carries an empty
                // dictionary.
                return Response(code, message, FormatDataSetsForResults(src?.DS, src?.ProcDS, src?.AdminDS, mapType), errors);
            }
        }
       
        /// <summary>
        /// Merges the main, process and admin datasets into one dictionary. Empty tables are
        /// skipped. GenericDatabase mode names each table by its database name and any other mode
        /// by its external name. A name produced twice, for example the same table in two datasets,
        /// makes Dictionary.Add throw ArgumentException.
        /// </summary>
        private Dictionary<string, List<ExpandoObject>> FormatDataSetsForResults(DataSet resultDs, DataSet resultProcDs, DataSet resultAdminDs, MapFormat mapType) {
            var dictDatas = new Dictionary<string, List<ExpandoObject>>();

            if (resultDs != null) {
                foreach (DataTable dt in resultDs.Tables) {
                    if (dt.Rows.Count == 0) continue;
                    
                    var tableDef = GetTableDef(dt.TableName);
                    
                    if (tableDef == null) continue;
                    
                    var list = FormatDataTableForResults(tableDef.GenericMapping, dt, mapType);
                    var name = mapType == MapFormat.GenericDatabase ? tableDef.TableName : tableDef.ExternalTableName;
                    dictDatas.Add(name, list);
                }
            }

            if (resultProcDs != null) {
                foreach (DataTable dt in resultProcDs.Tables) {
                    // MIPREF is never returned. Process tables missing from the catalogue are
                    // still returned under their own names, with a mapping built from their
                    // columns.
                    if(dt.Rows.Count == 0 || dt.TableName == "MIPREF") continue;
                    var tableDef = GetTableDef(dt.TableName);
                    Dictionary<string, GenericTableColDef> mapping;
                    if (tableDef != null) {
                        mapping = tableDef.GenericMapping;
                    }
                    else {
                        mapping = new Dictionary<string, GenericTableColDef>();
                        foreach ( DataColumn c in dt.Columns) {
                            // Each column maps to its caption with every flag off and no standard
                            // definition, so GenericMapping mode emits captions.
                            mapping.Add(c.ColumnName, new GenericTableColDef(c.Caption, false, false, false, 0, null));
                        }

                    }

                    var list = FormatDataTableForResults(mapping, dt, mapType);
                    var name = dt.TableName;
                    if (tableDef != null) {
                        name = mapType == MapFormat.GenericDatabase ? tableDef.TableName : tableDef.ExternalTableName;
                    }
                    dictDatas.Add(name, list);
                }
            }

            if (resultAdminDs != null) {
                foreach (DataTable dt in resultAdminDs.Tables) {
                    if(dt.Rows.Count == 0) continue;
                    var tableDef = GetTableDef(dt.TableName);
                    if (tableDef != null) {

                        var list = FormatDataTableForResults(tableDef.GenericMapping, dt, mapType);
                        var name = mapType == MapFormat.GenericDatabase ? tableDef.TableName : tableDef.ExternalTableName;
                        dictDatas.Add(name, list);
                    }
                }
            }

            return dictDatas;
        }
        
        /// <summary>
        /// Reads a page through generic mappings and returns only the requested columns plus keys,
        /// join fields and custom fields. The one-record and other unlisted paging types fall back
        /// to reading the first page.
        /// </summary>
        protected HttpResponseMessage GenericQuery(string tableName, Dictionary<string, GenericTableColDef> resultSetDef, Dictionary<string,string> lookupDef, List<string> includedColumns, string joinFields, IList<SubQuery> filters, QueryOptions queryOptions, MapFormat mapType = MapFormat.DatabaseTable, bool returnErrorObjects = false) {
            var message = "Failure";
            var code = HttpStatusCode.BadRequest;
            var api = SetupSession(ref code, ref message);
            List<DomainErrorModel> errors = null;
            MISourceComponent src = null;
            try {
                if (api != null) {
                    var pagingType = queryOptions?.PagingType ?? PagingType.First;
                    var filter = BuildFilter(filters);
                    // A blank filter is passed on as null rather than as an empty string.
                    if (string.IsNullOrWhiteSpace(filter)) filter = null;
                    var pageSize = queryOptions?.PageSize ?? 25;
                    switch (pagingType) {
                        case PagingType.First:
                            src = api.ReadFirst(tableName, pageSize, filter, joinFields);
                            break;
                        case PagingType.Last:
                            src = api.ReadLast(tableName, pageSize, filter, joinFields);
                            break;
                        case PagingType.Next: {
                            var keys = api.GetKeys(resultSetDef, lookupDef, queryOptions?.PageKeys, null, mapType);
                            src = api.ReadNext(tableName, keys, pageSize, filter, joinFields: joinFields);
                            break;
                        }
                        case PagingType.Previous: {
                            var keys = api.GetKeys(resultSetDef, lookupDef, queryOptions?.PageKeys, null, mapType);
                            src = api.ReadPrevious(tableName, keys, pageSize, filter, joinFields: joinFields);
                            break;
                        }
                        default:
                            src = api.ReadFirst(tableName, pageSize, filter, joinFields);
                            break;
                    }

                    // Every error row is appended to the message, and any error keeps BadRequest
                    // even though the table is still returned.
                    if (src.ErrorTable.Rows.Count > 0) {
                        foreach (DataRow errRow in src.ErrorTable.Rows) {
                            message = $"{message}{Environment.NewLine}{errRow["ERRCODE"]} - {errRow["ERRMSG"]} - {errRow["EXCEPTION_MSG"]}";
                        }

                        if (returnErrorObjects) errors = CreateErrorList(src.ErrorTable);

                    } else {
                        message = "Valid";
                        code = HttpStatusCode.OK;
                    }
                }

                // The return value is computed before the finally block runs, so the table is
                // formatted while the component is still alive.
                return Response(code, message, FormatDataTableForResults(resultSetDef, includedColumns, joinFields, src?.DS?.Tables[tableName], mapType), errors);
            }
            finally {
                src?.Dispose();
            }
        }

        #endregion

        /// <summary>
        /// Joins the conditions left to right into one filter string. The operand of the first
        /// condition is ignored, and later ones add AND or OR with no grouping. For example, itemId
        /// EXACT "O'Brien" followed by OR a@b CONTAINS "x" gives itemId='O''Brien' OR [a@b] LIKE
        /// '%x%'. No filters gives "".
        /// </summary>
        protected static string BuildFilter(IList<SubQuery> filters) {
            var filter = "";
            if (filters != null) {
                foreach (var f in filters) {
                    if (filter.Length > 0) {
                        switch (f.Operand) {
                            case SearchOperand.AND:
                                filter += " AND ";
                                break;
                            case SearchOperand.OR:
                                filter += " OR ";
                                break;
                        }
                    }
                    // Names containing "@" are bracketed so the filter parser reads them as one
                    // column name.
                    if (f.Field.Contains("@")) {
                        filter = filter + "[" + f.Field + "]";
                    } else {
                        filter = filter + f.Field;
                    }

                    switch (f.SearchType) {
                        case SearchType.CONTAINS:
                            filter = filter + " LIKE '%" + EscapeFilterValue(f.SearchString) + "%'";
                            break;
                        case SearchType.STARTSWTIH:
                            filter = filter + " LIKE '" + EscapeFilterValue(f.SearchString) + "%'";
                            break;
                        case SearchType.EXACT:
                            filter = filter + "='" + EscapeFilterValue(f.SearchString) + "'";
                            break;
                        case SearchType.ISNULL:
                            filter = filter + " IS NULL";
                            break;
                        case SearchType.ISNOTNULL:
                            filter = filter + " IS NOT NULL";
                            break;
                        case SearchType.NOTEQUAL:
                            filter = filter + "<>'" + EscapeFilterValue(f.SearchString) + "'";
                            break;
                        case SearchType.GREATERTHAN:
                            filter = filter + ">'" + EscapeFilterValue(f.SearchString) + "'";
                            break;
                        case SearchType.GREATERTHANOREQUAL:
                            filter = filter + ">='" + EscapeFilterValue(f.SearchString) + "'";
                            break;
                        case SearchType.LESSTHAN:
                            filter = filter + "<'" + EscapeFilterValue(f.SearchString) + "'";
                            break;
                        case SearchType.LESSTHANOREQUAL:
                            filter = filter + "<='" + EscapeFilterValue(f.SearchString) + "'";
                            break;
                        case SearchType.IN:
                            // Each list value is quoted separately. For example, "(A,'B,C')"
                            // becomes IN ('A','B,C'). An empty or null search string gives IN
                            // ('').
                            filter = filter + " IN ('" + string.Join("','", InFilterValues(f.SearchString).Select(EscapeFilterValue)) + "')";
                            break;
                    }
                }
            }
            return filter;
        }

        /// <summary>
        /// Doubling a single quote keeps a value inside its quoted literal. A null value stays
        /// null.
        /// </summary>
        private static string EscapeFilterValue(string value) {
            return value?.Replace("'", "''");
        }

        /// <summary>
        /// The values of an IN list, written bare (A,B) or as a quoted, bracketed list ('A', 'B'),
        /// where a quoted value reads as its literal.
        /// </summary>
        private static IEnumerable<string> InFilterValues(string list) {
            // One pair of outer parentheses is removed first, so "(A,B)" and "A,B" read the same.
            list = list?.Trim() ?? "";
            if (list.Length > 1 && list.StartsWith("(") && list.EndsWith(")")) list = list.Substring(1, list.Length - 2);
            // The quoted alternative is tried first, so a comma inside quotes does not split a
            // value. Text between commas is taken as it is. For example, "'A', 'It''s', D" yields
            // A, It's and D.
            foreach (Match m in Regex.Matches(list, @"\s*'(?:[^']|'')*'\s*|[^,]+")) {
                var value = m.Value.Trim();
                yield return value.Length > 1 && value.StartsWith("'") && value.EndsWith("'") ? value.Substring(1, value.Length - 2).Replace("''", "'") : value;
            }
        }

        /// <summary>
        /// Turns each error row into a DomainErrorModel. ERRCODE and PRIORITY are unboxed directly
        /// to int, so those columns must hold int values or the cast throws InvalidCastException.
        /// </summary>
        private List<DomainErrorModel> CreateErrorList(DataTable errorTable) {
            var errList = new List<DomainErrorModel>();
            foreach(DataRow errRow in errorTable.Rows) {
                var error = new DomainErrorModel {
                    ErrorCode = (int)errRow["ERRCODE"],
                    ErrorMessage = errRow["ERRMSG"].ToString(),
                    ExceptionMessage = errRow["EXCEPTION_MSG"].ToString(),
                    Table = errRow["TABLE"].ToString(),
                    Priority = (int)errRow["PRIORITY"]
                };
                errList.Add(error);
            }
            return errList;
        }
    }
}
