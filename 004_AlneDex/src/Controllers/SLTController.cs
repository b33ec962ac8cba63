/*
 * Exposes HTTP POST endpoints for assigning and listing serial/lot records, and for creating them.
 * Every action follows the same path: SetupSession opens an APISession, one API call returns a
 * disposable MISourceComponent, and that component's error table is turned into an HTTP status and
 * message. For the list actions, an ExpandoObject map pairs each output property with a source
 * column name, and the same map is passed to both FilterDataTable and FormatDataTableForResults.
 * The preassign list builds its output objects from that map directly after grouping rows. All
 * list actions then pass their rows through PageResults, which selects a page by LotId.
 */
using IxviLor.Client.MISourceComponent;
using AlneDex.Filters;
using AlneDex.Models;
using AlneDex.Models.Errors;
using AlneDex.Models.Query;
using AlneDex.Validation;
using AlneDex.Validation.SLT;
using IxviLor.ClientGlobals;
using IxviLor.Globals;
using DordeDex;
using System;
using System.Collections.Generic;
using System.Data;
using System.Dynamic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;

namespace AlneDex.Controllers
{
    /// <summary>
    /// Every action carries UseStaThread and ValidateModelState, so each request body is checked
    /// before the action body runs.
    /// </summary>
    public class SLTController : BaseMMController
    {

        /// <summary>
        /// Performs the assignment and returns only status text and message, with no data rows.
        /// </summary>
        [UseStaThread]
        [Route("api/SLT/Assign")]
        [HttpPost]
        [ValidateModelState]
        public HttpResponseMessage AssignSLT([FromBody] SLTAssignDefintion data)
        {

            // These defaults remain only if SetupSession leaves them unchanged; it receives both
            // by ref and can replace them when the session cannot be opened.
            string message = "Failure";
            HttpStatusCode httpStatus = HttpStatusCode.BadRequest;
            string status = "";

            APISession API = SetupSession(ref httpStatus, ref message);
            if (API != null)
            {

                // The ?. calls keep a null user or parent lot id null instead of throwing;
                // non-null ids are sent upper-cased. The using block disposes the component once
                // its results have been read.
                using (MISourceComponent SLT = API.AssignSLT(data.LogTranDt, data.LogUserID?.ToUpper(), data.LogEntry, data.LogDetail, data.SLProcList, data.ParentLotID?.ToUpper(), Mappings.MISLPRC))
                {
                    message = GetStatusMessageFromResults(SLT);
                    httpStatus = GetHttpStatusCodeFromResults(SLT);
                    status = GetStatusStringFromResults(SLT);
                }
            }


            // Uses the overload that takes a separate status string; if no session was opened,
            // that string is still empty.
            return Response(httpStatus, status, message);

        }

        /// <summary>
        /// Lists the parent-level tracked records for one transaction, identified by date, user,
        /// entry and detail.
        /// </summary>
        [UseStaThread]
        [Route("api/SLT/SLTParentList")]
        [HttpPost]
        [ValidateModelState]
        public HttpResponseMessage SLTParentList([FromBody] SLTListDefintion data)
        {

            string message = "Failure";
            HttpStatusCode httpStatus = HttpStatusCode.BadRequest;


            APISession API = SetupSession(ref httpStatus, ref message);
            List<ExpandoObject> response = new List<ExpandoObject>();

            if (API != null)
            {

                // The query type is the same for both modes; the switch below only rejects a mode
                // other than Assign or Undo.
                gMIXSLTTypes qryType = gMIXSLTTypes.TYP32_PXY;
                switch (data.assignMode)
                {
                    case SLTQueryMode.Assign:
                    case SLTQueryMode.Undo:
                        break;
                    default:
                        // An invalid mode returns 400 before any query runs, so no paging is
                        // applied.
                        return Response(HttpStatusCode.BadRequest, "Invalid AssignMode");
                }

                using (MISourceComponent List = API.GetSLTParentList(qryType, data.logTranDt, data.logUserID?.ToUpper(), data.logEntry, data.logDetail))
                {
                    message = GetStatusMessageFromResults(List);
                    httpStatus = GetHttpStatusCodeFromResults(List);


                    // Rows are mapped only when the error table is empty; otherwise the response
                    // stays an empty list, but the error status and message are still returned.
                    if (List.ErrorTable.Rows.Count == 0)
                    {
                        dynamic a = new ExpandoObject();
                        // Each key is an output property and each value is the source column it is
                        // read from. CustomColumns holds the output names as one comma-separated
                        // string.
                        a.CustomColumns = "TransactionDate,UserID,Entry,Detail,ParentLotID,TransactionQuantity,RecordedQuantity,ItemID,ParentItemID";
                        a.ID = "tranDate";
                        a.Description = "userId";

                        a.TransactionDate = "tranDate";
                        a.UserID = "userId";
                        a.Entry = "entry";
                        a.Detail = "detail";
                        a.ParentLotID = "prntLotId";
                        a.TransactionQuantity = "trnQty";
                        a.RecordedQuantity = "recQty";
                        a.ItemID = "itemId";
                        a.ParentItemID = "prntItemId";

                        // Rows come from the MISLTD table of the component's ProcDS.
                        DataTable r = FilterDataTable(List.ProcDS.Tables["MISLTD"], data.Filter, a);
                        response = (List<ExpandoObject>)FormatDataTableForResults(a, r);
                    }
                }

            }


            // Paging runs even when the session or query failed; on an empty list every paging
            // type returns an empty list.
            if (data.QueryOptions != null)
            {
                dynamic pageKey = data.QueryOptions.PageKeys;
                string id = pageKey != null ? pageKey.LotId : null;
                response = PageResults(id, data.QueryOptions.PageSize, data.QueryOptions.PagingType, response);
            }

            return Response(httpStatus, message, response);
        }

