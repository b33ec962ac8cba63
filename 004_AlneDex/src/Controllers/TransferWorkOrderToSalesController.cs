/*
 * Validates and performs the transfer of a work order line's production to sales. Transfer first
 * confirms, through two one-row queries, that the work order exists and is not in status "2"
 * (rejected as closed) and that the requested line exists; otherwise it returns BadRequest at
 * once. It then routes the transaction by the session's accounting interface. For AX7,
 * TransferToSales receives a message definition and sets status, message and bin details through
 * out parameters. Otherwise the session is called directly. Unlike the other endpoints, both here
 * treat any result other than Invalid as success.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Http;
using System.Net.Http;
using System.Data;
using System.Net;
using AlneDex.Models;
using AlneDex.Models.Query;
using AlneDex.Filters;
using AlneDex.Common;
using AlneDex.CrossOrigin;
using DordeDex;
using System.Collections;
using AlneDex.Auth;
using IxviLor.ClientGlobals;
using IxviLor.Globals;
using AlneDex.Classes;
using System.Dynamic;

namespace AlneDex.Controllers
{
    public class TransferWorkOrderToSalesController : BaseMMController
    {
        [UseStaThread]
        [ValidateModelState]
        [Route("api/WO/ValidateTransfer")]
        [HttpPost]
        public HttpResponseMessage Check(
            [FromBody] ReserveWOBaseTD data
        )
        {
            string returnMessage = "Failure";
            HttpStatusCode returnStatus = HttpStatusCode.BadRequest;
            APISession api = SetupSession(ref returnStatus, ref returnMessage);

            if (api != null)
            {
                // Only Invalid fails the check; any other result is reported as "Valid".
                if (api.CheckTransferWorkOrderToSales(data.WoID?.ToUpper(), data.WoLine, data.Quantity, data.Reverse, data.BinNo?.ToUpper()) == APISession.APIResult.Invalid)
                {
                    if (api.Errors.Count > 0)
                    {
                        returnMessage = api.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    returnMessage = "Valid";
                    returnStatus = HttpStatusCode.OK;
                }
            }
            return Response(
                returnStatus,
                returnMessage);
        }


        [UseStaThread]
        [ValidateModelState]
        [Route("api/WO/Transfer")]
        [HttpPost]
        public HttpResponseMessage Transfer(
            [FromBody] TranferWOTD data
        )
        {
            string returnMessage = "Failure";
            HttpStatusCode returnStatus = HttpStatusCode.BadRequest;
            APISession api = SetupSession(ref returnStatus, ref returnMessage);
            List<ExpandoObject> returnBinSLT = new List<ExpandoObject>();

            if (api != null)
            {
                // This condition is reused in the line query below, so the line lookup stays
                // within this work order.
                SubQuery workOrderSearchWOHCondition = new SubQuery { Field = "wohId", SearchString = data.WoID, SearchType = SearchType.EXACT };

                // A single first-page row is enough to prove the work order exists and to read its
                // status.
                QueryOptions queryOptions = new QueryOptions { PageSize = 1, PagingType = PagingType.First };

                List<ExpandoObject> response = Query(api, nameof(MI_DIReader.MIWOH), Mappings.MIWOH, string.Empty, new List<SubQuery> { workOrderSearchWOHCondition }, queryOptions);

                if (response.Count > 0)
                {
                    IDictionary<string, object> responseRow = response[0];

                    // The ContainsKey guard means that a row without a status field skips this
                    // check, and the transfer continues.
                    if (responseRow.ContainsKey("status") && responseRow["status"].ToString() == "2") //MI_Constants.MOH_STAT_CLOSED
                    {
                        return Response(HttpStatusCode.BadRequest, "Sales transfers are not allowed against a closed Work Order.");
                    }
                }
                else
                {
                    return Response(HttpStatusCode.BadRequest, "The specified WO does not exist");
                }

                // The line number is matched as its string form.
                SubQuery workOrderSearchWODCondition = new SubQuery { Field = "lineNbr", SearchString = data.WoLine.ToString(), SearchType = SearchType.EXACT };

                response = Query(api,

                    nameof(MI_DIReader.MIWOD),
                    Mappings.MIWOD,
                    string.Empty,
                    new List<SubQuery> {
                        workOrderSearchWOHCondition,  workOrderSearchWODCondition
                    },
                    queryOptions);

                // The header and line conditions are both applied, so a line number that belongs
                // to another work order yields no row here.
                if (response.Count < 1)
                {
                    return Response(HttpStatusCode.BadRequest, "The specified WO Detail does not exist");
                }

                // The interfaces are listed in an array and tested with Enumerable.Contains.
                if (System.Linq.Enumerable.Contains(new gAcctModules[] { gAcctModules.AX7Integration, gAcctModules.DynamicsAX7 }, api.AccountingInterface()))
                {
                    // The out parameters replace status, message and bin list outright, so
                    // BuildBinSLTResponse is not called on this path.
                    TransferToSales.SendRequestThroughEXTAppConnector(api, new Models.SalesTransferTransactionDefinitionMSMQ(data), out returnStatus, out returnMessage, out returnBinSLT);
                }
                else
                {
                    // The id and bin are uppercased here; only Invalid is treated as failure.
                    if (api.TransferWorkOrderToSales(data.WoID?.ToUpper(), data.WoLine, data.Quantity, data.TransactionDate, data.Reverse, data.Comment, data.BinNo?.ToUpper(), data.SerialLotList) == APISession.APIResult.Invalid)
                    {
                        if (api.Errors.Count > 0)
                        {
                            returnMessage = api.Errors.OrderBy(err => err.informational).First().message;
                        }
                    }
                    else
                    {
                        returnMessage = TRANSACTION_SUCCESSFUL;
                        returnStatus = HttpStatusCode.OK;
                    }

                    // This runs only on the direct path, whether the transfer succeeded or failed.
                    BuildBinSLTResponse(ref returnBinSLT, api);
                }
            }

            return Response(returnStatus, returnMessage, returnBinSLT);
        }
    }
}
