/*
 * Exposes HTTP endpoints that turn route table names into configured table or process definitions,
 * then hand requests to the base controller's generic query, create, update, batch-update, delete
 * and process routines. Each endpoint first resolves the definition and rejects unknown tables or
 * disallowed actions with 400. It then picks a mapping format from how the route name compares
 * with the definition's table name. Process requests for the two process tables whose type codes
 * mean a sales transfer are checked against their serial/lot list and rebuilt as typed transfer
 * definitions for the dedicated transfer controllers. Two request headers control whether domain
 * error objects are returned and whether dates are serialized in ISO form.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;
using IxviLor.ClientGlobals;
using IxviLor.Globals;
using AlneDex.Filters;
using AlneDex.Models;
using AlneDex.Models.Errors;
using AlneDex.Models.Query;
using DordeDex;

namespace AlneDex.Controllers
{
    /// <summary>
    /// All endpoints share the per-request Request and ActionContext, which the header properties
    /// and the delegated transfer controllers read.
    /// </summary>
    public class GenericController : BaseMMController
    {
        /// <summary>
        /// This method is used to Perform specific actions for process tables
        /// Actions are defined per process
        /// </summary>
        /// <param name="processTable">The Process Table to use</param>
        /// <param name="data">The keys to the record</param>
        [UseStaThread]
        [HttpPatch, Route("process/{processTable:minlength(1)}")]
        [ValidateModelState]
        public HttpResponseMessage ProcessEntity(string processTable, [FromBody]GenericProcessRequest data)
        {
            // An unknown process table yields a null definition and a 400 before any body field is
            // read.
            ProcessTableDef def = GetProcessTableDef(processTable);
            if (def == null) return Response(HttpStatusCode.BadRequest, "Invalid ProcessTable");

            //Validate operation
            if (!def.AvailableOperations.Contains(data.Operation))
            {
                return Response(HttpStatusCode.BadRequest, "Invalid Operation");
            }

            //There are legacy formatted processes and corrected format
            MapFormat mapType = processTable.ToUpper() == def.TableName.ToUpper() ? MapFormat.ByMap : MapFormat.ByDBName;

            // special is set only for the two sales-transfer tables, and rec and code are read
            // only when it is true, so the switch below sees a parsed type code.
            bool special = false;
            int code = 0;
            IDictionary<string, object> rec = null;
            //We are dealing with a Sales Transfer
            if (def.TableName == "MIXMOPC" || def.TableName == "MIXWOPC")
            {
                rec = data.ProcessRecord;
                // In ByDBName format the client's keys are mapping keys, so the keys whose DBName
                // is "type" and "mode" are looked up; Single requires exactly one such mapping
                // entry.
                string codeKey = mapType == MapFormat.ByMap ? "type" : def.Mapping.Single(x => x.Value.DBName == "type").Key;
                string modeKey = mapType == MapFormat.ByMap ? "mode" : def.Mapping.Single(x => x.Value.DBName == "mode").Key;
                int mode = 0;

                // mode stays 0 when the record omits it, and IntGetField also yields 0 for
                // non-numeric text.
                if (HasField(data.ProcessRecord, modeKey))
                {
                    mode = IntGetField(modeKey, data.ProcessRecord, def.Mapping, mapType);
                }             

                // Work order process records in mode 2 or 3 skip the type code entirely and go to
                // the generic process path.
                if (!(def.TableName == "MIXWOPC" && (mode == 2 || mode == 3)))
                {                    
                    // The type field must be present and hold integer text here, or the lookup or
                    // int.Parse throws before any response is built.
                    code = int.Parse(rec[codeKey].ToString());
                    special = true;
                }
            }

            //if SLT Information is specified then do proper validations.
            if (data.SerialLotList != null && data.SerialLotList.Count > 0)
            {
                // Serial/lot checks run before routing, so an invalid list returns 400 without
                // starting either the transfer or the generic process.
                List<string> errors = ValidateSerialLotList(data, def, mapType);
                if (errors.Count > 0)
                {
                    string err = "";
                    foreach (string errs in errors) err += errs + Environment.NewLine;
                    return Response(HttpStatusCode.BadRequest, err);
                }
            }

            // A special record whose code is not the sales-transfer code (for example MIXMOPC with
            // type 5) breaks out of the switch and falls through to the generic process below.
            if (special)
            {
                switch (def.TableName)
                {
                    case "MIXMOPC":
                        if (code == (int)gMIXMOPCTypes.TRANSFER_TO_SALES)
                        {
                            return MOSalesTransfer(rec, data.SerialLotList, def.Mapping, mapType);
                        }                            
                        break;
                    case "MIXWOPC":
                        if (code == 13)
                        {
                            return WOSalesTransfer(rec, data.SerialLotList, def.Mapping, mapType);
                        } 
                        break;
                    default:
                        return Response(HttpStatusCode.BadRequest, "Sales Transfer not properly defined");
                }
            }

            // Everything that is not routed to a dedicated transfer, including serial/lot lists on
            // non-transfer records that passed validation, is run generically with the
            // definition's lookup, explicit tables and page size.
            return GenericProcess(def.TableName, data.ProcessRecord, def.Mapping, def.Lookup, mapType, data.SerialLotList, data.Operation, def.ExplicitTables, def.PageSize, ReturnDomainErrorObjects);
        }

        /// <summary>
        /// Validate a list of SLT Information to be used with a sales transfer
        /// </summary>
        private List<string> ValidateSerialLotList(GenericProcessRequest data, ProcessTableDef def, MapFormat mapType)
        {
            // Collects every failed rule instead of stopping at the first, so the caller can
            // report them all at once.
            List<string> errors = new List<string>();
            IDictionary<string, object> ProcessRecord = data.ProcessRecord;
            int mode = 0;
            //Get keys
            string type, mode2, qty, inverse;

            // Each key resolves to the literal field name in ByMap format, or to the mapping key
            // whose DBName matches in ByDBName format.
            type = mapType != MapFormat.ByMap ? def.Mapping.Single(x => x.Value.DBName == "type").Key : "type";
            mode2 = mapType != MapFormat.ByMap ? def.Mapping.Single(x => x.Value.DBName == "mode").Key : "mode";
            qty = mapType != MapFormat.ByMap ? def.Mapping.Single(x => x.Value.DBName == "qty").Key : "qty";
            inverse = mapType != MapFormat.ByMap ? def.Mapping.Single(x => x.Value.DBName == "inverseDir").Key : "inverseDir";

            // This rereads mode the same way ProcessEntity does, because only mode 1 work order
            // transfers accept a serial/lot list.
            if (HasField(data.ProcessRecord, mode2))
            {
                mode = IntGetField(mode2, data.ProcessRecord, def.Mapping, mapType);
            }

            //Validate Values

            //must be a sales transfer.
            int code = int.Parse(ProcessRecord[type].ToString());
            // Accepted combinations are MIXMOPC with type 17, or MIXWOPC with mode 1 and type 13;
            // any other table, type or mode adds the same message.
            if (!(def.TableName == "MIXMOPC" && code == (int)gMIXMOPCTypes.TRANSFER_TO_SALES))
            {
                if (!(def.TableName == "MIXWOPC" && mode == 1 && code == 13))
                {
                    errors.Add("SLT Preassignment is only valid for MO or WO sales transfers.");
                }
            }

            //quantity must be greater than zero
            decimal recordQty, absRecordQty;
            // The record quantity may be negative; its sign picks the direction below, while its
            // absolute value is what the list must total.
            recordQty = decimal.Parse(ProcessRecord[qty].ToString());
            absRecordQty = Math.Abs(recordQty);
            decimal totalToTransfer = 0;

            //SLT Quantities must add up to quantity
            foreach (SLTInfo sltInfo in data.SerialLotList)
            {
                // Every list entry must have a quantity above zero, so a zero entry is rejected as
                // well.
                if (sltInfo.quantity <= 0)
                {
                    errors.Add("SLT info quantities cannot be negative.");
                }
                totalToTransfer += sltInfo.quantity;
            }

            // Worked example: a record qty of -5 needs list quantities such as 2 and 3, because 5
            // is compared with their sum of 5.
            if (absRecordQty != totalToTransfer)
            {
                errors.Add("SLT quantities must add up to the quantity being transfered.");
            }

            //sales slType depends on inverse flag.
            bool isReverse = false;
            // A missing inverse field or text that is not "true" or "false" leaves isReverse
            // false.
            if (HasField(data.ProcessRecord, inverse))
            {
                Boolean.TryParse(ProcessRecord[inverse].ToString(), out isReverse);
            }

            // The sign of the quantity, flipped when inverse is set, picks the expected type: qty
            // 5 with inverse false expects issue to sales, qty 5 with inverse true gives -5 and
            // expects return from sales, and qty 0 counts as issue.
            gSLTransTypes expectedSLType = ((isReverse ? recordQty * -1 : recordQty) >= 0) ? gSLTransTypes.ItemToSales : gSLTransTypes.ItemFromSales;

            foreach (SLTInfo sltInfo in data.SerialLotList)
            {
                if (sltInfo.slTransType != expectedSLType)
                {
                    errors.Add("SL Transactin Type must be 8 if transferring to sales or 40 if transferring from sales.");
                }
            }


            //WOs must specify line
            string wolineKey = mapType != MapFormat.ByMap ? def.Mapping.Single(x => x.Value.DBName == "wodId").Key : "wodId";
            // A missing line field is treated as "0", so work orders must send a nonzero line
            // number.
            var wolineStr = HasField(ProcessRecord, wolineKey) ? ProcessRecord[wolineKey].ToString() : "0";
            if (def.TableName == "MIXWOPC" && wolineStr == "0")
            { 
                errors.Add("Line number must be included when processing SLT on work orders");
            }

            // Distinct collapses repeated messages, for example when several list entries share
            // the wrong quantity or transaction type.
            return errors.Distinct().ToList();
        }

        /// <summary>
        /// Checks if field exists in the record
        /// </summary>
        /// <param name="data">The Record to be queried</param>
        /// <param name="mKey">The field to check for</param>
        private bool HasField(IDictionary<string, object> data, string mKey)
        {
            // The key is checked as given, so callers must already have resolved it for the
            // mapping format.
            return data.ContainsKey(mKey);
        }

        /// <summary>
        /// Runs a Sales Transfer for M/O 
        /// </summary>
        /// <param name="data">The Process Record to be used</param>
        /// <param name="sltList">A list of SLT's being transfered.</param>
        /// <param name="map">the field list</param>
        /// <param name="mapType">The mapping type used: BD or Map.</param>
        public HttpResponseMessage MOSalesTransfer(IDictionary<string, object> data, List<SLTInfo> sltList, IDictionary<string, ProcessTableColDef> map, MapFormat mapType)
        {
            // Each field is fetched by its database name and resolved for the mapping format;
            // fields that are absent or fail to convert become null, 0, false or the default
            // DateTime, not an error.
            MOTransactionDefinition moDef = new MOTransactionDefinition
            {
                MoID = StringGetField("mohId", data, map, mapType),
                Quantity = DecimalGetField("qty", data, map, mapType),
                Reverse = BoolGetField("inverseDir", data, map, mapType),
                Bin = StringGetField("binId", data, map, mapType),
                SalesLocation = StringGetField("xvarICLoc", data, map, mapType),
                TransactionDate = DateGetField("date", data, map, mapType),
                SalesItem = StringGetField("xvarICId", data, map, mapType),
                SerialLotList = sltList,
                Comment = StringGetField("comment", data, map, mapType)
            };

            // Sharing ActionContext gives the transfer controller this request's headers and
            // context, and its response is returned unchanged.
            TransferMOToSalesController controller = new TransferMOToSalesController() { ActionContext = ActionContext };
            return controller.Transfer(moDef);
        }

        /// <summary>
        /// Runs a Sales Transfer for W/O 
        /// </summary>
        /// <param name="data">The Process Record to be used</param>
        /// <param name="sltList">A list of SLT's being transfered.</param>
        /// <param name="map">the field list</param>
        /// <param name="mapType">The mapping type used: BD or Map.</param>
        public HttpResponseMessage WOSalesTransfer(IDictionary<string, object> data, List<SLTInfo> sltList, IDictionary<string, ProcessTableColDef> map, MapFormat mapType)
        {
            // Fields are gathered the same way as for manufacturing orders, plus the line number
            // that validation requires to be nonzero when a serial/lot list is sent.
            TranferWOTD woDef = new TranferWOTD
            {
                WoID = StringGetField("wohId", data, map, mapType),
                WoLine = IntGetField("wodId", data, map, mapType),
                Quantity = DecimalGetField("qty", data, map, mapType),
                Reverse = BoolGetField("inverseDir", data, map, mapType),
                BinNo = StringGetField("binId", data, map, mapType),
                TransactionDate = DateGetField("date", data, map, mapType),
                SerialLotList = sltList,
                Comment = StringGetField("comment", data, map, mapType)
            };

            // The work order transfer controller runs in this request's context, and its
            // HttpResponseMessage becomes this endpoint's response.
            TransferWorkOrderToSalesController controller = new TransferWorkOrderToSalesController() { ActionContext = ActionContext };
            return controller.Transfer(woDef);
        }

        /// <summary>
        /// Un-Type safe retrieval of an int from the record.
        /// </summary>
        /// <param name="dbName">The database key</param>
        /// <param name="data">The db record</param>
        /// <param name="map">The column mapping infromation</param>
        /// <param name="mapType">The type of mapping used.</param>
        private int IntGetField(string dbName, IDictionary<string, object> data, IDictionary<string, ProcessTableColDef> map, MapFormat mapType)
        {
            // Any value whose text is not a whole integer, such as "2.5", an empty string or a
            // missing field, gives 0.
            if (int.TryParse(GetField(dbName, data, map, mapType)?.ToString(), out int value))
            {
                return value;
            }
            return 0;
        }

        /// <summary>
        /// Un-Type safe retrieval of a decimal from the record.
        /// </summary>
        private decimal DecimalGetField(string dbName, IDictionary<string, object> data, IDictionary<string, ProcessTableColDef> map, MapFormat mapType)
        {
            if (decimal.TryParse(GetField(dbName, data, map, mapType)?.ToString(), out decimal value))
            {
                return value;
            }
            return 0;
        }

        /// <summary>
        /// Un-Type safe retrieval of a DateTime from the record.
        /// </summary>
        /// <param name="dbName">The database key</param>
        /// <param name="data">The db record</param>
        /// <param name="map">The column mapping infromation</param>
        /// <param name="mapType">The type of mapping used.</param>
        private DateTime DateGetField(string dbName, IDictionary<string, object> data, IDictionary<string, ProcessTableColDef> map, MapFormat mapType)
        {
            // Only an exact eight-digit year, month and day string parses under the invariant
            // culture; anything else gives default(DateTime).
            if (DateTime.TryParseExact(GetField(dbName, data, map, mapType)?.ToString(), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime value))
            {
                return value;
            }
            return new DateTime();
        }

        /// <summary>
        /// Un-Type safe retrieval of a bool from the record.
        /// </summary>
        /// <param name="dbName">The database key</param>
        /// <param name="data">The db record</param>
        /// <param name="map">The column mapping infromation</param>
        /// <param name="mapType">The type of mapping used.</param>
        private bool BoolGetField(string dbName, IDictionary<string, object> data, IDictionary<string, ProcessTableColDef> map, MapFormat mapType)
        {
            // A non-null value is read from its text, so a boolean or text such as "true" is
            // accepted.
            object value = GetField(dbName, data, map, mapType);
            if (value != null)
            {
                return bool.TryParse(value.ToString(), out bool result) && result;
            }
            return false;
        }

        /// <summary>
        /// Un-Type safe retrieval of a String from the record.
        /// </summary>
        /// <param name="dbName">The database key</param>
        /// <param name="data">The db record</param>
        /// <param name="map">The column mapping infromation</param>
        /// <param name="mapType">The type of mapping used.</param>
        private string StringGetField(string dbName, IDictionary<string, object> data, IDictionary<string, ProcessTableColDef> map, MapFormat mapType)
        {
            // Returns null for a missing field, otherwise the value's ToString text.
            return GetField(dbName, data, map, mapType)?.ToString();
        }

        /// <summary>
        /// Un-Type safe retrieval of a generic object from the record.
        /// </summary>
        /// <param name="dbName">The database key</param>
        /// <param name="data">The db record</param>
        /// <param name="map">The column mapping infromation</param>
        /// <param name="mapType">The type of mapping used.</param>
        private object GetField(string dbName, IDictionary<string, object> data, IDictionary<string, ProcessTableColDef> map, MapFormat mapType)
        {
            // The catch turns a missing record key, or a database name with no single matching
            // mapping entry, into null so the typed getters fall back to their defaults.
            try
            {
                switch (mapType)
                {
                    case MapFormat.ByMap:
                        return data[dbName];
                    case MapFormat.ByDBName:
                        // Worked example: with a mapping entry whose key is "Quantity" and whose
                        // DBName is "qty", asking for "qty" reads data["Quantity"].
                        return data[map.Single(x => x.Value.DBName == dbName).Key];                        
                    default:
                        return null;
                }
            }
            catch
            {
                return null;
            }
            
        }

        /// <summary>
        /// This method allows users to lookup one to many DB records from the DB
        /// </summary>
        /// <param name="table">The table to query from</param>
        /// <param name="data">The keys to the record</param>
		[UseStaThread]
        [HttpPost, Route("entity/{table:minlength(1)}")]
        [ValidateModelState]
        public HttpResponseMessage ReadEntity(string table, [FromBody]GenericQuery data)
        {
            // A null definition or one without a generic mapping both count as an invalid table.
            TableDef def = GetTableDef(table);
            
            if (def?.GenericMapping == null) return Response(HttpStatusCode.BadRequest, "Invalid Table");

            //There are legacy and corrected formats for props
            MapFormat mapType = table.ToUpper() == def.TableName.ToUpper() ? MapFormat.ByMap : MapFormat.ByDBName;

            // Referenced fields become one join string, and a missing included-fields list becomes
            // empty so the query always receives a list.
            string referencedFields = PrepareJoinFields(data.ReferencedFields);
            List<string> includedFields = data.IncludedFields ?? new List<string>();
            IList<SubQuery> filter = PrepareFilter(data.Filter, def.GenericLookup, mapType);
            
            // The queryable flag is checked only after the filter is prepared, so a filter that
            // cannot be prepared fails before this check.
            if (def.Queryable)
            {
                return GenericQuery(def.TableName, def.GenericMapping, def.GenericLookup, includedFields, referencedFields, filter, data.QueryOptions, mapType, ReturnDomainErrorObjects);
            }
            else
            {
                return Response(HttpStatusCode.BadRequest, "Table is not Queryable");
            }
        }

        /// <summary>
        /// This method allows users to delete one DB record from the DB
        /// </summary>
        /// <param name="table">The table to delete from</param>
        /// <param name="data">The keys to the record</param>
        [UseStaThread]
        [HttpDelete, Route("entity/{table:minlength(1)}")]
        [ValidateModelState]
        public HttpResponseMessage DeleteEntity(string table, [FromBody]GenericEntityDefinition data)
        {
            TableDef def = GetTableDef(table);

            // Deletion needs both a generic mapping and the table's Deleteable flag.
            if (def?.GenericMapping == null) return Response(HttpStatusCode.BadRequest, "Invalid Table");
            if (!def.Deleteable) return Response(HttpStatusCode.BadRequest, "Table cannot delete through API");

            //There are legacy and corrected formats for props
            MapFormat mapType = table.ToUpper() == def.TableName.ToUpper() ? MapFormat.ByMap : MapFormat.ByDBName;

           // Only the record's key fields and the mapping format are passed through; how the
           // record is matched for deletion is left to the base routine.
           return GenericDelete(def.TableName, def.GenericMapping, def.GenericLookup, data.Record, mapType, ReturnDomainErrorObjects);

        }

        /// <summary>
        /// This method allows users to create one record
        /// </summary>
        /// <param name="table">The table to insert to</param>
        /// <param name="data">The data to insert</param>
		[UseStaThread]
        [HttpPut, Route("entity/{table:minlength(1)}")]
        [ValidateModelState]
        public HttpResponseMessage CreateEntity(string table, [FromBody]GenericEntityDefinition data)
        {
            TableDef def = GetTableDef(table);

            // Insertion needs both a generic mapping and the table's Insertable flag.
            if (def?.GenericMapping == null) return Response(HttpStatusCode.BadRequest, "Invalid Table");
            if (!def.Insertable) return Response(HttpStatusCode.BadRequest, "Table cannot insert through API");

            //There are legacy and corrected formats for props
            MapFormat mapType = table.ToUpper() == def.TableName.ToUpper() ? MapFormat.ByMap : MapFormat.ByDBName;

            //create key when needed
            if (def.CanGenerateKeys)
            {
                // Key generation applies only to tables flagged CanGenerateKeys; key columns come
                // from the full mapping where IsKey is true.
                List<KeyValuePair<string, TableColDef>> keys = def.Mapping.Where(m => m.Value.IsKey == true)?.ToList();
                IDictionary<string, object> record = data.Record;
                if (keys.Count > 0 && (!record.ContainsKey(keys.First().Key) || string.IsNullOrWhiteSpace(record[keys.First().Key]?.ToString())))
                {
                    HttpStatusCode hstatus = HttpStatusCode.BadRequest;
                    string status = "Failure";
                    // GenerateKeys needs a session object, so one is created here just for key
                    // generation.
                    var faux = SetupSession(ref hstatus, ref status);
                    object[] keysValues = faux.GenerateKeys(def.TableName, def.GenericMapping);
                    foreach (var key in def.Mapping)
                    {
                        if (key.Value.IsKey)
                        {
                            // KeySeq is used directly as an index into the generated values array,
                            // and every key column of the record is overwritten.
                            record[key.Key] = keysValues[key.Value.KeySeq];
                        }
                    }
                }
            }

            // The record, possibly filled with generated keys, is inserted together with any
            // fields the client sent.
            return GenericCreate(def.TableName, def.GenericMapping, def.GenericLookup, mapType, data.Record, ReturnDomainErrorObjects);
        }

        /// <summary>
        /// This method allows users to modify one record
        /// </summary>
        /// <param name="table">The table to insert to</param>
        /// <param name="data">The data to insert</param>
		[UseStaThread]
        [HttpPatch, Route("entity/{table:minlength(1)}")]
        [ValidateModelState]
        public HttpResponseMessage UpdateEntity(string table, [FromBody]GenericEntityDefinition data)
        {
            TableDef def = GetTableDef(table);

            // Single updates and batch updates require the same mapping and Updateable flag.
            if (def?.GenericMapping == null) return Response(HttpStatusCode.BadRequest, "Invalid Table");
            if (!def.Updateable) return Response(HttpStatusCode.BadRequest, "Table cannot be updated through API");

            //There are legacy and corrected formats for props
            MapFormat mapType = table.ToUpper() == def.TableName.ToUpper() ? MapFormat.ByMap : MapFormat.ByDBName;

            return GenericUpdate(def.TableName, def.GenericMapping, def.GenericLookup, mapType, data.Record, (ReturnDomainErrorObjects));
        }

        /// <summary>
        /// This method allows users to modify multiple records in a table
        /// </summary>
        /// <param name="table">The table to insert to</param>
        /// <param name="data">The data to insert</param>
		[UseStaThread]
        [HttpPatch, Route("entities/{table}")]
        [ValidateModelState]
        public HttpResponseMessage BatchUpdateEntities(string table, [FromBody] GenericEntitiesDefinition data)
        {
            // Batch updates use the same table checks as single updates and send the whole record
            // list in one call.
            TableDef def = GetTableDef(table);

            if (def?.GenericMapping == null) return Response(HttpStatusCode.BadRequest, "Invalid Table");
            if (!def.Updateable) return Response(HttpStatusCode.BadRequest, "Table cannot be updated through API");

            //There are legacy and corrected formats for props
            MapFormat mapType = table.ToUpper() == def.TableName.ToUpper() ? MapFormat.ByMap : MapFormat.ByDBName;

            return GenericBatchUpdate(def.TableName, def.GenericMapping, def.GenericLookup, mapType, data.Records, ReturnDomainErrorObjects);
        }

        protected override HttpResponseMessage SerializeResponse(HttpStatusCode code, Results result1, SerializationOptions serializationOptions = null)
        {
            // Every response from this controller passes through here, so the ISO date header
            // applies to every endpoint without per-action handling.
            serializationOptions = serializationOptions ?? new SerializationOptions();

            serializationOptions.SerializeISO8601 = this.ReturnIsoDates;

            return base.SerializeResponse(code, result1, serializationOptions);
        }

        //Helper function to prepare the joined fields to be sent to the SDK for the join
        private string PrepareJoinFields(List<ReferencedField> referencedFields)
        {
            // Builds entries of the form IDField@RefTable>RefField joined by semicolons; for
            // example two fields give "a@T>b;c@U>d", and null or an empty list gives "".
            string joinData = "";
            if (referencedFields != null)
            {
                foreach (var field in referencedFields)
                {
                    string exportField = field.IDField + "@" + field.RefTable + ">" + field.RefField + ";";
                    // Duplicates are detected by a substring check on the text built so far, so an
                    // identical entry appears only once.
                    if (!(";" + joinData).Contains(";" + exportField))
                        joinData += exportField;
                }
            }

            // Every entry ends with a semicolon, so only the last one is trimmed.
            if (joinData.EndsWith(";"))
                joinData = joinData.Substring(0, joinData.Length - 1);

            return joinData;
        }

        /// <summary>
        /// Return the domain error objects instead of just the output,
        /// when the x-return-domain-error-objects header is true.
        /// </summary>
        private bool ReturnDomainErrorObjects
        {
            get
            {
                // Only the first value of the header is read; a missing header, an empty value or
                // text that does not parse as a boolean all mean false.
                if (!this.Request.Headers.TryGetValues("x-return-domain-error-objects", out var values)) return false;

                string returnDomainErrorObjects = values.FirstOrDefault();

                if (string.IsNullOrEmpty(returnDomainErrorObjects)) return false;

                // Lowercasing before parsing accepts "TRUE" or "True" as well as "true".
                if (!bool.TryParse(returnDomainErrorObjects.ToLower(), out var result)) return false;

                return result;
            }
        }


        /// <summary>
        /// Returns dates as strings in ISO format when the x-dates-format header is "iso"
        /// </summary>
        private bool ReturnIsoDates
        {
            get
            {
                if (!this.Request.Headers.TryGetValues("x-dates-format", out var values)) return false;

                string format = values.FirstOrDefault();
                // The comparison is exact and case-sensitive, so only "iso" turns on ISO dates;
                // "ISO" does not.
                return format == "iso";
            }
        }
    }
}