        [UseStaThread]
        [Route("api/SLT/SLTList")]
        [HttpPost]
        [ValidateModelState]
        public HttpResponseMessage SLTList([FromBody] SLTListDefintion data)
        {

            string message = "Failure";
            HttpStatusCode httpStatus = HttpStatusCode.BadRequest;


            APISession API = SetupSession(ref httpStatus, ref message);
            List<ExpandoObject> response = new List<ExpandoObject>();

            if (API != null)
            {

                // Assign and Undo select different query types. Any other mode returns 400.
                gMIXSLTTypes qryType;
                switch (data.assignMode)
                {
                    case SLTQueryMode.Assign:
                        qryType = gMIXSLTTypes.TYP23_ASSIGN;
                        break;
                    case SLTQueryMode.Undo:
                        qryType = gMIXSLTTypes.TYP24_UNDO;
                        break;
                    default:
                        return Response(HttpStatusCode.BadRequest, "Invalid AssignMode");
                }

                using (MISourceComponent List = API.GetSLTList(qryType, data.logTranDt, data.logUserID?.ToUpper(), data.logEntry, data.logDetail))
                {
                    message = GetStatusMessageFromResults(List);
                    httpStatus = GetHttpStatusCodeFromResults(List);


                    if (List.ErrorTable.Rows.Count == 0)
                    {
                        dynamic a = new ExpandoObject();
                        // Unlike the parent list, this map exposes stock, WIP, recorded quantity,
                        // sequence and dates, and uses the line number as ID.
                        a.CustomColumns = "LocId,ItemId,LotId,BinId,qStk,qWip,recQty,seqNo,expireDate,rcvdDate";
                        a.ID = "lineNbr";
                        a.ItemId = "itemId";
                        a.LotId = "lotId";
                        a.Description = "descr";
                        a.LocId = "locId";
                        a.BinId = "binId";
                        a.qStk = "qStk";
                        a.qWip = "qWip";
                        a.recQty = "recQty";
                        a.seqNo = "seqNo";
                        a.expireDate = "expireDate";
                        a.rcvdDate = "rcvdDate";


                        // Rows are read from the MISLPRC table.
                        DataTable r = FilterDataTable(List.ProcDS.Tables["MISLPRC"], data.Filter, a);
                        response = (List<ExpandoObject>)FormatDataTableForResults(a, r);
                    }
                }

            }


            if (data.QueryOptions != null)
            {
                dynamic pageKey = data.QueryOptions.PageKeys;
                string id = pageKey != null ? pageKey.LotId : null;
                response = PageResults(id, data.QueryOptions.PageSize, data.QueryOptions.PagingType, response);
            }

            return Response(httpStatus, message, response);
        }

