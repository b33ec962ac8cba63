/*
 * Validates and performs reservation of stock for a work order line. Each endpoint makes a single
 * session call with the work order id uppercased. Both open a session through SetupSession and
 * keep BadRequest with "Failure" when it returns null. A failing call reports the first collected
 * error, preferring non-informational ones. Reserve gathers bin and serial/lot details from the
 * session after its call, whether the call succeeded or not.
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
using AlneDex.Models.Query;
using AlneDex.Filters;
using AlneDex.Common;
using AlneDex.CrossOrigin;
using DordeDex;
using AlneDex.Auth;
using System.Dynamic;
using Newtonsoft.Json.Serialization;

namespace AlneDex.Controllers
{
    public class ReserveWorkOrderController : BaseMMController
    { 
        [UseStaThread]
        [ValidateModelState]
        [Route("api/WO/ValidateReserve")]
        [HttpPost]
        public HttpResponseMessage Check(
            [FromBody] ReserveWOBaseTD data
        )
        {
            string returnMessage = "Failure";
            HttpStatusCode returnStatus = HttpStatusCode.BadRequest;
            APISession api = SetupSession(ref returnStatus, ref returnMessage);

            if (api != null)
            {
                // Any result other than Valid is treated as a failure, and the requested quantity
                // is checked in full.
                if (api.CheckReserveWorkOrderRequirements(data.WoID?.ToUpper(), data.WoLine, data.Quantity, data.Reverse, data.ABuild) != APISession.APIResult.Valid)
                {
                    if (api.Errors.Count > 0)
                    {
                        // OrderBy puts false before true, so a non-informational error is chosen;
                        // if none were collected, the message stays "Failure".
                        returnMessage = api.Errors.OrderBy(err => err.informational).First().message;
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
        [Route("api/WO/Reserve")]
        [HttpPost]
        public HttpResponseMessage Reserve(
            [FromBody] ReserveWOTD data
        )
        {
            string returnMessage = "Failure";
            HttpStatusCode returnStatus = HttpStatusCode.BadRequest;
            APISession api = SetupSession(ref returnStatus, ref returnMessage);
            List<ExpandoObject> returnBinSLT = new List<ExpandoObject>();

            if (api != null)
            {
                // The whole quantity is reserved in one call together with the supplied serial/lot
                // list.
                if (api.ReserveWorkOrder(data.WoID?.ToUpper(), data.WoLine, data.Quantity, data.TransactionDate, data.Reverse, data.Comment, data.ABuild, data.SerialLotList) != APISession.APIResult.Valid)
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

                // This also runs when the call failed, so the response may carry details even with
                // a BadRequest status.
                BuildBinSLTResponse(ref returnBinSLT, api);
            }

            return Response(returnStatus, returnMessage, returnBinSLT);
        }
    }
}
