/*
 * Reserves a quantity of an item at a location, with an optional job and bin, through one POST
 * endpoint. The Reverse flag, date and comment go to the session unchanged, and the session's
 * result is turned into an HTTP status and message.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;



namespace AlneDex.Controllers
{
    public class ReserveItemController : BaseMMController
    {
        [UseStaThread, Filters.ValidateModelState, HttpPost, Route("api/Item/Reserve")]
        public HttpResponseMessage ReserveItem([FromBody]Models.ItemTransactionDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode code = HttpStatusCode.BadRequest;
            DordeDex.APISession session = SetupSession(ref code, ref msg);

            if (session != null)
            {
                // A non-Success result with no recorded errors leaves the generic Failure message
                // and BadRequest.
                if (session.ReserveItem(data.ItemID?.ToUpper(), data.Quantity, data.TransactionDate, data.LocationID?.ToUpper(), data.Reverse, data.Comment, data.JobID?.ToUpper(), data.BinNo?.ToUpper()) != DordeDex.APISession.APIResult.Success)
                {
                    if (session.Errors.Count > 0)
                    {
                        // The lowest-sorting informational value wins, and ties keep the session's
                        // recorded order.
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    msg = TRANSACTION_SUCCESSFUL;
                    code = HttpStatusCode.OK;
                }
            }

            return Response(code, msg);
        }
    }
}
