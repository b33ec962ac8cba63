/*
 * Validates and records scrap of a work order's assembly at an operation. Both actions set up a
 * session, make one session call with the quantity negated when Reverse is set, and map the result
 * to a status code and message. The scrap action also returns the bins, serial numbers and lots
 * the session collected.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;
using AlneDex.Models;
using DordeDex;
using _namespace = DordeDex;
using MI = DordeDex.MI_IAPI;
using AlneDex.Models.Errors;
using System.Dynamic;

namespace AlneDex.Controllers
{
	public class ScrapWorkOrderAssemblyController : AlneDex.Controllers.BaseMMController
	{
		[UseStaThread, Filters.ValidateModelState]
		[HttpPost, Route("api/ShopOps/WO/ValidateScrapAssembly")]
		public HttpResponseMessage Check([FromBody] ScrapWOAssemblyBaseTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode hsc = HttpStatusCode.BadRequest;
			APISession session_ = this.SetupSession(ref hsc, ref message);

			if (session_ != null)
			{
				// Checks as SOT_ASSEMBLY with 0 minutes. No labor item or component item is
				// passed.
				APISession.APIResult result = session_.CheckShopOperationWorkOrderRequirements(
					data.WoID?.ToUpper(),
					data.WoLine,
					data.OperationName,
					data.Reverse ? -data.Quantity : data.Quantity,
					MI.ShopOperationTypes.SOT_ASSEMBLY,
					0);

				if (result == APISession.APIResult.E_FAIL)
				{
					if (session_.Errors.Count > 0)
					{
						// Reports the error whose informational value sorts lowest. Among ties,
						// the earliest recorded error wins.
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

			return Response(hsc, message);
		}

		[UseStaThread, Filters.ValidateModelState]
		[HttpPost, Route("api/ShopOps/WO/ScrapAssembly")]
		public HttpResponseMessage Scrap([FromBody] ScrapWOAssemblyTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode hsc = HttpStatusCode.BadRequest;
			APISession session_ = this.SetupSession(ref hsc, ref message);
			List<ExpandoObject> binsSNsLots = new List<ExpandoObject>();

			if (session_ != null)
			{
				// Assembly scrap sends no bin or serial/lot list. The session receives only the
				// order, line, operation, signed quantity, date and comment.
				APISession.APIResult result = session_.ScrapWorkOrderAssembly(
					data.WoID?.ToUpper(),
					data.WoLine,
					data.OperationName,
					data.Reverse ? -data.Quantity : data.Quantity,
					data.TransactionDate,
					data.Comment);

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

				// Filled whenever a session exists, even after E_FAIL. Without a session the
				// response carries an empty list.
				this.BuildBinSLTResponse(ref binsSNsLots, session_);
			}

            return Response(hsc, message, binsSNsLots);
		}
	}
}
