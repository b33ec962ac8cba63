/*
 * Shared request fields for MO transactions: a required MoID, quantity and reverse flag, plus an
 * optional usage, ABuild and bin. MOTransactionDefinition and MOBaseDetailTransactionDefinition
 * build on it.
 */
using DordeDex;
using Newtonsoft.Json;
namespace AlneDex.Models
{
    public class MOBaseTransactionDefintion
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("moID")]
        public string MoID { get; set; }
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("quantity")]
        public decimal Quantity { get; set; }
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("reverse")]
        public bool Reverse { get; set; }
        /// <summary>
        /// Left null when the JSON omits it.
        /// </summary>
        [JsonProperty("usage")]
        public StartStockUsage Usage { get; set; }

        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }

        [System.ComponentModel.DataAnnotations.MaxLength(24)]
        [JsonProperty("bin")]
        public string Bin { get; set; }
    }
}
