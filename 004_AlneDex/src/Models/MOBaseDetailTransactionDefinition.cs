/*
 * Extends the MO base request with a required line number, a from-stock flag, and its own Bin and
 * ABuild declarations.
 */
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class MOBaseDetailTransactionDefinition : MOBaseTransactionDefintion
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("lineNumber")]
        public int LineNumber { get; set; }
        /// <summary>
        /// Stays false unless the JSON sends true.
        /// </summary>
        [JsonProperty("fromStock")]
        public bool FromStock { get; set; }

        /// <summary>
        /// Capped at 24 characters, the same as the base Bin.
        /// </summary>
        [System.ComponentModel.DataAnnotations.MaxLength(24)]
        [JsonProperty("bin")]
        public string Bin { get; set; }

        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }
    }
}
