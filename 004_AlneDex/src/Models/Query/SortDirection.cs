/*
 * The two orders, ascending and descending, in which a query can sort its results.
 */
#region using
using Microsoft.CSharp.RuntimeBinder;
using DordeDex;
using AlneDex.Models.Exceptions;
using AlneDex.Models.Query;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using System.Dynamic;
#endregion

namespace AlneDex.Models.Query
{
    public enum SortDirection
    {
        Ascending,
        Descending
    }
}
