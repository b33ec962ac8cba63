/*
 * Full request for one MO line. It adds a required transaction date, a comment of up to 255
 * characters and serial or lot entries.
 */
using System;
using System.Collections.Generic;
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class MODetailTransactionDefinition : MOBaseDetailTransactionDefinition
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }

        [System.ComponentModel.DataAnnotations.MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        /// <summary>
        /// Null when the JSON omits it.
        /// </summary>
        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }
    }
}
