/*
 * Declares request models for tool dispensing and for MO shop-floor operations: scrap, start, time
 * and labor logging, and completion. Most operations come as a pair. A base class holds the
 * identifying fields, the quantity or minutes, and the reverse flag; a derived class adds the
 * transaction date, the comment and sometimes a bin and serial/lot list. JsonProperty fixes the
 * JSON key each property binds to, such as "moID" for MoID. The Required and MaxLength attributes
 * take effect only when DataAnnotations validation runs on a bound object.
 */
using DordeDex;
using static DordeDex.MI_IAPI;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace AlneDex.Models
{
     /// <summary>
     /// The full dispense request. It adds a date, an optional job, a comment, a bin and serial/lot
     /// details to the tool, item, location and quantity in DispenseToolBaseTD.
     /// </summary>
     public class DispenseToolTD : DispenseToolBaseTD
    {

        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }
       
        /// <summary>
        /// Longer values fail validation; for example, a 13-character jobID breaks the 12-character
        /// limit.
        /// </summary>
        [MaxLength(12)]
        [JsonProperty("jobID")]
        public string JobID { get; set; }

        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        [MaxLength(24)]
        [JsonProperty("binNo")]
        public string BinNo { get; set; }

        /// <summary>
        /// This property has no Required attribute, so a request may omit the list and the property
        /// then stays null.
        /// </summary>
        [JsonProperty("serialLotList")]

        public List<SLTInfo> SerialLotList { get; set; }

        public DispenseToolTD() { }


    }
    /// <summary>
    /// Holds the fields every dispense request must carry. ToolName, ItemID and LocationID are
    /// Required, so a null or empty string fails validation.
    /// </summary>
    public class DispenseToolBaseTD
    {
        [Required()]
        [JsonProperty("toolName")]
        public string ToolName { get; set; }

        [Required()]
        [JsonProperty("itemID")]
        public string ItemID { get; set; }

        [Required()]
        [JsonProperty("locationID")]
        public string LocationID { get; set; }
        
        /// <summary>
        /// Quantity is a value type, so Required cannot fail on it and a zero quantity passes.
        /// </summary>
        [Required()]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }


        public DispenseToolBaseTD() { }
    }
    /// <summary>
    /// Inherits directly from the scrap base, so unlike ShopOpMOScrapComponentTransactionDefintion
    /// it has no TransactionDate or Comment.
    /// </summary>
    public class ShopOpMOValidateScrapComponentTransactionDefintion : ShopOpMOScrapBaseTransactionDefintion
    {
        [Required()]
        [JsonProperty("itemNo")]
        public string ItemNo { get; set; }

        [MaxLength(24)]
        [JsonProperty("binNo")]
        public string BinNo { get; set; }
        public ShopOpMOValidateScrapComponentTransactionDefintion () { }

    }

    /// <summary>
    /// A time-only request. Its base carries runtime minutes but no quantity or labor item.
    /// </summary>
    public class ShopOpMOTimeTransactionDefintion : ShopOpMOTimeBaseTransactionDefintion 
    {
        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [MaxLength(255)]
        [JsonProperty("comment")]
        public string  Comment { get; set; }

        public ShopOpMOTimeTransactionDefintion() { }

    }

    /// <summary>
    /// Base for time postings, which identify the operation by MoID plus OperationName.
    /// </summary>
    public class ShopOpMOTimeBaseTransactionDefintion
    {
        //to maintain the username and password encrypted usage pattern 
        //don't expose username and password as properties to the external world

        [Required()]
        [JsonProperty("moID")]
        public string MoID { get; set; }

        [Required()]
        [JsonProperty("operationName")]
        public string OperationName { get; set; }

        [Required()]
        [JsonProperty("runtimeMinutes")]
        public decimal RuntimeMinutes { get; set; }

        /// <summary>
        /// Not Required, so when the key is absent from the JSON the flag stays false.
        /// </summary>
        [JsonProperty("reverse")]
        public Boolean Reverse { get; set; }

        public ShopOpMOTimeBaseTransactionDefintion () { }
    }

    /// <summary>
    /// Adds a Required ABuild, a serial/lot list, a date and a comment to the scrap base fields.
    /// The base also declares ABuild and SerialLotList, without Required.
    /// </summary>
    public class ShopOpMOStartTransactionDefintion : ShopOpMOScrapBaseTransactionDefintion
    {
        [Required()]
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }

        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }

        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        public ShopOpMOStartTransactionDefintion() { }

    }

    /// <summary>
    /// The inheritance chain is ScrapBase, then Scrap, then ScrapComponent. A component scrap
    /// therefore carries the MO, operation, quantity, date and comment, plus the component ItemNo
    /// and an optional BinNo.
    /// </summary>
    public class ShopOpMOScrapComponentTransactionDefintion : ShopOpMOScrapTransactionDefintion 
    {
        [Required()]
        [JsonProperty("itemNo")]
        public string ItemNo { get; set; }

        [MaxLength(24)]
        [JsonProperty("binNo")]
        public string BinNo { get; set; }

        public ShopOpMOScrapComponentTransactionDefintion () { }
    }

    public class ShopOpMOScrapTransactionDefintion : ShopOpMOScrapBaseTransactionDefintion 
    {
        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        public ShopOpMOScrapTransactionDefintion () { }
    }

    /// <summary>
    /// Shared base for the scrap, start and validate-scrap-component requests. The serial/lot list,
    /// ABuild and Reverse are optional here.
    /// </summary>
    public class ShopOpMOScrapBaseTransactionDefintion
    {
        //to maintain the username and password encrypted usage pattern 
        //don't expose username and password as properties to the external world
        
        [Required()]
        [JsonProperty("moID")]
        public string MoID { get; set; }

        [Required()]
        [JsonProperty("operationName")]
        public string OperationName { get; set; }

       [Required()]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }

      
        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }

       
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }

        [JsonProperty("reverse")]
        public Boolean Reverse { get; set; }

        public ShopOpMOScrapBaseTransactionDefintion () { }

    }


    /// <summary>
    /// Labor units request. Date and comment sit on top of the MO, operation, quantity and labor
    /// item from its base.
    /// </summary>
    public class ShopOpMOLogLaborUnitsTransactionDefintion : ShopOpMOLogLaborUnitsBaseTransactionDefintion 
    {
        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        public ShopOpMOLogLaborUnitsTransactionDefintion () { }
    }


    public class ShopOpMOLogLaborTimeTransactionDefintion : ShopOpMOLogLaborTimeBaseTransactionDefintion 
    {
        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        public ShopOpMOLogLaborTimeTransactionDefintion () { }

    }

    /// <summary>
    /// LaborItem is Required alongside a quantity. The time variant below replaces the quantity
    /// with RuntimeMinutes.
    /// </summary>
    public class ShopOpMOLogLaborUnitsBaseTransactionDefintion 
    {
        [Required()]
        [JsonProperty("moID")]
        public string MoID { get; set; }

        [Required()]
        [JsonProperty("operationName")]
        public string OperationName { get; set; }

        [Required()]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }

        [Required()]
        [JsonProperty("laborItem")]
        public string LaborItem { get; set; }

        [JsonProperty("reverse")]
        public Boolean Reverse { get; set; }

        public ShopOpMOLogLaborUnitsBaseTransactionDefintion () { }
    }

    public class ShopOpMOLogLaborTimeBaseTransactionDefintion 
    {
        [Required()]
        [JsonProperty("moID")]
        public string MoID { get; set; }

        [Required()]
        [JsonProperty("operationName")]
        public string OperationName { get; set; }

        [Required()]
        [JsonProperty("runtimeMinutes")]
        public decimal RuntimeMinutes { get; set; }

        [Required()]
        [JsonProperty("laborItem")]
        public string LaborItem { get; set; }

        [JsonProperty("reverse")]
        public Boolean Reverse { get; set; }

        public ShopOpMOLogLaborTimeBaseTransactionDefintion () { }
    }

    /// <summary>
    /// Completion carries both a quantity and runtime minutes. Reverse and ReverseTime are separate
    /// flags; neither is Required, and both are false when absent.
    /// </summary>
    public class ShopOpMOCompleteBaseTransactionDefintion 
    {
        //to maintain the username and password encrypted usage pattern 
        //don't expose username and password as properties to the external world
        
        [Required()]
        [JsonProperty("moID")]
        public string MoID { get; set; }

        [Required()]
        [JsonProperty("operationName")]
        public string OperationName { get; set; }

      
        [Required()]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }

        [Required()]
        [JsonProperty("runtimeMinutes")]
        public decimal RuntimeMinutes { get; set; }

        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }

        [JsonProperty("reverse")]
        public Boolean Reverse { get; set; }

        [JsonProperty("reverseTime")]
        public Boolean ReverseTime { get; set; }

        public ShopOpMOCompleteBaseTransactionDefintion () { }

    }

    /// <summary>
    /// Adds a date, a comment, a bin of at most 24 characters and a serial/lot list. It also
    /// declares ABuild with Required, which the base leaves optional.
    /// </summary>
    public class ShopOpMOCompleteTransactionDefintion : ShopOpMOCompleteBaseTransactionDefintion
    {

        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        [MaxLength(24)]
        [JsonProperty("bin")]
        public string Bin { get; set; }

        [Required()]
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }

        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }

        public ShopOpMOCompleteTransactionDefintion() { }
    }
}
