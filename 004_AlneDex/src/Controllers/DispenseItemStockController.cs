/*
 * Two POST endpoints share one session flow: one checks whether an item quantity may be dispensed
 * from a location or to a job, and the other performs the dispense and returns bin and serial/lot
 * details. Each starts from a "Failure"/BadRequest default and gets a session from SetupSession.
 * It upper-cases the item, location, job and bin IDs before calling the session. A ProcessingError
 * result reports the first session error after the errors are sorted by their informational value.
 */
using DordeDex;

using Newtonsoft.Json.Converters;

using System;
using System.Collections.Generic;
using System.Diagnostics.Eventing.Reader;
using System.Dynamic;
using System.Net;
using System.Net.Http;
using System.Security.Claims;
using System.Web.Http;
using System.Web.Management;

using AlneDex.Filters;
using AlneDex.Models;
using AlneDex.Models.Errors;

using Newtonsoft.Json;
using System.Net.Http.Formatting;
using System.Linq;

namespace AlneDex.Controllers
{
    public class DispenseItemStockController : BaseMMController
    {
        #region Check

        [UseStaThread()]
        [ValidateModelState]
        [Route("api/Item/ValidateDispense")]
        [System.Web.Http.HttpPost]
        public HttpResponseMessage Check([FromBody] ItemTransactionDefinition data)
        {
            string message = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            // SetupSession receives the status and message by ref, so when it returns null the
            // response carries whatever status and message it set.
            var session = SetupSession(ref statusCode, ref message);
            //  Continue only if we have a valid APISession.
            if (session != null)
            {
                APISession.APIResult result;
                result = session.CheckDispenseItemRequirements(data.ItemID?.ToUpper(), data.Quantity, data.LocationID?.ToUpper(), data.Reverse, data.JobID?.ToUpper(), data.BinNo?.ToUpper(), data.ABuild);
                // Any result other than ProcessingError counts as valid. If ProcessingError comes
                // with an empty error list, the reply stays "Failure" with BadRequest.
                if (result == APISession.APIResult.ProcessingError)
                {
                    if (session.Errors.Count > 0)
                        message = session.Errors.OrderBy(err => err.informational).First().message;
                }
                else
                {
                    message = "Valid";
                    statusCode = HttpStatusCode.OK;
                }
            }
            return Response(statusCode, message);
        }

        #endregion
        #region Dispense
        [UseStaThread()]
        [ValidateModelState]
        [Route("api/Item/Dispense")]
        [System.Web.Http.HttpPost]
        public HttpResponseMessage DispenseItem([FromBody] ItemDispenseDefinition data)
        {
            string message = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> responseData = new List<ExpandoObject>();



            var session = SetupSession(ref statusCode, ref message);
            if (session != null)
            {
                APISession.APIResult result;

                // DispenseType.Job maps to usage Reserve and any other type maps to Stock. The
                // transaction date, comment and serial/lot list are passed through unchanged.
                result = session.DispenseItem(data.ItemID?.ToUpper(), data.Quantity, data.TransactionDate, data.LocationID?.ToUpper(), data.DispenseType == DispenseType.Job ? MI_IAPI.DispenseFromUsage.Reserve : MI_IAPI.DispenseFromUsage.Stock, data.Reverse, data.Comment, data.ABuild, data.JobID?.ToUpper(), data.BinNo?.ToUpper(), data.SerialLotList);
                if (result == APISession.APIResult.ProcessingError)
                {
                    // Lets give them any message first
                    if (session.Errors.Count > 0)
                        message = session.Errors.OrderBy(err => err.informational).First().message;
                }
                else
                {
                    message = TRANSACTION_SUCCESSFUL;
                    statusCode = HttpStatusCode.OK;
                }
                // This runs after both success and failure, so a failed dispense can still return
                // bin and serial/lot data. Without a session, the list stays empty.
                BuildBinSLTResponse(ref responseData, session);
            }

            return Response(statusCode, message, responseData);
        }
        #endregion
    }
}
