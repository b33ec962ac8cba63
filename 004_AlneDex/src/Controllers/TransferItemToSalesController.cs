/*
 * Moves item quantities into sales stock, with a check endpoint and a posting endpoint. The
 * posting action branches on the session's accounting interface: for the two listed module values
 * the whole transaction is handed to TransferToSales, which supplies the code, message and
 * bin/serial-lot list itself. Otherwise the session posts it directly, and the pairs are read from
 * the session afterwards. Both paths end in the same Response call with the pairs.
 */
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;

using AlneDex.Classes;
using AlneDex.Models;



namespace AlneDex.Controllers
{
    public class TransferItemToSalesController : BaseMMController
    {
        /// <summary>
        /// The check runs the same session validation for every accounting interface; only the
        /// posting action below branches on it.
        /// </summary>
        [UseStaThread, Filters.ValidateModelState,HttpPost,Route("api/Sales/ValidateTransfer")]
        public HttpResponseMessage Check([FromBody]Models.ItemTransactionDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode code = HttpStatusCode.BadRequest;
            DordeDex.APISession session = SetupSession(ref code, ref msg);

            if(session != null)
            {
                // In this call BinNo comes before JobID, while in the posting call the bin follows
                // the sales location.
                if (session.CheckTransferItemToSales(data.ItemID?.ToUpper(), data.Quantity, data.LocationID?.ToUpper(), data.Reverse, data.BinNo?.ToUpper(), data.JobID?.ToUpper(), data.ABuild) != DordeDex.APISession.APIResult.Success)
                {
                    if(session.Errors.Count > 0)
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

        [UseStaThread, Filters.ValidateModelState, HttpPost, Route("api/Sales/Transfer")]
        public HttpResponseMessage Transfer([FromBody]SalesTransferTransactionDefinition data)
        {
            // This list is replaced when the helper path assigns its out parameter.
            List<ExpandoObject> binSLTPairs = new List<ExpandoObject>();
            string msg = "Failure";
            HttpStatusCode code = HttpStatusCode.BadRequest;

            DordeDex.APISession session = SetupSession(ref code, ref msg);

            if (session != null)
            {
                //if we're connected to AX7 then we need to send a request
                //through the ExtAppConnector to AIF:
                if(new IxviLor.Globals.gAcctModules[] { IxviLor.Globals.gAcctModules.AX7Integration, IxviLor.Globals.gAcctModules.DynamicsAX7 }.Contains(session.AccountingInterface()))
                {
                    // The out parameters overwrite the defaults and the list, so the helper alone
                    // decides the returned status, message and pairs; the definition is wrapped in
                    // a SalesTransferTransactionDefinitionMSMQ before it is sent.
                    TransferToSales.SendRequestThroughEXTAppConnector(session, new SalesTransferTransactionDefinitionMSMQ(data), out code, out msg, out binSLTPairs);
                }
                else
                {
                    // Both the source codes (ItemID, LocationID) and the sales-side codes
                    // (SalesItem, SalesLocation) are upper-cased, along with bin and job.
                    if (session.TransferItemToSales(data.ItemID?.ToUpper(), data.SalesItem?.ToUpper(), data.Quantity, data.TransactionDate, data.LocationID?.ToUpper(), data.SalesLocation?.ToUpper(), data.BinNo?.ToUpper(), data.Reverse, data.Comment, data.ABuild, data.JobID?.ToUpper(), data.SerialLotList) != DordeDex.APISession.APIResult.Success)
                    {
                        if (session.Errors.Count > 0)
                        {
                            // The lowest-sorting informational value is picked; with no errors the
                            // generic Failure stays.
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
            }

            return Response(code, msg, binSLTPairs);
        }
    }
}
