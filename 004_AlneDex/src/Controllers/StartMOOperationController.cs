/*
 * Validates and performs the start of an operation on a manufacturing order, identified by MO id
 * and operation name with no line number. Check runs the MO requirement check as SOT_SETUP. Start
 * posts the start with a serial/lot list and returns the bins, serial numbers and lots the session
 * reports. ABuild is passed to both calls unchanged, and Reverse negates the quantity.
 */
using AlneDex.Models;
using AlneDex.Models.Errors;
using DordeDex;
using _namespace = DordeDex;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;
using MI = DordeDex.MI_IAPI;
using System.Dynamic;

namespace AlneDex.Controllers
{
    public class StartMOOperationController : BaseMMController
    {
        [UseStaThread, Filters.ValidateModelState]
        [HttpPost, Route("api/ShopOps/MO/ValidateStart")]
        public HttpResponseMessage Check([FromBody] ShopOpMOScrapBaseTransactionDefintion data)
        {
            string message = "Failure";
            HttpStatusCode hsc = HttpStatusCode.BadRequest;
            APISession session_ = this.SetupSession(ref hsc, ref message);
            if (session_ != null)
            {
                // Sends the signed quantity, 0 minutes, two null slots, then ABuild. For example,
                // a Quantity of 10 with Reverse set is checked as -10.
                APISession.APIResult result = session_.CheckShopOperationsMORequirements(data.MoID?.ToUpper(), data.OperationName, data.Reverse ? -data.Quantity : data.Quantity, MI.ShopOperationTypes.SOT_SETUP, 0, null, null, data.ABuild);
                if (result == APISession.APIResult.E_FAIL)
                {
                    if (session_.Errors.Count > 0)
                    {
                        // Reports the error whose informational value sorts lowest, with the
                        // earliest one winning among ties. An E_FAIL with no errors leaves
                        // "Failure" and BadRequest.
                        message = session_.Errors.OrderBy((ErrorInfo err) => err.informational).First().message;
                    }
                }
                else
                {
                    message = "Valid";
                    hsc = HttpStatusCode.OK;
                }
            }
            return Response(hsc, message);
        }

        [UseStaThread, Filters.ValidateModelState]
        [HttpPost, Route("api/ShopOps/MO/Start")]
        public HttpResponseMessage Start([FromBody] ShopOpMOStartTransactionDefintion data)
        {
			string message = "Failure";
			HttpStatusCode hsc = HttpStatusCode.BadRequest;
			APISession session_ = this.SetupSession(ref hsc, ref message);
			List<ExpandoObject> binsSNsLots = new List<ExpandoObject>();

			if (session_ != null)
            {
                // The MoID is uppercased, and a null MoID stays null. The serial/lot list and
                // ABuild are forwarded as received.
                APISession.APIResult result = session_.StartMOOperation(
					data.MoID?.ToUpper(),
					data.OperationName,
					data.Reverse ? -data.Quantity : data.Quantity,
					data.TransactionDate,
					data.Comment,
					data.ABuild,
					data.SerialLotList);

                if (result == APISession.APIResult.E_FAIL)
                {
                    if (session_.Errors.Count > 0)
                    {
                        message = session_.Errors.OrderBy((ErrorInfo err) => err.informational).First().message;
                    }
                }
                else
                {
                    message = TRANSACTION_SUCCESSFUL;
                    hsc = HttpStatusCode.OK;
                }

				// Runs after both success and failure. The list stays empty when no session was
				// set up.
				this.BuildBinSLTResponse(ref binsSNsLots, session_);
			}

            return Response(hsc, message, binsSNsLots);
        }
    }
}
