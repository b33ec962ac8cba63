/*
 * Checks and then posts the scrapping of a quantity on one manufacturing-order line, passing
 * FromStock, Reverse and an optional bin to the session. The flow matches the other order
 * controllers: SetupSession supplies the session and the session method decides. The controller
 * then maps FAILURE to BadRequest with one chosen error message, and any other result to OK. Only
 * the posting returns bin and serial/lot details.
 */
using System.Net;
using System.Net.Http;
using System.Web.Http;
using DordeDex;
using AlneDex.filters;
using AlneDex.Models;
using System.Linq;
using AlneDex.Filters;
using AlneDex.Models.Errors;

namespace AlneDex.Controllers
{
	public class ScrapMODetailController : BaseMMController
	{
		[UseStaThread]
		[ValidateModelState]
		[Route("api/MO/ValidateScrapDetail")]
		[HttpPost]
		public HttpResponseMessage Check([FromBody]MOBaseDetailTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode httpStatus = HttpStatusCode.BadRequest;
			APISession oAPISession = SetupSession(ref httpStatus, ref message);

			if (oAPISession != null)
			{
				// The check leaves out ABuild, which ScrapMODetail receives, and also the date,
				// comment and serial/lot list.
				APISession.APIResult result = oAPISession.CheckScrapMODetailRequirements(data.MoID?.ToUpper(), data.LineNumber, data.Quantity, data.FromStock, data.Reverse, data.Bin?.ToUpper());

				if (result == APISession.APIResult.FAILURE)
				{
					if (oAPISession.Errors.Count > 0)
					{
						// Ranking by informational with a stable sort keeps the recorded order
						// among equal keys. An empty error list leaves "Failure".
						message = oAPISession.Errors.OrderBy(err => err.informational).First().message;
					}
				}
				else
				{
					message = "Valid";
					httpStatus = HttpStatusCode.OK;
				}
			}

			return Response(httpStatus, message);
		}

		[UseStaThread]
		[ValidateModelState]
		[Route("api/MO/ScrapDetail")]
		[HttpPost]
		public HttpResponseMessage ScrapDetail([FromBody]MODetailTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode httpStatus = HttpStatusCode.BadRequest;

			APISession oAPISession = SetupSession(ref httpStatus, ref message);
			var scrapDetailResponseList = new System.Collections.Generic.List<System.Dynamic.ExpandoObject>();

			if (oAPISession != null)
			{
				APISession.APIResult result = oAPISession.ScrapMODetail(data.MoID?.ToUpper(), data.LineNumber, data.Quantity, data.TransactionDate, data.FromStock, data.Reverse, data.Comment, data.ABuild, data.Bin?.ToUpper(), data.SerialLotList);

				if (result == APISession.APIResult.FAILURE)
				{
					if (oAPISession.Errors.Count > 0)
					{
						message = oAPISession.Errors.OrderBy(err => err.informational).First().message;
					}
				}
				else
				{
					message = TRANSACTION_SUCCESSFUL;
					httpStatus = HttpStatusCode.OK;
				}

				// This runs only when a session exists, after either outcome. Without a session
				// the response list stays empty.
				BuildBinSLTResponse(ref scrapDetailResponseList, oAPISession);
			}

			return Response(httpStatus, message, scrapDetailResponseList);
		}
	}
}