        [UseStaThread]
        [Route("api/SLT/SLTPreassignList")]
        [HttpPost]
        [ValidateModelState]
        public HttpResponseMessage SLTPreassignList([FromBody] SLTPreassignDefinition data)
        {
            string message = "Failure";
            HttpStatusCode httpStatus = HttpStatusCode.BadRequest;


            APISession API = SetupSession(ref httpStatus, ref message);
            List<ExpandoObject> response = new List<ExpandoObject>();

            if (API != null)
            {

                gMIXSLTTypes qryType;
                switch (data.assignMode)
                {
                    case SLTQueryMode.Assign:
                        qryType = gMIXSLTTypes.TYP35_MANNINV_PRE;
                        break;
                    case SLTQueryMode.Undo:
                        qryType = gMIXSLTTypes.TYP37_MANNINV_PRE_UNDO;
                        break;
                    default:
                        return Response(HttpStatusCode.BadRequest, "Invalid AssignMode");
                }



                // Location, bin, item and job ids are upper-cased before the call; date,
                // transaction type and quantity are passed unchanged.
                using (MISourceComponent List = API.GetSLTPreassignList(qryType, data.locId?.ToUpper(), data.binId?.ToUpper(), data.itemId?.ToUpper(), data.tranDate, data.tranType, data.jobId?.ToUpper(), data.trnQty))
                {
                    message = GetStatusMessageFromResults(List);
                    httpStatus = GetHttpStatusCodeFromResults(List);



                    if (List.ErrorTable.Rows.Count == 0)
                    {
                        // There is no CustomColumns entry. This map is used to filter rows and
                        // then directly names the output properties built below, so each value
                        // must match a property of the grouped rows.
                        dynamic a = new ExpandoObject();
                        a.ID = "lineNbr";
                        a.ItemId = "itemId";
                        a.LotId = "lotId";
                        a.Description = "descr";
                        a.LocId = "locId";
                        a.BinId = "binId";
                        a.qStk = "qStk";
                        a.qWip = "qWip";
                        a.recQty = "recQty";
                        a.seqNo = "seqNo";
                        a.expireDate = "expireDate";
                        a.rcvdDate = "rcvdDate";

                        

                        DataTable r = FilterDataTable(List.ProcDS.Tables["MISLPRC"], data.Filter, a);
                        // Rows are grouped on item, lot, description, location and bin;
                        // anonymous-type keys compare by value. For example, two rows for one lot
                        // and bin with qStk 5 and 3 become one row with qStk 8 and the smaller
                        // lineNbr. The numeric columns are parsed from text for every row, so an
                        // empty cell makes Parse throw. Expiry takes the greatest and received
                        // date the smallest value, compared as strings rather than as dates.
                        var g = r.Select().GroupBy(row =>
                        {
                            return new
                            {
                                itemId = row["itemId"],
                                lotId = row["lotId"],
                                descr = row["descr"],
                                locId = row["locId"],
                                binId = row["binId"]
                            };
                        }).Select(s => new
                        {

                            lineNbr = s.Min(x => int.Parse(x["lineNbr"].ToString())),
                            itemId = s.Key.itemId,
                            lotId = s.Key.lotId,
                            descr = s.Key.descr,
                            locId = s.Key.locId,
                            binId = s.Key.binId,
                            qStk = s.Sum(x => decimal.Parse(x["qStk"].ToString())),
                            qWip = s.Sum(x => decimal.Parse(x["qWip"].ToString())),
                            recQty = s.Sum(x => decimal.Parse(x["recQty"].ToString())),
                            seqNo = s.Sum(x => int.Parse(x["seqNo"].ToString())),
                            expireDate = s.Max(x => (x["expireDate"].ToString())),
                            rcvdDate = s.Min(x => (x["rcvdDate"].ToString()))
                        });
                        // Builds one ExpandoObject per group. Each map key becomes a property
                        // whose value is read from the grouped object under the mapped name, so ID
                        // gets the group's lineNbr.
                        var result = new List<ExpandoObject>();
                        foreach (var i in g)
                        {
                            var propMap = new ExpandoObject();
                            // RouteValueDictionary reads the anonymous object's public properties
                            // into a name-keyed dictionary, so they can be looked up by the map's
                            // string values.
                            var props = new System.Web.Routing.RouteValueDictionary(i);
                            foreach (var keyVal in (IDictionary<string, object>)a)
                            {
                                ((IDictionary<string, object>)propMap).Add(new KeyValuePair<string, object>(keyVal.Key, props[keyVal.Value.ToString()]));
                            }
                            result.Add(propMap);
                        }

                        response = result;
                    }
                }

            }


            if (data.QueryOptions != null)
            {
                dynamic pageKey = data.QueryOptions.PageKeys;
                string id = pageKey != null ? pageKey.LotId : null;
                response = PageResults(id, data.QueryOptions.PageSize, data.QueryOptions.PagingType, response);
            }

            return Response(httpStatus, message, response);
        }



