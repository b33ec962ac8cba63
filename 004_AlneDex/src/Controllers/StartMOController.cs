/*
 * Checks and then posts the start of a manufacturing order, passing Usage, Reverse and ABuild to
 * the session. Both endpoints get the session from SetupSession and take the message from the
 * session's Errors list, using the first error after ordering by informational. Success gives OK
 * with "Valid" or the shared success text, and the posting also returns bin and serial/lot
 * details.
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
	public class StartMOController : BaseMMController
	{
		[UseStaThread]
		[ValidateModelState]
		[Route("api/MO/ValidateStart")]
		[HttpPost]
		public HttpResponseMessage Check([FromBody]MOBaseTransactionDefintion data)
		{
			string message = "Failure";
			HttpStatusCode httpStatus = HttpStatusCode.BadRequest;
			APISession oAPISession = SetupSession(ref httpStatus, ref message);

			if (oAPISession != null)
			{
				// Upper-casing with ?. keeps a null MoID null. The date, comment and serial/lot
				// list are not checked here.
				APISession.APIResult result = oAPISession.CheckStartMORequirements(data.MoID?.ToUpper(), data.Quantity, data.Usage, data.Reverse, data.ABuild);

				if (result == APISession.APIResult.FAILURE)
				{
					if (oAPISession.Errors.Count > 0)
					{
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
		[Route("api/MO/Start")]
		[HttpPost]
		public HttpResponseMessage Start([FromBody]MOTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode httpStatus = HttpStatusCode.BadRequest;

			APISession oAPISession = SetupSession(ref httpStatus, ref message);
			var startMOResponseList = new System.Collections.Generic.List<System.Dynamic.ExpandoObject>();

			if (oAPISession != null)
			{
				APISession.APIResult result = oAPISession.StartMO(data.MoID?.ToUpper(), data.Quantity, data.TransactionDate, data.Usage, data.Reverse, data.Comment, data.ABuild, data.SerialLotList);

				if (result == APISession.APIResult.FAILURE)
				{
					if (oAPISession.Errors.Count > 0)
					{
						message = oAPISession.Errors.OrderBy(err => err.informational).First().message;
					}
				}
				else
				{
					// TRANSACTION_SUCCESSFUL is not declared in this class, and every posting
					// endpoint shown uses the same constant.
					message = TRANSACTION_SUCCESSFUL;
					httpStatus = HttpStatusCode.OK;
				}

				// This runs after either outcome, so a failed start can still return details.
				BuildBinSLTResponse(ref startMOResponseList, oAPISession);
			}

			return Response(httpStatus, message, startMOResponseList);
		}
	}
}
