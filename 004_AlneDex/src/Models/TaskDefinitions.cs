/*
 * Newtonsoft.Json fills these request bodies by matching the names in each JsonProperty attribute,
 * so renaming a C# member leaves the JSON contract unchanged but editing a JsonProperty string
 * changes it. Each work order request is split into two classes. A base class holds the order id,
 * line, quantity and reverse flag, and a derived class adds the transaction date, comment and
 * serial/lot list: ReserveWOTD and TranferWOTD share ReserveWOBaseTD, CompleteWOTD extends
 * CompleteWOBaseTD, and AllocateWOTD extends AllocateWOBaseTD. The serial/lot classes use the same
 * JSON names TranDt, UserID, Entry and Detail for their log members, so one JSON log block fits
 * SLTListDefintion and SLTAssignDefintion alike.
 */
using IxviLor.ClientGlobals;
using IxviLor.Globals;
using DordeDex;
using AlneDex.Models.Query;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Dynamic;
using System.Linq;
using System.Net.Http.Headers;
using System.Web;

/* Contains various RF related task definition classes */

namespace AlneDex.Models
{
    /// <summary>
    /// This class is not a RF related task definition, used by CompleteWOComplexAction
    /// and ReverseWOComplexAction
    /// </summary>
    public class CompleteBaseTransactionDefinition
    {
        /// <summary>
        /// RequiredAttribute only rejects null or empty strings, so it guards WoID and
        /// OperationName; the value-type members WoLine, Quantity and RuntimeMinutes hold 0 when
        /// the JSON omits them and still pass it.
        /// </summary>
        [Required]
        [JsonProperty("woID")]
        public string WoID { get; set; }
        [Required]
        [JsonProperty("woLine")]
        public int WoLine { get; set; }
        [Required]
        [JsonProperty("operationName")]
        public string OperationName { get; set; }
        [Required]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }
        [Required]
        [JsonProperty("runtimeMinutes")]
        public decimal RuntimeMinutes { get; set; }
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }
        /// <summary>
        /// Reverse and ReverseTime are separate flags, each false when absent from the JSON.
        /// </summary>
        [JsonProperty ("reverse")]
        public bool Reverse { get; set; }
        [JsonProperty("reverseTime")]
        public bool ReverseTime { get; set; }
    }

    public class SLTAssignDefintion
    {
        /// <summary>
        /// These are public fields rather than properties, which Newtonsoft.Json binds in the same
        /// way; the C# names carry a Log prefix that the JSON names do not.
        /// </summary>
        [JsonProperty("TranDt")]
        public string LogTranDt;
        [JsonProperty("UserID")]
        public string LogUserID;
        [JsonProperty("Entry")]
        public int LogEntry;
        [JsonProperty("Detail")]
        public int LogDetail;
        [JsonProperty("ParentLotID")]
        public string ParentLotID;
        /// <summary>
        /// Each element of the MISLPRC array becomes an ExpandoObject whose member names are the
        /// JSON object's property names, so no fixed shape is enforced on these entries.
        /// </summary>
        [JsonProperty("MISLPRC")]
        public List<ExpandoObject> SLProcList;
    }

    /// <summary>
    /// Field initializers leave the log members at null and 0 when the JSON omits them, the state
    /// the comments below treat as no log info given; Filter and QueryOptions stay null if absent.
    /// </summary>
    public class SLTListDefintion
    {
        /// <summary>
        /// Optional
        /// </summary>
        [JsonProperty("assignMode")]
        public SLTQueryMode assignMode;
        /// <summary>
        /// If no log info is completed a new LogInfo is automatically created and returned with the data.
        /// </summary>
        [JsonProperty("TranDt")]
        public string logTranDt = null;
        /// <summary>
        /// If no log info is completed a new LogInfo is automatically created and returned with the data.
        /// </summary>
        [JsonProperty("UserID")]
        public string logUserID = null;
        /// <summary>
        /// If no log info is completed a new LogInfo is automatically created and returned with the data.
        /// </summary>
        [JsonProperty("Entry")]
        public int logEntry = 0;
        /// <summary>
        /// If no log info is completed a new LogInfo is automatically created and returned with the data.
        /// </summary>
        [JsonProperty("Detail")]
        public int logDetail = 0;
        /// <summary>
        /// Required filters to get the search the query tables.
        /// </summary>
        [JsonProperty("Filter")]
        public List<SubQuery> Filter;
        /// <summary>
        /// Required filters to get the search the query tables.
        /// </summary>
        [JsonProperty("QueryOptions")]
        public QueryOptions QueryOptions { get; set; }
    }

    /// <summary>
    /// tranDate is a plain string, so its format is not checked when the JSON is read, and trnQty
    /// is a whole number, unlike the decimal quantities of the work order classes.
    /// </summary>
    public class SLTPreassignDefinition
    {
        /// <summary>
        /// Optional
        /// </summary>
        [JsonProperty("assignMode")]
        public SLTQueryMode assignMode;
        [JsonProperty("locId")]
        public string locId;
        [JsonProperty("binId")]
        public string binId;
        [JsonProperty("itemId")]
        public string itemId;
        [JsonProperty("tranDate")]
        public string tranDate;
        /// <summary>
        /// The JSON name is "type", not "tranType".
        /// </summary>
        [JsonProperty("type")]
        public gSLTransTypes tranType;
        [JsonProperty("jobId")]
        public string jobId;
        [JsonProperty("trnQty")]
        public int trnQty;
        /// <summary>
        /// Required filters to get the search the query tables.
        /// </summary>
        [JsonProperty("Filter")]
        public List<SubQuery> Filter;
        /// <summary>
        /// Required filters to get the search the query tables.
        /// </summary>
        [JsonProperty("QueryOptions")]
        public QueryOptions QueryOptions { get; set; }
    }

    /// <summary>
    /// No member is marked Required, so any of them may be missing from the request.
    /// </summary>
    public class SLTCreateDefinition
    {
        [JsonProperty("itemId")]
        public string itemId;
        [JsonProperty("trnQty")]
        public int trnQty;
        [JsonProperty("LotID")]
        public string lotId;
        /// <summary>
        /// ExpireDate is a non-nullable DateTime field, so when expireDate is absent it holds
        /// DateTime.MinValue rather than null.
        /// </summary>
        [JsonProperty("expireDate")]
        public DateTime ExpireDate;
        /// <summary>
        /// MaxLength(60) limits length only; a null or missing description passes it.
        /// </summary>
        [MaxLength(60)]
        [JsonProperty("description")]
        public string Description { get; set; }
        /// <summary>
        /// Values typed dynamic get whatever Newtonsoft.Json produces for an untyped target: JSON 5
        /// arrives as a long, text as a string, and nested objects or arrays as JObject or JArray,
        /// so callers must convert before use.
        /// </summary>
        [JsonProperty("customFields")]
        public Dictionary<string, dynamic> CustomFields { get; set; }
    }

    /// <summary>
    /// This class is not a RF related task definition, used by ReserveWOComplexAction
    /// Do not remove.  Inherits from this class.
    /// </summary>
    public class ReserveWOBaseTD
    {
        [Required]
        [JsonProperty("woID")]
        public string WoID { get; set; }
        [Required]
        [JsonProperty("woLine")]
        public int WoLine { get; set; }
        [Required]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }
        /// <summary>
        /// Reverse is Required, but as a bool it is always present after binding, false when
        /// omitted.
        /// </summary>
        [Required]
        [JsonProperty("reverse")]
        public bool Reverse { get; set; }
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }
        /// <summary>
        /// BinNo is optional and capped at 24 characters.
        /// </summary>
        [MaxLength(24)]
        [JsonProperty("binNo")]
        public string BinNo { get; set; }
    }

    /// <summary>
    /// Has the same members as ReserveWOTD and the same base class.
    /// </summary>
    public class TranferWOTD : ReserveWOBaseTD
    {
        /// <summary>
        /// TransactionDate is a DateTime, so an omitted value arrives as DateTime.MinValue instead
        /// of failing the Required check.
        /// </summary>
        [Required]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }
        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }
        /// <summary>
        /// SerialLotList is null, not empty, when the JSON has no serialLotList array.
        /// </summary>
        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }
    }

    public class ReserveWOTD : ReserveWOBaseTD
    {
        [Required]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }
        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }
        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }
    }

    public class CompleteWOTD : CompleteWOBaseTD
    {
        [Required]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }
        /// <summary>
        /// This declares a second ABuild with the same JSON name, hiding CompleteWOBaseTD.ABuild;
        /// code holding a CompleteWOBaseTD reference reads the base property, while code holding a
        /// CompleteWOTD reads this one.
        /// </summary>
        [Required]
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }
        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }
        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }
    }

    /// <summary>
    /// This class is not a RF related task definition, used by CompleteWOComplexAction
    /// Do not remove.  Inherits from this class.
    /// </summary>
    public class CompleteWOBaseTD
    {
        [Required]
        [JsonProperty("woID")]
        public string WoID { get; set; }
        [Required]
        [JsonProperty("woLine")]
        public int WoLine { get; set; }
        [Required]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }
        [Required]
        [JsonProperty("usage")]
        public CompleteStockUsage Usage { get; set; }
        [Required]
        [JsonProperty("reverse")]
        public bool Reverse { get; set; }
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }
        /// <summary>
        /// BinNo is optional and capped at 24 characters, as in ReserveWOBaseTD.
        /// </summary>
        [MaxLength(24)]
        [JsonProperty("binNo")]
        public string BinNo { get; set; }
    }

    public class AllocateWOTD : AllocateWOBaseTD
    {
        [Required]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }
        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }
        /// <summary>
        /// This hides AllocateWOBaseTD.ABuild in the same way as CompleteWOTD does, so which copy
        /// is read depends on the static type of the reference.
        /// </summary>
        [Required]
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }
        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }
    }

    /// <summary>
    /// This class is not a RF related task definition, used by CompleteWOComplexAction
    /// Do not remove.  Inherits from this class.
    /// </summary> 
    public class AllocateWOBaseTD
    {
        [Required]
        [JsonProperty("woID")]
        public string WoID { get; set; }
        [Required]
        [JsonProperty("woLine")]
        public int WoLine { get; set; }
        [Required]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }
        /// <summary>
        /// Usage is typed StartStockUsage here, where CompleteWOBaseTD uses CompleteStockUsage.
        /// </summary>
        [Required]
        [JsonProperty("usage")]
        public StartStockUsage Usage { get; set; }
        [Required]
        [JsonProperty("reverse")]
        public bool Reverse { get; set; }
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }
    }

}
