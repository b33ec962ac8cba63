/*
 * Exposes user-defined extra fields over HTTP: which tables have them, each table's field
 * definitions, its key columns, and paged, filtered lists of stored values. Every action opens a
 * session through SetupSession and answers with Response. Table lookups go through GetTableDef,
 * whose column mapping (public name to TableColDef with a DBName and IsKey) drives both filtering
 * and column selection. The value endpoints prepare the client's filter with PrepareFilter and
 * then call Query, and then either trim or rename the resulting columns. Exceptions become
 * BadRequest responses that carry only the exception message.
 */
using System;
using System.Dynamic;
using System.Net;
using System.Net.Http;
using System.Web.Http;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web.Http.Routing;
using IxviLor.Client.IxviLorToolkit;
using IxviLor.Client.IxviLorToolkit.Extensions;
using IxviLor.Client.IxviLorToolkit.ToolkitExtensions;
using DordeDex;
using AlneDex.Models.Query;

namespace AlneDex.Controllers {
	/// <summary>
	/// Each action starts from the "Failure"/BadRequest defaults that SetupSession can overwrite
	/// through its ref parameters.
	/// </summary>
	public class CustomFieldsController : BaseMMController {

		/// <summary>
		/// Returns metadata for all tables with custom fields
		/// </summary>
		/// <returns>The custom field tables.</returns>
		[UseStaThread]
		[Route("api/customFieldTables")]
		public HttpResponseMessage GetCustomFieldTables() 
		{
			//Set up Default
			string result = "Failure"; 
			HttpStatusCode code = HttpStatusCode.BadRequest;
			// Returned even on failure, so the client always receives a list, empty when no
			// session could be opened.
			List<ExpandoObject> data = new List<ExpandoObject>();

			//Setup Session Objects
			APISession APIsession = SetupSession (ref code, ref result);
			if (APIsession == null)
				return Response (code, result, data);

			//Setup Provided Objects
			IEnumerable<CustomFieldTableInfo> tables = APIsession.GetCustomFieldTables ();
			// A null table list is reported as Failure rather than as an empty OK list.
			if(tables == null)
			return Response(HttpStatusCode.BadRequest, "Failure", data);
		
			foreach (CustomFieldTableInfo customFieldTable in tables)
			{
				// ExpandoObject serializes each table as an object carrying only the ID and
				// Description properties set here.
				dynamic obj = new ExpandoObject ();
				obj.ID = customFieldTable.tableId;
				obj.Description = customFieldTable.tableName;
				data.Add (obj);
			}
			return Response(HttpStatusCode.OK, "Valid", data);

		}

		/// <summary>
		/// Returns the Custom Fields metadata for tableName
		/// </summary>
		/// <returns>The custom fields metadata.</returns>
		/// <param name="tableName">Table name.</param>
		[UseStaThread]
		[Route("api/customFields/{tableName}")]
		public HttpResponseMessage GetCustomFieldsMetadata(string tableName) {

			//Set up Default
			string result = "Failure"; 
			HttpStatusCode code = HttpStatusCode.BadRequest;
			List<ExpandoObject> data = new List<ExpandoObject>();

			//Setup Session Objects
			APISession APIsession = SetupSession (ref code, ref result);
			if(APIsession != null) {
				// If enumeration throws partway through, the partly filled list is discarded and
				// only the message is returned.
				try {
					IEnumerable<CustomFieldMetadata> fields = APIsession.GetCustomFieldsMetadata (tableName);
					foreach (CustomFieldMetadata customField in fields)
					{
						dynamic obj = new ExpandoObject ();
						obj.ID = customField.id;
						obj.Type = customField.type;
						obj.Description = customField.description;
						obj.Default = customField.defaultValue;
						obj.PresentsList = customField.presentsList;
						obj.PresentsValue = customField.presentsValues;
						obj.Formatting = customField.formatting;
						obj.Mask = customField.mask;
						obj.Order = customField.order;
						data.Add (obj);		
					}
					result = "Valid";
					code = HttpStatusCode.OK;
				}
				catch (Exception ex) {
					return Response (HttpStatusCode.BadRequest, ex.Message);
				}	
			}
				
			// The ISO 8601 option governs how any date values in this metadata are written.
			return Response (code, result, data, serializationOptions: new SerializationOptions() {SerializeISO8601 = true});
		}

