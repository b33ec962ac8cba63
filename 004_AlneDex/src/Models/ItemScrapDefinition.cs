/*
 * Item transaction request for scrapping that redeclares ABuild so it becomes required.
 */
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class ItemScrapDefinition : ItemTransactionDefinition
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("aBuild")]
        public Autobuild ABuild { get; set; }
    }
}
