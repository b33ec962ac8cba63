/*
 * Checks and then posts the completion of a manufacturing order, which can be reversed and can go
 * into a bin. Both endpoints follow the same pattern: a session comes from SetupSession, and the
 * upper-cased order ID and bin are sent to it. A FAILURE result becomes BadRequest with the first
 * ranked error, and any other result becomes OK. The posting also returns the bin and serial/lot
 * details that the session recorded.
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
	public class CompleteMOController : BaseMMController
	{
		[UseStaThread]
		[ValidateModelState]
		[Route("api/MO/ValidateComplete")]
		[HttpPost]
		public HttpResponseMessage Check([FromBody]MOBaseTransactionDefintion data)
		{
			string message = "Failure";
			HttpStatusCode httpStatus = HttpStatusCode.BadRequest;
			// When no session is created, the status and message left by SetupSession are returned
			// and no check is made.
			APISession oAPISession = SetupSession(ref httpStatus, ref message);

			if (oAPISession != null)
			{
				// The check sends no date, comment or serial/lot list. A null MoID or Bin reaches
				// the session as null.
				APISession.APIResult result = oAPISession.CheckCompleteMORequirements(data.MoID?.ToUpper(), data.Quantity, data.Reverse, data.ABuild, data.Bin?.ToUpper());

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
		[Route("api/MO/Complete")]
		[HttpPost]
		public HttpResponseMessage Complete([FromBody]MOTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode httpStatus = HttpStatusCode.BadRequest;

			APISession oAPISession = SetupSession(ref httpStatus, ref message);

			var completeMOResponseList = new System.Collections.Generic.List<System.Dynamic.ExpandoObject>();

			if (oAPISession != null)
			{
				APISession.APIResult result = oAPISession.CompleteMO(data.MoID?.ToUpper(), data.Quantity, data.TransactionDate, data.Reverse, data.Comment, data.ABuild, data.Bin?.ToUpper(), data.SerialLotList);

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

				// This is called whether the completion failed or succeeded, so whatever details
				// the session holds are sent with an error too.
				BuildBinSLTResponse(ref completeMOResponseList, oAPISession);
			}

			return Response(httpStatus, message, completeMOResponseList);
		}
	}
}
