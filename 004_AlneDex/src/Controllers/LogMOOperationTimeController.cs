/*
 * Validates and logs run time on a manufacturing-order operation without any quantity. Both
 * endpoints get an APISession from SetupSession, uppercase the order ID, and negate RuntimeMinutes
 * when Reverse is set. An ERROR result maps to BadRequest with the first session error message,
 * and anything else maps to OK. Neither endpoint returns bin or serial/lot details.
 */
using DordeDex;
using AlneDex.Filters;
using AlneDex.Models;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;

namespace AlneDex.Controllers
{
    public class LogMOOperationTimeController : BaseMMController
    {
        /// <summary>
        /// Check Log MO Operation Time
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/ValidateLogTime")]
        [HttpPost]
        public HttpResponseMessage Check([FromBody] ShopOpMOTimeBaseTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // Checked as POST_PRODUCTION with quantity 0, no labour item and
                // AUTOBUILD_ADAPTIVE; 20 minutes with Reverse true is checked as -20.
                if (session.CheckShopOperationsMORequirements(
                    data.MoID?.ToUpper(),
            data.OperationName,
                    0,
                    MI_IAPI.ShopOperationTypes.POST_PRODUCTION,
                    data.Reverse ? -data.RuntimeMinutes : data.RuntimeMinutes,
                    null,
                    null,
                    MI_IAPI.Autobuild.AUTOBUILD_ADAPTIVE,
                    null) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count>0)
                    {
                        // Errors are sorted ascending by informational and the first message is
                        // reported; if none are recorded, Failure and BadRequest stay.
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                } else
                {
                    msg = "Valid";
                    statusCode = HttpStatusCode.OK;
                }
            }

            return Response(statusCode, msg);
        }
        /// <summary>
        /// Log Time Transaction for an MO
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/LogTime")]
        [HttpPost]
        public HttpResponseMessage Log([FromBody] ShopOpMOTimeTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // The posting call takes only the order, operation, date, signed minutes and
                // comment. No labour item or quantity is passed, which separates it from the
                // direct labour endpoints.
                if (session.LogMOOperationTime(
                    data.MoID?.ToUpper(),
            data.OperationName,
                    data.TransactionDate,
                    data.Reverse ? -data.RuntimeMinutes : data.RuntimeMinutes,
                    data.Comment) == APISession.APIResult.ERROR)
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
            }

            // If no session was created, the status and message left by SetupSession are returned
            // unchanged.
            return Response(statusCode, msg);
        }
    }
}
