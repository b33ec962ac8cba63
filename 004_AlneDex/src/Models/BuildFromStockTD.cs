/*
 * Request body for building from stock: every TransactionDefinition field plus a required stock
 * usage, with ABuild redeclared as required.
 */
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class BuildFromStockTD : TransactionDefinition
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("usage")]
        public CompleteStockUsage Usage { get; set; }

    }
}
