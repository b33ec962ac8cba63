/*
 * Wraps one JSON "Record" object that has no fixed set of fields.
 */
using System.Dynamic;
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class GenericEntityDefinition
    {
        [JsonProperty("Record")]
        public ExpandoObject Record { get; set; }
    }
}
