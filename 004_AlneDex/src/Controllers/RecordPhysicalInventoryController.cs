/*
 * Exposes three POST endpoints for physical inventory counts: one opens a new count batch, one
 * checks a planned count entry without posting it, and one posts the count. Every action first
 * calls SetupSession, which gets the status code and message by reference and returns null when no
 * session can be made; the BadRequest default is then sent back untouched. Session results become
 * an HTTP status plus message through the inherited Response helper, and creating a batch also
 * returns the new batch and user IDs.
 */
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;



namespace AlneDex.Controllers
{
    public class RecordPhysicalInventoryController : BaseMMController
    {
        [UseStaThread, Filters.ValidateModelState, HttpPost, Route("api/PI/CreateRecord")]
        public HttpResponseMessage CreatePIRecord([FromBody]Models.PICreateDefintion data)
        {
            // These defaults are only replaced on success, so a null session or any creation error
            // leaves BadRequest with a message that starts with "Failure".
            string msg = "Failure";
            HttpStatusCode code = HttpStatusCode.BadRequest;
            List<ExpandoObject> eos = null;
            DordeDex.APISession session = SetupSession(ref code, ref msg);

            if (session != null)
            {
                // The using block disposes the component only after its error table and dataset
                // have been read.
                using (IxviLor.Client.MISourceComponent.MISourceComponent component = session.CreatePIBH())
                {
                    // Any row in the error table means creation failed; each row is appended on
                    // its own line as code, message and exception text, so two errors give
                    // "Failure" followed by two extra lines.
                    if (component.ErrorTable.Rows.Count > 0)
                    {
                        foreach (System.Data.DataRow error in component.ErrorTable.Rows)
                        {
                            msg += Environment.NewLine + error["ERRCODE"] + " - " + error["ERRMSG"] + " - " + error["EXCEPTION_MSG"];
                        }
                    } 
                    else
                    {
                        msg = "Valid";
                        code = HttpStatusCode.OK;
                        eos = new List<ExpandoObject>();
                        // If the dataset has no table or no row, the exception is swallowed, and
                        // the response stays OK with an empty list.
                        try
                        {
                            dynamic eo = new ExpandoObject();
                            // The values are read by column position, so this relies on the column
                            // order of the first result table.
                            eo.ID = component.DS.Tables[0].Rows[0].ItemArray[1];//Batch ID
                            eo.userID = component.DS.Tables[0].Rows[0].ItemArray[0];//Creating User ID
                            eo.Description = "";
                            eos.Add(eo);
                        }
                        catch (Exception)
                        {

                        }
                    }
                }
            }

            return Response(code, msg, eos);
        }


        [UseStaThread, Filters.ValidateModelState, HttpPost, Route("api/PI/ValidateRecord")]
        public HttpResponseMessage CheckPIRecord([FromBody]Models.PIBaseTransactionDefintion data)
        {
            string msg = "Failure";
            HttpStatusCode code = HttpStatusCode.BadRequest;
            DordeDex.APISession session = SetupSession(ref code, ref msg);

            if (session != null)
            {
                // IDs are upper-cased before the check; the null-conditional passes a missing ID
                // on as null instead of throwing.
                if (session.CheckRecordPhysicalInventory(data.BatchID?.ToUpper(), data.ItemID?.ToUpper(), data.LocationID?.ToUpper(), data.PIEntryType) != DordeDex.APISession.APIResult.Success)
                {
                    if (session.Errors.Count > 0)
                    {
                        // Picks the error whose informational value sorts lowest; OrderBy is
                        // stable, so ties keep the order the session recorded them in. With no
                        // errors recorded, the message stays "Failure".
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    msg = "Valid";
                    code = HttpStatusCode.OK;
                }
            }

            return Response(code, msg);
        }


        [UseStaThread, Filters.ValidateModelState, HttpPost, Route("api/PI/Record")]
        public HttpResponseMessage RecordPI([FromBody]Models.PITransactionDefinition data)
        {
            string msg = "Failure";
            HttpStatusCode code = HttpStatusCode.BadRequest;
            List<ExpandoObject> binSLTPairs = new List<ExpandoObject>();
            DordeDex.APISession session = SetupSession(ref code, ref msg);

            if (session != null)
            {
                // Stock and WIP counts, date, comment, bin and serial/lot data go in one call;
                // only the IDs and the bin are upper-cased, so the comment keeps its case.
                if (session.RecordPhysicalInventory(data.BatchID?.ToUpper(), data.ItemID?.ToUpper(), data.LocationID?.ToUpper(), data.PIEntryType, data.CountedStock, data.CountedWIP, data.TransactionDate, data.Comment, data.Bin?.ToUpper(), data.SLT) != DordeDex.APISession.APIResult.Success)
                {
                    if (session.Errors.Count > 0)
                    {
                        msg = session.Errors.OrderBy(err => err.informational).First().message;
                    }
                }
                else
                {
                    msg = TRANSACTION_SUCCESSFUL;
                    code = HttpStatusCode.OK;
                }

                //now get outta here with bin/SLT pairs:
                BuildBinSLTResponse(ref binSLTPairs, session);
            }

            return Response(code, msg, binSLTPairs);
        }
        
    }
}
