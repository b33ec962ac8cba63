/*
 * Validates and performs the start of a work order operation, identified by WO id, line and
 * operation name. Check runs the work order requirement check as SOT_SETUP and passes ABuild.
 * Start posts the start with a serial/lot list and returns the bins, serial numbers and lots the
 * session reports. Reverse negates the quantity in both actions.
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
using System.ComponentModel.DataAnnotations;

namespace AlneDex.Controllers
{
    public class StartWorkOrderOperationController : BaseMMController
    {
        [UseStaThread, Filters.ValidateModelState]
        [HttpPost, Route("api/ShopOps/WO/ValidateStart")]
        public HttpResponseMessage Check([FromBody] ScrapWOAssemblyBaseTransactionDefinition data)
        {
            string message = "Failure";
            HttpStatusCode hsc = HttpStatusCode.BadRequest;
            // A null session skips the call, and the reply keeps whatever status and message
            // SetupSession left through ref.
            APISession session_ = this.SetupSession(ref hsc, ref message);
            if (session_ != null)
            {
                // Sends 0 minutes, a null labor item and a null item number, then ABuild. For
                // example, a Quantity of 3 with Reverse set is checked as -3.
                APISession.APIResult result = session_.CheckShopOperationWorkOrderRequirements(data.WoID?.ToUpper(), data.WoLine, data.OperationName, data.Reverse ? -data.Quantity : data.Quantity, MI.ShopOperationTypes.SOT_SETUP, 0, null, null, data.ABuild);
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
        [HttpPost, Route("api/ShopOps/WO/Start")]
        public HttpResponseMessage Start([FromBody] StartTransactionDefinition data)
        {
			string message = "Failure";
			HttpStatusCode hsc = HttpStatusCode.BadRequest;
			APISession session_ = this.SetupSession(ref hsc, ref message);
			List<ExpandoObject> binsSNsLots = new List<ExpandoObject>();

			if (session_ != null)
            {
                // WoID is uppercased, and a null WoID passes through as null. ABuild and the
                // serial/lot list are forwarded unchanged. Any result other than E_FAIL is
                // success.
                APISession.APIResult result = session_.StartWorkOrderOperation(
					data.WoID?.ToUpper(),
					data.WoLine,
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

				// Runs whether the start succeeded or failed. When no session exists the response
				// carries an empty list.
				this.BuildBinSLTResponse(ref binsSNsLots, session_);
			}

            return Response(hsc, message, binsSNsLots);
        }
    }
}
