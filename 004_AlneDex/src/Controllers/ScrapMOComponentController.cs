/*
 * Validates and posts scrap of a component item on a manufacturing-order operation. Both endpoints
 * get an APISession from SetupSession, uppercase the order, item and bin identifiers, and sign the
 * quantity from the reverse flag. An ERROR result becomes BadRequest with the session's first
 * error message. The posting endpoint also returns bin and serial/lot details gathered from the
 * session after the transaction, whether it succeeded or not.
 */
using DordeDex;
using AlneDex.Filters;
using AlneDex.Models;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;

namespace AlneDex.Controllers
{
    public class ScrapMOComponentController : BaseMMController
    {
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/ValidateScrapComponent")]
        [HttpPost]
        public HttpResponseMessage Check([FromBody] ShopOpMOValidateScrapComponentTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // Component scrap sends the item and bin to the check, with runtime fixed at 0 and
                // AUTOBUILD_ADAPTIVE; Quantity 3 with Reverse true is checked as -3.
                if (session.CheckShopOperationsMORequirements(
                    data.MoID?.ToUpper(),
                    data.OperationName,
                    data.Reverse ? -data.Quantity : data.Quantity,
                    MI_IAPI.ShopOperationTypes.SCRAP_COMP,
                    0,
                    null,
                    data.ItemNo?.ToUpper(),
                    MI_IAPI.Autobuild.AUTOBUILD_ADAPTIVE,
                    data.BinNo?.ToUpper()) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        // Errors are taken in ascending informational order and the first message
                        // is used; an empty error list leaves Failure and BadRequest.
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
        /// Scrap a component in MO
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/ScrapComponent")]
        [HttpPost]
        public HttpResponseMessage Scrap([FromBody] ShopOpMOScrapComponentTransactionDefintion data)
        {
             // Starts as a failure; only a non-ERROR result from the session switches it to
             // success.
             string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            List<ExpandoObject> retObj = new List<ExpandoObject>();

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // Here the item number comes right after the operation name and before the signed
                // quantity, an order different from the check call, so arguments must not be
                // copied between the two calls by position.
                if (session.ScrapMOOperationComponent(
                    data.MoID?.ToUpper(),
                    data.OperationName,
                    data.ItemNo?.ToUpper(),
                    data.Reverse ? -data.Quantity : data.Quantity,
                    data.TransactionDate,
                    data.Comment,
                    data.BinNo?.ToUpper(),
                    data.SerialLotList) == APISession.APIResult.ERROR)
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

                // Runs even when the scrap failed, as long as a session exists.
                BuildBinSLTResponse(ref retObj, session);
            }

            return Response(statusCode, msg, retObj);
        }
    }
}
