/*
 * Exposes four POST endpoints that share one session pattern: two only check whether a
 * manufacturing-order detail start or a transfer to sales would be accepted, and two post those
 * transactions. Each action starts from BadRequest with "Failure", gets a session through
 * SetupSession, calls one session method and maps its result to a status and message. The posting
 * actions also return bin and serial/lot details read from the session afterwards. Transfers for
 * two accounting interfaces skip the in-process call and go through a queue-based connector
 * instead.
 */
using IxviLor;
using ClientGlobals = IxviLor.Globals;
using DordeDex;
using AlneDex.Filters;
using AlneDex.Models;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;


namespace AlneDex.Controllers
{

    public class StartMODetailController : BaseMMController
    {
        [UseStaThread]
        [ValidateModelState]
        [Route("api/MO/ValidateStartDetail")]
        [HttpPost]
        public HttpResponseMessage Check([FromBody] MOBaseDetailTransactionDefinition data)
        {
            // These defaults reach the client when the session cannot be set up, or when the check
            // fails without recording any error; SetupSession receives both by reference and may
            // overwrite them.
            string resultsMessage = "Failure";
            var resultsStatusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref resultsStatusCode, ref resultsMessage);
            // A null session means setup failed, so the response carries whatever status and
            // message SetupSession left.
            if (session != null)
            {
                // IDs and bin codes are upper-cased before use, and the null-conditional keeps a
                // missing value null instead of throwing; this call only checks requirements and
                // posts nothing.
                if (session.CheckStartMODetailRequirements(data.MoID?.ToUpper(), data.LineNumber, data.Quantity, data.Usage, data.Reverse,
                                                            data.ABuild, data.Bin?.ToUpper()) == APISession.APIResult.ARFunctionFailure)
                {
                    if (session.Errors.Count > 0)
                    {
                        // Errors are sorted ascending by their informational value and the first
                        // is reported; OrderBy is stable, so among equal values the earliest
                        // recorded error wins.
                        resultsMessage = session.Errors.OrderBy(err => err.informational).First().message;
                    }

                }
                else
                {
                    // Any result other than ARFunctionFailure counts as valid.
                    resultsMessage = "Valid";
                    resultsStatusCode = HttpStatusCode.OK;
                }
            }

            return Response(resultsStatusCode, resultsMessage);
        }

        [UseStaThread]
        [ValidateModelState]
        [Route("api/MO/StartDetail")]
        [HttpPost]
        public HttpResponseMessage StartDetail([FromBody] MODetailTransactionDefinition data)
        {
            string resultsMessage = "Failure";
            var resultsStatusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref resultsStatusCode, ref resultsMessage);
            var binResponse = new List<System.Dynamic.ExpandoObject>();
            if (session != null)
            {
                // Unlike the check, this call also takes the transaction date, comment and
                // serial/lot list, and records the start.
                if (session.StartMODetail(data.MoID?.ToUpper(), data.LineNumber, data.Quantity, data.TransactionDate, data.Usage, data.Reverse,
                                            data.Comment, data.ABuild, data.Bin?.ToUpper(), data.SerialLotList) == APISession.APIResult.ARFunctionFailure)
                {
                    if (session.Errors.Count > 0)
                    {
                        resultsMessage = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    resultsMessage = TRANSACTION_SUCCESSFUL;
                    resultsStatusCode = HttpStatusCode.OK;
                }
                // This runs on failure as well as success, so a rejected request can still return
                // whatever bin and serial/lot data the session holds.
                BuildBinSLTResponse(ref binResponse, session);
            }

            return Response(resultsStatusCode, resultsMessage, binResponse);
        }
    }

    public class TransferMOToSalesController : BaseMMController
    {
        [UseStaThread]
        [ValidateModelState]
        [Route("api/MO/ValidateTransferToSales")]
        [HttpPost]
        public HttpResponseMessage Check([FromBody] MOBaseTransactionDefintion data)
        {
            string resultsMessage = "Failure";
            var resultsStatusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref resultsStatusCode, ref resultsMessage);
            if (session != null)
            {
                if (session.CheckTransferMOToSales(data.MoID?.ToUpper(), data.Quantity, data.Reverse, data.Bin?.ToUpper()) == APISession.APIResult.ARFunctionFailure)
                {
                    if (session.Errors.Count > 0)
                    {
                        resultsMessage = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    resultsMessage = "Valid";
                    resultsStatusCode = HttpStatusCode.OK;
                }
            }

            return Response(resultsStatusCode, resultsMessage);
        }

        [UseStaThread]
        [ValidateModelState]
        [Route("api/MO/TransferToSales")]
        [HttpPost]
        public HttpResponseMessage Transfer([FromBody] MOTransactionDefinition data)
        {
            string resultsMessage = "Failure";
            var resultsStatusCode = HttpStatusCode.BadRequest;
            var binResponse = new List<System.Dynamic.ExpandoObject>();

            APISession session = SetupSession(ref resultsStatusCode, ref resultsMessage);
            if (session != null)
            {
                // For these two accounting interfaces the transfer is not posted in-process. The
                // request is wrapped as a queue message and sent through the connector, whose out
                // parameters replace the status, message and bin list.
                if (new[] { ClientGlobals.gAcctModules.dtccSoftware, ClientGlobals.gAcctModules.dtccSageCRE }.Contains(session.AccountingInterface()))
                {
                    Classes.TransferToSales.SendRequestThroughEXTAppConnector(
                        session,
                        new SalesTransferTransactionDefinitionMSMQ(data),
                        out resultsStatusCode,
                        out resultsMessage,
                        out binResponse);
                }
                else
                {
                    // The sales location and sales item are upper-cased as well, alongside the MO
                    // ID and bin.
                    if (session.TransferMOToSales(data.MoID?.ToUpper(), data.Quantity, data.TransactionDate, data.Reverse, data.Comment,
                                                    data.Bin?.ToUpper(), data.SerialLotList, data.SalesLocation?.ToUpper(), data.SalesItem?.ToUpper()) == APISession.APIResult.ARFunctionFailure)
                    {
                        if (session.Errors.Count > 0)
                        {
                            resultsMessage = session.Errors.OrderBy(err => err.informational).First().message;
                        }
                    }
                    else
                    {
                        resultsMessage = TRANSACTION_SUCCESSFUL;
                        resultsStatusCode = HttpStatusCode.OK;
                    }

                    // Only the direct path builds the bin response here; on the connector path
                    // binResponse is whatever the connector returned.
                    BuildBinSLTResponse(ref binResponse, session);
                }
            }

            return Response(resultsStatusCode, resultsMessage, binResponse);
        }
    }
}
