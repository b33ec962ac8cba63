/*
 * Item transaction tied to a supplier: it adds a required supplier ID and cost, and an optional
 * lot-quantity flag.
 */
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class ItemSupplierTransactionDefinition : ItemTransactionDefinition
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("supplierID")]
        public string SupplierID { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("cost")]
        public decimal Cost { get; set; }

        /// <summary>
        /// Stays false when the JSON leaves it out.
        /// </summary>
        [JsonProperty("useLotQuantity")]
        public bool UseLotQuantity { get; set; }
    }
}
