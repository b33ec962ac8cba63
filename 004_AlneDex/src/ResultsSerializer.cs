/*
 * Turns an ExpandoObject into a JSON string with JavaScriptSerializer, using an
 * ExpandoJsonConverter built from the given options.
 */
using System.Dynamic;
using Newtonsoft.Json;


namespace AlneDex
{
    public class ResultsSerializer : IResultsSerializer
    {
        private System.Web.Script.Serialization.JavaScriptSerializer javaScriptSerializer;

        public ResultsSerializer(SerializationOptions options = null)
        {
            // Null options fall back to a new default instance, so SerializeISO8601 starts as
            // true.
            options = options ?? new SerializationOptions();

            this.javaScriptSerializer = new System.Web.Script.Serialization.JavaScriptSerializer();
           
            this.javaScriptSerializer.RegisterConverters(new[] { new ExpandoJsonConverter(options) });
        }

        public string Serialize(ExpandoObject expando)
        {
            return this.javaScriptSerializer.Serialize(expando);
        }
    }
}
