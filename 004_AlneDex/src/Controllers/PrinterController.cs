/*
 * Serves HTTP endpoints under api/Print that store printers, media sizes and ZPL label templates
 * in a local SQLite database. They also render label previews as PNG images through an external
 * HTTP service and send filled-in labels to Zebra printers over TCP. Every action first calls
 * SetupSession, passing its status and HTTP code by reference, and does its work only when that
 * returns a non-null definition; it then opens its own SQLite connection from
 * GetDBConnectionString and answers through one of the inherited Response overloads. The print
 * paths look up a printer's IP address and a label's ZPL by id, pass the ZPL through PrepareZPL,
 * check the printer's state with the Zebra SDK, and only then write the bytes. PrepareZPL fills
 * placeholders and uses FindSection, isBarcodePlaceholder and FindPreviousTag to cut out fields.
 * The class has no fields, so nothing carries over between requests apart from the database file.
 */
using AlneDex.Filters;
using AlneDex.Models;
using AlneDex.Models.Printing;
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;
using System.Data.SQLite;
using System.Net;
using System.Net.Http;
using System.Text;
using Zebra.Sdk.Comm;
using Zebra.Sdk.Printer;
using MMConnectionDefinition = DordeDex.MMConnectionDefinition;
using System.Web.Http;
using System.Text.RegularExpressions;

namespace AlneDex.Controllers
{
    /// <summary>
    /// SetupSession and the Response overloads come from the BaseMMController chain; every action
    /// here works only through its own locals, a fresh SQLite connection and, for printing, a fresh
    /// TCP connection.
    /// </summary>
    public class PrinterController : BaseMMController
    {

