/*
 * Full MO transaction request. It adds a required date, a comment, serial or lot entries, and a
 * sales location and sales item of up to 256 characters each.
 */
using System;
using System.Collections.Generic;
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class MOTransactionDefinition : MOBaseTransactionDefintion
    {
        [System.ComponentModel.DataAnnotations.MaxLength(256)]
        [JsonProperty("salesLocation")]
        public string SalesLocation { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [System.ComponentModel.DataAnnotations.MaxLength(256)]
        [JsonProperty("salesItem")]
        public string SalesItem { get; set; }

        /// <summary>
        /// Null when the JSON omits it.
        /// </summary>
        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }

        /// <summary>
        /// Capped at 255 characters, one fewer than the sales fields.
        /// </summary>
        [System.ComponentModel.DataAnnotations.MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }
    }
}