		/// <summary>
		/// Returns the Custom Field Values for a given table
		/// </summary>
		/// <returns>The custom values.</returns>
		/// <param name="tableName">Table name.</param>
		/// <param name="data"> An InternalQuery object(queryOptions and/or filter), which are both options if there are not pagination options or filters passed in.</param>
		[UseStaThread]
		[Route("api/customFieldValues/{tableName}/allValues")]
		[HttpPost]
		public HttpResponseMessage GetAllCustomValues(string tableName, [FromBody] InternalQuery data)
		{

			// The table is resolved before the session is opened, so an unknown name returns
			// "Invalid Table" whatever the caller's credentials.
			TableDef cfInfo = GetTableDef(tableName);
			if(cfInfo == null)
				return Response(HttpStatusCode.BadRequest, "Invalid Table");

			string result = "Failure";
			HttpStatusCode code = HttpStatusCode.BadRequest;

			//Setup Session Objects 
			APISession APIsession = SetupSession (ref code, ref result);
			// Only Unauthorized returns here; for other failures the session is null, the query is
			// skipped and the final fallback response is used.
			if (code == HttpStatusCode.Unauthorized)
				return Response (code, result);

			try{
				//Execute Query and Return Results;
				if (APIsession != null) {
					// The client's filter terms are matched against the full table mapping before
					// being built into the query.
					IList<SubQuery> filter = PrepareFilter(data.Filter, cfInfo.Mapping);
					
					DataTable dt = null;
					DataTableFormatting dtf = new DataTableFormatting();
					// Boolean cells are labelled with the plain strings "true" and "false" in the
					// formatted table.
					dtf.alternativeBooleanLabels = new Dictionary<bool, string>() { { true, "true" }, { false, "false" } };
					
					// Query fills dt through the ref parameter, which the next line depends on for
					// the primary key columns.
					var query = Query(APIsession, tableName, cfInfo.Mapping, BuildFilter(filter), data.QueryOptions, ref dt, formatting: dtf);
				
					var keys = dt.PrimaryKey.ToList().Select(p => p.ColumnName).ToList();
					// Each record keeps only primary key columns and custom field columns. For
					// example, a record with PartNo (key), Name and custFld2 comes back with
					// PartNo and custFld2.
					query = query.Select(record =>
						{
							var expando = new ExpandoObject();
							var dict = (IDictionary<string, object>)expando;

							foreach (var p in record)
							{
										// The prefix test is case-sensitive, so a column named
										// CUSTFLD2 would be dropped.
										if (keys.Contains(p.Key) || p.Key.StartsWith("custFld"))
											dict.Add(p.Key, p.Value);
							}

							return expando;
						})
						.ToList();
						
					// Dates with no declared kind are serialized as UTC.
					return Response(HttpStatusCode.OK, QuerySuccessful, query, serializationOptions: new SerializationOptions()
						{
							DefaultDateTimeKind = System.DateTimeKind.Utc
						});

				}
			}
			catch (Exception ex){
				return Response (HttpStatusCode.BadRequest, ex.Message);
			}	

			// Reached only when no session was obtained and the code was not Unauthorized.
			return Response(code, result);
		}


		/// <summary>
		/// Returns the Custom Field Keys for a given table
		/// </summary>
		/// <returns>The custom table keys.</returns>
		/// <param name="tableName">Table name.</param>
		[UseStaThread]
		[Route("api/customFieldTable/{tableName}/keys")]
		[HttpPost]
		public HttpResponseMessage GetCustomFieldTableKeys(string tableName)
		{
			string result = "Failure";
			HttpStatusCode code = HttpStatusCode.BadRequest;
 
			//Setup Session Objects 
			APISession APIsession = SetupSession (ref code, ref result);
			if (code == HttpStatusCode.Unauthorized)
				return Response (code, result);

			// With a null session that is not Unauthorized, the method still ends with OK and this
			// empty list.
			List<ExpandoObject> fields = new List<ExpandoObject>();
			try {

				if (APIsession != null) {

					//CURRENT DEFAULT TABLE INFO;
					TableDef tableInfo = GetTableDef(tableName);
					if(tableInfo == null)
						return Response(HttpStatusCode.BadRequest, "Invalid Table");					

					// Maps each key column's database name to its mapping name; an entry "ID" with
					// DBName "itemId" gives itemId → ID. Two key entries sharing a DBName make
					// ToDictionary throw, which the catch returns as BadRequest.
					Dictionary<string, string> keyMappings = tableInfo.Mapping.Where(p => p.Value.IsKey).ToDictionary(k => k.Value.DBName, v => v.Key);

					//CUSTOM FIELD KEYS
					DataTable dbColumnMetadata = 
						APIsession.GetFieldDefs(tableName);

					// Keeps metadata rows whose COLUMN_NAME matches a key DBName exactly,
					// including case. Each kept row yields the column name, its IXVILOR_NAME label
					// and the mapping name.
					fields = dbColumnMetadata.Rows.Cast<DataRow>().Where(p => keyMappings.ContainsKey(p["COLUMN_NAME"].ToString())).Select(p =>
							 
						{
							dynamic obj = new ExpandoObject();
							obj.FieldId = p["COLUMN_NAME"].ToString();
							obj.Description = p["IXVILOR_NAME"].ToString();
							// The lookup cannot miss, because the Where above admitted only rows
							// whose COLUMN_NAME is a key of keyMappings.
							obj.MappingId = keyMappings[obj.FieldId];
									return (ExpandoObject)obj; 
						}).ToList();
							 
				}
			}
			catch (Exception ex) {
				return Response (HttpStatusCode.BadRequest, ex.Message);
			}
	
			return Response (HttpStatusCode.OK, QuerySuccessful, fields, serializationOptions: new SerializationOptions() {DefaultDateTimeKind = System.DateTimeKind.Utc});
		}


