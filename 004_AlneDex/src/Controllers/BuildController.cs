/*
 * Validates and carries out building an assembly from stock. It also supplies the BOM revision
 * lookup that the other assembly controllers call when a request omits BomRevision. Check runs the
 * session's build requirement check. BuildAssembly commits the build with usage, bin and serial
 * lot details and returns the bin/sublot items from the session. Both fill a missing revision,
 * upper-case the ID fields, and map a Failed APIResult to 400 with the first session error.
 */
using System;
using System.Collections.Generic;
using System.Data;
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
  /// Build assemblies by allocating and using stock. This function assumes the basic bin and lot options are disabled. If these options are enabled use the BuildFromWIPTransaction class
  /// </summary>
  public class BuildController : BaseMMController
  {

    /// <summary>
    /// Looks up the item master (MIITEM) by exact, upper-cased ID, asking for one record, and
    /// returns its RevId as text. For example, an ID sent as "abc" is searched as "ABC". When the
    /// query does not return exactly one row, the result is an empty string, which callers store as
    /// the request's BomRevision.
    /// </summary>
    internal static string GetCurrentRevForBOMItem(APISession api, string itemID)
    {
      string rev = "";
      var query = new InternalQuery
                  {
                    MaxRecords = 1,
                    Filter = new List<SubQuery> { new SubQuery { Field = "ID", SearchType = SearchType.EXACT, SearchString = itemID?.ToUpper()} }
                  };
      var res = QueryController.GetIntermediateData("MIITEM", Mappings.MIITEM, query, api, "");
      // With MaxRecords set to 1, this check mainly guards the no-match case. Each row is read as
      // an IDictionary so the mapped RevId column can be fetched by name.
      if (res.Count == 1)
        rev = ((IDictionary<string, object>)res[0])["RevId"].ToString();

      return rev;
    }

        /// <summary>
        /// Validate the components required to build the assembly from stock. The checks are made at the selected location and by reference to lots. Note that bin/sublot components will have to be selected. Only ItemID, , BomRevison, Quantity and LocationID parameters are mandatory.
        /// </summary>
        /// <remarks>
        /// Only ItemID, , BomRevison, Quantity and LocationID parameters are mandatory.
        /// </remarks>
        /// <param name="data">TransactionDefinition data Object</param>
        /// <returns>response object containing: HTTP STATUS, Message (Valid / Failure) Parameter, Errors)</returns>
    [UseStaThread]
    [ValidateModelState]
    [Route("api/Assembly/ValidateBuildFromStock")]
    [HttpPost]
    public HttpResponseMessage Check([FromBody] TransactionDefinition data)
    {
      var res = "Failure";
      var status = HttpStatusCode.BadRequest;

      var api = SetupSession(ref status, ref res);
      if (api != null)
      {
        // if the bom revision is not provided, get the bom latest revision.
        if (data.BomRevision == null)
        {
          // The raw ItemID is upper-cased inside the lookup.
          data.BomRevision = GetCurrentRevForBOMItem(api, data.ItemID);
        }

        // Unlike the allocation check, this call also passes BinNo, so the requirement check can
        // take a specific bin into account.
        if (api.CheckBuildAssemblyRequirements(data.ItemID?.ToUpper(), data.BomRevision, data.Quantity,  data.LocationID?.ToUpper(), 
                                                                      data.Reverse, data.ABuild, data.JobID?.ToUpper(), data.BinNo?.ToUpper()) ==
            APISession.APIResult.Failed)
        {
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
        /// Serialise or assign sub lots/bins to build the assembly from stock. Only ItemID, BomRevision, Quantity, TransactionDate and Usage are mandatory.
        /// The # BIN / # SUBLOT /#LOT codes in the SerialLots List object may be used to indicate bin, sublot and lot items. For clarity review the example and the Demo Examples.
        /// JobID is mandatory if UseLotNumbers == Yes and if JobLotTracking == Yes
        /// </summary>
        /// <remarks>
        /// Only ItemID, BomRevision, Quantity, TransactionDate and Usage are mandatory
        /// </remarks>
        /// <param name="data">BuildFromStockTD data Object</param>
        /// <returns>response object containing: HTTP STATUS, Transaction Date, Parameter, Serialised Bin/Sublot Items, Errors)</returns>
    [UseStaThread]
    [ValidateModelState]
    [Route("api/Assembly/BuildFromStock")]
    [HttpPost]
    public HttpResponseMessage BuildAssembly([FromBody] BuildFromStockTD data)
    {
      var res = "Failure";
      var status = HttpStatusCode.BadRequest;

      var resObj = new System.Collections.Generic.List<System.Dynamic.ExpandoObject>();

      var api = SetupSession(ref status, ref res);
      if (api != null)
      {
        // if the bom revision is not provided, get the bom latest revision.
        if (data.BomRevision == null)
        {
          data.BomRevision = GetCurrentRevForBOMItem(api, data.ItemID);
        }


        // Usage and BinNo are passed here, and SerialLotList lets the client name the bin, sublot
        // and lot items to use with the # BIN, # SUBLOT and #LOT codes.
        if (api.BuildAssembly(data.ItemID?.ToUpper(), data.BomRevision, data.Quantity, data.TransactionDate,  data.LocationID?.ToUpper(),  data.Usage,  
                                   data.Reverse, data.Comment, data.ABuild, data.JobID?.ToUpper(), data.BinNo?.ToUpper(), data.SerialLotList) ==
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
      // resObj was built after either outcome, so a failed build still returns whatever the
      // session reports; it is empty only without a session.
      return Response(status, res, resObj);
    }

  }
}
