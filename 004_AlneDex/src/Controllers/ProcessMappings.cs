/*
 * Holds static, read-only lookup tables that map a display or request field name to a
 * ProcessTableColDef, whose first argument is the column or POST field name and whose optional
 * flags follow the order in the class summary. Each table is built once, when the class is first
 * used, and every caller shares it. The initializers call Add, so a duplicate key within one table
 * throws during type initialization and makes the whole class unusable. Lookups use the default
 * case-sensitive string comparer, so keys must match exactly, including spaces and punctuation.
 * Readonly fixes only the reference, so any change to an entry is seen by all callers.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.Http;
using Newtonsoft.Json;
using AlneDex.Models;
using System.Linq.Expressions;
using System.Reflection;
using System.Net.Mail;
using System.Xml.XPath;
using System.Collections;
using static System.Runtime.CompilerServices.RuntimeHelpers;
using System.Data.SqlClient;
using System.ServiceModel.Activation;
using System.Data.SQLite;
using DordeDex;
using static DordeDex.SqliteData;

namespace AlneDex.Controllers
{
    #region ProcessMappings
    /// <summary>
    /// Dictionaries of input and output conversions for API processes
    /// Each Dictionary entry has the form:
    ///   API parameter name, (POST JSON field name, Required? [if so, throw error if POST field absent], Output Named Parameter? [true = "Name=value" combo], FieldIsDate, MaxFieldLength)
    /// Field names are text, ready to print.  Size as shown on the webpage input forms. MapSpec will format design size to MIDesigner constraints.
    /// </summary>
    public static class ProcessMappings
    {
        #region MIMOH -    MO delete:    Mfg. Order No
        /// <summary>
        /// Every entry here passes true for both of the first two flags, and only the order number
        /// entry adds a third true flag. The keys are the punctuated display labels, so a lookup
        /// must use "Mfg. Order No." with its trailing period; "Mfg. Order No" will not match. The
        /// assembly entries are kept so that a delete can be reported per field, as their inline
        /// comments say. Removing them would change that reporting, not the delete key itself.
        /// </summary>
        public static readonly Dictionary<string, ProcessTableColDef> MIMOH = new Dictionary<string, ProcessTableColDef>()
        {
            {"Assembly No.", new DordeDex.ProcessTableColDef("bomItem", true, true)},      // on webpage "BomItem"; Not needed, but helps us to return 207 - rather than 200 or 404
            {"Assembly Revision", new DordeDex.ProcessTableColDef("bomRev", true, true)},  // on webpage "BomRev"; Not needed, but helps us to return 207 - rather than 200 or 404
            {"Mfg. Order No.", new DordeDex.ProcessTableColDef("mohId", true, false, true)},    // on webpage "MohId"
        }; // End Dictionary
        #endregion MIMOH

        #region MIPOH -    PO inquiry/view
        // This one used only for a webpage "View POs"
        public static readonly Dictionary<string, ProcessTableColDef> MIPOH = new Dictionary<string, ProcessTableColDef>()
        {
            {"A/P Batch No.", new DordeDex.ProcessTableColDef("apBatch")},
            {"A/P Entry No.", new DordeDex.ProcessTableColDef("apEntry")},
            {"Bill to Location", new DordeDex.ProcessTableColDef("bLocId")},
            {"Buyer", new DordeDex.ProcessTableColDef("buyer")},
            {"Class Type - supplier", new DordeDex.ProcessTableColDef("classAxis")},
            {"Close Date", new DordeDex.ProcessTableColDef("closeDt")},
            {"Contact", new DordeDex.ProcessTableColDef("contact")},
            {"Date Match", new DordeDex.ProcessTableColDef("dateMatch")},
            {"Expedited Date", new DordeDex.ProcessTableColDef("expDt")},
            {"FOB", new DordeDex.ProcessTableColDef("fob")},
            {"Freight", new DordeDex.ProcessTableColDef("freight")},
            {"Home Currency", new DordeDex.ProcessTableColDef("homeCur")},
            {"Invoice Distribution Account", new DordeDex.ProcessTableColDef("acctId")},
            {"Invoice Distribution Code", new DordeDex.ProcessTableColDef("distId")},
            {"Invoiced", new DordeDex.ProcessTableColDef("invoiced")},
            {"Invoiced Amount", new DordeDex.ProcessTableColDef("totInvoiced")},
            {"Job No.", new DordeDex.ProcessTableColDef("jobId")},
            {"Last Maintained", new DordeDex.ProcessTableColDef("maintDt")},
            {"Name", new DordeDex.ProcessTableColDef("name")},
            {"Opened By", new DordeDex.ProcessTableColDef("poUser")},
            {"Order Date", new DordeDex.ProcessTableColDef("ordDt")},
            {"PO No.", new DordeDex.ProcessTableColDef("pohId", true)},
            {"PO Revision", new DordeDex.ProcessTableColDef("pohRev")},
            {"Print Status", new DordeDex.ProcessTableColDef("prntStatus")},
            {"Printed Date", new DordeDex.ProcessTableColDef("prntDt")},
            {"Rate", new DordeDex.ProcessTableColDef("rate")},
            {"Rate Date", new DordeDex.ProcessTableColDef("rateDt")},
            {"Rate Operator", new DordeDex.ProcessTableColDef("rateOp")},
            {"Rate Type", new DordeDex.ProcessTableColDef("rateType")},
            {"Received Amount", new DordeDex.ProcessTableColDef("totReceived")},
            {"Ship Location", new DordeDex.ProcessTableColDef("locId")},
            {"Ship Via", new DordeDex.ProcessTableColDef("shpVia")},
            {"Source Currency", new DordeDex.ProcessTableColDef("srcCur")},
            {"Spread", new DordeDex.ProcessTableColDef("spread")},
            {"Status", new DordeDex.ProcessTableColDef("poStatus")},
            {"Supplier Invoice No.", new DordeDex.ProcessTableColDef("idInvc")},
            {"Supplier No.", new DordeDex.ProcessTableColDef("suplId", true)},
            {"Tax Amount (manual)", new DordeDex.ProcessTableColDef("taxAmt")},
            {"Tax Amount 1", new DordeDex.ProcessTableColDef("taxAmt1")},
            {"Tax Amount 2", new DordeDex.ProcessTableColDef("taxAmt2")},
            {"Tax Amount 3", new DordeDex.ProcessTableColDef("taxAmt3")},
            {"Tax Amount 4", new DordeDex.ProcessTableColDef("taxAmt4")},
            {"Tax Amount 5", new DordeDex.ProcessTableColDef("taxAmt5")},
            {"Tax Authority 1", new DordeDex.ProcessTableColDef("taxCode1")},
            {"Tax Authority 2", new DordeDex.ProcessTableColDef("taxCode2")},
            {"Tax Authority 3", new DordeDex.ProcessTableColDef("taxCode3")},
            {"Tax Authority 4", new DordeDex.ProcessTableColDef("taxCode4")},
            {"Tax Authority 5", new DordeDex.ProcessTableColDef("taxCode5")},
            {"Tax Base 1", new DordeDex.ProcessTableColDef("taxBase1")},
            {"Tax Base 2", new DordeDex.ProcessTableColDef("taxBase2")},
            {"Tax Base 3", new DordeDex.ProcessTableColDef("taxBase3")},
            {"Tax Base 4", new DordeDex.ProcessTableColDef("taxBase4")},
            {"Tax Base 5", new DordeDex.ProcessTableColDef("taxBase5")},
            {"Tax Class 1", new DordeDex.ProcessTableColDef("taxClass1")},
            {"Tax Class 2", new DordeDex.ProcessTableColDef("taxClass2")},
            {"Tax Class 3", new DordeDex.ProcessTableColDef("taxClass3")},
            {"Tax Class 4", new DordeDex.ProcessTableColDef("taxClass4")},
            {"Tax Class 5", new DordeDex.ProcessTableColDef("taxClass5")},
            {"Tax Group", new DordeDex.ProcessTableColDef("taxGrp")},
            {"Tax Included 1", new DordeDex.ProcessTableColDef("taxIncl1")},
            {"Tax Included 2", new DordeDex.ProcessTableColDef("taxIncl2")},
            {"Tax Included 3", new DordeDex.ProcessTableColDef("taxIncl3")},
            {"Tax Included 4", new DordeDex.ProcessTableColDef("taxIncl4")},
            {"Tax Included 5", new DordeDex.ProcessTableColDef("taxIncl5")},
            {"Terms", new DordeDex.ProcessTableColDef("terms")},
            {"Total Additional Cost Tax(Hom)", new DordeDex.ProcessTableColDef("totAddTax")},
            {"Total Additional Cost(Hom)", new DordeDex.ProcessTableColDef("totAddCost")},
            {"Total Amount", new DordeDex.ProcessTableColDef("totOrdered")},
            {"Total Tax", new DordeDex.ProcessTableColDef("totTaxAmt")},
            {"Trans Type - purchase", new DordeDex.ProcessTableColDef("tType")},
        }; // End Dictionary
        #endregion MIPOH

        #region MIXMOPC -  MO Operation Complete webpage/API
        // This one used only for a webpage "Manufacturing Order Complete"
        public static readonly Dictionary<string, ProcessTableColDef> MIXMOPC = new Dictionary<string, ProcessTableColDef>()
        {
            // webpage
            {"Date", new DordeDex.ProcessTableColDef("date", true)},
            {"Mode", new DordeDex.ProcessTableColDef("mode", true)},
            //api
            {"DBMode", new DordeDex.ProcessTableColDef("dbMode", true)},
            {"ProcessType", new DordeDex.ProcessTableColDef("type", true)},
            {"ManufacturingOrderID", new DordeDex.ProcessTableColDef("mohId", true)},
            {"DetailId", new DordeDex.ProcessTableColDef("momdId", true)},
            {"OpCode", new DordeDex.ProcessTableColDef("opCode", true)},
            {"Quantity", new DordeDex.ProcessTableColDef("qty", true)},
            {"RunTime", new DordeDex.ProcessTableColDef("runTime", true)},
            {"Override", new DordeDex.ProcessTableColDef("ovride", true)},
            {"Comment", new DordeDex.ProcessTableColDef("comment", true)},
            {"InverseDirection", new DordeDex.ProcessTableColDef("inverseDir", true)},
            {"UseAlternateItems", new DordeDex.ProcessTableColDef("useAltItems", true)},
            {"Queue", new DordeDex.ProcessTableColDef("queue", true)},
            {"ItemNumber", new DordeDex.ProcessTableColDef("itemId", true)},
            {"BinID", new DordeDex.ProcessTableColDef("binId", true)},
            {"WOID", new DordeDex.ProcessTableColDef("wohId", true)},
            {"PONumber", new DordeDex.ProcessTableColDef("pohId", true)},
            {"PORevision", new DordeDex.ProcessTableColDef("pohRev", true)},
            {"IncludeChildren", new DordeDex.ProcessTableColDef("inclChild", true)},
            {"IncludeSubAssemblies", new DordeDex.ProcessTableColDef("inclSubAssy", true)},
            {"BOLType", new DordeDex.ProcessTableColDef("bolType", true)},
            {"SalesItemID", new DordeDex.ProcessTableColDef("xvarICId", true)},
            {"SalesLocationID", new DordeDex.ProcessTableColDef("xvarICLoc", true)},
        }; // End Dictionary
        #endregion MIXMOPC

        #region MIXWOPC -  WO Operation Complete webpage/API
        /// <summary>
        /// Shares the webpage keys Date and Mode, and the API keys DBMode, ProcessType, Quantity,
        /// Override, Comment, UseAlternateItems and BinID, with MIXMOPC, and maps them to the same
        /// column names. Shared handling code can therefore read them the same way. The same column
        /// is not always reached by the same key: itemId comes from "ItemID" here but from
        /// "ItemNumber" in MIXMOPC, and xvarICId comes from "XvarItemID" here but from
        /// "SalesItemID" there. Callers must use the key of the table they hold. Every entry passes
        /// true as its required flag.
        /// </summary>
        public static readonly Dictionary<string, ProcessTableColDef> MIXWOPC = new Dictionary<string, ProcessTableColDef>()
        {
            // webpage
            {"Date", new DordeDex.ProcessTableColDef("date", true)},
            {"Mode", new DordeDex.ProcessTableColDef("mode", true)},
            //api
            {"DBMode", new DordeDex.ProcessTableColDef("dbMode", true)},
            {"ProcessType", new DordeDex.ProcessTableColDef("type", true)},
            {"LocationID", new DordeDex.ProcessTableColDef("locId", true)},
            {"BinID", new DordeDex.ProcessTableColDef("binId", true)},
            {"JobID", new DordeDex.ProcessTableColDef("jobId", true)},
            {"Quantity", new DordeDex.ProcessTableColDef("qty", true)},
            {"Override", new DordeDex.ProcessTableColDef("ovride", true)},
            {"Comment", new DordeDex.ProcessTableColDef("comment", true)},
            {"UseAlternateItems", new DordeDex.ProcessTableColDef("useAltItems", true)},
            {"WorkOrderID", new DordeDex.ProcessTableColDef("wohId", true)},
            {"WorkOrderDetailID", new DordeDex.ProcessTableColDef("wodId", true)},
            {"LineNumber", new DordeDex.ProcessTableColDef("lineNbr", true)},
            {"XvarItemID", new DordeDex.ProcessTableColDef("xvarICId", true)},
            {"XvarItemLocation", new DordeDex.ProcessTableColDef("xvarICLoc", true)},
            {"ItemID", new DordeDex.ProcessTableColDef("itemId", true)},
        }; // End Dictionary
        #endregion MIXWOPC

        #region MIXCHK -  Non-Bin Material Inventory Check webpage/API
        /// <summary>
        /// The first six entries repeat the required Date, Mode, DBMode, ProcessType, ItemNumber
        /// and LocationID keys with the same column names as the operation-complete tables. The
        /// three x-prefixed entries are the only ones in any table here that pass false explicitly.
        /// That makes them the optional fields of this check: a request that omits them still
        /// passes the required-field test.
        /// </summary>
        public static readonly Dictionary<string, ProcessTableColDef> MIXCHK = new Dictionary<string, ProcessTableColDef>()
        {
            // webpage
            {"Date", new DordeDex.ProcessTableColDef("date", true)},
            {"Mode", new DordeDex.ProcessTableColDef("mode", true)},
            //api
            {"DBMode", new DordeDex.ProcessTableColDef("dbMode", true)},
            {"ProcessType", new DordeDex.ProcessTableColDef("type", true)},
            {"ItemNumber", new DordeDex.ProcessTableColDef("itemId", true)},
            {"LocationID", new DordeDex.ProcessTableColDef("locId", true)},
            {"xPurchaseOrderID", new DordeDex.ProcessTableColDef("xvarPOId", false)},
            {"xXol", new DordeDex.ProcessTableColDef("xvarXol", false)},
            {"xDetail", new DordeDex.ProcessTableColDef("xvarXDtl", false)},
        };
        #endregion MIXCHK

        #region MIJOBH -  Job Master
        /// <summary>
        /// Unlike the other tables, the keys are the column names themselves, so looking up "jobId"
        /// returns a definition whose column is also "jobId". All three flags are spelled out for
        /// every entry. jobId is the only required one and carries the same flag pattern as the
        /// order number in MIMOH (required, not named, third flag true). jobName, status and
        /// docPath are optional and marked for named output, so each is written as a name=value
        /// pair.
        /// </summary>
        public static readonly Dictionary<string, ProcessTableColDef> MIJOBH = new Dictionary<string, ProcessTableColDef>()
        {
            {"jobId", new DordeDex.ProcessTableColDef("jobId", true, false, true)},
            {"jobName", new DordeDex.ProcessTableColDef("jobName", false, true, false)},
            {"status", new DordeDex.ProcessTableColDef("status", false, true, false)},
            {"docPath", new DordeDex.ProcessTableColDef("docPath", false, true, false)},
        }; // End Dictionary
        #endregion MIJOBH

    }  // End class

    #endregion ProcessMappings

}  // End namespace
