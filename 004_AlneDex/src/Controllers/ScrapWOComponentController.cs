/*
 * Validates and records scrap of a component item at a work order operation. The validate action
 * runs the shared requirement check as SOT_COMPONENT with the item number. The scrap action posts
 * the scrap with a bin and a serial/lot list, then returns the bins, serial numbers and lots the
 * session reports. Reverse negates the quantity in both actions.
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
	public class ScrapWOComponentController : AlneDex.Controllers.BaseMMController
	{
		[UseStaThread, Filters.ValidateModelState]
		[HttpPost, Route("api/ShopOps/WO/ValidateScrapComponent")]
		public HttpResponseMessage Check([FromBody]ScrapWOComponentBaseTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode hsc = HttpStatusCode.BadRequest;
			APISession session_ = this.SetupSession(ref hsc, ref message);

			if (session_ != null)
			{
				// Sends the signed quantity, 0 minutes and a null labor-item slot. The item number
				// is uppercased, and a null item number stays null.
				APISession.APIResult result = session_.CheckShopOperationWorkOrderRequirements(
					data.WoID?.ToUpper(),
					data.WoLine,
					data.OperationName,
					data.Reverse ? -data.Quantity : data.Quantity,
					MI.ShopOperationTypes.SOT_COMPONENT,
					0,
					null,
					data.ItemNo?.ToUpper());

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
		[HttpPost, Route("api/ShopOps/WO/ScrapComponent")]
		public HttpResponseMessage Scrap([FromBody] ScrapWOComponentTransactionDefinition data)
		{
			string message = "Failure";
			HttpStatusCode hsc = HttpStatusCode.BadRequest;
			APISession session_ = this.SetupSession(ref hsc, ref message);
			List<ExpandoObject> binsSNsLots = new List<ExpandoObject>();

			if (session_ != null)
			{
				// WoID, ItemNo and BinNo are uppercased, and null values pass through unchanged. The
				// serial/lot list is forwarded as received.
				APISession.APIResult result = session_.ScrapWorkOrderComponent(
					data.WoID?.ToUpper(),
					data.WoLine,
					data.OperationName,
					data.ItemNo?.ToUpper(),
					data.Reverse ? -data.Quantity : data.Quantity,
					data.TransactionDate,
					data.Comment,
					data.BinNo?.ToUpper(),
					data.SerialLotList);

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

				// Runs after a failure as well as after success, so a failed scrap still returns
				// whatever stock details the session holds. Without a session the list stays
				// empty.
				this.BuildBinSLTResponse(ref binsSNsLots, session_);
			}

            return Response(hsc, message, binsSNsLots);
		}
	}
}
