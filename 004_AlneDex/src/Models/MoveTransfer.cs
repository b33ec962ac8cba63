/*
 * Request to move a quantity of one item from one location to another on a given date, optionally
 * between bins. It does not derive from the item transaction models and requires both location
 * IDs.
 */
using System;
using System.Collections.Generic;
using Newtonsoft.Json;
using DordeDex;
namespace AlneDex.Models
{
    public class MoveTransfer {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("itemID")]
        public string ItemID { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        /// <summary>
        /// Required here with no length cap, whereas ItemTransactionDefinition limits LocationID to
        /// 6 characters.
        /// </summary>
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("fromLocationID")]
        public string FromLocationID { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("toLocationID")]
        public string ToLocationID { get; set; }

        [System.ComponentModel.DataAnnotations.MaxLength(12)]
        [JsonProperty("jobID")]
        public string JobID { get; set; }

        /// <summary>
        /// Source bin. ToBinNo names the destination bin, and both allow up to 24 characters.
        /// </summary>
        [System.ComponentModel.DataAnnotations.MaxLength(24)]
        [JsonProperty("binNo")]
        public string BinNo { get; set; }

        [System.ComponentModel.DataAnnotations.MaxLength(24)]
        [JsonProperty("toBinNo")]
        public string ToBinNo { get; set; }

        [System.ComponentModel.DataAnnotations.MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        /// <summary>
        /// Serial or lot entries for the move, null when omitted.
        /// </summary>
        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }
    }
}
