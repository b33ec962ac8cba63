/*
 * Two POST endpoints reserve stock for an assembly build by moving it into WIP. ReserveAssembly
 * goes through the session's ReserveAssembly call and ReserveComponent through
 * ReserveAssemblyComponents. Both open a session, fill a missing BOM revision from the item master
 * and upper-case the item, location and job IDs. They then map the APIResult to 200 with
 * TRANSACTION_SUCCESSFUL, or to 400 with the first session error. Neither returns bin or sublot
 * items, only the status and message.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;
using AlneDex.Filters;
using AlneDex.Models;
using AlneDex.Models.Query;
using DordeDex;

namespace AlneDex.Controllers
{
  /// <summary>
  /// System will reduce the components required to build the assembly from stock. Note that we will not serialise the components. This will only reduce stock like disassembling using the new UI. Check the demos for clarification and examples.
  /// </summary>
  public class ReserveComponentsController : BaseMMController
  {


        /// <summary>
        /// Move the assembly components to WIP as part of a normal build. Only ItemID, LocationID and Quantity parameters are mandatory.
        /// </summary>
        /// <remarks>
        /// Only ItemID, LocationID and Quantity parameters are mandatory.
        /// </remarks>
        /// <param name="data">TransactionDefinition data Object</param>
        /// <returns>response object containing: HTTP STATUS, Message, Errors)</returns>
    [UseStaThread]
    [ValidateModelState]
    [Route("api/Assembly/Reserve")]
    [HttpPost]
    public HttpResponseMessage ReserveAssembly([FromBody] TransactionDefinition data)
    {
      // The reply stays 400 with "Failure" if the session cannot be opened, or if the reservation
      // fails with no error recorded.
      var res = "Failure";
      var status = HttpStatusCode.BadRequest;

      var api = SetupSession(ref status, ref res);
      if (api != null)
      {
        // if the bom revision is not provided, get the bom latest revision.
        if (data.BomRevision == null)
        {
          // The revision is filled only when the client sent none at all; an explicit empty string
          // is passed on as given.
          data.BomRevision = BuildController.GetCurrentRevForBOMItem(api, data.ItemID?.ToUpper());
        }

        // Reverse, Comment, ABuild and TransactionDate go through as the client sent them; only
        // the item, location and job IDs are upper-cased.
        if (api.ReserveAssembly(data.ItemID?.ToUpper(), data.BomRevision,   data.Quantity, data.LocationID?.ToUpper(),  data.Reverse,
                                                                           data.Comment, data.ABuild, data.JobID?.ToUpper(), data.TransactionDate) ==
            APISession.APIResult.Failed)
        {
          // The first error after an ascending sort on informational becomes the message; the rest
          // of the error list is not returned.
          if (api.Errors.Count > 0)
            res = api.Errors.OrderBy(err => err.informational).First().message;
        }
        else
        {
          res = TRANSACTION_SUCCESSFUL;
          status = HttpStatusCode.OK;
        }
      }
      return Response(status, res);
    }

        /// <summary>
        /// Move only components without items to WIP. Only ItemID, LocationID and Quantity parameters are mandatory.
        /// </summary>
        /// <remarks>
        /// Only ItemID, LocationID and Quantity parameters are mandatory.
        /// </remarks>
        /// <param name="data">TransactionDefinition data Object</param>
        /// <returns>response object containing: HTTP STATUS, Message, Errors)</returns>
    [UseStaThread]
    [ValidateModelState]
    [Route("api/Component/Reserve")]
    [HttpPost]
    public HttpResponseMessage ReserveComponent([FromBody] TransactionDefinition data)
    {
      var res = "Failure";
      var status = HttpStatusCode.BadRequest;

      var api = SetupSession(ref status, ref res);
      if (api != null)
      {
        // if the bom revision is not provided, get the bom latest revision.
        if (data.BomRevision == null)
        {
          // The raw ItemID is enough here because the lookup upper-cases it before filtering.
          data.BomRevision = BuildController.GetCurrentRevForBOMItem(api, data.ItemID);
        }

        // The arguments and their order are the same as in ReserveAssembly, but this uses the
        // session's component-only call.
        if (api.ReserveAssemblyComponents(data.ItemID?.ToUpper(), data.BomRevision, data.Quantity,  data.LocationID?.ToUpper(), 
                                                  data.Reverse,data.Comment, data.ABuild,  data.JobID?.ToUpper(), data.TransactionDate) ==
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
      }
      // Only the status and message are returned; this endpoint builds no bin/sublot list.
      return Response(status, res);
    }

  }
}
