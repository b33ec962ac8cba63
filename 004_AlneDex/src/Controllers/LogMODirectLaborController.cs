/*
 * Records direct labour against a manufacturing-order operation, measured either in units or in
 * minutes, with a validation and a posting endpoint for each. All four uppercase the order ID and
 * pass a labour item. A single Reverse flag negates whichever measure the endpoint carries, and 0
 * is sent for the other. The two posting methods share the name Log and are told apart only by
 * their routes and body types. None of them builds bin or serial/lot details, so responses carry
 * just the status and message.
 */
using System.Net;
using System.Net.Http;
using System.Web.Http;
using AlneDex.Filters;
using AlneDex.Models;
using DordeDex;
using AlneDex.Models.APIResponseEntities;
using System.Dynamic;
using System.Linq;

namespace AlneDex.Controllers
{
    public class LogMODirectLaborController : BaseMMController
    {
        /// <summary>
        /// Check Log MO Direct Labor - Units
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/ValidateLogLaborUnits")]
        [HttpPost]
        public HttpResponseMessage CheckUnits([FromBody] ShopOpMOLogLaborUnitsBaseTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // For the units check, Quantity is signed and runtime is 0; Quantity 8 with
                // Reverse true is checked as -8. The labour item goes in the slot after runtime
                // and, unlike the order ID, is not uppercased.
                if (session.CheckShopOperationsMORequirements(
                    data.MoID?.ToUpper(),
            data.OperationName,
                    data.Reverse ? -data.Quantity : data.Quantity,
                    MI_IAPI.ShopOperationTypes.DIRECT_LABOR,
                    0,
                    data.LaborItem,
                    null,
                    MI_IAPI.Autobuild.AUTOBUILD_ADAPTIVE,
                    null) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        // Errors are taken in ascending informational order and the first message
                        // wins; an empty error list leaves Failure and BadRequest.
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
        /// Check Log MO Direct Labor - Time
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/ValidateLogLaborTime")]
        [HttpPost]
        public HttpResponseMessage CheckTime([FromBody] ShopOpMOLogLaborTimeBaseTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // The time check mirrors the units check: quantity is 0 and Reverse negates
                // RuntimeMinutes instead, so 30 minutes reversed is checked as -30.
                if (session.CheckShopOperationsMORequirements(
                    data.MoID?.ToUpper(),
            data.OperationName,
                    0,
                    MI_IAPI.ShopOperationTypes.DIRECT_LABOR,
                    data.Reverse ? -data.RuntimeMinutes : data.RuntimeMinutes,
                    data.LaborItem,
                    null,
                    MI_IAPI.Autobuild.AUTOBUILD_ADAPTIVE,
                    null) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        // Uses the same error selection as the units check; without recorded
                        // errors the defaults stay.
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
        /// Log Direct Labor Unit Transaction for an MO
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/LogLaborUnits")]
        [HttpPost]
        public HttpResponseMessage Log([FromBody] ShopOpMOLogLaborUnitsTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // For units, 0 goes in the fourth position and the signed quantity comes fifth.
                // The time overload swaps these, so the argument order alone decides whether a
                // units posting or a time posting is made.
                if (session.LogMOOperationLabor(
                    data.MoID?.ToUpper(),
            data.OperationName,
                    data.LaborItem,
                    0,
                    data.Reverse ? -data.Quantity : data.Quantity,
                    data.TransactionDate,
                    data.Comment) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    // No bin or serial/lot response is built, so success returns only the message.
                    msg = TRANSACTION_SUCCESSFUL;
                    statusCode = HttpStatusCode.OK;
                }
            }

            return Response(statusCode, msg);
        }
        /// <summary>
        /// Log Direct Labor Time Transaction for an MO
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/LogLaborTime")]
        [HttpPost]
        public HttpResponseMessage Log([FromBody] ShopOpMOLogLaborTimeTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // Signed minutes go fourth and 0 units fifth; Reverse applies to RuntimeMinutes,
                // so 15 minutes reversed posts -15.
                if (session.LogMOOperationLabor(
                    data.MoID?.ToUpper(),
            data.OperationName,
                    data.LaborItem,
                    data.Reverse ? -data.RuntimeMinutes : data.RuntimeMinutes,
                    0,
                    data.TransactionDate,
                    data.Comment) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    // As with units, only the status and message are returned.
                    msg = TRANSACTION_SUCCESSFUL;
                    statusCode = HttpStatusCode.OK;
                }
            }

            return Response(statusCode, msg);
        }
    }
}
