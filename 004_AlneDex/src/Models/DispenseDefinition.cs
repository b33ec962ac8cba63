/*
 * Dispense request body: every TransactionDefinition field plus a required dispense type, with
 * ABuild redeclared here as required.
 */
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class DispenseDefinition : TransactionDefinition
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("DispenseType")]
        public DispenseFromUsage DispenseType { get; set; }
    }
}
