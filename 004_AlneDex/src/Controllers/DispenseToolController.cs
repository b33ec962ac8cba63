/*
 * Dispenses tools against an item, with a check endpoint and a posting endpoint. Both get a
 * session, pass the request fields to the session and turn a non-Success result into BadRequest
 * with the first-ranked session error. The check needs only tool name, item, quantity and
 * location. Dispensing adds date, comment, job, bin and serial/lot list, and it returns the
 * bin/serial-lot pairs gathered from the session whether it succeeded or not.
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
    public class DispenseToolController : BaseMMController
    {
        [UseStaThread, Filters.ValidateModelState, HttpPost, Route("api/ShopOps/ValidateDispenseTool")]
        public HttpResponseMessage Check([FromBody]DispenseToolBaseTD data)
        {
            string msg = "Failure";
            HttpStatusCode code = HttpStatusCode.BadRequest;
            DordeDex.APISession session = SetupSession(ref code, ref msg);

            if (session != null)
            {
                // ToolName is passed as sent, while item and location are upper-cased, so the tool
                // name's case must already match what the session expects.
                if (session.CheckDispenseTool(data.ToolName, data.ItemID?.ToUpper(), data.Quantity, data.LocationID?.ToUpper()) != DordeDex.APISession.APIResult.Success)
                {
                    if (session.Errors.Count > 0)
                    {
                        // OrderBy is stable, so among equal informational values the first
                        // recorded error is reported.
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

        [UseStaThread, Filters.ValidateModelState, HttpPost, Route("api/ShopOps/DispenseTool")]
        public HttpResponseMessage Dispense([FromBody]DispenseToolTD data)
        {
            string msg = "Failure";
            HttpStatusCode code = HttpStatusCode.BadRequest;
            DordeDex.APISession session = SetupSession(ref code, ref msg);
            // Starts empty so the response carries a list even when no session was made.
            List<ExpandoObject> binSLTPairs = new List<ExpandoObject>();

            if (session != null)
            {
                // Unlike scrap and sales transfer, no ABuild or Reverse value is passed here.
                if (session.DispenseTool(data.ToolName, data.ItemID?.ToUpper(), data.Quantity, data.LocationID?.ToUpper(), data.TransactionDate, data.Comment, data.JobID?.ToUpper(), data.BinNo?.ToUpper(), data.SerialLotList) != DordeDex.APISession.APIResult.Success)
                {
                    if (session.Errors.Count > 0)
                    {
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    msg = TRANSACTION_SUCCESSFUL;
                    code = HttpStatusCode.OK;
                }

                //now get outta here with bin/SLT pairs:
                BuildBinSLTResponse(ref binSLTPairs, session);
            }

            // The pairs are included on both the success and the failure path.
            return Response(code, msg, binSLTPairs);
        }
    }
}
