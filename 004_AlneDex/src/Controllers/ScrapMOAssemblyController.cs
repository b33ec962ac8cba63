/*
 * Handles scrapping finished assemblies from a manufacturing-order operation, with one endpoint
 * that validates the scrap and one that posts it. Each gets an APISession from SetupSession, turns
 * the reverse flag into a negative quantity, and maps an ERROR result to BadRequest with the first
 * session error message. The posting endpoint then returns bin and serial/lot details read from
 * the same session.
 */
using System.Web.Http;
using AlneDex.Models;
using DordeDex;
using AlneDex.Filters;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;
using System.Net;
using System.Net.Http;

namespace AlneDex.Controllers
{
    public class ScrapMOAssemblyController : BaseMMController
    {

        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/ValidateScrapAssembly")]
        [HttpPost]
        public HttpResponseMessage Check([FromBody] ShopOpMOScrapBaseTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // Runtime is fixed at 0 and the autobuild mode at AUTOBUILD_ADAPTIVE, so the
                // request carries no time or build choice. Only Quantity is signed: Quantity 2
                // with Reverse true is checked as -2.
                if (session.CheckShopOperationsMORequirements(
                    data.MoID?.ToUpper(),
                    data.OperationName,
                    data.Reverse ? -data.Quantity : data.Quantity,
                    MI_IAPI.ShopOperationTypes.SCRAP_ASM,
                    0,
                    null,
                    null,
                    MI_IAPI.Autobuild.AUTOBUILD_ADAPTIVE,
                    null) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        // The lowest informational value comes first. When ERROR is returned with
                        // no errors recorded, Failure and BadRequest remain.
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    msg = "Valid";
                    statusCode = HttpStatusCode.OK;
                }
            }

            return Response(statusCode, msg);
        }

        [UseStaThread]
        [ValidateModelState]
        [Route("api/ShopOps/MO/ScrapAssembly")]
        [HttpPost]
        public HttpResponseMessage Scrap([FromBody] ShopOpMOScrapTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode statusCode = HttpStatusCode.BadRequest;

            List<ExpandoObject> retObj = new List<ExpandoObject>();

            APISession session = SetupSession(ref statusCode, ref msg);

            if (session != null)
            {
                // Unlike the check, this call takes no runtime or autobuild argument; the
                // transaction date, comment and serial/lot list come straight from the request.
                if (session.ScrapMOOperationAssembly(
                    data.MoID?.ToUpper(),
                    data.OperationName,
                    data.Reverse ? -data.Quantity : data.Quantity,
                    data.TransactionDate,
                    data.Comment,
                    data.SerialLotList) == APISession.APIResult.ERROR)
                {
                    if (session.Errors.Count > 0)
                    {
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    msg = TRANSACTION_SUCCESSFUL;
                    statusCode = HttpStatusCode.OK;
                }

                // Filled on failure too, as long as a session was created.
                BuildBinSLTResponse(ref retObj, session);
            }

            return Response(statusCode, msg, retObj);
        }
    }
}
