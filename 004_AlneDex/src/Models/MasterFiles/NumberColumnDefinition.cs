/*
 * Column definition with an optional Precision; null means none was given.
 */
namespace AlneDex.Models.MasterFiles
{
    public class NumberColumnDefinition : ColumnDefinition
    {
        public int? Precision { get; set; }
    }
}
