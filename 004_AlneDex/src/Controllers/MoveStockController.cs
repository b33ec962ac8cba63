/*
 * Validates and then posts a transfer of one item's stock between locations and bins, through two
 * POST endpoints. Each call gets a session from the base controller's SetupSession, passes the
 * upper-cased identifiers to the matching session method, and turns the result into a status code
 * and a message. Only the posting endpoint returns the bin and serial/lot details that the session
 * collected.
 */
using System.Net;
using System.Net.Http;
using System.Web.Http;
using DordeDex;
using AlneDex.filters;
using AlneDex.Models;
using System.Linq;
using AlneDex.Filters;
using AlneDex.Models.Errors;

namespace AlneDex.Controllers
{
    public class MoveStockController : BaseMMController
    {
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Item/ValidateMove")]
        [HttpPost]
        public HttpResponseMessage Check([FromBody]MoveTransfer cmd)
        {
            string message = "Failure";
            HttpStatusCode httpStatus = HttpStatusCode.BadRequest;
            // SetupSession can change the BadRequest and "Failure" defaults through its ref
            // arguments. When it returns null, those values are sent back as they stand and no
            // check runs.
            APISession oAPISession = SetupSession(ref httpStatus, ref message);

            if (oAPISession != null)
            {
                APISession.APIResult result = oAPISession.CheckMoveItemRequirements(cmd.ItemID?.ToUpper(), cmd.Quantity, cmd.FromLocationID?.ToUpper(), cmd.ToLocationID?.ToUpper(), cmd.JobID?.ToUpper(), cmd.BinNo?.ToUpper(), cmd.ToBinNo?.ToUpper());

                if (result == APISession.APIResult.FAILURE)
                {
                    if (oAPISession.Errors.Count > 0)
                    {
                        // OrderBy is stable, so the error with the lowest informational key wins
                        // and ties keep the order they were recorded in. A FAILURE with no errors
                        // keeps the "Failure" message.
                        message = oAPISession.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    // Any result other than FAILURE counts as valid.
                    message = "Valid";
                    httpStatus = HttpStatusCode.OK;
                }
            }

            return Response(httpStatus, message);
        }

        [UseStaThread]
        [ValidateModelState]
        [Route("api/Item/Move")]
        [HttpPost]
        public HttpResponseMessage MoveItem([FromBody]MoveTransfer cmd)
        {
            string message = "Failure";
            HttpStatusCode httpStatus = HttpStatusCode.BadRequest;

            APISession oAPISession = SetupSession(ref httpStatus, ref message);
            var moveStockResponseList = new System.Collections.Generic.List<System.Dynamic.ExpandoObject>();

            if (oAPISession != null)
            {
                APISession.APIResult result = oAPISession.MoveItem(cmd.ItemID?.ToUpper(), cmd.Quantity, cmd.TransactionDate, cmd.FromLocationID?.ToUpper(), cmd.ToLocationID?.ToUpper(), cmd.JobID?.ToUpper()
                , cmd.Comment, cmd.BinNo?.ToUpper(), cmd.ToBinNo?.ToUpper(), cmd.SerialLotList);

                if (result == APISession.APIResult.FAILURE)
                {
                    if (oAPISession.Errors.Count > 0)
                    {
                        message = oAPISession.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    message = TRANSACTION_SUCCESSFUL;
                    httpStatus = HttpStatusCode.OK;
                }

                // The details are built after a failure as well as after a success, but only when
                // a session exists. Without a session the list goes back empty.
                BuildBinSLTResponse(ref moveStockResponseList, oAPISession);
            }

            return Response(httpStatus, message, moveStockResponseList);
        }
    }
}