		/// <summary>
		/// Returns all custom field values based on a passed in custom table reference
		/// </summary>
		/// <returns>The custom field values.</returns>
		/// <param name="tableName">Table name.</param>
		/// <param name="customFieldId">Custom field identifier.</param>
		/// <param name="data"> An InternalQuery object(queryOptions and/or filter), which are both options if there are not pagination options or filters passed in.</param>
		[UseStaThread]
		[Route("api/customFieldValues/{tableName}/{customFieldId}")]
		[HttpPost]
		public HttpResponseMessage GetCustomFieldValues(string tableName, string customFieldId, [FromBody] InternalQuery data)
		{
			// Collects the columns to return: the table's keys, ID, Description and the requested
			// field.
			Dictionary<string, TableColDef> resultMapping = new Dictionary<string, TableColDef>();
			string result = "Failure";
			HttpStatusCode code = HttpStatusCode.BadRequest;

			//Setup Session Objects 
			APISession APIsession = SetupSession (ref code, ref result);
			if (code == HttpStatusCode.Unauthorized)
				return Response (code, result);

			try{
				//Execute Query and Return Results;
				if (APIsession != null) {
					
					TableDef cfInfo = GetTableDef(tableName);
					if(cfInfo == null)
						return Response(HttpStatusCode.BadRequest, "Invalid Table");

					// ID and Description are always copied into the result mapping, so a table
					// lacking either is rejected up front.
					if(!cfInfo.Mapping.ContainsKey("Description"))
						return Response(HttpStatusCode.BadRequest, "Table mapping is missing Description");

					if(!cfInfo.Mapping.ContainsKey("ID"))
						return Response(HttpStatusCode.BadRequest, "Table mapping is missing ID");

					DataTable dbColumnMetadata = APIsession.GetFieldDefs(tableName);
					// The column check ignores case, so "CUSTFLD1" passes for a column named
					// custFld1. A null ID or missing metadata fails as "Invalid Custom Field".
					bool columnExists = customFieldId != null && dbColumnMetadata != null &&
						dbColumnMetadata.Rows.Cast<DataRow>().Any(p => string.Equals(p["COLUMN_NAME"].ToString(), customFieldId, StringComparison.OrdinalIgnoreCase));
					if(!columnExists)
						return Response(HttpStatusCode.BadRequest, "Invalid Custom Field");

					// Where yields each mapping entry once, so a key column named ID or
					// Description is not added twice.
					cfInfo.Mapping.Where(p => p.Value.IsKey || p.Key == "ID" || p.Key == "Description")
						.ToList().ForEach(p => resultMapping.Add(p.Key, p.Value));
					
					// The requested column is exposed under the fixed name CustomFieldValue, using
					// customFieldId exactly as the caller passed it as the database name.
					resultMapping.Add("CustomFieldValue", new TableColDef(customFieldId, false, 0, false, false));

					// Filters are matched against the reduced mapping, so they use names such as
					// CustomFieldValue rather than the full table's names.
					IList<SubQuery> filter = PrepareFilter(data.Filter, resultMapping);
					
					// No DataTable is requested here; dates are formatted with
					// MapFormat.MIS_FORMAT instead.
					var query = Query(APIsession, tableName, resultMapping, null, filters: filter, mapType: MapFormat.MIS_FORMAT, queryOptions: data.QueryOptions);

					return Response(HttpStatusCode.OK, QuerySuccessful, query, serializationOptions: new SerializationOptions()
					{
						DefaultDateTimeKind = System.DateTimeKind.Utc
					});
				}
			}
			catch (Exception ex){
				return Response (HttpStatusCode.BadRequest, ex.Message);
			}	

			// Reached only when no session was obtained and the code was not Unauthorized.
			return Response(code, result);
		}
	}
}
