/*
 * CRUD endpoints for physical inventory batch records in table MIPIBH. All four share one route
 * and are told apart by HTTP verb, and each delegates to the base controller's generic read,
 * create, update or delete helper with the MIPIBH mappings.
 */
using DordeDex;
using AlneDex.Filters;
using AlneDex.Models;
using AlneDex.Models.Query;
using System.Net;
using System.Net.Http;
using System.Web.Http;

namespace AlneDex.Controllers.MasterFiles
{
    public class PhysicalInventoryBatchController : BaseMMController
    {
        [UseStaThread, ValidateModelState]
        [Route("api/PI/"), HttpPost()]
        public HttpResponseMessage ReadPIBatch([FromBody] InternalQuery data)
        {
            return GetFilteredTable("MIPIBH", Mappings.MIPIBH, data, "");
        }

        [UseStaThread, ValidateModelState]
        [Route("api/PI/"), HttpPut()]
        public HttpResponseMessage CreatePIRecord([FromBody] GenericEntityDefinition data)
        {
            // r is the same object as data.Record, so keys written into it below are what
            // GenericCreate receives.
            var r = (System.Collections.Generic.IDictionary<string, object>)data.Record;
            // Keys are generated only when the record arrives without an ID or with a blank one,
            // and a session is opened just for that purpose.
            if(!r.ContainsKey("ID")|| string.IsNullOrWhiteSpace(r["ID"].ToString()))
            {
                var msg = "Failure";
                var status = HttpStatusCode.BadRequest;
                var api = SetupSession(ref status, ref msg);
                if (api == null)
                {
                    return Response(status, msg);
                }
                var keys = api.GenerateKeys("MIPIBH", Mappings.MIPIBH);
                foreach(var entry in Mappings.MIPIBH)
                {
                    if(entry.Value.IsKey)
                    {
                        // Each mapping entry marked as a key gets the generated key at its KeySeq
                        // position.
                        r[entry.Key] = keys[entry.Value.KeySeq];
                    }
                }
            }

            return GenericCreate("MIPIBH", Mappings.MIPIBH, DordeDex.MapFormat.TRMSetup, data.Record, false);
        }

        [UseStaThread, ValidateModelState]
        [Route("api/PI/"), HttpDelete()]
        public HttpResponseMessage DeletePIRecord([FromBody] GenericEntityDefinition data)
        {
            return GenericDelete("MIPIBH", Mappings.MIPIBH, data.Record, DordeDex.MapFormat.TRMSetup, false);
        }

        [UseStaThread, ValidateModelState]
        [Route("api/PI/"), HttpPatch()]
        public HttpResponseMessage UpdatePIRecord([FromBody] GenericEntityDefinition data)
        {
            return GenericUpdate("MIPIBH", Mappings.MIPIBH, DordeDex.MapFormat.TRMSetup, data.Record, false);
        }
    } 
}
