/*
 * Lets Newtonsoft.Json read and write SecureString values as plain JSON strings. On read, the
 * characters are copied into a new SecureString that is then made read-only. On write, the
 * contents are marshalled to an unmanaged BSTR, written out as a string, and the BSTR is zeroed
 * and freed.
 */
using System.Runtime.InteropServices;
using System.Security;
using Newtonsoft.Json;

namespace IxviLor.Arm.Client
{
    /// <summary>
    /// A utility class for serializing and deserializing secured strings
    /// </summary>
    public class SecureStringConverter : JsonConverter<SecureString>
    {
        /// <summary>
        /// Deserialize a secured string from JSON
        /// </summary>
        /// <param name="reader">The reader</param>
        /// <param name="objectType">The secured string type</param>
        /// <param name="existingValue">An existing, populated value</param>
        /// <param name="hasExistingValue">Whether there is already a value assigned</param>
        /// <param name="serializer">The serializer</param>
        /// <returns>The secured string</returns>
        public override SecureString ReadJson(JsonReader reader, System.Type objectType, SecureString existingValue, bool hasExistingValue, JsonSerializer serializer)
        {
            var insecure = (string)reader.Value;
            var ss = new SecureString();
            // A JSON null gives a null token value, which produces an empty read-only SecureString
            // rather than null.
            if (insecure != null)
            {
                foreach (var c in insecure)
                {
                    ss.AppendChar(c);
                }
            }

            // After this call the returned value cannot be appended to or changed.
            ss.MakeReadOnly();
            return ss;
        }

        /// <summary>
        /// Serializes a secured string to JSON
        /// </summary>
        /// <param name="writer">The writer</param>
        /// <param name="value">The value</param>
        /// <param name="serializer">The serializer</param>
        public override void WriteJson(JsonWriter writer, SecureString value, JsonSerializer serializer)
        {
            // The BSTR is unmanaged memory; it is released only by the ZeroFreeBSTR call below,
            // which also wipes its contents.
            var p = Marshal.SecureStringToBSTR(value);
            writer.WriteValue(Marshal.PtrToStringBSTR(p));
            Marshal.ZeroFreeBSTR(p);
        }
    }
}
