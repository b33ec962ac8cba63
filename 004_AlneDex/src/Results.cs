/*
 * Builds a reply as an ExpandoObject whose members are added at runtime, so only the members that
 * were assigned appear when it is serialized. Each constructor sets Status and Message, and most
 * map an HTTP code to Success, Conflict or Failure. Constructors can also attach Data as rows,
 * named row lists or key values picked from one record. AddDomainErrors may then add a
 * DomainErrors member and returns the same instance, so a caller can chain it before Serialize,
 * which hands the object to the given serializer.
 */
using AlneDex.Models.Errors;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using DordeDex;
using System.Collections.Generic;
using System.Dynamic;
using System.Net;
using System.Web;

namespace AlneDex
{
    public class Results
    {
        private dynamic result;
        public bool SetUtc { get; set; }

        /// <summary>
        /// Add in Status or Error and Message into Results. These two are required. 
        /// </summary>
        /// <param name="status">Indicates Error or success of call</param>
        /// <param name="message">Useful Message as to the outcome</param>
        public Results(string status, string message, List<ExpandoObject> data = null)
        {
            result = new ExpandoObject();
            result.Status = status;
            result.Message = message;
            // Status is stored exactly as given, so the caller chooses its wording. Data is left
            // out entirely when data is null, unlike the HttpStatusCode overloads, which supply an
            // empty list.
            if (data != null)
            {
                result.Data = data;
            }
        }

        public Results(HttpStatusCode code, string message)
        {
            result = new ExpandoObject();

            // Only OK and Conflict get their own labels; every other code, such as NotFound or
            // BadRequest, becomes Failure.
            if (code == HttpStatusCode.OK)
            {
                result.Status = "Success";
            }
            else if(code == HttpStatusCode.Conflict)
            {
                result.Status = "Conflict";
            }
            else
            {
                result.Status = "Failure";
            }

            result.Message = message;
            // Data is always present as an empty list, so readers of the reply never meet a
            // missing Data member.
            result.Data = new List<ExpandoObject>();

        }

        public Results(HttpStatusCode code, string message, List<ExpandoObject> data = null)
        {
            result = new ExpandoObject();

            if (code == HttpStatusCode.OK)
            {
                result.Status = "Success";
            }
            else if (code == HttpStatusCode.Conflict)
            {
                result.Status = "Conflict";
            }
            else
            {
                result.Status = "Failure";
            }

            result.Message = message;

            if (data != null)
            {
                result.Data = data;
            }
            else
            {
                result.Data = new List<ExpandoObject>();
            }
        } // Function


        public Results(HttpStatusCode code, string message, Dictionary<string, List<ExpandoObject>> data  = null)
        {
            result = new ExpandoObject();

            if (code == HttpStatusCode.OK)
            {
                result.Status = "Success";
            }
            else if (code == HttpStatusCode.Conflict)
            {
                result.Status = "Conflict";
            }
            else
            {
                result.Status = "Failure";
            }

            result.Message = message;

            if (data != null)
            {
                result.Data = data;
            }
            else
            {
                // When no dictionary is given, Data falls back to an empty list rather than an
                // empty dictionary, so it serializes as an array instead of an object.
                result.Data = new List<ExpandoObject>();
            }
        } // Function


        public Results(HttpStatusCode code, string message, Dictionary<string, TableColDef> map, object[] data = null)
        {
            result = new ExpandoObject();

            if (code == HttpStatusCode.OK)
            {
                result.Status = "Success";
            }
            else
            {
                // This overload has no Conflict case, so Conflict also becomes Failure here.
                result.Status = "Failure";
            }

            result.Message = message;

            // With no record, no Data member is added at all.
            if (data != null)
            {
                Dictionary<string, object> datahash = new Dictionary<string, object>();

                // Only key columns are copied, each pairing the column name with the record
                // element at its KeySeq position. For example, a key column with KeySeq 2 takes
                // data[2]. A KeySeq outside the array throws IndexOutOfRangeException.
                foreach (KeyValuePair<string, TableColDef> f in map)
                {
                    TableColDef fieldDesc = f.Value;
                    if (fieldDesc.IsKey)
                    {
                        datahash.Add(f.Key, data[fieldDesc.KeySeq]);
                    }
                }
                result.Data = datahash;
            }
        } // Function



        /// <summary>
        /// Adds in any domain errors
        /// </summary>
        public Results AddDomainErrors(List<DomainErrorModel> errors)
        {
            // A null list leaves any earlier DomainErrors untouched, while a non-null list
            // replaces any earlier one.
            if (errors != null)
            {
                result.DomainErrors = errors;
            }

            return this;
        } // AddDomainErrors


        /// <summary>
        /// Serialize the Dynamic return for results.
        /// </summary>
        public string Serialize(IResultsSerializer resultsSerializer) =>
            resultsSerializer.Serialize(result);

    }
}
