/*
 * Holds a table's columns as any enumerable, so a list or an array fits.
 */
using System.Collections.Generic;

namespace AlneDex.Models.MasterFiles
{
    public class TableDefinition
    {
        public IEnumerable<ColumnDefinition> Columns { get; set; }
    }
}
