/*
 * Exposes two POST endpoints for moving an assembly's stock components into WIP. Check asks the
 * session whether the move would succeed for an item revision, quantity and location.
 * BuildAssembly carries the move out and reports bin/sublot items. Both open a session through
 * SetupSession, fill in a missing BOM revision with BuildController.GetCurrentRevForBOMItem, and
 * upper-case the ID fields. Each then turns the session's APIResult into an HTTP status and
 * message. A failed call returns the first session error after sorting by its informational field.
 * On success Check answers "Valid" and BuildAssembly answers TRANSACTION_SUCCESSFUL.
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
  public class AllocateComponentsController : BaseMMController
  {
        /// <summary>
        /// Validate if components required for the build from stock can be moved to WIP for the selected item revision quantity at any location (this is the first move made when building an items stock transaction).
        ///  <br />
        /// ItemID, BomRevision, Quantity and LocationID are mandatory fields. JobID is mandatory if UseLotNumbers = Yes and if JobLotTracking = Job on the Material Master Company Defaults
        /// </summary>
        /// <remarks>
        ///  ItemID, BomRevision, Quantity and LocationID are mandatory fields. JobID is mandatory if UseLotNumbers = Yes and if JobLotTracking = Job on the Material Master Company Defaults
        /// </remarks>
        /// <param name="data">TransactionDefinition data Object</param>
        /// <returns>response object containing: HTTP STATUS, Message (Valid / Failure) Parameter, Errors)</returns>
    [UseStaThread]
    [ValidateModelState]
    [Route("api/Assembly/ValidateAllocate")]
    [HttpPost]
    public HttpResponseMessage Check([FromBody] TransactionDefinition data)
    {
      // These defaults stand unless a later branch replaces them, so a request that never reaches
      // a successful session call is answered 400 with "Failure".
      var res = "Failure";
      var status = HttpStatusCode.BadRequest;

      // SetupSession receives status and res by reference. When it returns null, whatever values
      // it left in them are sent back and no transaction is attempted.
      var api = SetupSession(ref status, ref res);
      if (api != null)
      {
        // if the bom revision is not provided, get the bom latest revision.
        if (data.BomRevision == null)
        {
          // The looked-up revision is written back into the request object, so the call below uses
          // it. An item that does not match exactly one MIITEM record yields an empty string
          // rather than null.
          data.BomRevision = BuildController.GetCurrentRevForBOMItem(api, data.ItemID?.ToUpper());
        }

        // This call only validates. The matching commit is BuildAssembly below, which takes the
        // same item, revision, quantity, location, reverse, ABuild and job values plus a date,
        // dispense type, comment and serial lots.
        if (api.CheckAllocateAssemblyComponentsRequirements(data.ItemID?.ToUpper(), data.BomRevision,
                                                                      data.Quantity, data.LocationID?.ToUpper(), data.Reverse,
                                                                      data.ABuild, data.JobID?.ToUpper()) ==
            APISession.APIResult.Failed)
        {
          // OrderBy is ascending and stable, so the message comes from the first error with the
          // lowest informational value. With an empty error list the reply stays "Failure" with
          // 400.
          if (api.Errors.Count > 0)
            res = api.Errors.OrderBy(err => err.informational).First().message;
        }
        else
        {
          res = "Valid";
          status = HttpStatusCode.OK;
        }
      }
      return Response(status, res);
    }

        /// <summary>
        /// The system will move the components from a stock location to WIP. This transaction will serialise any components that are fed from a stock location to banding by JobID &amp; UniqueID. 
        /// Note tht this function assumes that the lot and job options are enabled. This is reflected in the JobID and SerialLots parameters
        /// <br />
        /// <br />ItemID, Revision, Quantity, Job, LocationID and SerialLots are mandatory fields.
        /// </summary>
        /// <remarks>
        /// This transaction will serialise any components that are fed from a stock location to banding by JobID &amp; UniqueID. Note tht this function assumes that the lot and job options are enabled.
        /// <br />
        /// <br />ItemID, Revision, Quantity, Job, LocationID and SerialLots are mandatory fields.
        /// </remarks>
        /// <param name="data">TransactionDefinition data Object</param>
        /// <returns>response object containing: HTTP STATUS, Transaction Date, Parameter, Serialised Bin/Sublot Items, Errors)</returns>
    [UseStaThread]
    [ValidateModelState]
    [Route("api/Assembly/Allocate")]
    [HttpPost]
    public HttpResponseMessage BuildAssembly([FromBody] DispenseDefinition data)
    {
      var res = "Failure";
      var status = HttpStatusCode.BadRequest;
      // This list is filled only when a session exists; otherwise the reply carries it empty.
      var resObj = new System.Collections.Generic.List<System.Dynamic.ExpandoObject>();

      var api = SetupSession(ref status, ref res);
      if (api != null)
      {
        // if the bom revision is not provided, get the bom latest revision.
        if (data.BomRevision == null)
        {
          // Unlike Check, the ID is passed here without ToUpper. GetCurrentRevForBOMItem
          // upper-cases it in its own filter, so the lookup is the same.
          data.BomRevision = BuildController.GetCurrentRevForBOMItem(api, data.ItemID);
        }

        if (api.AllocateAssemblyComponents(data.ItemID?.ToUpper(), data.BomRevision, 
                                                      data.Quantity, data.TransactionDate, 
                                                      data.LocationID?.ToUpper(), data.DispenseType,
                                                      data.Reverse, data.Comment, data.ABuild,
                                                      data.JobID?.ToUpper(), data.SerialLotList) ==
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
      // resObj was built by BuildBinSLTResponse after either outcome of the allocation, so it is
      // filled from the session on failure as well as success, and is empty only when no session
      // was opened.
      return Response(status, res, resObj);
    }
  }
}
