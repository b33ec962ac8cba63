/*
 * One dashboard alert read from JSON: its ID, the name it shows, and whether it is included in the
 * multi-chart view.
 */
using System.Dynamic;
using DordeDex;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class DashboardAlertDefinition
    {
        [JsonProperty("ID")]
        public string ID;

        [JsonProperty("DisplayName")]
        public string DisplayName;

        [JsonProperty("IncludeInMultiChartView")]
        public bool IncludeInMultiChartView;
    }
}
