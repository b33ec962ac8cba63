/*
 * Adds an alert id and an optional sort to the filtered query.
 */
using Newtonsoft.Json;

namespace AlneDex.Models.Query
{
    public class DashboardAlertQuery : InternalQuery
    {
        [JsonProperty("DashboardAlertID")]
        public string DashboardAlertID = null;
        public Sort Sort { get; set; }
        /// <summary>
        /// True for any non-null Sort, even an empty one.
        /// </summary>
        public bool HasSort => Sort != null;
    }
}
