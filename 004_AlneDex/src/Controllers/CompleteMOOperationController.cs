/*
 * Exposes two POST endpoints for completing an operation on a manufacturing order: one only checks
 * whether the completion would be accepted, and the other posts it. Both get an APISession from
 * SetupSession and pass it the request fields. The order ID is uppercased, and the quantity and
 * run time are each signed by their own reverse flag. The session's APIResult is then mapped to an
 * HTTP status and message. The posting endpoint also returns bin and serial/lot details read from
 * the same session after the call.
 */
using System.Net;
using System.Net.Http;
using System.Web.Http;
using AlneDex.Filters;
using AlneDex.Models;
using DordeDex;
using AlneDex.Models.APIResponseEntities;
using System.Dynamic;
using System.Collections.Generic;
using System.Linq;

namespace AlneDex.Controllers
{
    public class CompleteMOOperationController : BaseMMController
    {
        /// <summary>
        /// Check Complete MO Operation
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/ValidateComplete")]
        [HttpPost]
        public HttpResponseMessage Check([FromBody] ShopOpMOCompleteBaseTransactionDefintion data)
        {
            // These defaults are passed by reference to SetupSession, and whatever it leaves in
            // them is returned when no session is produced.
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // Quantity and run time are negated independently: Quantity 5 with Reverse true
                // and RuntimeMinutes 30 with ReverseTime false are checked as -5 and 30. A null
                // MoID passes through the null-conditional as null rather than throwing.
                if (session.CheckShopOperationsMORequirements(
                    data.MoID?.ToUpper(),
                    data.OperationName,
                    data.Reverse ? -data.Quantity : data.Quantity,
                    MI_IAPI.ShopOperationTypes.PRODUCTION,
                    data.ReverseTime ? -data.RuntimeMinutes : data.RuntimeMinutes,
                    null,
                    null,
                    data.ABuild,
                    null) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        // Errors are sorted ascending by informational and the first message is
                        // reported; OrderBy is stable, so ties keep the session's order. If ERROR
                        // comes back with an empty list, the response keeps Failure and
                        // BadRequest.
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    msg = "Valid";
                    statusCode = HttpStatusCode.OK;
                }
            }

            return Response(statusCode, msg);
        }
        /// <summary>
        /// Complete an MO Operation
        /// </summary>
        /// <param name="data"></param>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/Complete")]
        [HttpPost]
        public HttpResponseMessage Complete([FromBody] ShopOpMOCompleteTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            List<ExpandoObject> retObj = new List<ExpandoObject>();

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // Uses the same sign rules as the check; Bin is also uppercased, and the
                // serial/lot list is passed on as received.
                if (session.CompleteMOOperation(
                    data.MoID?.ToUpper(),
                    data.OperationName,
                    data.Reverse ? -data.Quantity : data.Quantity,
                    data.TransactionDate,
                    data.ReverseTime ? -data.RuntimeMinutes : data.RuntimeMinutes,
                    data.Comment,
                    data.ABuild,
                    data.SerialLotList,
                    data.Bin?.ToUpper()) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    msg = TRANSACTION_SUCCESSFUL;
                    statusCode = HttpStatusCode.OK;
                }

                // Runs after both success and failure, so bin and serial/lot details are returned
                // whenever a session exists; with no session, retObj stays an empty list.
                BuildBinSLTResponse(ref retObj, session);
            }

            return Response(statusCode, msg, retObj);
        }
    }
}
