/*
 * Physical inventory request models. The base requires a batch, item, location and entry type. The
 * transaction adds the date, counted quantities, comment, bin and serial or lot entries.
 */
using System;
using System.Collections.Generic;
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class PIBaseTransactionDefintion
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("batchID")]
        public string BatchID { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("itemID")]
        public string ItemID { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("locationID")]
        public string LocationID { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("piEntryType")]
        public PhysicalInventoryEntryType PIEntryType { get; set; }
    }

    public class PITransactionDefinition : PIBaseTransactionDefintion
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        /// <summary>
        /// Both CountedStock and CountedWIP default to 0 when omitted.
        /// </summary>
        [JsonProperty("countedStock")]
        public decimal CountedStock { get; set; }

        /// <summary>
        /// Capped at 60 characters, shorter than the 255 allowed for other transaction comments.
        /// </summary>
        [System.ComponentModel.DataAnnotations.MaxLength(60)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        /// <summary>
        /// Up to 24 characters, like bins elsewhere.
        /// </summary>
        [System.ComponentModel.DataAnnotations.MaxLength(24)]
        [JsonProperty("bin")]
        public string Bin { get; set; }

        /// <summary>
        /// Read from the JSON key slt. Null when omitted.
        /// </summary>
        [JsonProperty("slt")]
        public List<SLTInfo> SLT { get; set; }

        [JsonProperty("countedWIP")]
        public decimal CountedWIP { get; set; }
    }
}
