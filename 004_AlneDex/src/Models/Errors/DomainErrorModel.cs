/*
 * Plain settable container for an error's message, numeric code, exception text, priority and
 * table name, with no logic.
 */
using System.Data.Entity.Core;
using System.Web;
using System.Web.Http.ModelBinding;

namespace AlneDex.Models.Errors
{
    public class DomainErrorModel
    {
        public string ErrorMessage { get; set; }
        public int ErrorCode { get; set; }
        public string ExceptionMessage { get; set; }
        public int Priority { get; set; }
        public string Table { get; set; }
    }
}
