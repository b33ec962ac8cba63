/*
 * Defines the JSON request bodies that Json.NET binds for queries and process calls. Query carries
 * paging options and a parent filter. InternalQuery adds a list of field filters, and GenericQuery
 * adds referenced and included fields on top of that. GenericProcessRequest is a separate shape
 * holding an operation code, a free-form record and a serial/lot list.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace AlneDex.Models.Query
{
    public class Query
    {
        [System.Obsolete]
        public int MaxRecords { get; set; }
        [JsonProperty("QueryOptions")]
        public QueryOptions QueryOptions { get; set; }
        [JsonProperty("ParentFilter")]
        [System.ComponentModel.DataAnnotations.MinLength(0)]
        public string ParentFilter { get; set; }
    }

    public class QueryOptions
    {
        [JsonProperty("PagingType")]
        public PagingType PagingType { get; set; }
        [JsonProperty("PageSize")]
        public int PageSize { get; set; }
        /// <summary>
        /// Bound from the JSON key PageBoundary, not PageKeys. As an ExpandoObject it accepts any
        /// set of names and values.
        /// </summary>
        [JsonProperty("PageBoundary")]
        public System.Dynamic.ExpandoObject PageKeys { get; set; }
    }

    public class InternalQuery : Query
    {
        /// <summary>
        /// A public field, not a property; Json.NET binds public fields too, so this still reads
        /// the Filter key.
        /// </summary>
        [JsonProperty("Filter")]
        public List<SubQuery> Filter;
    }

    public class GenericQuery : InternalQuery
    {
        [JsonProperty("ReferencedFields")]
        public List<ReferencedField> ReferencedFields { get; set; }
        [JsonProperty("IncludedFields")]
        public List<string> IncludedFields { get; set; }
    }

    public class GenericProcessRequest
    {
        [JsonProperty("Operation")]
        public int Operation { get; set; }
        [JsonProperty("ProcessRecord")]
        public System.Dynamic.ExpandoObject ProcessRecord { get; set; }
        [JsonProperty("serialLotList")]
        public System.Collections.Generic.List<DordeDex.SLTInfo> SerialLotList { get; set; }
    }

    public class ReferencedField
    {
        public string IDField { get; set; }
        public string RefTable { get; set; }
        public string RefField { get; set; }
    }

    public class SubQuery
    {
        public string Field { get; set; }
        public SearchType SearchType { get; set; }
        public SearchOperand Operand { get; set; }
        public string SearchString { get; set; }
    }

    public class ColumnSort
    {
        public string ColumnId { get; set; }
        public SortDirection Direction { get; set; }
    }

    /// <summary>
    /// Being a List, Sort reads and writes as a bare JSON array of ColumnSort objects.
    /// </summary>
    public class Sort : List<ColumnSort>
    { }
}
