/*
 * Serializable response envelope that holds an HTTP status code, a message and a list of result
 * records.
 */
using System.Linq;
using System.Net;
using System.Collections.Generic;
using Newtonsoft.Json;
using System;

namespace AlneDex.Models
{
    [Serializable()]
    public class MMResponse
    {
        private HttpStatusCode _code;
        private string _message;
        private List<SerializableExpandoObject> _data;

        public MMResponse() { }

        /// <summary>
        /// ToList copies the data, so later changes to the caller's list do not reach this
        /// response. A null data argument makes ToList throw.
        /// </summary>
        public MMResponse(HttpStatusCode code, string message, List<SerializableExpandoObject> data)
        {
            _code = code;
            _message = message;
            _data = data.ToList();
        }

        public HttpStatusCode Code
        {
            get { return _code; }
            set
            {
                _code = value;
            }
        }

        public string Message
        {
            get
            {

                return _message;
            }

            set { _message = value; }
        }

        public List<SerializableExpandoObject> Data
        {
            get
            {              

                return _data;
            }

            // A null value stays null. Any other list is copied rather than shared.
            set { _data = value == null ? null : value.ToList(); }
        }

    }
}
