/*
 * Print request: required printer and label IDs, an optional media ID and a quantity.
 */
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class PrintBase
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("PrinterId")]
        public string PrinterId { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("LabelId")]
        public string LabelId { get; set; }

        /// <summary>
        /// MinLength(0) lets any media ID through, including an empty one.
        /// </summary>
        [JsonProperty("MediaId")]
        [System.ComponentModel.DataAnnotations.MinLength(0)]
        public string MediaId { get; set; }

        /// <summary>
        /// Stays 0 when the JSON omits it.
        /// </summary>
        [JsonProperty("Quantity")]
        public int Quantity { get; set; }
    }
}
