/*
 * Scraps material from WIP in two steps. Check asks the session whether an item quantity at a
 * location, job and bin can be scrapped. Scrap commits it with a date, comment, autobuild setting
 * and serial lot list. Both upper-case the ID and bin fields, open a session first, and map a
 * Failed APIResult to 400 with the first session error. No BOM revision is involved. Scrap also
 * returns the bin/sublot items gathered from the session.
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
  /// Allocate the WIP material. This will deplete the them from WIP and consume them from stock. In questionable situations, use the REST Validate function before using the Scrap function as it will perform the same task without commiting  any changes.
  /// </summary>
  public class ScrapWIPComponentController : BaseMMController
  {
        /// <summary>
        /// Validate if selected material can be scrapped from WIP (this is the first move made in a reset/scrap transaction)
        /// </summary>
        /// <param name="data">ItemTransactionDefinition data Object</param>
        /// <returns>response object containing: HTTP STATUS, Message (Valid / Failure) Parameter, Errors)</returns>
    [UseStaThread]
    [ValidateModelState]
    [Route("api/Assembly/ScrapValidate")]
    [HttpPost]
    public HttpResponseMessage Check([FromBody] ItemTransactionDefinition data)
    {
      var res = "Failure";
      var status = HttpStatusCode.BadRequest;

      var api = SetupSession(ref status, ref res);
      if (api != null)
      {
        // Validation always passes MI_IAPI.Autobuild.None whatever the request holds, whereas
        // Scrap below passes data.ABuild.
        if (api.CheckScrapWIPComponentRequirements(data.ItemID?.ToUpper(), data.Quantity, data.LocationID?.ToUpper(),
                                                   data.Reverse, data.JobID?.ToUpper(), data.BinNo?.ToUpper(), MI_IAPI.Autobuild.None) ==
            APISession.APIResult.Failed)
        {
          if (api.Errors.Count > 0)
            res = api.Errors.OrderBy(err => err.informational).First().message;
        }
        else
        {
          // Validation answers "Valid" rather than TRANSACTION_SUCCESSFUL, since nothing is
          // committed here.
          res = "Valid";
          status = HttpStatusCode.OK;
        }
      }
      return Response(status, res);
    }

        /// <summary>
        /// Scrap an assembly
        /// </summary>
        /// <param name="data">ItemScrapDefinition data Object</param>
        /// <returns>response object containing: HTTP STATUS, Transaction Date, Parameter, Serialised Bin/Sublot Items, Errors)</returns>
    [UseStaThread]
    [ValidateModelState]
    [Route("api/Assembly/Scrap")]
    [HttpPost]
    public HttpResponseMessage Scrap([FromBody] ItemScrapDefinition data)
    {
      var res = "Failure";
      var status = HttpStatusCode.BadRequest;
      // The list is left empty when no session could be opened.
      var resObj = new System.Collections.Generic.List<System.Dynamic.ExpandoObject>();


      var api = SetupSession(ref status, ref res);
      if (api != null)
      {
        if (api.ScrapWIPComponent(data.ItemID?.ToUpper(), data.Quantity, data.TransactionDate, 
                                          data.LocationID?.ToUpper(), data.Reverse, data.Comment, 
                                          data.ABuild, data.JobID?.ToUpper(), data.BinNo?.ToUpper(), 
                                          data.SerialLotList) == APISession.APIResult.Failed)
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
      // The item list was built after success and failure alike, once a session existed.
      return Response(status, res, resObj);
    }
  }
}