        /// <summary>
        /// Builds the SQLite connection string for the MMRestDB file under the machine-wide
        /// application data folder. The path is recomputed on every call and each action opens its
        /// own connection with it, so no connection is shared between requests. The file name is
        /// used exactly as written, without an extension.
        /// </summary>
        string GetDBConnectionString()
        {
            // CommonApplicationData is the folder shared by all users of the machine, so any
            // account the web process runs under resolves the same database file.
            var globalApplicationDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            var path = globalApplicationDataPath+ "\\IxviLor\\IxviLorWebApp\\MMRestDB";
            // Version=3 selects the SQLite 3 file format in System.Data.SQLite; no other
            // connection options are set here.
            return string.Format("DataSource={0};Version=3;", path);
        }
        /// <summary>
        /// Deletes the MMPrinter row whose Id equals data.ID and answers with a null result list,
        /// so no printer data is echoed back.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/RemovePrinter")]
        [HttpPost]
        public HttpResponseMessage RemovePrinter([FromBody] RemoveBaseDefinition data)
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> resultList = null;
            // SetupSession may change httpCode and status through the ref parameters; when it
            // returns null the body is skipped, and those values, or the defaults BadRequest and
            // "Failure" if it left them alone, go straight into the response.
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        // The id is bound as the $Id parameter instead of being pasted into the
                        // SQL text, so its value cannot alter the statement.
                        using (SQLiteCommand cmd = new SQLiteCommand("DELETE FROM MMPrinter WHERE Id = $Id", sqConncection))
                        {
                            cmd.Parameters.AddWithValue("$Id", data.ID);
                            // The affected-row count is not checked. For an ID of 999 that no row
                            // has, zero rows are deleted and the reply is still OK with "Printer
                            // Deleted Successfully".
                            cmd.ExecuteNonQuery();
                            httpCode = HttpStatusCode.OK;
                            status = "Printer Deleted Successfully";
                        }
                    }
                    catch (Exception e)
                    {
                        // Any failure, from opening the file to running the delete, keeps
                        // BadRequest and returns the exception text as the status.
                        status = e.Message;
                    }
                }
            }
            return Response(httpCode, status, resultList, null, null);
        }
        /// <summary>
        /// Creates a printer when data.ID is 0, or rewrites the row with that Id otherwise. It
        /// writes only after the printer at data.IPAddress answers a Zebra status query as ready
        /// and the address passes the duplicate count below. On success the written values are
        /// echoed in a one-item result list, carrying the new rowid for a create.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/AddPrinter")]
        [HttpPost]
        public HttpResponseMessage AddPrinter([FromBody] AddPrinterDefinition data)
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> resultList = new List<ExpandoObject>();
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                // The connection targets port 9100 on the supplied address; nothing is sent over
                // it apart from the status query below.
                Connection printerConn = new TcpConnection(data.IPAddress, 9100);
                // A ConnectionException from Open is caught so the request does not fail.
                // Connected then stays false, the status block is skipped and httpCode remains
                // BadRequest, which also skips the database step.
                try { printerConn.Open(); } catch (ConnectionException) { status = "Invalid IP Address and/or Port"; }
                if (printerConn.Connected)
                {

                    try
                    {
                        // GetInstance works over the already open connection and GetCurrentStatus
                        // reads the printer's state; a ConnectionException from either is caught
                        // below.
                        Zebra.Sdk.Printer.PrinterStatus status2 = ZebraPrinterFactory.GetInstance(printerConn).GetCurrentStatus();
                        // A ready printer is the only outcome that sets httpCode to OK, and OK is
                        // what lets the database step run.
                        if (status2.isReadyToPrint)
                        {
                            status = "Printer is Ready";
                            httpCode = HttpStatusCode.OK;
                        }
                        else
                        {
                            // Flags are tested in a fixed order and the first true one names the
                            // problem. A printer whose head is open and that is also out of paper
                            // reports "Printer Head is Open". When none of the listed flags is
                            // set, the status falls back to the unknown-error text.
                            if (status2.isHeadCold) { status = "Printer Head is Cold"; }
                            else if (status2.isHeadOpen) { status = "Printer Head is Open"; }
                            else if (status2.isHeadTooHot) { status = "Printer Head is Too Hot"; }
                            else if (status2.isPaperOut) { status = "Printer is Out of Paper"; }
                            else if (status2.isPaused) { status = "Printer is Paused"; }
                            else if (status2.isReceiveBufferFull) { status = "Printer Queue is Full"; }
                            else if (status2.isRibbonOut) { status = "Printer Ribbon is Out"; }
                            else { status = "Printer Has an Unknown Error"; }
                            // Forbidden marks a reachable printer that is not ready; the OK check
                            // below then skips saving, so rows are only written for printers that
                            // passed this test.
                            httpCode = HttpStatusCode.Forbidden;
                        }
                    }
                    catch (ConnectionException) { status = "Could Not Connect to Printer"; }
                    finally { printerConn?.Close(); }
                }
                // httpCode can be OK here only when the status query reported ready; every other
                // outcome returns without touching the database.
                if (httpCode == HttpStatusCode.OK)
                {
                    using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                    {
                        try
                        {
                            sqConncection.Open();

                            bool addPrinter = true;
                            // Counts how many stored printers already use this address before
                            // anything is written.
                            using (SQLiteCommand cmd = new SQLiteCommand("SELECT count(*) FROM MMPrinter WHERE IPAddress = $IPAddress", sqConncection))
                            {
                                cmd.Parameters.AddWithValue("$IPAddress", data.IPAddress);
                                long? ipCount = (long?)cmd.ExecuteScalar();
                                // modifier is the number of matches tolerated: none for a create,
                                // one for an update, where the row being updated may hold the
                                // address already. A create with one existing match gives 1 > 0
                                // and is rejected. An update with one match gives 1 > 1, which is
                                // false, so the save proceeds. An update with two matches is
                                // rejected.
                                int modifier = (data.ID == 0) ? 0 : 1;
                                if(ipCount != null)
                                {
                                    if(ipCount > modifier)
                                    {
                                        addPrinter = false;
                                        status = "IP Address " + data.IPAddress + " is Used by Another Printer";
                                        httpCode = HttpStatusCode.BadRequest;
                                    }
                                }
                            }
                            if(addPrinter)
                            {
                                // For an update, SQLite's REPLACE INTO deletes any existing row
                                // that would clash with the new values on a unique or primary key
                                // and then inserts them. If nothing clashes, the row is simply
                                // inserted with the given Id.
                                string insertStatement = (data.ID == 0)
                                    ? "INSERT INTO MMPrinter (Name, IPAddress, Description) VALUES ($Name, $IPAddress, $Description)"
                                    : "REPLACE INTO MMPrinter (Id, Name, IPAddress, Description) VALUES ($Id, $Name, $IPAddress, $Description)";
                                using (SQLiteCommand cmd = new SQLiteCommand(insertStatement, sqConncection))
                                {
                                    // $Id is bound only for the REPLACE text, because the INSERT
                                    // text has no $Id placeholder.
                                    if (data.ID != 0)
                                    {
                                        cmd.Parameters.AddWithValue("$Id", data.ID);
                                    }
                                    cmd.Parameters.AddWithValue("$Name", data.Name);
                                    cmd.Parameters.AddWithValue("$IPAddress", data.IPAddress);
                                    cmd.Parameters.AddWithValue("$Description", data.Description);
                                    int rowsAffectecd = cmd.ExecuteNonQuery();
                                    // Exactly one reported row counts as success; any other count
                                    // leaves BadRequest with a create or update failure message.
                                    if (rowsAffectecd == 1)
                                    {
                                        // For an update, the id echoed back is the one the caller
                                        // sent.
                                        long? id = data.ID;
                                        if (data.ID == 0)
                                        {
                                            // last_insert_rowid reports the rowid of the most
                                            // recent insert on this same connection. That is why
                                            // it runs on sqConncection before the outer using
                                            // block disposes it; a separate connection would not
                                            // see the value.
                                            using (SQLiteCommand cmd2 = new SQLiteCommand("select last_insert_rowid()", sqConncection))
                                            {
                                                id = (long?)cmd2.ExecuteScalar();
                                            }
                                        }
                                        // The response item mirrors the request fields instead of
                                        // re-reading the row, so it shows exactly the Name,
                                        // Description and IPAddress the caller supplied.
                                        dynamic item = new ExpandoObject();
                                        item.ID = id;
                                        item.Name = data.Name;
                                        item.Description = data.Description;
                                        item.IPAddress = data.IPAddress;
                                        resultList.Add(item);
                                        status = (data.ID == 0) ? "Printer Created Successfully" : "Printer Updated Successfully";
                                        httpCode = HttpStatusCode.OK;
                                    }
                                    else
                                    {
                                        status = (data.ID == 0) ? "Could Not Create Printer" : "Could Not Update Printer";
                                        httpCode = HttpStatusCode.BadRequest;
                                    }
                                }
                            }
                        }
                        catch (SQLiteException e)
                        {
                            // Only SQLiteException is caught here, turning the database error text
                            // into a BadRequest status; this method handles no other exception
                            // type from the block.
                            status = e.Message;
                            httpCode = HttpStatusCode.BadRequest;
                        }
                    }
                }
            }
            return Response(httpCode, status, resultList, null, null);
        }

        /// <summary>
        /// Deletes the MMMedia row with Id data.ID, following the same steps as RemovePrinter. The
        /// reply is OK with "Media Deleted Successfully" whenever the delete runs without an
        /// exception, even when no row matched, and the result list is null.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/RemoveMedia")]
        [HttpPost]
        public HttpResponseMessage RemoveMedia([FromBody] RemoveBaseDefinition data)
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> resultList = null;
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        using (SQLiteCommand cmd = new SQLiteCommand("DELETE FROM MMMedia WHERE Id = $Id", sqConncection))
                        {
                            cmd.Parameters.AddWithValue("$Id", data.ID);
                            cmd.ExecuteNonQuery();
                            httpCode = HttpStatusCode.OK;
                            status = "Media Deleted Successfully";
                        }
                    }
                    catch (Exception e)
                    {
                        // Any exception keeps BadRequest and returns its message as the status.
                        status = e.Message;
                    }
                }
            }
            return Response(httpCode, status, resultList, null, null);
        }
        /// <summary>
        /// Inserts a media size when data.ID is 0, or rewrites the MMMedia row with that Id through
        /// REPLACE INTO otherwise, and echoes the written fields with the resulting id. Unlike
        /// AddPrinter, it contacts no device and runs no duplicate check before writing.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/AddMedia")]
        [HttpPost]
        public HttpResponseMessage AddMedia([FromBody] AddMediaDefinition data)
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> resultList = new List<ExpandoObject>();
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        string insertCommand = "INSERT INTO MMMedia (Name, Width, Height, Description) VALUES ($Name, $Width, $Height, $Description)";
                        string updateCommand = "REPLACE INTO MMMedia (Id, Name, Width, Height, Description) VALUES ($Id, $Name, $Width, $Height, $Description)";
                        // The statement text is chosen by data.ID. Only the REPLACE text contains
                        // $Id, which is why $Id is bound only in that case.
                        using (SQLiteCommand cmd = new SQLiteCommand((data.ID == 0)? insertCommand : updateCommand, sqConncection))
                        {
                            if (data.ID != 0)
                            {
                                cmd.Parameters.AddWithValue("$Id", data.ID);
                            }
                            // A null Name or Description is stored as an empty string, while the
                            // echoed item below carries the original values. A null Description is
                            // therefore saved as "" but returned as null.
                            cmd.Parameters.AddWithValue("$Name", data.Name ?? "");
                            cmd.Parameters.AddWithValue("$Width", data.Width);
                            cmd.Parameters.AddWithValue("$Height", data.Height);
                            cmd.Parameters.AddWithValue("$Description", data.Description ?? "");
                            int rowsAffected = cmd.ExecuteNonQuery();

                            // A count other than one gives a failure message but does not touch
                            // httpCode, which is still BadRequest from the start of the method.
                            if (rowsAffected == 1)
                            {
                                long? id = data.ID;
                                if (data.ID == 0)
                                {
                                    // The new rowid is read on the same connection straight after
                                    // the insert, because last_insert_rowid is tracked per
                                    // connection.
                                    using (SQLiteCommand cmd2 = new SQLiteCommand("select last_insert_rowid()", sqConncection))
                                    {
                                        id = (long?)cmd2.ExecuteScalar();
                                    }
                                }
                                dynamic item = new ExpandoObject();
                                item.ID = id;
                                item.Name = data.Name;
                                item.Width = data.Width;
                                item.Height = data.Height;
                                item.Description = data.Description;
                                resultList.Add(item);
                                status = (data.ID == 0) ? "Media Created Successfully" : "Media Updated Successfully";
                                httpCode = HttpStatusCode.OK;
                            }
                            else { status = (data.ID == 0) ? "Could Not Create Media" : "Could Not Update Media"; }
                        }
                    }
                    catch (SQLiteException e) { status = e.Message; }
                }
            }
            return Response(httpCode, status, resultList, null, null);
        }

        /// <summary>
        /// Deletes the MMLabel row with Id data.ID, as RemovePrinter does for printers. The reply
        /// is OK with "Label Deleted Successfully" once the delete runs without an exception,
        /// whether or not a row matched.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/RemoveLabel")]
        [HttpPost]
        public HttpResponseMessage RemoveLabel([FromBody] RemoveBaseDefinition data)
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> resultList = null;
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        using (SQLiteCommand cmd = new SQLiteCommand("DELETE FROM MMLabel WHERE Id = $Id", sqConncection))
                        {
                            cmd.Parameters.AddWithValue("$Id", data.ID);
                            cmd.ExecuteNonQuery();
                            httpCode = HttpStatusCode.OK;
                            status = "Label Deleted Successfully";
                        }
                    }
                    catch (Exception e)
                    {
                        status = e.Message;
                    }
                }
            }
            return Response(httpCode, status, resultList, null, null);
        }

        /// <summary>
        /// Inserts or replaces an MMLabel row holding the label's name, size, description, ZPL text
        /// and DPI, and echoes those values with the resulting id. The request's LabelDefinition is
        /// stored in the LabelZPL column, the same mapping that ListLabels reverses when reading.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/AddLabel")]
        [HttpPost]
        public HttpResponseMessage AddLabel([FromBody] AddLabelDefinition data)
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> resultList = new List<ExpandoObject>();
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        // The table is inspected on every call because the column list depends on
                        // whether MMLabel currently has an ItemIDPresent column.
                        bool fallBackRequired = IsFallbackRequired(sqConncection);
                        // When that column exists, seventeen ...Present columns follow the six
                        // base columns. This column list and the value list on the next line must
                        // keep the same names in the same order, because SQLite pairs columns with
                        // values by position.
                        var columnNameList = (fallBackRequired) ? "Name, Width, Height, Description, LabelZPL, DPI, ItemIDPresent, LocationIDPresent,BinIDPresent, SLNoPresent, JobIDPresent, BOMREVPresent, MOIDPresent, WOIDPresent, SupplierNoPresent, ExpPresent, RecvdPresent, LineNoPresent, RoutePresent, POIDPresent, ItemDescPresent, ItemPickSeqPresent, ItemLocPickSeqPresent" : "Name, Width, Height, Description, LabelZPL, DPI";
                        var columnValueList = (fallBackRequired) ? "$Name, $Width, $Height, $Description, $LabelZPL, $DPI, $ItemIDPresent, $LocationIDPresent,$BinIDPresent, $SLNoPresent, $JobIDPresent, $BOMREVPresent, $MOIDPresent, $WOIDPresent, $SupplierNoPresent, $ExpPresent, $RecvdPresent,$LineNoPresent, $RoutePresent, $POIDPresent, $ItemDescPresent, $ItemPickSeqPresent, $ItemLocPickSeqPresent" : "$Name, $Width, $Height, $Description, $LabelZPL, $DPI";
                        //fallback is needed due to data attributes not being present in MMLabel table from database internal updates
                        string insertCommand = $"INSERT INTO MMLabel ({columnNameList}) VALUES ({columnValueList})";
 
                        // The REPLACE form puts Id in front of the same two lists, so the
                        // positional pairing still holds with $Id first.
                        string updateCommand = $"REPLACE INTO MMLabel (Id, {columnNameList}) VALUES ($Id, {columnValueList})";

                        using (SQLiteCommand cmd = new SQLiteCommand((data.ID == 0) ? insertCommand : updateCommand, sqConncection))
                        {
                            if (data.ID != 0)
                            {
                                cmd.Parameters.AddWithValue("$Id", data.ID);
                            }
                            cmd.Parameters.AddWithValue("$Name", data.Name);
                            cmd.Parameters.AddWithValue("$Width", data.Width);
                            cmd.Parameters.AddWithValue("$Height", data.Height);
                            cmd.Parameters.AddWithValue("$Description", data.Description);
                            cmd.Parameters.AddWithValue("$LabelZPL", data.LabelDefinition);
                            cmd.Parameters.AddWithValue("$DPI", data.DPI);
                            // Each of the seventeen flag columns receives the string "False" on
                            // both creates and updates, so replacing an existing label also resets
                            // any flag values it held.
                            if (fallBackRequired)
                            {
                                cmd.Parameters.AddWithValue("$ItemIDPresent", "False");
                                cmd.Parameters.AddWithValue("$LocationIDPresent", "False");
                                cmd.Parameters.AddWithValue("$BinIDPresent", "False");
                                cmd.Parameters.AddWithValue("$SLNoPresent", "False");
                                cmd.Parameters.AddWithValue("$JobIDPresent", "False");
                                cmd.Parameters.AddWithValue("$BOMREVPresent", "False");
                                cmd.Parameters.AddWithValue("$MOIDPresent", "False");
                                cmd.Parameters.AddWithValue("$WOIDPresent", "False");
                                cmd.Parameters.AddWithValue("$SupplierNoPresent", "False");
                                cmd.Parameters.AddWithValue("$ExpPresent", "False");
                                cmd.Parameters.AddWithValue("$RecvdPresent", "False");
                                cmd.Parameters.AddWithValue("$LineNoPresent", "False");
                                cmd.Parameters.AddWithValue("$RoutePresent", "False");
                                cmd.Parameters.AddWithValue("$POIDPresent", "False");
                                cmd.Parameters.AddWithValue("$ItemDescPresent", "False");
                                cmd.Parameters.AddWithValue("$ItemPickSeqPresent", "False");
                                cmd.Parameters.AddWithValue("$ItemLocPickSeqPresent", "False");


                            }

                            // As in the other save actions, exactly one affected row is the
                            // success test.
                            int rowsAffected = cmd.ExecuteNonQuery();

                            if (rowsAffected == 1)
                            {
                                long? id = data.ID;
                                if (data.ID == 0)
                                {
                                    using (SQLiteCommand cmd2 = new SQLiteCommand("select last_insert_rowid()", sqConncection))
                                    {
                                        id = (long?)cmd2.ExecuteScalar();
                                    }
                                }
                                dynamic item = new ExpandoObject();
                                item.ID = id;
                                item.Name = data.Name;
                                item.Width = data.Width;
                                item.Height = data.Height;
                                item.DPI = data.DPI;
                                // The ZPL is echoed under the request's property name
                                // LabelDefinition, not under the column name LabelZPL.
                                item.LabelDefinition = data.LabelDefinition;
                                item.Description = data.Description;
                                resultList.Add(item);
                                status = (data.ID == 0) ? "Label Created Successfully" : "Label Updated Successfully";
                                httpCode = HttpStatusCode.OK;
                            }
                            else { status = (data.ID == 0) ? "Could Not Create Label" : "Could Not Update Label"; }
                        }
                    }
                    catch (SQLiteException e) { status = e.Message; }
                }
            }
            return Response(httpCode, status, resultList, null, null);
        }

        private bool IsFallbackRequired(SQLiteConnection dbConnection)
        {
            
            using (SQLiteCommand cmd = new SQLiteCommand("SELECT COUNT(*)  FROM pragma_table_info('MMLabel') WHERE name='ItemIDPresent'", dbConnection))
            {
                long itemIDColumnCount;
                // The scalar is converted to text and parsed instead of being cast. If that text
                // is not a number, the method answers false, just as it does for a count of 0.
                var success = long.TryParse(cmd.ExecuteScalar().ToString(), out itemIDColumnCount);
                if (!success)
                {
                    return false;
                }
                return itemIDColumnCount > 0;
            }

        }
        /// <summary>
        /// Returns every MMMedia row sorted by name, each as an object with ID, Name, Width, Height
        /// and Description taken straight from the columns.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/ListMedia")]
        [HttpGet]
        public HttpResponseMessage ListMedia()
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> resultList = null;
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                // The list is created only after SetupSession succeeds. A rejected session answers
                // with a null list, while an empty table answers OK with an empty list.
                resultList = new List<ExpandoObject>();
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        // LOWER(Name) makes the ascending order ignore case, so "apple" sorts
                        // before "Banana".
                        using (SQLiteCommand cmd = new SQLiteCommand("Select * FROM  MMMedia ORDER BY LOWER(Name) ASC", sqConncection))
                        {
                            using (SQLiteDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    dynamic mediaItem = new ExpandoObject();
                                    // Values are the boxed column values from the reader as they
                                    // are, so a NULL column comes through as DBNull rather than as
                                    // a C# null.
                                    mediaItem.ID = reader["Id"];
                                    mediaItem.Name = reader["Name"];
                                    mediaItem.Width = reader["Width"];
                                    mediaItem.Height = reader["Height"];
                                    mediaItem.Description = reader["Description"];
                                    resultList.Add(mediaItem);
                                }
                            }
                        }
                        status = "Successful";
                        httpCode = HttpStatusCode.OK;
                    }
                    catch (Exception e)
                    {
                        // If reading fails partway, the rows already added stay in resultList and
                        // are returned together with the error message and BadRequest.
                        status = e.Message;
                    }
                }
            }
            return Response(httpCode, status, resultList, null, null);
        }
        /// <summary>
        /// Returns every MMLabel row sorted case-insensitively by name with ID, Name, Width,
        /// Height, Description, LabelDefinition and DPI; the ...Present columns are not read even
        /// when the table has them.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/ListLabels")]
        [HttpGet]
        public HttpResponseMessage ListLabels()
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> resultList = null;
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                resultList = new List<ExpandoObject>();
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        using (SQLiteCommand cmd = new SQLiteCommand("Select * FROM  MMLabel ORDER BY LOWER(Name) ASC", sqConncection))
                        {
                            using (SQLiteDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    dynamic labelItem = new ExpandoObject();
                                    labelItem.ID = reader["Id"];
                                    labelItem.Name = reader["Name"];
                                    labelItem.Width = reader["Width"];
                                    labelItem.Height = reader["Height"];
                                    labelItem.Description = reader["Description"];
                                    // The stored LabelZPL column is exposed as LabelDefinition,
                                    // matching the property that AddLabel reads it from.
                                    labelItem.LabelDefinition = reader["LabelZPL"];
                                    labelItem.DPI = reader["DPI"];
                                    resultList.Add(labelItem);
                                }
                            }
                        }
                        status = "Successful";
                        httpCode = HttpStatusCode.OK;
                    }
                    catch (Exception e)
                    {
                        status = e.Message;
                    }
                }
            }
            return Response(httpCode, status, resultList, null, null);
        }
        /// <summary>
        /// Returns every MMPrinter row sorted case-insensitively by name with ID, Name, IPAddress
        /// and Description. It follows the same pattern as ListMedia, including returning a partly
        /// filled list when a read error occurs.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/ListPrinters")]
        [HttpGet]
        public HttpResponseMessage ListPrinters()
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            List<ExpandoObject> resultList = null;
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                resultList = new List<ExpandoObject>();
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        using (SQLiteCommand cmd = new SQLiteCommand("Select * FROM  MMPrinter ORDER BY LOWER(Name) ASC", sqConncection))
                        {
                            using (SQLiteDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    dynamic printerItem = new ExpandoObject();
                                    printerItem.ID = reader["Id"];
                                    printerItem.Name = reader["Name"];
                                    printerItem.IPAddress = reader["IPAddress"];
                                    printerItem.Description = reader["Description"];
                                    resultList.Add(printerItem);
                                }
                            }
                        }
                        status = "Successful";
                        httpCode = HttpStatusCode.OK;
                    }
                    catch (Exception e)
                    {
                        status = e.Message;
                    }
                }
            }
            return Response(httpCode, status, resultList, null, null);
        }
        /// <summary>
        /// Renders the ZPL in data.LabelDefinition as a PNG without saving it. Every placeholder is
        /// replaced by TEST, the ZPL is posted to a URL built from the LabelaryUrl app setting, and
        /// the returned image bytes become the response body. The reply is built only from content,
        /// which stays null when the session is rejected or the image request fails.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/LabelPreview")]
        [HttpPost]
        public HttpResponseMessage LabelPreview([FromBody] LabelPreviewDefinition data)
        {
            ByteArrayContent content = null;
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                // Passing null as PrepareZPL's data argument works only because useExampleData is
                // true, which takes the branch that never reads data; includeCopies false keeps a
                // single copy.
                string zpl = PrepareZPL(data.LabelDefinition, null, false, true);
                // The setting is used as a composite format string, with data.Width filling {0}
                // and data.Height filling {1}.
                string url = string.Format(System.Configuration.ConfigurationManager.AppSettings["LabelaryUrl"], data.Width, data.Height);
                var zplBytes = System.Text.Encoding.UTF8.GetBytes(zpl);
                using (var client = new HttpClient())
                {
                    var request = new HttpRequestMessage(HttpMethod.Post, url);
                    request.Headers.Add("Accept", "image/png");
                    request.Content = new ByteArrayContent(zplBytes);
                    // Result blocks the request thread until the remote call completes, so the
                    // action runs synchronously.
                    var result = client.SendAsync(request).Result;
                    if (result.IsSuccessStatusCode)
                    {
                        // The image bytes are copied into a new ByteArrayContent before the
                        // HttpClient and its response are disposed at the end of the using block.
                        content = new ByteArrayContent(result.Content.ReadAsByteArrayAsync().Result);
                    }
                    else
                    {
                        if (result.StatusCode == HttpStatusCode.NotFound)
                        {
                            httpCode = HttpStatusCode.BadRequest;
                        }
                    }
                }
            }
            return Response(content);
        }

        /// <summary>
        /// Renders a stored label as a PNG using real values. It reads LabelZPL, Width and Height
        /// for data.LabelId, fills placeholders from data through PrepareZPL without repeating
        /// copies, and posts the result to the LabelaryUrl service. content stays null when the
        /// label is not found or the service does not answer with success.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/PrintPreview")]
        [HttpPost]
        public HttpResponseMessage PrintPreview([FromBody] PrintIndividual data)
        {
            ByteArrayContent content = null;
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                string zpl = "";
                // Width and height start at 3 and are overwritten by the stored label's values
                // when its row is found.
                double width = 3;
                double height = 3;
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        string readString = "Select LabelZPL, Width, Height FROM  MMLabel Where Id = $Id";

                        using (SQLiteCommand cmd = new SQLiteCommand(readString, sqConncection))
                        {
                            cmd.Parameters.AddWithValue("$Id", data.LabelId);
                            using (SQLiteDataReader reader = cmd.ExecuteReader())
                            {
                                // Only the first row is used; the break ends the loop after one
                                // pass, so the while acts as an if.
                                while (reader.Read())
                                {
                                    zpl = reader["LabelZPL"] as string;
                                    width = Convert.ToDouble(reader.GetValue(reader.GetOrdinal("Width")));
                                    height = Convert.ToDouble(reader.GetValue(reader.GetOrdinal("Height")));
                                    break;
                                }
                            }
                        }
                    }
                    catch (Exception)
                    {

                    }
                }
                // An empty zpl, caused by a missing row or by a read error caught above, skips the
                // remote call entirely.
                if(zpl.Length > 0)
                {
                    // includeCopies false keeps one copy even when data.Quantity is larger, so the
                    // preview shows a single label.
                    zpl = PrepareZPL(zpl, data, false, false);
                    var zplBytes = System.Text.Encoding.UTF8.GetBytes(zpl);
                    string url = string.Format(System.Configuration.ConfigurationManager.AppSettings["LabelaryUrl"], width, height);
                    using (var client = new HttpClient())
                    {
                        var request = new HttpRequestMessage(HttpMethod.Post, url);
                        request.Headers.Add("Accept", "image/png");
                        request.Content = new ByteArrayContent(zplBytes);
                        var result = client.SendAsync(request).Result;
                        if (result.IsSuccessStatusCode)
                        {
                            content = new ByteArrayContent(result.Content.ReadAsByteArrayAsync().Result);
                        }
                    }
                }
            }
            return Response(content);
        }
        /// <summary>
        /// Looks up the IP address of printer data.PrinterId, queries that printer's Zebra status
        /// and returns it as readable text. Any answer from the printer, ready or not, yields OK,
        /// so callers must tell readiness apart by the text. AddPrinter differs here: it uses
        /// Forbidden for a printer that is not ready.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/PrintStatus")]
        [HttpPost]
        public HttpResponseMessage GetPrinterStatus([FromBody] PrintIndividual data)
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if(connexiDef != null)
            {
                string ip = "";
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        string readString = "Select IPAddress FROM  MMPrinter Where Id = $Id";

                        using (SQLiteCommand cmd = new SQLiteCommand(readString, sqConncection))
                        {
                            cmd.Parameters.AddWithValue("$Id", data.PrinterId);
                            using (SQLiteDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    ip = reader["IPAddress"] as string;
                                    break;
                                }
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        // A database error puts its message in status. ip then stays empty, the
                        // printer step is skipped, and the reply is BadRequest with that message.
                        status = e.Message;
                    }
                }
                // An unknown printer id leaves ip empty, which skips the connection attempt and
                // returns BadRequest.
                if(ip.Length > 0)
                {
                    Connection printerConn = new TcpConnection(ip, 9100);
                    // If Open fails, status names the address problem and Connected stays false,
                    // so the reply stays BadRequest.
                    try { printerConn.Open(); } catch (ConnectionException) { status = "Invalid IP Address and/or Port"; }
                    if (printerConn.Connected)
                    {

                        try
                        {
                            Zebra.Sdk.Printer.PrinterStatus zebraStatus = ZebraPrinterFactory.GetInstance(printerConn).GetCurrentStatus();
                            if (zebraStatus.isReadyToPrint) { status = "Printer is Ready"; }
                            else
                            {
                                if (zebraStatus.isHeadCold) { status = "Printer Head is Cold"; }
                                else if (zebraStatus.isHeadOpen) { status = "Printer Head is Open"; }
                                else if (zebraStatus.isHeadTooHot) { status = "Printer Head is Too Hot"; }
                                else if (zebraStatus.isPaperOut) { status = "Printer is Out of Paper"; }
                                else if (zebraStatus.isPaused) { status = "Printer is Paused"; }
                                else if (zebraStatus.isReceiveBufferFull) { status = "Printer Queue is Full"; }
                                else if (zebraStatus.isRibbonOut) { status = "Printer Ribbon is Out"; }
                                else { status = "Printer Has an Unknown Error"; }
                            }
                            // OK is set for every state the printer reports, including the error
                            // texts chosen just above.
                            httpCode = HttpStatusCode.OK;
                        }
                        catch (ConnectionException) { status = "Error: Connection Error"; }
                        finally { printerConn?.Close(); }
                    }
                }
            }
            return Response(httpCode, status);
        }

        /// <summary>
        /// Prints one label. It reads the printer's IP for data.PrinterId and the label ZPL for
        /// data.LabelId over one connection, fills the ZPL with PrepareZPL using data's entities
        /// and quantity, and writes the bytes over TCP only when the printer reports ready. A
        /// reachable printer that is not ready gives Forbidden with an error text; a missing
        /// printer or label leaves BadRequest.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/PrintLabel")]
        [HttpPost]
        public HttpResponseMessage PrintLabel([FromBody] PrintIndividual data)
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                string ip = "";
                string zpl = "";
                using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                {
                    try
                    {
                        sqConncection.Open();
                        string readString = "Select IPAddress FROM  MMPrinter Where Id = $Id";
                        
                        using (SQLiteCommand cmd = new SQLiteCommand(readString, sqConncection))
                        {
                            cmd.Parameters.AddWithValue("$Id", data.PrinterId);
                            using (SQLiteDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    ip = reader["IPAddress"] as string;
                                    break;
                                }
                            }
                        }
                        // The same connection serves the second lookup; the first reader has
                        // already been disposed, and only the SQL text is swapped.
                        readString = "Select LabelZPL FROM  MMLabel Where Id = $Id";
                        using (SQLiteCommand cmd = new SQLiteCommand(readString, sqConncection))
                        {
                            cmd.Parameters.AddWithValue("$Id", data.LabelId);
                            using (SQLiteDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    zpl = reader["LabelZPL"] as string;
                                    break;
                                }
                                reader.Close();
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        status = e.Message;
                    }
                }
                if(zpl.Length > 0)
                {
                    // The default arguments apply here, so includeCopies is true: a Quantity of 3
                    // makes one ZPL string holding the label three times, sent in a single write.
                    zpl = PrepareZPL(zpl, data);
                }
                // Both a printer address and label text are required; without either, nothing is
                // sent and the reply keeps its earlier status.
                if (ip.Length > 0 && zpl.Length > 0)
                {
                    Connection printerConn = new TcpConnection(ip, 9100);
                    try { printerConn.Open(); } catch (ConnectionException) { status = "Invalid Address and/or Port"; }
                    if (printerConn.Connected)
                    {

                        try
                        {
                            Zebra.Sdk.Printer.PrinterStatus zebraStatus = ZebraPrinterFactory.GetInstance(printerConn).GetCurrentStatus();
                            // The status is queried before writing so that a label is only sent to
                            // a printer that reports ready. The write goes over the same open
                            // connection.
                            if (zebraStatus.isReadyToPrint)
                            {
                                byte[] zplData = Encoding.UTF8.GetBytes(zpl);
                                printerConn.Write(zplData);
                                status = "Submitted Successfully";
                                httpCode = HttpStatusCode.OK;
                            }
                            else
                            {
                                // The conditional chain tests the flags in the same order as
                                // AddPrinter but with different wording, and gives "Unknown" when
                                // none of them is set.
                                status = zebraStatus.isHeadCold ? "Error: Printer head is cold" :
                                         zebraStatus.isHeadOpen ? "Error: Printer head is open" :
                                         zebraStatus.isHeadTooHot ? "Error: Printer head is too hot" :
                                         zebraStatus.isPaperOut ? "Error: Printer is out of paper" :
                                         zebraStatus.isPaused ? "Error: Printer is paused" :
                                         zebraStatus.isReceiveBufferFull ? "Error: Printer receive buffer is full" :
                                         zebraStatus.isRibbonOut ? "Error: Printer ribbon is out" :
                                         "Unknown";
                                httpCode = HttpStatusCode.Forbidden;
                            }
                        }
                        catch (ConnectionException) { status = "Could Not Connect to Printer"; }
                        finally { printerConn?.Close(); }
                    }
                }
            }
            return Response(httpCode, status);
        }
        /// <summary>
        /// Prints a batch. For each entry in data.Labels it repeats PrintLabel's lookup, fill and
        /// send steps, each with its own SQLite and printer connection, and it keeps going after a
        /// failure. The reply is the first failing entry's response if any entry failed, otherwise
        /// the last entry's result. An empty Labels list returns httpCode and status as
        /// SetupSession left them.
        /// </summary>
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Print/PrintLabels")]
        [HttpPost]
        public HttpResponseMessage PrintLabels([FromBody] PrintLabels data)
        {
            string status = "Failure";
            HttpStatusCode httpCode = HttpStatusCode.BadRequest;
            // firstFailure is set from the first entry that does not end OK and is never
            // overwritten, so later failures are not reported.
            HttpResponseMessage firstFailure = null;
            MMConnectionDefinition connexiDef = SetupSession(ref httpCode, ref status);
            if (connexiDef != null)
            {
                string ip = "";
                string zpl = "";
                foreach(var label in data.Labels)
                {
                    // Resetting both values for each entry stops the previous entry's success from
                    // carrying into this one.
                    status = "Failure";
                    httpCode = HttpStatusCode.BadRequest;
                    using (SQLiteConnection sqConncection = new SQLiteConnection(GetDBConnectionString()))
                    {
                        try
                        {
                            sqConncection.Open();
                            string readString = "Select IPAddress FROM  MMPrinter Where Id = $Id";
                            using (SQLiteCommand cmd = new SQLiteCommand(readString, sqConncection))
                            {
                                cmd.Parameters.AddWithValue("$Id", label.PrinterId);
                                using (SQLiteDataReader reader = cmd.ExecuteReader())
                                {
                                    // ip is cleared before reading so that a printer id with no
                                    // row leaves it empty instead of holding the previous entry's
                                    // address.
                                    ip = "";
                                    while (reader.Read())
                                    {
                                        ip = reader["IPAddress"] as string;
                                        break;
                                    }
                                }
                            }
                            readString = "Select LabelZPL FROM  MMLabel Where Id = $Id";
                            using (SQLiteCommand cmd = new SQLiteCommand(readString, sqConncection))
                            {
                                cmd.Parameters.AddWithValue("$Id", label.LabelId);
                                using (SQLiteDataReader reader = cmd.ExecuteReader())
                                {
                                    // zpl is cleared for the same reason, so a missing label does
                                    // not reprint the previous entry's ZPL.
                                    zpl = "";
                                    while (reader.Read())
                                    {
                                        zpl = reader["LabelZPL"] as string;
                                        break;
                                    }
                                }
                            }
                        }
                        catch (Exception e)
                        {
                            status = e.Message;
                        }
                    }
                    if(zpl.Length > 0)
                    {
                        // Each entry's own entities and quantity are applied separately, with
                        // copies included.
                        zpl = PrepareZPL(zpl, label);
                    }
                    if (ip.Length > 0 && zpl.Length > 0)
                    {
                        Connection printerConn = new TcpConnection(ip, 9100);
                        try { printerConn.Open(); } catch (ConnectionException) { status = "Invalid IP Address and/or Port"; }
                        if (printerConn.Connected)
                        {

                            try
                            {
                                Zebra.Sdk.Printer.PrinterStatus zebraStatus = ZebraPrinterFactory.GetInstance(printerConn).GetCurrentStatus();
                                if (zebraStatus.isReadyToPrint)
                                {
                                    byte[] zplData = Encoding.UTF8.GetBytes(zpl);
                                    printerConn.Write(zplData);
                                    status = "Submitted Successfully";
                                    httpCode = HttpStatusCode.OK;

                                }
                                else
                                {
                                    if (zebraStatus.isHeadCold) { status = "Printer Head is Cold"; }
                                    else if (zebraStatus.isHeadOpen) { status = "Printer Head is Open"; }
                                    else if (zebraStatus.isHeadTooHot) { status = "Printer Head is Too Hot"; }
                                    else if (zebraStatus.isPaperOut) { status = "Printer is Out of Paper"; }
                                    else if (zebraStatus.isPaused) { status = "Printer is Paused"; }
                                    else if (zebraStatus.isReceiveBufferFull) { status = "Printer Queue is Full"; }
                                    else if (zebraStatus.isRibbonOut) { status = "Printer Ribbon is Out"; }
                                    else { status = "Printer Has an Unknown Error"; }
                                    httpCode = HttpStatusCode.Forbidden;
                                }
                               
                            }
                            catch (ConnectionException) { status = "Could Not Connect to Printer"; }
                            finally { printerConn?.Close(); }
                        }
                    }
                    // Example: entries A, B and C, where A prints, B finds its printer paused and
                    // C prints. B's Forbidden response is stored here and returned at the end even
                    // though C succeeded.
                    if (httpCode != HttpStatusCode.OK && firstFailure == null) { firstFailure = Response(httpCode, status); }
                }
            }
            // When no entry failed, this is the last entry's outcome: OK with "Submitted
            // Successfully".
            return firstFailure ?? Response(httpCode, status);
        }


        /// <summary>
        /// Turns stored label ZPL into the text to render or print. Placeholders are found in the
        /// original text. With useExampleData, each one becomes TEST. Otherwise matching entity
        /// values replace their placeholders, the sections FindSection locates for the selected
        /// placeholders are cut out, and with includeCopies the whole text is repeated Quantity
        /// times. data must be non-null whenever useExampleData is false.
        /// </summary>
        private string PrepareZPL(string labelZPL, PrintIndividual data, bool includeCopies = true, bool useExampleData = false)
        {
            // A placeholder is two underscores, one or more capital letters, an optional dot
            // followed by letters or digits, then two underscores, as in __ITEM__ or
            // __ITEM.Code__. Each match records its text and its position in labelZPL; FindSection
            // later uses those positions against the unmodified string.
            var placeholderMatches = Regex.Matches(labelZPL, "__[A-Z]+(\\.[A-Za-z0-9]+)?__").Cast<Match>()
                .Select(p => new PlaceholderMatch { Placeholder = p.Value, Index = p.Index }).ToList();
            StringBuilder output = new StringBuilder(labelZPL);
            if (useExampleData)
            {
                
                foreach(var pMatch in placeholderMatches)
                {
                    // StringBuilder.Replace swaps every occurrence. A placeholder that appears
                    // twice is fully handled at its first match, and the second match finds
                    // nothing left to replace.
                    output = output.Replace(pMatch.Placeholder, "TEST");
                }
            }
            else
            {
                foreach (var entity in data.Entities)
                {
                    // The double negative means some placeholder equals entity.EntityType exactly;
                    // only then is every occurrence of that text replaced by entity.EntityId. An
                    // entity whose type matches no placeholder changes nothing.
                    if (!placeholderMatches.All(p => p.Placeholder != entity.EntityType))
                    {
                        output = output.Replace(entity.EntityType, entity.EntityId);
                    }
                }
                var removeValues = placeholderMatches.Where(p => data.Entities.All(k => k.EntityId != p.Placeholder)).Select(p => FindSection(labelZPL, p)).Where(p => !string.IsNullOrEmpty(p)).ToList();

                // Each section's text is removed from the builder wherever it occurs. The sections
                // were cut from the original labelZPL, so a section whose text was already altered
                // by a substitution above no longer matches and stays in place.
                foreach (var remVal in removeValues.ToList())
                {
                    output = output.Replace(remVal, "");
                }
                // The copies are the finished single-label text joined end to end. result1 is a
                // snapshot taken before the loop, so with Quantity 3 the loop runs for i = 1 and 2
                // and the output holds three identical labels instead of doubling each time. A
                // Quantity of 0 or 1 leaves one copy.
                if (data.Quantity > 1 && includeCopies)
                {

                    string result1 = output.ToString();
                    for (int i = 1; i < data.Quantity; i++)
                    {
                        output = output.Append(result1);
                    }
                }
            }
            return output.ToString();
        }

        /// <summary>
        /// Returns the stretch of ZPL that holds a placeholder's field: from the ^BY that starts a
        /// barcode field, or from the ^FD before the placeholder for any other field, through the
        /// end of the next ^FS. For "^FO10,10^FD__X__^FS" the placeholder is at 11, ^FD at 8 and
        /// ^FS at 16, so the end is 19 and the result is "^FD__X__^FS". It expects a ^FD before the
        /// placeholder and a ^FS after it.
        /// </summary>
        private string FindSection(string zpl, PlaceholderMatch placeholderMatch)
        {
            int sectionStart;
            int sectionEnd;
            
            if (isBarcodePlaceholder(zpl, placeholderMatch))
            {
                // LastIndexOf searches backward from the placeholder's position, so the nearest
                // preceding ^BY is taken.
                sectionStart = zpl.LastIndexOf("^BY", placeholderMatch.Index);
                // Adding 3 moves the end past the three characters of ^FS, so the separator is
                // part of the section.
                sectionEnd = zpl.IndexOf("^FS", placeholderMatch.Index) + 3;
            }
            else
            {
                sectionStart = zpl.LastIndexOf("^FD", placeholderMatch.Index);
                sectionEnd = zpl.IndexOf("^FS", placeholderMatch.Index) + 3;
            }
            return zpl.Substring(sectionStart,sectionEnd-sectionStart);
        }
        /// <summary>
        /// Reports whether the placeholder belongs to a ^BC (Code 128) barcode field whose command
        /// is immediately preceded by the ^BY barcode-defaults command. For
        /// "^BY2^BCN,50^FD__X__^FS" the ^FD is at 11, the tag before it starts at 4 and reads ^BC,
        /// and the tag before that starts at 0 and reads ^BY, so the result is true. A ^FO between
        /// ^BY and ^BC makes it false.
        /// </summary>
        private bool isBarcodePlaceholder(string zpl, PlaceholderMatch placeholderMatch)
        {
            // With no ^FD before the placeholder this is -1; FindPreviousTag turns -1 into -1, and
            // the method answers false.
            int sectionStart = zpl.LastIndexOf("^FD", placeholderMatch.Index);
            int labelTypeStart = FindPreviousTag(zpl,sectionStart);
            // Only the three characters at the tag start are compared, so parameters after the
            // command name, as in ^BCN,50, do not affect the test.
            if(labelTypeStart == -1 || zpl.Substring(labelTypeStart,3) != "^BC"){
                return false;
            }
            labelTypeStart = FindPreviousTag(zpl,labelTypeStart);
            return labelTypeStart != -1 && zpl.Substring(labelTypeStart,3) == "^BY";
        }

        /// <summary>
        /// Returns the index of the nearest caret before tagStart, which in ZPL marks the start of
        /// the previous command, or -1 when there is none. A position of 0 or less, or one past the
        /// last character, also gives -1, so a not-found index from an earlier search can be passed
        /// straight in.
        /// </summary>
        private int FindPreviousTag(string zpl, int tagStart)
        {
            if(tagStart <= 0 || tagStart > zpl.Length-1)
            {
                return -1;
            }
            // Starting the backward search at tagStart - 1 skips the current tag's own caret; for
            // tagStart 11 in "^BY2^BCN,50^FD" it finds the caret at 4.
            return zpl.LastIndexOf("^",tagStart-1);
        }
        /// <summary>
        /// Pairs a placeholder's text with where it was found in the original label ZPL, so its
        /// field can still be located after the builder text has changed.
        /// </summary>
        private class PlaceholderMatch
        {
            /// <summary>
            /// Index counts from the start of labelZPL as passed to PrepareZPL, not from the
            /// StringBuilder being edited.
            /// </summary>
            public int Index { get; set; }
            public string Placeholder { get; set; }
        }
    }
}
