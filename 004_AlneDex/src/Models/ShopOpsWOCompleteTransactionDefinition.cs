/*
 * Declares request models for WoID/WoLine shop-floor operations: assembly and component scrap,
 * start, time logging, direct labor and completion. As with the MO models, a base class holds
 * WoID, WoLine, OperationName, the amount and the reverse flag. A derived class adds the
 * transaction date, the comment and sometimes bin and serial/lot details. JsonProperty fixes the
 * JSON key of each property, and the Required and MaxLength attributes apply when DataAnnotations
 * validation runs.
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
    /// A start request built on the assembly scrap base, so it shares WoID, WoLine, OperationName,
    /// Quantity and Reverse. It also declares a Required ABuild, an optional serial/lot list, a
    /// date and a comment.
    /// </summary>
    public class StartTransactionDefinition : ScrapWOAssemblyBaseTransactionDefinition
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

    }

    /// <summary>
    /// Assembly scrap adds only a date and a comment to its base. ABuild there is optional.
    /// </summary>
    public class ScrapWOAssemblyTransactionDefinition : ScrapWOAssemblyBaseTransactionDefinition
    {
        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

    }

    public class ScrapWOAssemblyBaseTransactionDefinition
    {
        //to maintain the username and password encrypted usage pattern 
        //don't expose username and password as properties to the external world
        
        [Required()]
        [JsonProperty("woID")]
        public string WoID { get; set; }

        /// <summary>
        /// WoLine is an int, so Required never fails on it, and a request without "woLine" binds 0.
        /// </summary>
        [Required()]
        [JsonProperty("woLine")]
        public int WoLine { get; set; }

        [Required()]
        [JsonProperty("operationName")]
        public string OperationName { get; set; }

       [Required()]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }

       
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }

        [JsonProperty("reverse")]
        public Boolean Reverse { get; set; }

    }

    /// <summary>
    /// Component scrap. ItemNo lives in the base and is Required. BinNo is limited to 24 characters
    /// and the serial/lot list is optional.
    /// </summary>
    public class ScrapWOComponentTransactionDefinition : ScrapWOComponentBaseTransactionDefinition
    {
        [MaxLength(24)]
        [JsonProperty("binNo")]
        public string BinNo { get; set; }


        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }



        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

    }

    public class ScrapWOComponentBaseTransactionDefinition
    {
        //to maintain the username and password encrypted usage pattern 
        //don't expose username and password as properties to the external world
        
        [Required()]
        [JsonProperty("woID")]
        public string WoID { get; set; }

        [Required()]
        [JsonProperty("woLine")]
        public int WoLine { get; set; }

        [Required()]
        [JsonProperty("operationName")]
        public string OperationName { get; set; }

       [Required()]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }

        [Required()]
        [JsonProperty("itemNo")]
        public string ItemNo { get; set; }

        [JsonProperty("reverse")]
        public Boolean Reverse { get; set; }

    }

    /// <summary>
    /// Time logging adds an optional serial/lot list to the date and comment. Its base carries
    /// RuntimeMinutes and no quantity.
    /// </summary>
    public class ShopOpsWOLogTimeTransactionDefinition : ShopOpsWOLogTimeBaseTransactionDefinition
    { 
        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }

    }

    public class ShopOpsWOLogTimeBaseTransactionDefinition
    {
        //to maintain the username and password encrypted usage pattern 
        //don't expose username and password as properties to the external world

        [Required()]
        [JsonProperty("woID")]
        public string WoID { get; set; }

        [Required()]
        [JsonProperty("woLine")]
        public int WoLine { get; set; }

        [Required()]
        [JsonProperty("operationName")]
        public string OperationName { get; set; }

        [Required()]
        [JsonProperty("runtimeMinutes")]
        public decimal RuntimeMinutes { get; set; }

       [JsonProperty("reverse")]
        public Boolean Reverse { get; set; }

    }

    public class ShopOpsWOLogDirectLaborTransactionDefinition : ShopOpsWOLogDirectLaborBaseTransactionDefinition
    {
        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

    }

    /// <summary>
    /// Direct labor requires a quantity, a labor item and runtime minutes together. For example, a
    /// body with "quantity": 5 and no "laborItem" fails validation.
    /// </summary>
    public class ShopOpsWOLogDirectLaborBaseTransactionDefinition
    {


        [Required()]
        [JsonProperty("woID")]
        public string WoID { get; set; }

        [Required()]
        [JsonProperty("woLine")]
        public int WoLine { get; set; }

        [Required()]
        [JsonProperty("operationName")]
        public string OperationName { get; set; }

        [Required()]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }

        [Required()]
        [JsonProperty("laborItem")]
        public string LaborItem { get; set; }

        [Required()]
        [JsonProperty("runtimeMinutes")]
        public decimal RuntimeMinutes { get; set; }

        [JsonProperty("reverse")]
        public Boolean Reverse { get; set; }

    }

    /// <summary>
    /// Adds a Required ABuild, an optional serial/lot list, a date and a comment to
    /// CompleteBaseTransactionDefinition.
    /// </summary>
    public class ShopOpsWOCompleteTransactionDefinition : CompleteBaseTransactionDefinition
    {

        [Required()]
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }

        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }

        [Required()]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        /// <summary>
        /// Comments longer than 255 characters fail MaxLength validation.
        /// </summary>
        [MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

    }
}
