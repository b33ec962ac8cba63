/*
 * Item transaction request that also requires a DispenseFromUsage dispense type.
 */
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class ItemDispenseDefinition : ItemTransactionDefinition
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("DispenseType")]
        public DispenseFromUsage DispenseType { get; set; }
    }
}
