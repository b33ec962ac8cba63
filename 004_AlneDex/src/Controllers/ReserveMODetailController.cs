/*
 * Checks and then posts a reservation against a single line of a manufacturing order, found by
 * MoID and LineNumber, optionally from a given bin. Each endpoint gets a session from SetupSession
 * and calls the session method with the upper-cased IDs and bin. It then reports either the
 * top-ranked error or success. The posting adds the bin and serial/lot details held by the session
 * to the response.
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
	public class ReserveMODetailController : BaseMMController
	{
		[UseStaThread]
		[ValidateModelState]
		[Route("api/MO/ValidateReserveDetail")]
		[HttpPost]
		public HttpResponseMessage Check([FromBody]MOBaseDetailTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode httpStatus = HttpStatusCode.BadRequest;
			// A null session means setup failed. Its status and message go out as SetupSession
			// left them.
			APISession oAPISession = SetupSession(ref httpStatus, ref message);

			if (oAPISession != null)
			{
				// LineNumber and Quantity pass through unchanged. Only the string fields are
				// upper-cased, and null ones stay null.
				APISession.APIResult result = oAPISession.CheckReserveMODetailRequirements(data.MoID?.ToUpper(), data.LineNumber, data.Quantity, data.Reverse, data.Bin?.ToUpper(), data.ABuild);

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
		[Route("api/MO/ReserveDetail")]
		[HttpPost]
		public HttpResponseMessage ReserveDetail([FromBody]MODetailTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode httpStatus = HttpStatusCode.BadRequest;

			APISession oAPISession = SetupSession(ref httpStatus, ref message);
			var reserveDetailResponseList = new System.Collections.Generic.List<System.Dynamic.ExpandoObject>();

			if (oAPISession != null)
			{
				APISession.APIResult result = oAPISession.ReserveMODetail(data.MoID?.ToUpper(), data.LineNumber, data.Quantity, data.TransactionDate, data.Reverse, data.Bin?.ToUpper(), data.Comment, data.ABuild, data.SerialLotList);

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

				// The list is filled after a failure too, so a rejected reservation can still
				// report details.
				BuildBinSLTResponse(ref reserveDetailResponseList, oAPISession);
			}

			return Response(httpStatus, message, reserveDetailResponseList);
		}
	}
}
