using AlneDex.Models;
using System.Dynamic;
using System.Web;

namespace AlneDex
{
    public enum Autobuild
    {
        AsSet,
        Never,
        Zero,
        Minimum,
        Reorder,
        Always
    }

    public enum SearchOperand
    {
        AND,
        OR
    }

    public enum CompleteStockUsage
    {
        FromStock,
        FromWIP,
        FromReserve
    }

    public enum DispenseFromUsage
    {
        Stock,
        Reserve
    }

    public enum PagingType
    {
        First,
        Next,
        Previous,
        Last,
        OneRecord
    }

    public enum StartStockUsage
    {
        StockToWIP,
        ReserveToWIP
    }

    public enum SLTQueryMode
    {
        Assign,
        Undo
    }

    public enum PhysicalInventoryEntryType
    {
        Total,
        SEPARATE,
        StockOnly,
        WipOnly
    }

    public enum SearchType
    {
        STARTSWTIH,
        CONTAINS,
        EXACT,
        ISNULL,
        ISNOTNULL,
        NOTEQUAL,
        GREATERTHAN,
        GREATERTHANOREQUAL,
        LESSTHAN,
        LESSTHANOREQUAL,
        IN
    }
}
