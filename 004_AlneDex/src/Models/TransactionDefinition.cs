/*
 * General item transaction request that makes ABuild required and adds a BomRevision of up to 6
 * characters.
 */
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class TransactionDefinition : ItemTransactionDefinition
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }

        [System.ComponentModel.DataAnnotations.MaxLength(6)]
        [JsonProperty("bomRevision")]
        public string BomRevision { get; set; }
    }
}
