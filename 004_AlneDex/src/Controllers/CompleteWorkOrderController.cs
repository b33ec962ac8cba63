/*
 * Reads a work order line's required, completed, WIP and reserved quantities and uses them to
 * validate and perform completion into finished goods. Complete makes up to three
 * CompleteWorkOrder calls in a fixed order: WIP first, then reserved stock when FromReserve is
 * chosen, then regular stock for whatever remains. It stops making calls once one returns Invalid.
 * The transaction log entry from the first call that runs is kept and passed to the later calls.
 * GetWOQuantites is internal static and is also used by the allocation controller, so its result
 * shape matters beyond this class.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Http;
using System.Net.Http;
using System.Data;
using System.Net;
using AlneDex.Models;
using AlneDex.Models.Errors;
using AlneDex.Filters;
using AlneDex.Common;
using AlneDex.CrossOrigin;
using DordeDex;
using DordeDex.Entity;
using AlneDex.Classes;
using System.Dynamic;

namespace AlneDex.Controllers
{
    public class CompleteWorkOrderController : BaseMMController
    {
        /// <summary>
        /// Quantities for one work order line; any value not filled in stays at the decimal default
        /// of 0.
        /// </summary>
        internal class MOQuanities
        {
            public decimal RequiredQuantity { get; set; }
            public decimal ReservedQuantity { get; set; }
            public decimal WIPQuantity { get; set; }
            public decimal CompletedQuantity { get; set; }
        }

        /// <summary>
        /// Returns null when there is no session or when the line query does not return exactly one
        /// row. When the line carries a non-empty MOHID, WIP and reserved quantities come from that
        /// order's header row instead. If that lookup does not return exactly one row, WIP and
        /// reserved stay 0 while required and completed are still set.
        /// </summary>
        internal static MOQuanities GetWOQuantites(string woId, int woLineNumber, APISession api)
        {
            MOQuanities returnQty = null;

            if (api != null)
            {
                //Get Quantities
                const string woDetailFieldsToExpand = "wohId@MIWOH>status;partId@MIITEM>descr;jobId@MIJOBH>jobName;locId@MIDLOC>locName;partId@MIITEM>track;partId@MIITEM>sales";
                // Exact matches on header id and line number; up to 25 rows may come back, but
                // only a single row is accepted below.
                AlneDex.Models.Query.InternalQuery query = new Models.Query.InternalQuery
                {
                    MaxRecords = 25,
                    Filter = new List<AlneDex.Models.Query.SubQuery>{
                        new AlneDex.Models.Query.SubQuery{ Field="WOHID", SearchType=SearchType.EXACT, SearchString=woId},
                        new AlneDex.Models.Query.SubQuery{ Field="LineNumber", SearchType=SearchType.EXACT, SearchString=woLineNumber.ToString()}
                    }
                };

                List<ExpandoObject> calldata = QueryController.GetIntermediateData("MIWOD", Mappings.MIWOD, query, api, woDetailFieldsToExpand);

                if (calldata.Count == 1)
                {
                    returnQty = new MOQuanities();
                    IDictionary<string, object> data = calldata[0];

                    // Each value is turned into a string and then parsed by Convert.ToDecimal
                    // under the current culture.
                    returnQty.RequiredQuantity = Convert.ToDecimal(data["Quantity"].ToString());
                    returnQty.CompletedQuantity = Convert.ToDecimal(data["CompletedQuantity"].ToString());

                    // An empty MOHID means the line's own WIP and reserved columns hold the
                    // figures.
                    if (string.IsNullOrEmpty(data["MOHID"].ToString()))
                    {
                        returnQty.WIPQuantity = Convert.ToDecimal(data["WIPQuantity"].ToString());
                        returnQty.ReservedQuantity = Convert.ToDecimal(data["ReservedQuantity"].ToString());
                    }
                    else
                    {
                        // The query variable is reused, this time to look up the linked order by
                        // its ID.
                        query = new Models.Query.InternalQuery
                        {
                            MaxRecords = 25,
                            Filter = new List<AlneDex.Models.Query.SubQuery>{
                                new AlneDex.Models.Query.SubQuery{ Field="ID", SearchType=SearchType.EXACT, SearchString=data["MOHID"].ToString()},
                            }
                        };

                        List<ExpandoObject> moOrderData = QueryController.GetIntermediateData("MIMOH", Mappings.MIMOH, query, api, "buildItem@MIITEM>descr;buildItem@MIITEM>track;buildItem@MIITEM>sales");
                        if (moOrderData.Count == 1)
                        {
                            IDictionary<string, object> moData = moOrderData[0];
                            returnQty.WIPQuantity = Convert.ToDecimal(moData["WIPQty"].ToString());
                            returnQty.ReservedQuantity = Convert.ToDecimal(moData["ReservedQty"].ToString());
                        }
                    }
                }
            }
            return returnQty;
        }

        [UseStaThread]
        [ValidateModelState]
        [Route("api/WO/ValidateComplete")]
        [HttpPost]
        public HttpResponseMessage Check(
            [FromBody] CompleteWOBaseTD data
        )
        {
            string returnMessage = "Failure";
            HttpStatusCode returnStatus = HttpStatusCode.BadRequest;
            APISession api = SetupSession(ref returnStatus, ref returnMessage);

            if (api != null)
            {
                MOQuanities moQuanities = GetWOQuantites(data.WoID?.ToUpper(), data.WoLine, api);
                if (moQuanities == null)
                {
                    return Response(HttpStatusCode.BadRequest, "Work order line not found");
                }
                // This is the shortfall beyond WIP: 10 requested with 3 in WIP and 4 reserved
                // checks 3 under FromReserve, or 7 otherwise.
                decimal allocateQty = data.Quantity - moQuanities.WIPQuantity;
                if (data.Usage == CompleteStockUsage.FromReserve)
                {
                    allocateQty = allocateQty - moQuanities.ReservedQuantity;
                }

                // A non-positive shortfall means WIP, plus reserve where chosen, covers the
                // request, so it is reported valid without calling the check.
                if (allocateQty > 0)
                {
                    // Only the shortfall is checked, as regular usage, with the bin uppercased.
                    if (api.CheckCompleteWorkOrderRequirements(data.WoID?.ToUpper(), data.WoLine, allocateQty, MI_IAPI.CompleteStockUsage.Regular, data.Reverse, data.ABuild, data.BinNo?.ToUpper()) != APISession.APIResult.Valid)
                    {
                        if (api.Errors.Count > 0)
                        {
                            returnMessage = api.Errors.OrderBy(err => err.informational).First().message;
                        }
                    }
                    else
                    {
                        returnMessage = "Valid";
                        returnStatus = HttpStatusCode.OK;
                    }
                }
                else
                {
                    returnMessage = "Valid";
                    returnStatus = HttpStatusCode.OK;
                }
            }
            return Response(
                returnStatus,
                returnMessage);
        }

        [UseStaThread]
        [ValidateModelState]
        [Route("api/WO/Complete")]
        [HttpPost]
        public HttpResponseMessage Complete(
            [FromBody] CompleteWOTD data
        )
        {
            string returnMessage = "Failure";
            HttpStatusCode returnStatus = HttpStatusCode.BadRequest;
            APISession api = SetupSession(ref returnStatus, ref returnMessage);
            List<ExpandoObject> returnBinSLT = new List<ExpandoObject>();

            if (api != null)
            {
                MOQuanities moQuanities = GetWOQuantites(data.WoID?.ToUpper(), data.WoLine, api);
                if (moQuanities == null)
                {
                    return Response(HttpStatusCode.BadRequest, "Work order line not found", returnBinSLT);
                }

                // The WIP part is the smaller of WIP and requested: 10 requested with 3 in WIP
                // gives 3.
                decimal wipCompleteQty = (moQuanities.WIPQuantity >= data.Quantity) ? data.Quantity : moQuanities.WIPQuantity;

                //Move in WIP quantities to finish goods
                int ccHandle = 0;
                // Starts as Valid so the later steps can run even when there is no WIP to
                // complete.
                APISession.APIResult callResult = APISession.APIResult.Valid;
                //Complete WIP Qty
                if (wipCompleteQty > 0)
                {
                    callResult = api.CompleteWorkOrder(data.WoID?.ToUpper(), data.WoLine, wipCompleteQty, data.TransactionDate, MI_IAPI.CompleteStockUsage.FromWIP, data.Reverse, data.Comment, data.ABuild, data.BinNo?.ToUpper(), data.SerialLotList, 0);
                    // The first call passes 0 as its handle; the log entry it produces is kept and
                    // passed to the later calls.
                    ccHandle = api.LastTransLogInfo.entry1;
                }
                // Whatever WIP did not cover, e.g. 10 - 3 = 7.
                decimal quantityToComplete = data.Quantity - wipCompleteQty;
                //Complete Reserved Qty
                if (callResult != APISession.APIResult.Invalid && quantityToComplete > 0)
                {
                    if (data.Usage == CompleteStockUsage.FromReserve)
                    {
                        // The reserved part is the smaller of reserved and remaining: 4 reserved
                        // against 7 gives 4. wipCompleteQty is reused to hold this amount.
                        decimal reservedCompleteQty = (moQuanities.ReservedQuantity >= quantityToComplete) ? quantityToComplete : moQuanities.ReservedQuantity;
                        wipCompleteQty = reservedCompleteQty;

                        if (wipCompleteQty > 0)
                        {
                            callResult = api.CompleteWorkOrder(data.WoID?.ToUpper(), data.WoLine, wipCompleteQty, data.TransactionDate, MI_IAPI.CompleteStockUsage.ReservedToFin, data.Reverse, data.Comment, data.ABuild, data.BinNo?.ToUpper(), data.SerialLotList, ccHandle);
                            // If no WIP call ran, the handle is still 0, so this call's log entry
                            // becomes the handle for the regular call.
                            if (ccHandle == 0)
                            {
                                ccHandle = api.LastTransLogInfo.entry1;
                            }

                            // If there was a problem completing reserved stock, then do not complete unreserved..don't want to complete more than intended.
                            if (callResult != APISession.APIResult.Invalid)
                            {
                                // In the example, 7 - 4 leaves 3 for regular completion.
                                quantityToComplete = quantityToComplete - wipCompleteQty;
                            }
                        }
                    }
                }

                //Complete Remaining Qty
                if (callResult != APISession.APIResult.Invalid && quantityToComplete > 0)
                {
                    // The rest, 3 in the example, is completed as regular stock under the shared
                    // handle.
                    callResult = api.CompleteWorkOrder(data.WoID?.ToUpper(), data.WoLine, quantityToComplete, data.TransactionDate, MI_IAPI.CompleteStockUsage.Regular, data.Reverse, data.Comment, data.ABuild, data.BinNo?.ToUpper(), data.SerialLotList, ccHandle);
                }

                if (callResult == APISession.APIResult.Invalid)
                {
                    if (api.Errors.Count > 0)
                    {
                        // The first non-informational error is preferred; with no errors
                        // collected, the message stays "Failure".
                        returnMessage = api.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    returnMessage = TRANSACTION_SUCCESSFUL;
                    returnStatus = HttpStatusCode.OK;
                }

                // Details come from the session after the last call that ran, whether it succeeded
                // or failed.
                BuildBinSLTResponse(ref returnBinSLT, api);
            }

            return Response(returnStatus, returnMessage, returnBinSLT);
        }
    }

}
