/*
 * Empty class; no JSON key maps to any field in it.
 */
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class PICreateDefintion
    {
    }
}
