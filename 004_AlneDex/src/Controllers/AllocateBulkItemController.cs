/*
 * Moves a bulk item's quantity into WIP for a job at a location, with an optional bin, through the
 * session's AllocateBulkItem call. It follows the same path as the assembly controllers: open a
 * session and upper-case the item, location, job and bin IDs. It then runs the call and maps a
 * Failed result to 400 with the first session error, or success to 200 with
 * TRANSACTION_SUCCESSFUL. No BOM revision is looked up, since a single item is moved.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;
using AlneDex.Filters;
using AlneDex.Models;
using DordeDex;

namespace AlneDex.Controllers
{
  /// <summary>
  /// System will reduce the components required to build the assembly from stock. Note that we will not serialise the components. This will only reduce stock like disassembling using the new UI. Check the demos for clarification and examples.
  /// </summary>
  public class AllocateBulkItemController : BaseMMController
  {


        /// <summary>
        /// Moves assembly items to WIP as part of a normal build ItemID, Quantity, LocationID and JobID are required fields.
        /// </summary>
        /// <remarks>
        /// ItemID, Quantity, LocationID and JobID are required fields
        /// </remarks>
        /// <param name="data">ItemTransactionDefinition data Object</param>
        /// <returns>response object containing: HTTP STATUS, Transaction Date, Parameter, Serialised Bin/Sublot Items, Errors)</returns>
    [UseStaThread]
    [ValidateModelState]
    [Route("api/Item/Allocate")]
    [HttpPost]
    public HttpResponseMessage AllocateItem([FromBody] ItemTransactionDefinition data)
    {
      var res = "Failure";
      var status = HttpStatusCode.BadRequest;
      var resObj = new System.Collections.Generic.List<System.Dynamic.ExpandoObject>();


      var api = SetupSession(ref status, ref res);
      if (api != null)
      {
        // Comment comes before Reverse in this call, the reverse of the assembly calls. The
        // arguments are positional and must keep the session method's order.
        if (api.AllocateBulkItem(data.ItemID?.ToUpper(), data.Quantity, data.TransactionDate, data.LocationID?.ToUpper(),
                                  data.Comment, data.Reverse, data.JobID?.ToUpper(), data.BinNo?.ToUpper()) ==
            APISession.APIResult.Failed)
        {
          if (api.Errors.Count > 0)
            res = api.Errors.OrderBy(err => err.informational).First().message;
        }
        else
        {
          res = TRANSACTION_SUCCESSFUL;
          status = HttpStatusCode.OK;
        }
        //Build Response
        BuildBinSLTResponse(ref resObj, api);
      }
      // The bin/sublot list is built whether or not the allocation succeeded, and stays empty
      // without a session.
      return Response(status, res, resObj);
    }
  }
}
