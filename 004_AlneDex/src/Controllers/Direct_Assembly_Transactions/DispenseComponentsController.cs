/*
 * Web API endpoints for dispensing an assembly's components: one only checks whether a dispense
 * would be accepted, the other performs it. Both open a session through the base controller and
 * fall back to the item's current BOM revision when none is sent. They upper-case the item,
 * location and job IDs and treat any result other than Fail as success. On failure, the message is
 * the first error after sorting the session's errors on their informational field.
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

namespace AlneDex.Controllers.Direct_Assembly_Transactions
{
    public class DispenseComponentsController : BaseMMController
    {
        [UseStaThread, ValidateModelState]
        [Route("api/Assembly/ValidateDispense"), HttpPost()]
        public  HttpResponseMessage Check([FromBody] TransactionDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode status = HttpStatusCode.BadRequest;

            // When this is null, the status and msg left by SetupSession are returned unchanged.
            APISession api = SetupSession(ref status, ref msg);
            if (api != null)
            {
                // A missing revision is looked up from the item's current BOM revision before the
                // requirement check runs.
                if (data.BomRevision == null)
                    data.BomRevision = BuildController.GetCurrentRevForBOMItem(api, data.ItemID);

                if (api.CheckDispenseAssemblyComponentsRequirements(data.ItemID?.ToUpper(), data.BomRevision, data.Quantity, data.LocationID?.ToUpper(), 
                    data.Reverse, data.ABuild, data.JobID?.ToUpper()) != APISession.APIResult.Fail)
                {
                    msg = "Valid";
                    status = HttpStatusCode.OK;
                }
                else if (api.Errors.Count > 0)
                {
                    msg = api.Errors
                                .OrderBy(err => err.informational)
                                .First()
                                .message;
                }
            }

            return Response(status, msg);
        }


        [UseStaThread, ValidateModelState]
        [Route("api/Assembly/Dispense"), HttpPost()]
        public  HttpResponseMessage Dispense([FromBody] DispenseDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode status = HttpStatusCode.BadRequest;

            APISession api = SetupSession(ref status, ref msg);
            var contents = new List<ExpandoObject>();
            if (api != null)
            {
                if(data.BomRevision == null)
                    data.BomRevision = BuildController.GetCurrentRevForBOMItem(api, data.ItemID);

                if (api.DispenseAssemblyComponents(data.ItemID?.ToUpper(), data.BomRevision, data.Quantity, data.TransactionDate, data.LocationID?.ToUpper(),
                    data.DispenseType, data.Reverse, data.Comment, data.ABuild, data.JobID?.ToUpper(), data.SerialLotList) != APISession.APIResult.Fail)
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
                // This runs whether the dispense succeeded or failed, so the response carries what
                // BuildBinSLTResponse collects from the session in both cases.
                BuildBinSLTResponse(ref contents, api);
            }
            return Response(status, msg, contents);
        }
    }
}
