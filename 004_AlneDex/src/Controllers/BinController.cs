/*
 * Handles a POST that records item-to-bin assignments. It opens a session, then passes the
 * uppercased item and user IDs, the log fields and the bin list to ApplyBinAssignments. The status
 * message and HTTP code are read from the returned component. Without a session, the defaults are
 * returned, or whatever SetupSession wrote through its ref parameters.
 */
using System.Net.Http;
using System.Web.Http;
using DordeDex;
using AlneDex.Filters;
using AlneDex.Models;
using IxviLor.Client.MISourceComponent;
using System.Net;

namespace AlneDex.Controllers
{
	/// <summary>
	/// Bin Controller
	/// </summary>
	public class BinController : BaseMMController {
		/// <summary>
		/// Assigns the bin.
		/// </summary>
		/// <returns>The bin.</returns>
		/// <param name="data">Data.</param>
		[UseStaThread]
        [ValidateModelState]
		[Route("api/Bins/Assign")]
		[HttpPost]
		public HttpResponseMessage AssignBin([FromBody]BinAssignDefintion data) {

			//Set up Default
			string result = "Failure"; 
			HttpStatusCode code = HttpStatusCode.BadRequest;

			//Setup Session Objects
			APISession APIsession = SetupSession(ref code, ref result);
			if (APIsession != null) {
				//Submit and apply bin assignments to system
				using(MISourceComponent comp = APIsession.ApplyBinAssignments(data.ItemID?.ToUpper(), data.LogTranDt, data.LogUserID?.ToUpper(), data.LogEntry, data.LogDetail, data.BinProcList, Mappings.MIBINQ)) {
					// Both values are read inside the using block, before the component is
					// disposed.
					result = GetStatusMessageFromResults (comp);
					code = GetHttpStatusCodeFromResults (comp);
				}
			}

			return Response (code, result);
		}
	}
}
