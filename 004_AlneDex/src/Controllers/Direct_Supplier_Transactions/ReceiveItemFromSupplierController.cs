/*
 * Web API endpoints for receiving stock from a supplier: a validation call runs the session's
 * requirement check, and a receive call posts the transaction. Both upper-case the supplier, item,
 * location, bin and job IDs, and count any result but Fail as success. On failure, they report the
 * first error after ordering by informational. When no session can be opened, the base
 * controller's status and message are returned.
 */
using DordeDex;
using AlneDex.Filters;
using AlneDex.Models;
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;

namespace AlneDex.Controllers.Direct_Supplier_Transactions
{
    public class ReceiveItemFromSupplierController : BaseMMController
    {
        [UseStaThread, ValidateModelState]
        [Route("api/Supplier/ReceiveValidate"), HttpPost()]
        public  HttpResponseMessage Check([FromBody] ItemSupplierTransactionDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode status = HttpStatusCode.BadRequest;

            APISession api = SetupSession(ref status, ref msg);
            if (api != null)
            {
                // Only a Fail result is rejected, so any other result still answers OK with
                // "Valid".
                if (api.CheckReceiveItemFromSupplierRequirements(data.SupplierID?.ToUpper(), data.ItemID?.ToUpper(), data.LocationID?.ToUpper(), data.Quantity, data.Reverse, 
                    data.JobID?.ToUpper(), data.Cost, data.BinNo?.ToUpper()) != APISession.APIResult.Fail)
                {
                    msg = "Valid";
                    status = HttpStatusCode.OK;
                }
                else if (api.Errors.Count > 0)
                {
                    // If Fail comes with no errors, the defaults Failure and BadRequest stand.
                    msg = api.Errors
                                .OrderBy(err => err.informational)
                                .First()
                                .message;
                }
            }

            return Response(status, msg);
        }


        [UseStaThread, ValidateModelState]
        [Route("api/Supplier/Receive"), HttpPost()]
        public  HttpResponseMessage Receive([FromBody] ItemSupplierTransactionDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode status = HttpStatusCode.BadRequest;

            APISession api = SetupSession(ref status, ref msg);
            var contents = new List<ExpandoObject>();
            if (api != null)
            {
                if (api.ReceiveItemFromSupplier(data.SupplierID?.ToUpper(), data.ItemID?.ToUpper(), data.LocationID?.ToUpper(), data.TransactionDate, data.Quantity, data.UseLotQuantity,
                    data.Cost, data.Reverse, data.Comment, data.BinNo?.ToUpper(), data.SerialLotList, data.JobID?.ToUpper()) != APISession.APIResult.Fail)
                {
                    msg = TRANSACTION_SUCCESSFUL;
                    status = HttpStatusCode.OK;
                }
                else if (api.Errors.Count > 0)
                {
                    msg = api.Errors
                                .OrderBy(err => err.informational)
                                .First()
                                .message;
                }
                // This is called after either outcome, so the reply includes what
                // BuildBinSLTResponse gathers from the session even when the receive failed.
                BuildBinSLTResponse(ref contents, api);
            }
            return Response(status, msg, contents);
        }
    }
}
