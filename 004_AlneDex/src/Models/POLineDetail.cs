/*
 * Models a PO batch: one PO number, date and reverse flag shared by a list of lines. Each line
 * carries its own quantity, unit choice, comment and bin.
 */
using System;
using System.Collections.Generic;
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class POLineDetails
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("poLine")]
        public int POLine { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }

        /// <summary>
        /// Says whether Quantity is counted in PO units.
        /// </summary>
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("usePOUnits")]
        public bool UsePOUnits { get; set; }

        /// <summary>
        /// Comment and bin here have no length caps, unlike most other models.
        /// </summary>
        [JsonProperty("comment")]
        public string Comment { get; set; }

        [JsonProperty("binNo")]
        public string BinNo { get; set; }
    }

    public class POTransactionsBatch
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("poNumber")]
        public string PONumber { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("reverse")]
        public bool Reverse { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("transactionDate")]
        public DateTime TransactionDate { get; set; }
        
        /// <summary>
        /// One entry per PO line. It may be null when the key is absent.
        /// </summary>
        [JsonProperty("poLines")]
        public List<POLineDetails> POLines { get; set; }       
    }
}
