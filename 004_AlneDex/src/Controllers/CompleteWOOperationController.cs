/*
 * Validates and posts operation completions on a work order line. A work order is identified by
 * WoID, uppercased, together with WoLine. Both endpoints sign the quantity and run time
 * separately, from Reverse and ReverseTime, before passing them to the APISession from
 * SetupSession. An ERROR result becomes BadRequest with the first session error message, and
 * anything else becomes OK. The completion endpoint then returns bin and serial/lot details from
 * the session, and sends no bin argument of its own.
 */
using System.Net;
using System.Net.Http;
using System.Web.Http;
using AlneDex.Filters;
using AlneDex.Models;
using DordeDex;
using System.Dynamic;
using System.Collections.Generic;
using System.Linq;

namespace AlneDex.Controllers
{
    public class CompleteWOOperationController : BaseMMController
    {
        /// <summary>
        /// Check Complete WO Operation
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/WO/ValidateComplete")]
        [HttpPost]
        public HttpResponseMessage Check([FromBody] CompleteBaseTransactionDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref statusCode, ref msg);

            if(session != null)
            {
                // Unlike the MO check, this call has no trailing bin argument. Quantity 10 with
                // Reverse false and RuntimeMinutes 45 with ReverseTime true are checked as 10 and
                // -45.
                if(session.CheckShopOperationWorkOrderRequirements(
                    data.WoID?.ToUpper(),
                    data.WoLine,
                    data.OperationName,
                    data.Reverse ? -data.Quantity : data.Quantity,
                    MI_IAPI.ShopOperationTypes.PRODUCTION,
                    data.ReverseTime ? -data.RuntimeMinutes : data.RuntimeMinutes,
                    null,
                    null,
                    data.ABuild) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        // Errors are sorted ascending by informational and the first message is
                        // returned; if none are recorded, Failure and BadRequest are kept.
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
        /// Complete WO Operation
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/WO/Complete")]
        [HttpPost]
        public HttpResponseMessage Complete([FromBody] ShopOpsWOCompleteTransactionDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            List<ExpandoObject> retObj = new List<ExpandoObject>();

            APISession session = SetupSession(ref statusCode, ref msg);

            if(session != null)
            {
                // The serial/lot list is passed as received and no bin is sent. The sign rules
                // match the check, so validating and posting the same body sends the same signed
                // values.
                if(session.CompleteWorkOrderOperation(
                        data.WoID?.ToUpper(),
                        data.WoLine,
                        data.OperationName,
                        data.Reverse ? -data.Quantity : data.Quantity,
                        data.TransactionDate,
                        data.ReverseTime ? -data.RuntimeMinutes : data.RuntimeMinutes,
                        data.Comment,
                        data.ABuild,
                        data.SerialLotList) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                } else
                {
                    msg = TRANSACTION_SUCCESSFUL;
                    statusCode = HttpStatusCode.OK;
                }
                // Called even when the completion failed.
                BuildBinSLTResponse(ref retObj, session);
            }

            return Response(statusCode, msg, retObj);
        }
    }
}