        /// <summary>
        /// Selects one page from res. First and Last go by position. Next and Previous go by a
        /// case-insensitive comparison of each item's LotId with key, without sorting. For example,
        /// with LotIds A–E, pageSize 2 and key C, Next gives D and E, and Previous gives A and B.
        /// </summary>
        private List<ExpandoObject> PageResults(string key, int pageSize, PagingType type, List<ExpandoObject> res)
        {
            switch (type)
            {
                case PagingType.First:
                    // The list is copied, and at most pageSize items are kept from the front.
                    return res.Take(pageSize).ToList();

                case PagingType.Last:
                    // Keeps the last pageSize items. If the list is shorter, for example 3 items
                    // with pageSize 5, the start of −2 is clamped to 0 and all items are returned.
                    int s1 = res.Count - pageSize;
                    if (s1 < 0)
                    {
                        s1 = 0;
                    }
                    return res.Skip(s1).ToList();

                case PagingType.Next:
                    // LotId (or ParentLotID for parent rows) is read by name. A null key sorts
                    // before every string, so Next with no key returns the first pageSize items
                    // that have a LotId.
                    return res.Where(r => String.Compare(GetPageLotId(r), key, StringComparison.InvariantCultureIgnoreCase) > 0).Take(pageSize).ToList();

                case PagingType.Previous:
                    // Takes every item below the key, then keeps only the last pageSize of them,
                    // so the page ends just before the key. With a null key, no item compares
                    // lower.
                    var i = res.Where(r => String.Compare(GetPageLotId(r), key, StringComparison.InvariantCultureIgnoreCase) < 0).ToList();
                    int s = i.Count - pageSize;
                    if (s < 0)
                    {
                        s = 0;
                    }
                    return i.Skip(s).ToList();
                default:
                    // Any other paging type is treated as First.
                    return res.Take(pageSize).ToList();
            }
        }

        private static string GetPageLotId(ExpandoObject row)
        {
            var d = (IDictionary<string, object>)row;
            object v;
            if (!d.TryGetValue("LotId", out v))
            {
                d.TryGetValue("ParentLotID", out v);
            }
            return v?.ToString();
        }

        /// <summary>
        /// Creates serial/lot numbers for an item and reports the lowest and highest lot id among
        /// them.
        /// </summary>
        [UseStaThread]
        [Route("api/SLT/CreateSLT")]
        [HttpPost]
        [ValidateModelState]
        public HttpResponseMessage CreateSLT ( [FromBody] SLTCreateDefinition data)
        {
            string message = "Failure";
            HttpStatusCode httpStatus = HttpStatusCode.BadRequest;


            APISession API = SetupSession(ref httpStatus, ref message);
            List<ExpandoObject> response = new List<ExpandoObject>();

            if (API != null)
            {
                string firstSL;
                string lastSL;
                using (MISourceComponent List = API.CreateSLT(data.itemId?.ToUpper(), data.trnQty, data.lotId?.ToUpper(), data.ExpireDate, data.Description, data.CustomFields))
                {
                    // On error, the status and message come from the error table. Otherwise they
                    // are fixed to a success text and 200.
                    if (List.ErrorTable.Rows.Count > 0)
                    {
                        message = GetStatusMessageFromResults(List);
                        httpStatus = GetHttpStatusCodeFromResults(List);
                    }
                    else
                    {
                        message = "Create SLT Successful";
                        httpStatus = HttpStatusCode.OK;
                    }
                    // Both bounds start from the first MISLNH row of DS, not ProcDS, or stay
                    // null when there are no rows. The loop then widens them using
                    // case-insensitive comparison.
                    firstSL = List.DS.Tables["MISLNH"].Rows.Count > 0 ? List.DS.Tables["MISLNH"].Rows[0]["lotId"].ToString() : null;
                    lastSL = firstSL;
                    foreach (System.Data.DataRow res in List.DS.Tables["MISLNH"].Rows)
                    {
                        if (String.Compare(res["lotId"].ToString(), firstSL, StringComparison.InvariantCultureIgnoreCase) < 0)
                        {
                            firstSL = res["lotId"].ToString();
                        }
                        if (String.Compare(res["lotId"].ToString(), lastSL, StringComparison.InvariantCultureIgnoreCase) > 0)
                        {
                            lastSL = res["lotId"].ToString();
                        }
                    }
                }


                // The payload returns the item id as sent, not upper-cased, with the requested
                // quantity and the lot-id range found above.
                dynamic payload = new ExpandoObject();
                payload.ItemID = data.itemId;
                payload.CreatedQTY = data.trnQty;
                payload.FirstSL = firstSL;
                payload.LastSL = lastSL;

                response.Add(payload);
            }


            // The response holds that one payload when a session was opened, and is empty
            // otherwise.
            return Response(httpStatus, message, response);
        }

    }
}
