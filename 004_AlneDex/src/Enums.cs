using AlneDex.Models;
using System.Dynamic;
using System.Web;

namespace AlneDex
{
    // The enums under MI_IAPI_REPEATS repeat DordeDex.MI_IAPI's, which are built (with the
    // spellings 004 uses) and reach every file through the project's static using of MI_IAPI.
#if MI_IAPI_REPEATS
    public enum Autobuild
    {
        AsSet,
        Never,
        Zero,
        Minimum,
        Reorder,
        Always
    }
#endif

    public enum SearchOperand
    {
        AND,
        OR
    }

#if MI_IAPI_REPEATS
    public enum CompleteStockUsage
    {
        FromStock,
        FromWIP,
        FromReserve
    }
#endif

#if MI_IAPI_REPEATS
    public enum DispenseFromUsage
    {
        Stock,
        Reserve
    }
#endif

    public enum PagingType
    {
        First,
        Next,
        Previous,
        Last,
        OneRecord
    }

#if MI_IAPI_REPEATS
    public enum StartStockUsage
    {
        StockToWIP,
        ReserveToWIP
    }
#endif

    public enum SLTQueryMode
    {
        Assign,
        Undo
    }

#if MI_IAPI_REPEATS
    public enum PhysicalInventoryEntryType
    {
        Total,
        SEPARATE,
        StockOnly,
        WipOnly
    }
#endif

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

namespace AlneDex
{
    // A dispense to a job draws on the reserve (usage 1); read by DispenseItemStockController.
    public static class DispenseType
    {
        public const DordeDex.MI_IAPI.DispenseFromUsage Job = DordeDex.MI_IAPI.DispenseFromUsage.Reserve;
    }

    // Tables that TransferWorkOrderToSalesController names by nameof.
    public enum MI_DIReader
    {
        MIWOH,
        MIWOD
    }
}
