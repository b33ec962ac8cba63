/*
 * Checks or receives a batch of purchase-order lines against one PO number, handling one line at a
 * time through a shared session. Each line gets its own result record, and exceptions are caught
 * per line, so one failing line does not stop the others. The records are turned into expando
 * objects for the response body. Once a session exists, the request itself always answers 200 with
 * "Batch Complete", so the caller must read IsSuccessful on each line.
 */
using DordeDex;
using AlneDex.Filters;
using AlneDex.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;


namespace AlneDex.Controllers
{
    public class ReceiveItemOnPOController : BaseMMController
    {
        [UseStaThread]
        [ValidateModelState]
        [Route("api/PO/ValidateReceive")]
        [HttpPost]
        public HttpResponseMessage Check([FromBody] POTransactionsBatch data)
        {
            string resultsMessage = "Failure";
            var resultsStatusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref resultsStatusCode, ref resultsMessage);
            var results = new List<OperationResult>();
            if (session != null)
            {
                // The PO number and reverse flag come from the batch header, while the quantity
                // and bin come from each line. An empty POLines list yields an empty result list
                // with status 200.
                foreach (var line in data.POLines)
                {
                    // The record starts as failed, so an exception, or a failure with no recorded
                    // error, leaves IsSuccessful false and ErrorMessage null or generic.
                    var result = new OperationResult { POLine = line.POLine, IsSuccessful = false };

                    try
                    {
                        if (session.CheckReceiveItemOnPORequirements(data.PONumber?.ToUpper(), line.POLine, line.Quantity, data.Reverse, line.BinNo?.ToUpper())
                            == APISession.APIResult.ARFunctionFailure)
                        {
                            if (session.Errors.Count > 0)
                            {
                                result.ErrorMessage = session.Errors.OrderBy(err => err.informational).First().message;
                            }
                        }
                        else
                        {
                            result.IsSuccessful = true;
                        }
                    }
                    catch (Exception)
                    {
                        // The exception details are discarded; the line only reports the generic
                        // message.
                        result.ErrorMessage = "Failure";
                    }

                    results.Add(result);
                }

                var responseResults = results.Select(p => p.ToExpando()).ToList();

                return Response(HttpStatusCode.OK, "Batch Complete", responseResults);
            }

            // This is reached only when SetupSession returned no session.
            return Response(resultsStatusCode, resultsMessage);
        }

        [UseStaThread]
        [ValidateModelState]
        [Route("api/PO/Receive")]
        [HttpPost]
        public HttpResponseMessage Receive([FromBody] POTransactionsBatch data)
        {
            string resultsMessage = "Failure";
            var resultsStatusCode = HttpStatusCode.BadRequest;
            var responseResults = new List<System.Dynamic.ExpandoObject>();

            APISession session = SetupSession(ref resultsStatusCode, ref resultsMessage);
            if (session != null)
            {
                var results = new List<OperationResult>();

                foreach (var line in data.POLines)
                {
                    var result = new OperationResult { POLine = line.POLine, IsSuccessful = false };

                    try
                    {
                        // The transaction date comes from the header, and the comment and
                        // UsePOUnits flag come from the line. An empty serial/lot list is passed,
                        // so this endpoint never supplies serial or lot numbers for received
                        // items.
                        if (session.ReceiveItemOnPO(data.PONumber?.ToUpper(), line.POLine, line.Quantity, data.TransactionDate,
                                                    line.UsePOUnits, data.Reverse, line.Comment, line.BinNo?.ToUpper(), new List<SLTInfo>()) == APISession.APIResult.ARFunctionFailure)
                        {
                            if (session.Errors.Count > 0)
                            {
                                result.ErrorMessage = session.Errors.OrderBy(err => err.informational).First().message;
                            }
                        }
                        else
                        {
                            result.IsSuccessful = true;
                        }

                        // The bin data is captured per line, right after that line's receipt. If
                        // the call above throws, this step is skipped and BinSLTResponse stays
                        // null.
                        result.BinSLTResponse = BuildBinSLTResponse(session);
                    }
                    catch (Exception)
                    {
                        result.ErrorMessage = "Failure";
                    }

                    results.Add(result);
                }

                resultsMessage = "Batch Complete";
                resultsStatusCode = HttpStatusCode.OK;
                responseResults = results.Select(p => p.ToExpando()).ToList();
            }

            return Response(resultsStatusCode, resultsMessage, responseResults);
        }

        /// <summary>
        /// Holds one line's outcome, keyed by its PO line number. ErrorMessage stays null on
        /// success and BinSLTResponse stays null in the check endpoint.
        /// </summary>
        private class OperationResult
        {
            public int POLine { get; set; }
            public bool IsSuccessful { get; set; }
            public string ErrorMessage { get; set; }
            public System.Dynamic.ExpandoObject BinSLTResponse { get; set; }

            /// <summary>
            /// Copies the four properties into an expando, so each line appears in the response as
            /// a dynamic object with exactly these members.
            /// </summary>
            public System.Dynamic.ExpandoObject ToExpando()
            {
                dynamic expando = new System.Dynamic.ExpandoObject();
                expando.POLine = POLine;
                expando.IsSuccessful = IsSuccessful;
                expando.ErrorMessage = ErrorMessage;
                expando.BinSLTResponse = BinSLTResponse;
                return expando;
            }
        }
    }
}
