/*
 * Item transaction request for a sales transfer. It adds a required sales item and a sales
 * location of up to 256 characters.
 */
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class SalesTransferTransactionDefinition : ItemTransactionDefinition
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("salesItem")]
        public string SalesItem { get; set; }

        [System.ComponentModel.DataAnnotations.MaxLength(256)]
        [JsonProperty("salesLocation")]
        public string SalesLocation { get; set; }

        /// <summary>
        /// Redeclared so that ABuild becomes required.
        /// </summary>
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }
    }
}
