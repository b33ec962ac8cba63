using System.Collections.Generic;
using System.Dynamic;
using AlneDex.Models.Query;
using DordeDex;

namespace AlneDex.Controllers
{
    public class QueryController : BaseMMController
    {
        /// <summary>
        /// Reads the first page (query.MaxRecords rows) of a table for another controller's own
        /// use, with the given filter and joined fields.
        /// </summary>
        internal static List<ExpandoObject> GetIntermediateData(string tableName, Dictionary<string, TableColDef> mapping, InternalQuery query, APISession api, string joinFields)
        {
            var options = new QueryOptions { PagingType = PagingType.First, PageSize = query.MaxRecords };
            return new QueryController().Query(api, tableName, mapping, joinFields, query.Filter, options);
        }
    }
}
