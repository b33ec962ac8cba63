/*
 * Handles item scrapping with a check endpoint and a posting endpoint. Both get a session first,
 * pass upper-cased IDs to the session, and map a non-Success result to BadRequest with the
 * first-ranked session error. The check takes only item, quantity, location, Reverse, job, bin and
 * ABuild. The posting call also takes a date, comment and serial/lot list, and it returns
 * bin/serial-lot pairs read from the session after the attempt.
 */
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;

using AlneDex.Models;



namespace AlneDex.Controllers
{
    public class ScrapItemController : BaseMMController
    {
        [UseStaThread, Filters.ValidateModelState, HttpPost, Route("api/Item/ValidateScrap")]
        public HttpResponseMessage Check([FromBody]Models.ItemTransactionDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode code = HttpStatusCode.BadRequest;
            DordeDex.APISession session = SetupSession(ref code, ref msg);

            if (session != null)
            {
                // Nothing is posted here; only a pass or fail answer and a message come back, and
                // OK carries the fixed text "Valid".
                if (session.CheckScrapItemRequirements(data.ItemID?.ToUpper(), data.Quantity, data.LocationID?.ToUpper(), data.Reverse, data.JobID?.ToUpper(), data.BinNo?.ToUpper(), data.ABuild) != DordeDex.APISession.APIResult.Success)
                {
                    if (session.Errors.Count > 0)
                    {
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    msg = "Valid";
                    code = HttpStatusCode.OK;
                }
            }

            return Response(code, msg);
        }

        [UseStaThread, Filters.ValidateModelState, HttpPost, Route("api/Item/Scrap")]
        public HttpResponseMessage ScrapItem([FromBody]ItemScrapDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode code = HttpStatusCode.BadRequest;
            DordeDex.APISession session = SetupSession(ref code, ref msg);
            // Starts empty so the response always carries a list, even when no session could be
            // made.
            List<ExpandoObject> binSLTPairs = new List<ExpandoObject>();
            
            if (session != null)
            {
                // The argument order differs from the check call: ABuild comes before JobID and
                // BinNo here.
                if (session.ScrapItem(data.ItemID?.ToUpper(), data.Quantity, data.TransactionDate, data.LocationID?.ToUpper(), data.Reverse, data.Comment, data.ABuild, data.JobID?.ToUpper(), data.BinNo?.ToUpper(), data.SerialLotList) != DordeDex.APISession.APIResult.Success)
                {
                    if (session.Errors.Count > 0)
                    {
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    // The success text comes from the base controller constant, unlike the literal
                    // "Valid" used by the check.
                    msg = TRANSACTION_SUCCESSFUL;
                    code = HttpStatusCode.OK;
                }

                //now get outta here with bin/SLT pairs:
                BuildBinSLTResponse(ref binSLTPairs, session);
            }

            return Response(code, msg, binSLTPairs);
        }
    }
}
