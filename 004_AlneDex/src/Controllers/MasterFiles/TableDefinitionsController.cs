/*
 * Returns a master-file table's column definitions, one dynamic object per column built from its
 * public properties, after a session has been opened.
 */
using System.Dynamic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Reflection;
using System.Web.Http;
using DordeDex;
using AlneDex.Classes;
using AlneDex.Models;
using AlneDex.Filters;
using AlneDex.Models.Errors;
using AlneDex.Models.MasterFiles;

namespace AlneDex.Controllers.MasterFiles
{
    public class TableDefinitionsController : BaseMMController
    {
        [UseStaThread]
        [ValidateModelState]
        [Route("api/masterfile-table-definition/{tableId}")]
        [HttpPost]
        public HttpResponseMessage GetDefinition(string tableId)
        {
            string msg = "Failure";
            HttpStatusCode status = HttpStatusCode.BadRequest;
            // The session is set up before the lookup, so a caller that cannot open one gets the
            // session error even for a valid tableId.
            APISession api = SetupSession(ref status, ref msg);
            if (api == null)
            {
                return Response(status, msg);
            }

            if (MasterFileDefinitions.Tables.TryGetValue(tableId, out TableDefinition value))
            {
                // Without DeclaredOnly, each column's inherited public properties are included
                // too.
                var contents = value.Columns.Select(p => p.AsDictionary(BindingFlags.Instance | BindingFlags.Public).ToExpando()).ToList();
                return Response(HttpStatusCode.OK, "Valid", contents);
            }
            // An unknown tableId gives BadRequest rather than an empty list.
            return Response(HttpStatusCode.BadRequest, "Invalid Table");
        }
    }
}
