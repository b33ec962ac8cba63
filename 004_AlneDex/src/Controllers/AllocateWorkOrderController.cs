/*
 * Validates and performs stock allocation for one work order line, splitting the requested
 * quantity into a part drawn from stock already reserved for the line and a remainder allocated as
 * regular stock. Both endpoints open a session through SetupSession and read the line's quantities
 * through CompleteWorkOrderController.GetWOQuantites. When a session call fails, they report the
 * first error the session collected. Allocate must run its reserved allocation before the regular
 * one, because the regular quantity is reduced only when the reserved call did not return Invalid.
 * Both calls leave bin and serial/lot details in the same session, and the response is built from
 * them.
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
using AlneDex.Filters;
using AlneDex.Common;
using AlneDex.CrossOrigin;
using DordeDex;
using AlneDex.Classes;
using System.Dynamic;
using AlneDex.Models.Errors;

namespace AlneDex.Controllers
{
    public class AllocateWorkOrderController : BaseMMController
    {
        [UseStaThread]
        [ValidateModelState]
        [Route("api/WO/ValidateAllocate")]
        [HttpPost]
        public HttpResponseMessage Check(
            [FromBody] AllocateWOBaseTD data
        )
        {
            // These defaults stand unless a later step overwrites them; SetupSession may replace
            // them through its ref parameters when it returns null.
            string returnMessage = "Failure";
            HttpStatusCode returnStatus = HttpStatusCode.BadRequest;
            APISession api = SetupSession(ref returnStatus, ref returnMessage);

            if (api != null)
            {

                CompleteWorkOrderController.MOQuanities moQuanities = CompleteWorkOrderController.GetWOQuantites(data.WoID?.ToUpper(), data.WoLine, api);

                decimal allocateQty = data.Quantity;
                if (data.Usage == StartStockUsage.ReserveToWIP)
                {
                    if (moQuanities == null)
                    {
                        return Response(HttpStatusCode.BadRequest, "Work order line not found");
                    }
                    // With ReserveToWIP, reserved stock is drawn first, so only the shortfall is
                    // checked as regular usage: 10 requested with 4 reserved checks 6.
                    allocateQty = allocateQty - moQuanities.ReservedQuantity;
                }

                // A zero or negative shortfall, such as 3 requested with 5 reserved, means
                // reserved stock covers the request, so it is reported valid without calling the
                // check.
                if (allocateQty > 0)
                {
                    if (api.CheckAllocateWorkOrderRequirements(data.WoID?.ToUpper(), data.WoLine, allocateQty, MI_IAPI.StartStockUsage.Regular, data.Reverse, data.ABuild) != APISession.APIResult.Valid)
                    {
                        if (api.Errors.Count > 0)
                        {
                            // OrderBy puts false before true, so a non-informational error is
                            // chosen over informational ones; if no errors were collected, the
                            // message stays "Failure".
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
        [Route("api/WO/Allocate")]
        [HttpPost]
        public HttpResponseMessage Allocate(
            [FromBody] AllocateWOTD data
        )
        {
            string returnMessage = "Failure";
            HttpStatusCode returnStatus = HttpStatusCode.BadRequest;
            APISession api = SetupSession(ref returnStatus, ref returnMessage);
            List<ExpandoObject> returnBinSLT = new List<ExpandoObject>();

            if (api != null)
            {
                CompleteWorkOrderController.MOQuanities moQuanities = CompleteWorkOrderController.GetWOQuantites(data.WoID?.ToUpper(), data.WoLine, api);
                if (moQuanities == null)
                {
                    return Response(HttpStatusCode.BadRequest, "Work order line not found", returnBinSLT);
                }

                // The reserved part is the smaller of reserved and requested: 10 requested with 4
                // reserved gives 4, and 3 requested with 5 reserved gives 3.
                decimal firstAllocQty = moQuanities.ReservedQuantity >= data.Quantity ? data.Quantity : moQuanities.ReservedQuantity;

                APISession.APIResult callResult = APISession.APIResult.Valid;
                // This starts at the full request, so the whole quantity goes out as regular stock
                // when the usage is not ReserveToWIP or nothing is reserved.
                decimal secondAllocQty = data.Quantity;

                //Allocate Reserved Qty
                if (data.Usage == StartStockUsage.ReserveToWIP && firstAllocQty > 0)
                {
                    callResult = api.AllocateWorkOrder(data.WoID?.ToUpper(), data.WoLine, firstAllocQty, data.TransactionDate, MI_IAPI.StartStockUsage.ReserveToWIP, data.Reverse, data.Comment, data.ABuild, data.SerialLotList);
                    if (callResult != APISession.APIResult.Invalid)
                    {
                        // If there was a problem allocating reserved stock, then do not allocate from unreserved..don't want to allocate unintended stock.
                        secondAllocQty = secondAllocQty - firstAllocQty;
                    }
                }

                //Allocate Unreserved Qty
                if (callResult != APISession.APIResult.Invalid && secondAllocQty > 0)
                {
                    // Continuing the example, 10 requested with 4 reserved allocates the remaining
                    // 6 here; the same serial/lot list is passed to both calls.
                    callResult = api.AllocateWorkOrder(data.WoID?.ToUpper(), data.WoLine, secondAllocQty, data.TransactionDate, MI_IAPI.StartStockUsage.Regular, data.Reverse, data.Comment, data.ABuild, data.SerialLotList);
                }

                if (callResult == APISession.APIResult.Invalid)
                {
                    if (api.Errors.Count > 0)
                    {
                        returnMessage = api.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    returnMessage = TRANSACTION_SUCCESSFUL;
                    returnStatus = HttpStatusCode.OK;
                }

                // Bin and serial/lot details are gathered from the session whether the calls
                // succeeded or failed.
                BuildBinSLTResponse(ref returnBinSLT, api);
            }

            return Response(returnStatus, returnMessage, returnBinSLT);
        }
    }
}
