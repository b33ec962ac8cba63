/*
 * Validates and records runtime minutes against a work order operation, with no labor item
 * involved. Both actions open a session through the base controller and make one session call,
 * with the minutes negated when Reverse is set. They then map the result to a status code and
 * message: the validate action answers "Valid", and the log action answers with the shared success
 * message.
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

using System;

namespace AlneDex.Controllers
{
    public class LogWOOperationTimeController : AlneDex.Controllers.BaseMMController
    {
        [UseStaThread, Filters.ValidateModelState]
        [HttpPost, Route("api/ShopOps/WO/ValidateLogTime")]
        public HttpResponseMessage Check([FromBody] ShopOpsWOLogTimeBaseTransactionDefinition data)
        {
            string message = "Failure";
            HttpStatusCode hsc = HttpStatusCode.BadRequest;
            // When SetupSession returns null, no session call is made, and the reply keeps
            // whatever status and message SetupSession left through ref.
            APISession session_ = this.SetupSession(ref hsc, ref message);
            if (session_ != null)
            {
                // Runs the check as SOT_TIME with quantity 0 and a null labor item, so only the
                // signed minutes vary. For example, 45 minutes with Reverse set are checked as
                // -45.
                APISession.APIResult result = session_.CheckShopOperationWorkOrderRequirements(data.WoID?.ToUpper(), data.WoLine, data.OperationName, 0, MI.ShopOperationTypes.SOT_TIME, ((data.Reverse) ? (-data.RuntimeMinutes) : (data.RuntimeMinutes)), (string)null);
                if (result == APISession.APIResult.E_FAIL)
                {
                    if (session_.Errors.Count > 0)
                    {
                        // The error whose informational value sorts lowest is reported, and stable
                        // ordering keeps the earliest one among ties. An E_FAIL with no errors
                        // leaves "Failure" and BadRequest.
                        message = session_.Errors.OrderBy((ErrorInfo err) => err.informational).First().message;
                    }
                }
                else
                {
                    message = "Valid";
                    hsc = HttpStatusCode.OK;
                }
            }
            return base.Response(hsc, message, (List<DomainErrorModel>)null);
        }

        [UseStaThread, Filters.ValidateModelState]
        [HttpPost, Route("api/ShopOps/WO/LogTime")]
        public HttpResponseMessage LogOperationTime([FromBody] ShopOpsWOLogTimeTransactionDefinition data)
        {
            string message = "Failure";
            HttpStatusCode hsc = HttpStatusCode.BadRequest;
            APISession session_ = this.SetupSession(ref hsc, ref message);
            if (session_ != null)
            {
                // Posts the signed minutes with the transaction date and comment. WoID is
                // uppercased, and a null WoID passes through as null. Any result other than E_FAIL
                // is reported as success.
                APISession.APIResult result = session_.LogWorkOrderOperationTime(data.WoID?.ToUpper(), data.WoLine, data.OperationName, ((data.Reverse) ? (-data.RuntimeMinutes) : (data.RuntimeMinutes)), data.TransactionDate, data.Comment);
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
            }
            return base.Response(hsc, message);
        }
    }
}
