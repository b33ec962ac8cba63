/*
 * Checks and then posts the reservation of a manufacturing order, passing the reversal and ABuild
 * flags through. The session from SetupSession does the work. The controller only upper-cases the
 * order ID, ranks the errors to pick one message, and sets BadRequest or OK. Unlike completion,
 * neither endpoint passes a bin.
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
	public class ReserveMOController : BaseMMController
	{
		[UseStaThread]
		[ValidateModelState]
		[Route("api/MO/ValidateReserve")]
		[HttpPost]
		public HttpResponseMessage Check([FromBody]MOBaseTransactionDefintion data)
		{
			string message = "Failure";
			HttpStatusCode httpStatus = HttpStatusCode.BadRequest;
			APISession oAPISession = SetupSession(ref httpStatus, ref message);

			if (oAPISession != null)
			{
				// Only the ID, quantity, Reverse and ABuild are checked. The date, comment and
				// serial/lot list that ReserveMO uses are not.
				APISession.APIResult result = oAPISession.CheckReserveMORequirements(data.MoID?.ToUpper(), data.Quantity, data.Reverse, data.ABuild);

				if (result == APISession.APIResult.FAILURE)
				{
					if (oAPISession.Errors.Count > 0)
					{
						// The stable sort by informational picks the error with the lowest key,
						// and the earliest among equal keys. With no errors, "Failure" stays.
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
		[Route("api/MO/Reserve")]
		[HttpPost]
		public HttpResponseMessage Reserve([FromBody]MOTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode httpStatus = HttpStatusCode.BadRequest;

			APISession oAPISession = SetupSession(ref httpStatus, ref message);
			var reserveMOResponseList = new System.Collections.Generic.List<System.Dynamic.ExpandoObject>();

			if (oAPISession != null)
			{
				APISession.APIResult result = oAPISession.ReserveMO(data.MoID?.ToUpper(), data.Quantity, data.TransactionDate, data.Reverse, data.Comment, data.ABuild, data.SerialLotList);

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

				// This runs after any result from ReserveMO and fills the list that Response sends
				// along with the message.
				BuildBinSLTResponse(ref reserveMOResponseList, oAPISession);
			}

			return Response(httpStatus, message, reserveMOResponseList);
		}
	}
}
