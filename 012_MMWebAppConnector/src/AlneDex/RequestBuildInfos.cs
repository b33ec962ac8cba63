/*
 * Defines three enums; the first two set each member's integer explicitly, so reordering them
 * leaves their numbers unchanged.
 */
namespace AlneDex
{
    public enum ItemTrack
    {
        // NOT TRACKED
        NONE = 0,
        // TRACKED BY LOT
        LOT = 1,
        // TRACKED BY SERIAL
        SERIAL = 2
    }

    public enum ItemResourceType
    {
        // RAW MATERIAL
        RAW_MATERIAL = 0,
        // RESOURCE
        RESOURCE = 1,
        // ASSEMBLED
        ASSEMBLED = 2,
        // BULK ISSUE
        BULK_ISSUE = 3,
        // OUTSIDE PROCESSING
        OUTSIDE_PROCESSING = 4
    }

    public enum ShopOperationTypes
    {
        /// <summary>
        /// Implicit values count from zero, so ScrapAssembly is 5; inserting or reordering members
        /// renumbers every later one.
        /// </summary>
        Start,
        Complete,
        LogTime,
        LogLabor,
        ScrapComponent,
        ScrapAssembly
    }
}
