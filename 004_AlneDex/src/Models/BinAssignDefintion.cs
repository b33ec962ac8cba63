/*
 * Holds a bin assignment request read from JSON: an item ID, log fields for date, user, entry and
 * detail, and a list of records with no fixed shape.
 */
using System.Collections.Generic;
using System.Dynamic;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class BinAssignDefintion
    {
        [JsonProperty("ItemID")]
        public string ItemID;       
        
        [JsonProperty("TranDt")]
        public string LogTranDt;

        [JsonProperty("UserID")]
        public string LogUserID;

        [JsonProperty("Entry")]
        public int LogEntry;

        [JsonProperty("Detail")]
        public int LogDetail;      
       
        /// <summary>
        /// Read from the JSON key MIBINQ, which differs from the field name.
        /// </summary>
        [JsonProperty("MIBINQ")]
        public List<ExpandoObject> BinProcList;     
    }
}
