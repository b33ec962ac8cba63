/*
 * Wraps a JSON "Records" array of records whose fields are not fixed in advance.
 */
using System.Collections.Generic;
using System.Dynamic;
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class GenericEntitiesDefinition
    {
        [JsonProperty("Records")]
        public IEnumerable<ExpandoObject> Records { get; set; }
      
    }
}
