/*
 * Base request body for single-item stock transactions. The dispense, scrap, supplier,
 * sales-transfer and general transaction models extend it. Json.NET maps the camelCase keys, and
 * the DataAnnotations attributes mark the required fields and cap string lengths.
 */
using System;
using System.Collections.Generic;
using System.Dynamic;
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class ItemTransactionDefinition
    {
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
        /// Optional and capped at 6 characters, unlike the required item ID.
        /// </summary>
        [System.ComponentModel.DataAnnotations.MaxLength(6)]
        [JsonProperty("locationID")]
        public string LocationID { get; set; }

        /// <summary>
        /// Stays false unless the JSON sends true.
        /// </summary>
        [JsonProperty("reverse")]
        public bool Reverse { get; set; }

        [System.ComponentModel.DataAnnotations.MaxLength(255)]
        [JsonProperty("comment")]
        public string Comment { get; set; }

        /// <summary>
        /// Up to 12 characters, while BinNo below allows up to 24.
        /// </summary>
        [System.ComponentModel.DataAnnotations.MaxLength(12)]
        [JsonProperty("jobID")]
        public string JobID { get; set; }

        [System.ComponentModel.DataAnnotations.MaxLength(24)]
        [JsonProperty("binNo")]
        public string BinNo { get; set; }

        /// <summary>
        /// Serial or lot entries, left null when the key is absent.
        /// </summary>
        [JsonProperty("serialLotList")]
        public List<SLTInfo> SerialLotList { get; set; }

        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }
    }
}
