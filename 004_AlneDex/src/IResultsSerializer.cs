/*
 * Contract for rendering an ExpandoObject result as a string.
 */
using System.Dynamic;

namespace AlneDex
{
    public interface IResultsSerializer
    {
        string Serialize(ExpandoObject expando);
    }
}
