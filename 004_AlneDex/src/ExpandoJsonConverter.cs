/*
 * Lets JavaScriptSerializer read JSON objects into ExpandoObjects and write ExpandoObjects as JSON
 * objects. Writing copies each member and passes DateTime values through SerializeDate. Reading
 * copies the members unchanged.
 */
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Web.Script.Serialization;

namespace AlneDex
{
    /// <summary>
    /// Writes an ExpandoObject as a JSON object; dates follow the SerializationOptions.
    /// </summary>
    public class ExpandoJsonConverter : JavaScriptConverter
    {
        private readonly SerializationOptions options;

        public ExpandoJsonConverter(SerializationOptions options)
        {
            // A null options argument gives a default SerializationOptions, so SerializeDate can
            // read options without a null check.
            this.options = options ?? new SerializationOptions();
        }

        public override IEnumerable<Type> SupportedTypes => new[] { typeof(ExpandoObject) };

        public override object Deserialize(IDictionary<string, object> dictionary, Type type, JavaScriptSerializer serializer)
        {
            IDictionary<string, object> expando = new ExpandoObject();
            foreach (var pair in dictionary)
                expando[pair.Key] = pair.Value;
            return expando;
        }

        public override IDictionary<string, object> Serialize(object obj, JavaScriptSerializer serializer)
        {
            var result = new Dictionary<string, object>();
            foreach (var pair in (IDictionary<string, object>)obj)
                result[pair.Key] = pair.Value is DateTime ? SerializeDate((DateTime)pair.Value) : pair.Value;
            return result;
        }

        private object SerializeDate(DateTime date)
        {
            // Only an Unspecified date takes DefaultDateTimeKind; Utc and Local dates keep their
            // own kind. With ISO 8601 on, this decides the round-trip suffix: a Utc date ends in
            // Z, a Local one in its offset, and an Unspecified one in nothing.
            if (date.Kind == DateTimeKind.Unspecified && options.DefaultDateTimeKind.HasValue)
                date = DateTime.SpecifyKind(date, options.DefaultDateTimeKind.Value);
            return options.SerializeISO8601 ? (object)date.ToString("o") : date;
        }
    }
}
