/*
 * Validates and records direct labor on a work order operation, counted either in units or in
 * runtime minutes. Every action follows one path: open a session through the base controller, make
 * one session call, then turn the result into a status code and message. The two validate actions
 * only check requirements and answer "Valid". The two log actions post the labor and answer with
 * the shared success message. Reverse makes the amount negative before it reaches the session, so
 * one call serves both posting and undoing.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;

using AlneDex.Models;
using AlneDex.Models.Errors;

using DordeDex;
using MI = DordeDex.MI_IAPI;

namespace AlneDex.Controllers
{
	public class LogWODirectLaborController : AlneDex.Controllers.BaseMMController
	{
		/// <summary>
		/// Checks labor counted in units. The signed quantity fills the quantity slot, minutes are
		/// 0, and SOT_LABOR selects the labor check. With Reverse set, a Quantity of 5 is sent as
		/// -5.
		/// </summary>
		[UseStaThread, Filters.ValidateModelState]
		[HttpPost, Route("api/ShopOps/WO/ValidateLogLaborUnits")]
		public HttpResponseMessage CheckUnits([FromBody]ShopOpsWOLogDirectLaborBaseTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode hsc = HttpStatusCode.BadRequest;
			// SetupSession can overwrite hsc and message through ref. When it returns null, the
			// response carries whatever values it left there.
			APISession session_ = this.SetupSession(ref hsc, ref message);

			if (session_ != null)
			{
				APISession.APIResult result = session_.CheckShopOperationWorkOrderRequirements(
					data.WoID?.ToUpper(),
					data.WoLine, data.OperationName,
					data.Reverse ? -data.Quantity : data.Quantity,
					MI.ShopOperationTypes.SOT_LABOR,
					0,
					data.LaborItem);

				if (result == APISession.APIResult.E_FAIL)
				{
					if (session_.Errors.Count > 0)
					{
						// Sorts the errors by their informational value and reports the first one.
						// OrderBy is stable, so among equal values the earliest recorded error
						// wins. An E_FAIL with no errors leaves "Failure" and BadRequest.
						message = session_.Errors.
							OrderBy(err => err.informational).
							First().message;
					}
				}
				else
				{
					// Any result other than E_FAIL counts as valid.
					message = "Valid";
					hsc = HttpStatusCode.OK;
				}
			}

			return Response(hsc, message, null);
		}

		/// <summary>
		/// Same check for time: quantity is fixed at 0 and the signed RuntimeMinutes fill the
		/// minutes slot. For example, 30 minutes with Reverse set are checked as -30.
		/// </summary>
		[UseStaThread, Filters.ValidateModelState]
		[HttpPost, Route("api/ShopOps/WO/ValidateLogLaborTime")]
		public HttpResponseMessage CheckTime([FromBody]ShopOpsWOLogDirectLaborBaseTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode hsc = HttpStatusCode.BadRequest;
			APISession session_ = this.SetupSession(ref hsc, ref message);

			if (session_ != null)
			{
				APISession.APIResult result = session_.CheckShopOperationWorkOrderRequirements(
					data.WoID?.ToUpper(),
					data.WoLine, data.OperationName, 0, MI.ShopOperationTypes.SOT_LABOR,
					data.Reverse ? -data.RuntimeMinutes : data.RuntimeMinutes,
					data.LaborItem);

				if (result == APISession.APIResult.E_FAIL)
				{
					if (session_.Errors.Count > 0)
					{
						message = session_.Errors.
							OrderBy(err => err.informational).
							First().message;
					}
				}
				else
				{
					message = "Valid";
					hsc = HttpStatusCode.OK;
				}
			}

			return Response(hsc, message, null);
		}

		/// <summary>
		/// Posts labor units. The trailing 0 is the minutes argument, so only the quantity is
		/// recorded.
		/// </summary>
		[UseStaThread, Filters.ValidateModelState]
		[HttpPost, Route("api/ShopOps/WO/LogLaborUnits")]
		public HttpResponseMessage LogOperationLaborUnits([FromBody]ShopOpsWOLogDirectLaborTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode hsc = HttpStatusCode.BadRequest;
			APISession session_ = this.SetupSession(ref hsc, ref message);

			if (session_ != null)
			{
				APISession.APIResult result = session_.LogWorkOrderOperationLabor(
					data.WoID?.ToUpper(),
					data.WoLine, data.OperationName, data.LaborItem,
					data.Reverse ? -data.Quantity : data.Quantity,
					data.TransactionDate, data.Comment, 0);

				if (result == APISession.APIResult.E_FAIL)
				{
					if (session_.Errors.Count > 0)
					{
						message = session_.Errors.
							OrderBy(err => err.informational).
							First().message;
					}
				}
				else
				{
					message = TRANSACTION_SUCCESSFUL;
					hsc = HttpStatusCode.OK;
				}
			}

			return Response(hsc, message, null);
		}

		/// <summary>
		/// Posts labor time. Here the quantity is 0 and the signed minutes are the last argument.
		/// </summary>
		[UseStaThread, Filters.ValidateModelState]
		[HttpPost, Route("api/ShopOps/WO/LogLaborTime")]
		public HttpResponseMessage LogOperationLaborTime([FromBody]ShopOpsWOLogDirectLaborTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode hsc = HttpStatusCode.BadRequest;
			APISession session_ = this.SetupSession(ref hsc, ref message);

			if (session_ != null)
			{
				APISession.APIResult result = session_.LogWorkOrderOperationLabor(
					data.WoID?.ToUpper(),
					data.WoLine, data.OperationName, data.LaborItem, 0,
					data.TransactionDate, data.Comment,
					data.Reverse ? -data.RuntimeMinutes : data.RuntimeMinutes);

				if (result == APISession.APIResult.E_FAIL)
				{
					if (session_.Errors.Count > 0)
					{
						message = session_.Errors.
							OrderBy(err => err.informational).
							First().message;
					}
				}
				else
				{
					message = TRANSACTION_SUCCESSFUL;
					hsc = HttpStatusCode.OK;
				}
			}

			return Response(hsc, message);
		}
	}
}
