/*
 * Holds static lookup tables that translate the field names a request uses into column
 * definitions, one Dictionary per table, all built before the first use of any field of
 * GenericMappings and then shared by every caller for the life of the process. Each
 * GenericTableColDef entry carries a label string, three flags, an integer that orders the entries
 * whose third flag is set, and an optional array of related names. Nothing here reads the maps:
 * callers look up request keys in the map they need. The dictionaries use the default comparer, so
 * a key matches only with its exact casing.
 */
using DordeDex;
using System.Collections.Generic;

/* STANDARD IXVILOR Code-Section */

namespace AlneDex.Controllers
{
    /// <summary>
    /// Static holder only: every member is a public static readonly field. readonly stops a field
    /// from being pointed at a new Dictionary, but it does not stop callers from adding, removing
    /// or replacing entries, and such a change would be seen by every other user in the process.
    /// Every map is filled by collection-initializer Add calls, so a repeated key in any map throws
    /// ArgumentException while the type initializes. That surfaces as a TypeInitializationException
    /// on first access to any map, not just the one with the repeat. Each entry is a separate new
    /// GenericTableColDef, so no instance is shared between maps.
    /// </summary>
    public static class GenericMappings
    {
        /// <summary>
        /// Two-part key: itemId at position 0 and locId at position 1 are the only entries with the
        /// third flag set, and both have the second flag clear. Every other entry sets the first
        /// two flags. Labels repeat the request keys exactly, so MIILOCMASTER["qStk"] returns a
        /// definition whose label is also qStk. Because lookups are case-sensitive, "QStk" or
        /// "qstk" is a different key: the indexer throws KeyNotFoundException for it, and
        /// TryGetValue returns false. Non-key entries pass 0 as the integer, so 0 alone does not
        /// mark a key column; only the third flag does.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIILOCMASTER = new Dictionary<string, GenericTableColDef>
        {
            // Foreign Keys : 
            // Param Key  : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "itemId", new GenericTableColDef("itemId", true, false, true, 0, null) },
            { "locId", new GenericTableColDef("locId", true, false, true, 1, null) },
            { "pick", new GenericTableColDef("pick", true, true, false, 0, null) },
            { "qStk", new GenericTableColDef("qStk", true, true, false, 0, null) },
            { "qWIP", new GenericTableColDef("qWIP", true, true, false, 0, null) },
            { "qRes", new GenericTableColDef("qRes", true, true, false, 0, null) },
            { "qOrd", new GenericTableColDef("qOrd", true, true, false, 0, null) },
            { "maxLvl", new GenericTableColDef("maxLvl", true, true, false, 0, null) },
            { "ordLvl", new GenericTableColDef("ordLvl", true, true, false, 0, null) },
            { "minLvl", new GenericTableColDef("minLvl", true, true, false, 0, null) },
            { "ordQty", new GenericTableColDef("ordQty", true, true, false, 0, null) },
            { "variance", new GenericTableColDef("variance", true, true, false, 0, null) },
            { "lstPIDt", new GenericTableColDef("lstPIDt", true, true, false, 0, null) },
            { "lstUseDate", new GenericTableColDef("lstUseDate", true, true, false, 0, null) },
        };

        /// <summary>
        /// Three-part key, read in integer order: bomItem (0), bomRev (1), opCode (2), each with
        /// the second flag clear. The blank line in the initializer only separates key entries for
        /// the reader; a Dictionary keeps no grouping, and its enumeration order is not something
        /// to rely on. Code that needs the key sequence therefore has to sort on the integer rather
        /// than walk the map. The entry names match MIBORD one for one, but this map passes null
        /// for every related-name array, whereas MIBORD ties lineNbr to bomItem and bomRev.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIBORDMASTER = new Dictionary<string, GenericTableColDef>
        {
            // Foreign Keys : 
            // Param Key       : Class Key         : Pkey : Nullable : PkeyIndex : FKeys
            { "bomItem",        new GenericTableColDef("bomItem",        true, false, true, 0, null) },
            { "bomRev",         new GenericTableColDef("bomRev",         true, false, true, 1, null) },
            { "opCode",         new GenericTableColDef("opCode",         true, false, true, 2, null) },

            { "lineNbr",        new GenericTableColDef("lineNbr",        true, true, false, 0, null) },
            { "wcId",           new GenericTableColDef("wcId",           true, true, false, 0, null) },
            { "toolId",         new GenericTableColDef("toolId",         true, true, false, 0, null) },
            { "batchSize",      new GenericTableColDef("batchSize",      true, true, false, 0, null) },
            { "cycleTime",      new GenericTableColDef("cycleTime",      true, true, false, 0, null) },
            { "setupTime",      new GenericTableColDef("setupTime",      true, true, false, 0, null) },
            { "preopTime",      new GenericTableColDef("preopTime",      true, true, false, 0, null) },
            { "postTime",       new GenericTableColDef("postTime",       true, true, false, 0, null) },
            { "cmnt",           new GenericTableColDef("cmnt",           true, true, false, 0, null) },
            { "overlap",        new GenericTableColDef("overlap",        true, true, false, 0, null) },
            { "milestone",      new GenericTableColDef("milestone",      true, true, false, 0, null) },
            { "ctlGroupId",     new GenericTableColDef("ctlGroupId",     true, true, false, 0, null) },
        };

        /// <summary>
        /// Single-column key: itemId at position 0, with the second flag clear. totQStk, totQRes,
        /// totQWip and totQOrd are the only entries with all three flags clear. Every other non-key
        /// entry sets the first two flags. The names overlap with MIITEM, but the sets differ: the
        /// totQ totals and itemCost exist only here, while entries such as lead, cStd, suplId or
        /// the a0 to a2 monitor fields exist only in MIITEM. A request key that is valid for one
        /// map can therefore be missing from the other.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIITEMMASTER = new Dictionary<string, GenericTableColDef>
        {
            // Foreign Keys : 
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "itemId",     new GenericTableColDef("itemId",     true, false, true, 0, null) },
            { "descr",      new GenericTableColDef("descr",      true, true, false, 0, null) },
            { "xdesc",      new GenericTableColDef("xdesc",      true, true, false, 0, null) },
            { "sales",      new GenericTableColDef("sales",      true, true, false, 0, null) },
            { "type",       new GenericTableColDef("type",       true, true, false, 0, null) },
            { "status",     new GenericTableColDef("status",     true, true, false, 0, null) },
            { "totQStk",    new GenericTableColDef("totQStk",    false, false, false, 0, null) },
            { "totQRes",    new GenericTableColDef("totQRes",    false, false, false, 0, null) },
            { "totQWip",    new GenericTableColDef("totQWip",    false, false, false, 0, null) },
            { "totQOrd",    new GenericTableColDef("totQOrd",    false, false, false, 0, null) },
            { "ref",        new GenericTableColDef("ref",        true, true, false, 0, null) },
            { "pick",       new GenericTableColDef("pick",       true, true, false, 0, null) },
            { "uOfM",       new GenericTableColDef("uOfM",       true, true, false, 0, null) },
            { "poUOfM",     new GenericTableColDef("poUOfM",     true, true, false, 0, null) },
            { "uConvFact",  new GenericTableColDef("uConvFact",  true, true, false, 0, null) },
            { "cycle",      new GenericTableColDef("cycle",      true, true, false, 0, null) },
            { "unitWgt",    new GenericTableColDef("unitWgt",    true, true, false, 0, null) },
            { "itemCost",   new GenericTableColDef("itemCost",   true, true, false, 0, null) },
            { "track",      new GenericTableColDef("track",      true, true, false, 0, null) },
            { "lotMeth",    new GenericTableColDef("lotMeth",    true, true, false, 0, null) },
            { "glId",       new GenericTableColDef("glId",       true, true, false, 0, null) },
            { "revId",      new GenericTableColDef("revId",      true, true, false, 0, null) },
        };

        /// <summary>
        /// Smallest job map: five entries, with jobId as the only key entry at position 0 and its
        /// second flag clear. The other four set the first two flags. Labels equal the request
        /// keys. The five entries match the first five of MIJOBHDETAILS name for name and flag for
        /// flag, so the DETAILS map is this map plus six cost totals. "class" is an ordinary string
        /// key here and needs no escaping, since it never becomes a C# identifier in this code.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIJOBHMASTER = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "jobId",      new GenericTableColDef("jobId",     true, false, true, 0, null) },
            { "jobName",    new GenericTableColDef("jobName",   true, true, false, 0, null) },
            { "status",     new GenericTableColDef("status",    true, true, false, 0, null) },
            { "class",      new GenericTableColDef("class",     true, true, false, 0, null) },
            { "docPath",    new GenericTableColDef("docPath",   true, true, false, 0, null) },
        };

        /// <summary>
        /// Same jobId key at position 0 and same first five entries as MIJOBHMASTER. It adds
        /// totCStk, totCWip, totCRes, totCOrd, totCUsed and totCRecd with all three flags clear.
        /// MIJOBH uses the same six keys but sets the first two flags on them, so the two maps give
        /// opposite answers for those names; pass the map that matches the operation. Labels here
        /// repeat the keys, while MIJOBH gives captions such as "Accumulated Stock Cost". segId
        /// exists only in MIJOBH.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIJOBHDETAILS = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "jobId",      new GenericTableColDef("jobId",     true, false, true, 0, null) },
            { "jobName",    new GenericTableColDef("jobName",   true, true, false, 0, null) },
            { "status",     new GenericTableColDef("status",    true, true, false, 0, null) },
            { "class",      new GenericTableColDef("class",     true, true, false, 0, null) },
            { "docPath",    new GenericTableColDef("docPath",   true, true, false, 0, null) },
            { "totCStk",    new GenericTableColDef("totCStk",   false, false, false, 0, null) },
            { "totCWip",    new GenericTableColDef("totCWip",   false, false, false, 0, null) },
            { "totCRes",    new GenericTableColDef("totCRes",   false, false, false, 0, null) },
            { "totCOrd",    new GenericTableColDef("totCOrd",   false, false, false, 0, null) },
            { "totCUsed",   new GenericTableColDef("totCUsed",  false, false, false, 0, null) },
            { "totCRecd",   new GenericTableColDef("totCRecd",  false, false, false, 0, null) },
        };

        /// <summary>
        /// Two-part key: bomItem (0) and bomRev (1). Unlike MIBOMH, these key entries set the
        /// second flag. Every entry in this map sets the first two flags, including totQWip,
        /// whereas MIBOMHDETAILS clears all flags on its totals. This map carries docPath and
        /// descr, which MIBOMHDETAILS lacks. It in turn lacks maxLead, autoBuild, yield, assyLead,
        /// qPerLead and rollup, which only MIBOMHDETAILS and MIBOMH carry. Because keys are
        /// compared case-sensitively, each spelling used here is the only one that matches in this
        /// map.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIBOMHMASTER = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "bomItem",        new GenericTableColDef("bomItem",       true, true, true, 0, null) },
            { "bomRev",         new GenericTableColDef("bomRev",        true, true, true, 1, null) },
            { "revCmnt",        new GenericTableColDef("revCmnt",       true, true, false, 0, null) },
            { "author",         new GenericTableColDef("author",        true, true, false, 0, null) },
            { "lstMainDt",      new GenericTableColDef("lstMainDt",     true, true, false, 0, null) },
            { "ecoNum",         new GenericTableColDef("ecoNum",        true, true, false, 0, null) },
            { "revDt",          new GenericTableColDef("revDt",         true, true, false, 0, null) },
            { "effStartDt",     new GenericTableColDef("effStartDt",    true, true, false, 0, null) },
            { "effEndDt",       new GenericTableColDef("effEndDt",      true, true, false, 0, null) },
            { "ovride",         new GenericTableColDef("ovride",        true, true, false, 0, null) },
            { "docPath",        new GenericTableColDef("docPath",       true, true, false, 0, null) },
            { "totQWip",        new GenericTableColDef("totQWip",       true, true, false, 0, null) },
            { "totQres",        new GenericTableColDef("totQres",       true, true, false, 0, null) },
            { "descr",          new GenericTableColDef("descr",         true, true, false, 0, null) },
            { "ecoDocPath",     new GenericTableColDef("ecoDocPath",    true, true, false, 0, null) },
        };

        /// <summary>
        /// Same bomItem (0), bomRev (1) key as MIBOMHMASTER, again with the second flag set on
        /// both. totQWip, totQRes and maxLead are the only entries with all three flags clear. All
        /// the others set the first two flags. Compared with MIBOMH, the same three names flip from
        /// all clear here to both flags set there, and opCnt exists only in MIBOMH. So a check on
        /// the first flag for "maxLead" answers differently depending on which of the two maps is
        /// passed. Labels repeat the keys.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIBOMHDETAILS = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "bomItem",        new GenericTableColDef("bomItem",       true, true, true, 0, null) },
            { "bomRev",         new GenericTableColDef("bomRev",        true, true, true, 1, null) },
            { "totQWip",        new GenericTableColDef("totQWip",       false, false, false, 0, null) },
            { "totQRes",        new GenericTableColDef("totQRes",       false, false, false, 0, null) },
            { "maxLead",        new GenericTableColDef("maxLead",       false, false, false, 0, null) },
            { "lstMainDt",      new GenericTableColDef("lstMainDt",     true, true, false, 0, null) },
            { "autoBuild",      new GenericTableColDef("autoBuild",     true, true, false, 0, null) },
            { "yield",          new GenericTableColDef("yield",         true, true, false, 0, null) },
            { "assyLead",       new GenericTableColDef("assyLead",      true, true, false, 0, null) },
            { "qPerLead",       new GenericTableColDef("qPerLead",      true, true, false, 0, null) },
            { "rollup",         new GenericTableColDef("rollup",        true, true, false, 0, null) },
            { "revCmnt",        new GenericTableColDef("revCmnt",       true, true, false, 0, null) },
            { "author",         new GenericTableColDef("author",        true, true, false, 0, null) },
            { "ecoNum",         new GenericTableColDef("ecoNum",        true, true, false, 0, null) },
            { "revDt",          new GenericTableColDef("revDt",         true, true, false, 0, null) },
            { "effStartDt",     new GenericTableColDef("effStartDt",    true, true, false, 0, null) },
            { "effEndDt",       new GenericTableColDef("effEndDt",      true, true, false, 0, null) },
            { "ovride",         new GenericTableColDef("ovride",        true, true, false, 0, null) },
            { "ecoDocPath",     new GenericTableColDef("ecoDocPath",    true, true, false, 0, null) },
        };

        /// <summary>
        /// Three-part key: bomItem (0), bomRev (1), bomEntry (2). All three set the second flag,
        /// and in fact every entry in this map sets the first two flags. The non-key entries are
        /// the same as in MIBOMD minus altItems, and this map passes null for every related-name
        /// array, so the lineNbr link to bomItem and bomRev exists only in MIBOMD. Labels repeat
        /// the request keys rather than using the captions MIBOMD gives, such as "Component Item
        /// No." for partId.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIBOMDMASTER = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "bomItem",        new GenericTableColDef("bomItem",       true, true, true, 0, null) },
            { "bomRev",         new GenericTableColDef("bomRev",        true, true, true, 1, null) },
            { "bomEntry",       new GenericTableColDef("bomEntry",      true, true, true, 2, null) },

            { "lineNbr",        new GenericTableColDef("lineNbr",       true, true, false, 0, null) },
            { "dType",          new GenericTableColDef("dType",         true, true, false, 0, null) },
            { "partId",         new GenericTableColDef("partId",        true, true, false, 0, null) },
            { "srcLoc",         new GenericTableColDef("srcLoc",        true, true, false, 0, null) },
            { "qty",            new GenericTableColDef("qty",           true, true, false, 0, null) },
            { "lead",           new GenericTableColDef("lead",          true, true, false, 0, null) },
            { "cmnt",           new GenericTableColDef("cmnt",          true, true, false, 0, null) },
            { "opCode",         new GenericTableColDef("opCode",        true, true, false, 0, null) },
        };

        /// <summary>
        /// Four-part key: bomItem (0), bomRev (1), bomEntry (2), uniquifier (3). The first three
        /// names and positions are the same as the MIBOMDMASTER key, so a key value from that map
        /// plus a uniquifier value fills positions 0 to 3 here. Every entry, key or not, sets the
        /// first two flags. With only seven entries, a request naming a field from MIBOMDMASTER
        /// such as qty or opCode finds nothing here and must be handled as a missing key.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIBOMDAMASTER = new Dictionary<string, GenericTableColDef> 
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "bomItem",        new GenericTableColDef("bomItem",       true, true, true, 0, null) },
            { "bomRev",         new GenericTableColDef("bomRev",        true, true, true, 1, null) },
            { "bomEntry",       new GenericTableColDef("bomEntry",      true, true, true, 2, null) },
            { "uniquifier",     new GenericTableColDef("uniquifier",    true, true, true, 3, null) },

            { "lineNbr",        new GenericTableColDef("lineNbr",       true, true, false, 0, null) },
            { "partId",         new GenericTableColDef("partId",        true, true, false, 0, null) },
            { "altPartId",      new GenericTableColDef("altPartId",     true, true, false, 0, null) },
        };

        /// <summary>
        /// Single-column key: itemId at position 0, with the second flag clear. cStd and cAvg are
        /// the only entries with all three flags clear; every other entry sets the first two.
        /// Labels are captions, not keys: MIITEM["uConvFact"] carries "Units Conversion Factor".
        /// Code that needs the request name must use the dictionary key, not the label. The monitor
        /// groups use keys prefixed a0, a1 and a2 but captions numbered 1, 2 and 3, so a fourth
        /// group would use a3 keys with "Monitor 4" captions.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIITEM = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key        : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "itemId",         new GenericTableColDef("Item No.",           true, false, true, 0, null) },
            { "descr",          new GenericTableColDef("Description",        true, true, false, 0, null) },
            { "xdesc",          new GenericTableColDef("Extended Description", true, true, false, 0, null) },
            { "ref",            new GenericTableColDef("Reference",          true, true, false, 0, null) },
            { "pick",           new GenericTableColDef("Pick Sequence",      true, true, false, 0, null) },
            { "sales",          new GenericTableColDef("Sales Item No.",     true, true, false, 0, null) },
            { "uOfM",           new GenericTableColDef("Stocking Units",     true, true, false, 0, null) },
            { "poUOfM",         new GenericTableColDef("Purchasing Units",   true, true, false, 0, null) },
            { "uConvFact",      new GenericTableColDef("Units Conversion Factor", true, true, false, 0, null) },
            { "glId",           new GenericTableColDef("Account Set",        true, true, false, 0, null) },
            { "segId",          new GenericTableColDef("GL Segment",         true, true, false, 0, null) },
            { "cycle",          new GenericTableColDef("Inventory Cycle",    true, true, false, 0, null) },
            { "type",           new GenericTableColDef("Item Type",          true, true, false, 0, null) },
            { "revId",          new GenericTableColDef("Current BOM Revision", true, true, false, 0, null) },
            { "track",          new GenericTableColDef("Serial/Lot Track Type", true, true, false, 0, null) },
            { "lead",           new GenericTableColDef("Order Lead (Days)",  true, true, false, 0, null) },
            { "minLvl",         new GenericTableColDef("Minimum",            true, true, false, 0, null) },
            { "maxLvl",         new GenericTableColDef("Maximum",            true, true, false, 0, null) },
            { "ordLvl",         new GenericTableColDef("Reorder Level",      true, true, false, 0, null) },
            { "ordQty",         new GenericTableColDef("Reorder Quantity",   true, true, false, 0, null) },
            { "variance",       new GenericTableColDef("Cumulative Variance", true, true, false, 0, null) },
            { "lotSz",          new GenericTableColDef("Lot Size",           true, true, false, 0, null) },
            { "cLast",          new GenericTableColDef("Recent Cost",        true, true, false, 0, null) },
            { "cStd",           new GenericTableColDef("Standard Cost",      false, false, false, 0, null) },
            { "cAvg",           new GenericTableColDef("Average Cost",       false, false, false, 0, null) },
            { "cLand",          new GenericTableColDef("Landed Cost",        true, true, false, 0, null) },
            { "unitWgt",        new GenericTableColDef("Unit Weight",        true, true, false, 0, null) },
            { "locId",          new GenericTableColDef("Preferred Location Number", true, true, false, 0, null) },
            { "suplId",         new GenericTableColDef("Preferred Supplier Number", true, true, false, 0, null) },
            { "mfgId",          new GenericTableColDef("Preferred Manufacturer No.", true, true, false, 0, null) },
            { "lotMeth",        new GenericTableColDef("Lot Dispensation Method", true, true, false, 0, null) },
            { "glAcct",         new GenericTableColDef("AP Invoice Account", true, true, false, 0, null) },
            { "apDist",         new GenericTableColDef("AP Distribution Code", true, true, false, 0, null) },
            { "a0Status",       new GenericTableColDef("Monitor 1 Status",   true, true, false, 0, null) },
            { "a0Func",         new GenericTableColDef("Monitor 1 Activity", true, true, false, 0, null) },
            { "a0Vol",          new GenericTableColDef("Monitor 1 Volume",   true, true, false, 0, null) },
            { "a0Off",          new GenericTableColDef("Monitor 1 Days Off", true, true, false, 0, null) },
            { "a1Status",       new GenericTableColDef("Monitor 2 Status",   true, true, false, 0, null) },
            { "a1Func",         new GenericTableColDef("Monitor 2 Activity", true, true, false, 0, null) },
            { "a1Vol",          new GenericTableColDef("Monitor 2 Volume",   true, true, false, 0, null) },
            { "a1Off",          new GenericTableColDef("Monitor 2 Days Off", true, true, false, 0, null) },
            { "a2Status",       new GenericTableColDef("Monitor 3 Status",   true, true, false, 0, null) },
            { "a2Func",         new GenericTableColDef("Monitor 3 Activity", true, true, false, 0, null) },
            { "a2Vol",          new GenericTableColDef("Monitor 3 Volume",   true, true, false, 0, null) },
            { "a2Off",          new GenericTableColDef("Monitor 3 Days Off", true, true, false, 0, null) },
            { "status",         new GenericTableColDef("Status",             true, true, false, 0, null) },
            { "bHuman",         new GenericTableColDef("Human Resource",     true, true, false, 0, null) },
            { "lstUseDt",       new GenericTableColDef("Last Used Date",     true, true, false, 0, null) },
            { "lstPIDt",        new GenericTableColDef("Last Physical Inventory Date", true, true, false, 0, null) },
            { "a0Start",        new GenericTableColDef("Monitor 1 Start Date", true, true, false, 0, null) },
            { "a0End",          new GenericTableColDef("Monitor 1 End Date", true, true, false, 0, null) },
            { "a1Start",        new GenericTableColDef("Monitor 2 Start Date", true, true, false, 0, null) },
            { "a1End",          new GenericTableColDef("Monitor 2 End Date", true, true, false, 0, null) },
            { "a2Start",        new GenericTableColDef("Monitor 3 Start Date", true, true, false, 0, null) },
            { "a2End",          new GenericTableColDef("Monitor 3 End Date", true, true, false, 0, null) },
        };

        /// <summary>
        /// Two-part key: bomItem (0) and bomRev (1), both with the second flag clear, unlike the
        /// BOM MASTER and DETAILS maps. Every non-key entry sets the first two flags, including
        /// totQWip, totQRes and maxLead, which MIBOMHDETAILS marks all clear. Captions are not
        /// derived from keys: descr is captioned "Comment", yield "Build Quantity", and totQWip
        /// "Allocated". A search by label will not find the request name, and a new entry must pair
        /// its key and caption explicitly.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIBOMH = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys     : 
            // Param Key        : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "bomItem",    new GenericTableColDef("Item No.",                 true, false, true, 0, null) },
            { "bomRev",     new GenericTableColDef("Revision No.",             true, false, true, 1, null) },
            { "rollup",     new GenericTableColDef("Cost Rollup Enabled",      true, true, false, 0, null) },
            { "mult",       new GenericTableColDef("Burden Rate",              true, true, false, 0, null) },
            { "yield",      new GenericTableColDef("Build Quantity",           true, true, false, 0, null) },
            { "autoBuild",  new GenericTableColDef("Auto-build",               true, true, false, 0, null) },
            { "lstMainDt",  new GenericTableColDef("Last Maintained",          true, true, false, 0, null) },
            { "descr",      new GenericTableColDef("Comment",                  true, true, false, 0, null) },
            { "author",     new GenericTableColDef("Author",                   true, true, false, 0, null) },
            { "ecoNum",     new GenericTableColDef("ECO No.",                  true, true, false, 0, null) },
            { "ovride",     new GenericTableColDef("Allow Effective Date Override", true, true, false, 0, null) },
            { "docPath",    new GenericTableColDef("Document Path",            true, true, false, 0, null) },
            { "assyLead",   new GenericTableColDef("Assembly Lead",            true, true, false, 0, null) },
            { "revCmnt",    new GenericTableColDef("Revision Comment",         true, true, false, 0, null) },
            { "ecoDocPath", new GenericTableColDef("ECO Document Path",        true, true, false, 0, null) },
            { "qPerLead",   new GenericTableColDef("Units Per Lead",           true, true, false, 0, null) },
            { "revDt",      new GenericTableColDef("Revision Date",            true, true, false, 0, null) },
            { "effStartDt", new GenericTableColDef("Effective From",           true, true, false, 0, null) },
            { "effEndDt",   new GenericTableColDef("Effective To",             true, true, false, 0, null) },
            { "totQWip",    new GenericTableColDef("Allocated",                true, true, false, 0, null) },
            { "totQRes",    new GenericTableColDef("Reserved",                 true, true, false, 0, null) },
            { "maxLead",    new GenericTableColDef("Maximum Lead",             true, true, false, 0, null) },
            { "opCnt",      new GenericTableColDef("Operation Count",          true, true, false, 0, null) },
        };

        /// <summary>
        /// Three-part key: bomItem (0), bomRev (1), bomEntry (2), the last captioned "Uniquifier".
        /// lineNbr is one of only two entries in all the maps with a related-name array:
        /// {"bomItem","bomRev"}. Those are the key entries at positions 0 and 1 of this same map,
        /// and bomEntry at 2 is left out. Every other entry passes null, so code that reads that
        /// argument has to treat null as no related columns. Each array literal is a new instance,
        /// so the one here is not shared with MIBORD's.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIBOMD = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys : 
            // Param Key  : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "bomItem",        new GenericTableColDef("Parent Item No.",   true, false, true, 0, null) },
            { "bomRev",         new GenericTableColDef("Revision No.",      true, false, true, 1, null) },
            { "bomEntry",       new GenericTableColDef("Uniquifier",        true, false, true, 2, null) },
            { "lineNbr",        new GenericTableColDef("Line",              true, true, false, 0, new string[] {"bomItem","bomRev"}) },
            { "dType",          new GenericTableColDef("Detail Type",       true, true, false, 0, null) },
            { "partId",         new GenericTableColDef("Component Item No.",true, true, false, 0, null) },
            { "qty",            new GenericTableColDef("Required Quantity", true, true, false, 0, null) },
            { "lead",           new GenericTableColDef("Lead (Days)",       true, true, false, 0, null) },
            { "cmnt",           new GenericTableColDef("Comment",           true, true, false, 0, null) },
            { "opCode",         new GenericTableColDef("Operation No.",     true, true, false, 0, null) },
            { "srcLoc",         new GenericTableColDef("Source Location",   true, true, false, 0, null) },
            { "altItems",       new GenericTableColDef("Alternative Items", true, true, false, 0, null) },
        };

        /// <summary>
        /// Three-part key: bomItem (0), bomRev (1), opCode (2), each with the second flag clear. As
        /// in MIBOMD, lineNbr carries {"bomItem","bomRev"}, naming positions 0 and 1 but not opCode
        /// at 2. Keys and captions share no words for the time fields: preopTime is "Queue Time",
        /// postTime is "Wait Time", cycleTime is "Run Time per Unit". MIMORD repeats the same
        /// key-to-caption pairs for those names, so a caption change here would leave the two maps
        /// labelling the same field differently.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIBORD = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "bomItem",    new GenericTableColDef("Parent Item No.",            true, false, true, 0, null) },
            { "bomRev",     new GenericTableColDef("BOM Revision No.",           true, false, true, 1, null) },
            { "opCode",     new GenericTableColDef("Operation No.",              true, false, true, 2, null) },
            { "lineNbr",    new GenericTableColDef("Line",                       true, true, false, 0, new string[] {"bomItem","bomRev"}) },
            { "wcId",       new GenericTableColDef("Work Center No.",            true, true, false, 0, null) },
            { "toolId",     new GenericTableColDef("Tool No.",                   true, true, false, 0, null) },
            { "batchSize",  new GenericTableColDef("Batch Size",                 true, true, false, 0, null) },
            { "cycleTime",  new GenericTableColDef("Run Time per Unit",          true, true, false, 0, null) },
            { "setupTime",  new GenericTableColDef("Batch Setup Time",           true, true, false, 0, null) },
            { "preopTime",  new GenericTableColDef("Queue Time",                 true, true, false, 0, null) },
            { "postTime",   new GenericTableColDef("Wait Time",                  true, true, false, 0, null) },
            { "cmnt",       new GenericTableColDef("Comment",                    true, true, false, 0, null) },
            { "overlap",    new GenericTableColDef("Overlap",                    true, true, false, 0, null) },
            { "milestone",  new GenericTableColDef("Milestone",                  true, true, false, 0, null) },
            { "ctlGroupId", new GenericTableColDef("Security Group",             true, true, false, 0, null) },
        };

        /// <summary>
        /// Single-column key: jobId at position 0, with the second flag clear. Every other entry
        /// sets the first two flags, including the six totC totals, which MIJOBHDETAILS marks all
        /// clear. segId appears only in this job-header map. The six "Accumulated ... Cost"
        /// captions reappear in MIJOBD, where the keys drop the tot prefix (cStk, cWip, cRes, cOrd,
        /// cUsed, cRecd) and every flag is clear. The same caption text therefore belongs to
        /// different keys in different maps.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIJOBH = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "jobId",      new GenericTableColDef("Job No.", true, false, true, 0, null) },
            { "jobName",    new GenericTableColDef("Description", true, true, false, 0, null) },
            { "class",      new GenericTableColDef("Account Set", true, true, false, 0, null) },
            { "segId",      new GenericTableColDef("G/L Segment Code", true, true, false, 0, null) },
            { "status",     new GenericTableColDef("Status", true, true, false, 0, null) },
            { "docPath",    new GenericTableColDef("Document Path", true, true, false, 0, null) },
            { "totCStk",    new GenericTableColDef("Accumulated Stock Cost", true, true, false, 0, null) },
            { "totCWip",    new GenericTableColDef("Accumulated WIP Cost", true, true, false, 0, null) },
            { "totCRes",    new GenericTableColDef("Accumulated Reserve Cost", true, true, false, 0, null) },
            { "totCOrd",    new GenericTableColDef("Accumulated On Order Cost", true, true, false, 0, null) },
            { "totCUsed",   new GenericTableColDef("Accumulated Used Cost", true, true, false, 0, null) },
            { "totCRecd",   new GenericTableColDef("Accumulated Received Cost", true, true, false, 0, null) },
        };

        /// <summary>
        /// Five-part key, the widest here: jobId (0), jobItem (1), part (2), locId (3), type (4).
        /// No entry in this map sets the first or second flag, key entries included, so nothing is
        /// marked writable. The non-key entries come in six pairs, one quantity (qStk, qWip, qRes,
        /// qOrd, qUsed, qRecd) and one cost (cStk, cWip and so on), labelled with matching words. A
        /// full key needs all five values in that order, one entry for each position from 0 to 4.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIJOBD = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "jobId",      new GenericTableColDef("Job No.", false, false, true, 0, null) },
            { "jobItem",    new GenericTableColDef("Item No.", false, false, true, 1, null) },
            { "part",       new GenericTableColDef("Part No.", false, false, true, 2, null) },
            { "locId",      new GenericTableColDef("Location No.", false, false, true, 3, null) },
            { "type",       new GenericTableColDef("Type", false, false, true, 4, null) },
            { "qStk",       new GenericTableColDef("Stock Quantity", false, false, false, 0, null) },
            { "qWip",       new GenericTableColDef("WIP Qty", false, false, false, 0, null) },
            { "qRes",       new GenericTableColDef("Reserve Qty", false, false, false, 0, null) },
            { "qOrd",       new GenericTableColDef("On Order Qty", false, false, false, 0, null) },
            { "qUsed",      new GenericTableColDef("Used Qty", false, false, false, 0, null) },
            { "qRecd",      new GenericTableColDef("Received Qty", false, false, false, 0, null) },
            { "cStk",       new GenericTableColDef("Accumulated Stock Cost", false, false, false, 0, null) },
            { "cWip",       new GenericTableColDef("Accumulated WIP Cost", false, false, false, 0, null) },
            { "cRes",       new GenericTableColDef("Accumulated Reserve Cost", false, false, false, 0, null) },
            { "cOrd",       new GenericTableColDef("Accumulated On Order Cost", false, false, false, 0, null) },
            { "cUsed",      new GenericTableColDef("Accumulated Used Cost", false, false, false, 0, null) },
            { "cRecd",      new GenericTableColDef("Accumulated Received Cost", false, false, false, 0, null) },
        };

        /// <summary>
        /// Single-column key: mohId at position 0, with the first flag set and the second clear.
        /// Entries run in caption order, from "Actual Labor Cost" to "Work Order Reference Count",
        /// so the key sits mid-list; only the integer marks its place. bomItem and bomRev are
        /// ordinary nullable entries here, not key entries as in the BOM maps. buildItem, markup,
        /// creator, jobId, locId, buildNonItem, onHold and icLoc set the first flag but not the
        /// second. The computed cost and quantity columns clear both.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIMOH = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "actLabCost", new GenericTableColDef("Actual Labor Cost", false, false, false, 0, null) },
            { "actMatCost", new GenericTableColDef("Actual Material Cost", false, false, false, 0, null) },
            { "actOhdCost", new GenericTableColDef("Actual Overhead Cost", false, false, false, 0, null) },
            { "wipQty",     new GenericTableColDef("Allocated", false, false, false, 0, null) },
            { "bomItem",    new GenericTableColDef("Assembly No.", true, true, false, 0, null) },
            { "bomRev",     new GenericTableColDef("Assembly Revision", true, true, false, 0, null) },
            { "buildNonItemDesc", new GenericTableColDef("Non-Stocked Build Item Description", true, true, false, 0, null) },
            { "buildItem",  new GenericTableColDef("Build Item No.", true, false, false,0, null) },
            { "closeDt",    new GenericTableColDef("Close Date", false, false, false, 0, null) },
            { "endQty",     new GenericTableColDef("Completed", false, false, false, 0, null) },
            { "endDt",      new GenericTableColDef("Completion Date", true, true, false, 0, null) },
            { "markup",     new GenericTableColDef("Cost Markup Factor", true, false, false, 0, null) },
            { "creator",    new GenericTableColDef("Created By", true, false, false, 0, null) },
            { "cumCost",    new GenericTableColDef("Cumulative Cost", false, false, false, 0, null) },
            { "customer",   new GenericTableColDef("Customer", true, true, false, 0, null) },
            { "descr",      new GenericTableColDef("Description", true, true, false, 0, null) },
            { "docPath",    new GenericTableColDef("Document Path", true, true, false, 0, null) },
            { "hdrTxt1",    new GenericTableColDef("Header/Footer Text 1", true, true, false, 0, null) },
            { "hdrTxt2",    new GenericTableColDef("Header/Footer Text 2", true, true, false, 0, null) },
            { "hdrTxt3",    new GenericTableColDef("Header/Footer Text 3", true, true, false, 0, null) },
            { "hdrTxt4",    new GenericTableColDef("Header/Footer Text 4", true, true, false, 0, null) },
            { "jobId",      new GenericTableColDef("Job No.", true, false, false, 0, null) },
            { "lstMaintDt", new GenericTableColDef("Last Maintained", false, false, false, 0, null) },
            { "locId",      new GenericTableColDef("Location No.", true, false, false, 0, null) },
            { "mohId",      new GenericTableColDef("Mfg. Order No.", true, false, true, 0, null) },
            { "buildNonItem", new GenericTableColDef("Not Stocked", true, false, false, 0, null) },
            { "notes",      new GenericTableColDef("Notes", true, true, false, 0, null) },
            { "onHold",     new GenericTableColDef("On Hold", true, false, false, 0, null) },
            { "opCnt",      new GenericTableColDef("Operation Count", false, false, false, 0, null) },
            { "ordDt",      new GenericTableColDef("Order Date", true, true, false, 0, null) },
            { "ordQty",     new GenericTableColDef("Ordered", true, true, false, 0, null) },
            { "prStat",     new GenericTableColDef("Print Status", true, true, false, 0, null) },
            { "priority",   new GenericTableColDef("Priority", true, true, false, 0, null) },
            { "relLabCost", new GenericTableColDef("Projected Labor Cost", false, false, false, 0, null) },
            { "releaseCost", new GenericTableColDef("Projected Material Cost", false, false, false, 0, null) },
            { "relOvrhdCost", new GenericTableColDef("Projected Overhead Cost", false, false, false, 0, null) },
            { "releaseDt",  new GenericTableColDef("Release Date", false, false, false, 0, null) },
            { "relOrdQty",  new GenericTableColDef("Release Order Quantity", false, false, false, 0, null) },
            { "releaser",   new GenericTableColDef("Released By", false, false, false, 0, null) },
            { "resQty",     new GenericTableColDef("Reserved", false, false, false, 0, null) },
            { "buildSales", new GenericTableColDef("Sales Item No.", true, true, false, 0, null) },
            { "icLoc",      new GenericTableColDef("Sales Location", true, false, false, 0, null) },
            { "oeOrdDtLn",  new GenericTableColDef("Sales Order Detail No.", true, true, false, 0, null) },
            { "oeOrdNo",    new GenericTableColDef("Sales Order No.", true, true, false, 0, null) },
            { "soShipDt",   new GenericTableColDef("Sales Order Ship Date", true, true, false, 0, null) },
            { "icTransQty", new GenericTableColDef("Sales Transfer Quantity", false, false, false, 0, null) },
            { "startDt",    new GenericTableColDef("Start Date", true, true, false, 0, null) },
            { "moStat",     new GenericTableColDef("Status", false, false, false, 0, null) },
            { "totMatCost", new GenericTableColDef("Total Material Cost", false, false, false, 0, null) },
            { "totScrapCost", new GenericTableColDef("Total Scrap Cost", false, false, false, 0, null) },
            { "stdLabCost", new GenericTableColDef("Used Labor Cost", false, false, false, 0, null) },
            { "stdMatCost", new GenericTableColDef("Used Material Cost", false, false, false, 0, null) },
            { "stdOhdCost", new GenericTableColDef("Used Overhead Cost", false, false, false, 0, null) },
            { "chkValidEndDt", new GenericTableColDef("Validate Ship Date", true, true, false, 0, null) },
            { "woRefCount", new GenericTableColDef("Work Order Reference Count", false, false, false, 0, null) },
        };

        /// <summary>
        /// Two-part key: mohId (0) with the first flag set, and momdId (1), captioned "Uniquifier",
        /// with the first flag clear. Entries are in caption order, so the two key entries are far
        /// apart. overRide is the only entry with the first flag clear and the second set. lineNbr
        /// is an all-clear ordinary entry, not part of the key, unlike MIBOMD where it carries
        /// related names. The last entry has no trailing comma; C# accepts either form, so
        /// appending an entry means adding one before it.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIMOMD = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys : 
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "lead",       new GenericTableColDef("Assy. Lead (Days)", true, true, false, 0, null) },
            { "overRide",   new GenericTableColDef("Auto-build Override", false, true, false, 0, null) },
            { "bomRev",     new GenericTableColDef("BOM Revision No.", true, false, false, 0, null) },
            { "childOrdId", new GenericTableColDef("Child MO No.", true, true, false, 0, null) },
            { "cmnt",       new GenericTableColDef("Comment", true, true, false, 0, null) },
            { "endQty",     new GenericTableColDef("Completed", false, false, false, 0, null) },
            { "partId",     new GenericTableColDef("Component Item No.", true, false, false, 0, null) },
            { "dType",      new GenericTableColDef("Detail Type", true, false, false, 0, null) },
            { "lineNbr",    new GenericTableColDef("Line", false, false, false, 0, null) },
            { "matCost",    new GenericTableColDef("Material Cost", false, false, false, 0, null) },
            { "mohId",      new GenericTableColDef("Mfg. Order No.", true, false, true, 0, null) },
            { "nonItem",    new GenericTableColDef("Non-stocked", true, false, false, 0, null) },
            { "nonItemCost", new GenericTableColDef("Non-stocked Item Cost", true, false, false, 0, null) },
            { "nonItemDesc", new GenericTableColDef("Non-stocked Item Description", true, true, false, 0, null) },
            { "podQty",     new GenericTableColDef("On Purchase Order", false, false, false, 0, null) },
            { "opCode",     new GenericTableColDef("Operation No.", true, true, false, 0, null) },
            { "relQty",     new GenericTableColDef("Released Qty.", false, false, false, 0, null) },
            { "reqQty",     new GenericTableColDef("Required Qty.", true, true, false, 0, null) },
            { "resQty",     new GenericTableColDef("Reserve", false, false, false, 0, null) },
            { "scrapCost",  new GenericTableColDef("Scrap Cost", false, false, false, 0, null) },
            { "scrapQty",   new GenericTableColDef("Scrapped", false, false, false, 0, null) },
            { "srcLoc",     new GenericTableColDef("Source Location", false, false, false, 0, null) },
            { "momdId",     new GenericTableColDef("Uniquifier", false, false, true, 1, null) },
            { "qty",        new GenericTableColDef("Unit Required Qty.", false, false, false, 0, null) },
            { "wipQty",     new GenericTableColDef("WIP",                false, false, false, 0, null) }
        };

        /// <summary>
        /// Two-part key: mohId (0) with the first flag clear, and opCode (1) with the first flag
        /// set. This is the reverse of MIMOMD, where the mohId key entry sets the first flag.
        /// opCode is listed before mohId because entries follow caption order ("Operation No."
        /// before "Order No."), but the integer still puts mohId first. pohId and pohRev are
        /// ordinary entries here with the first two flags set, not key entries. The run, start and
        /// usage-cost columns clear every flag.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIMORD = new Dictionary<string, GenericTableColDef> 
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "actLabCost", new GenericTableColDef("Actual Labor Cost", false, false, false, 0, null) },
            { "actMatCost", new GenericTableColDef("Actual Material Cost", false, false, false, 0, null) },
            { "actOvrhdCost", new GenericTableColDef("Actual Overhead Cost", false, false, false, 0, null) },
            { "runTime",    new GenericTableColDef("Actual Run Time", false, false, false, 0, null) },
            { "setupTime",  new GenericTableColDef("Batch Setup Time", true, true, false, 0, null) },
            { "batchSize",  new GenericTableColDef("Batch Size", true, true, false, 0, null) },
            { "cmnt",       new GenericTableColDef("Comment", true, true, false, 0, null) },
            { "cumCost",    new GenericTableColDef("Cumulative Cost", false, false, false, 0, null) },
            { "stdLabCost", new GenericTableColDef("Labor Usage Cost", false, false, false, 0, null) },
            { "lineNbr",    new GenericTableColDef("Line", false, false, false, 0, null) },
            { "stdMatCost", new GenericTableColDef("Material Usage Cost", false, false, false, 0, null) },
            { "milestone",  new GenericTableColDef("Milestone", true, true, false, 0, null) },
            { "opCode",     new GenericTableColDef("Operation No.", true, false, true, 1, null) },
            { "startDt",    new GenericTableColDef("Operation Start Date/Time", false, false, false, 0, null) },
            { "mohId",      new GenericTableColDef("Order No.", false, false, true, 0, null) },
            { "stdOvrhdCost", new GenericTableColDef("Overhead Usage Cost", false, false, false, 0, null) },
            { "overlap",    new GenericTableColDef("Overlap", true, true, false, 0, null) },
            { "pohId",      new GenericTableColDef("PO No.", true, true, false, 0, null) },
            { "pohRev",     new GenericTableColDef("PO Revision", true, true, false, 0, null) },
            { "compQty",    new GenericTableColDef("Quantity Completed", false, false, false, 0, null) },
            { "startQty",   new GenericTableColDef("Quantity Started", false, false, false, 0, null) },
            { "preopTime",  new GenericTableColDef("Queue Time", true, true, false, 0, null) },
            { "cycleTime",  new GenericTableColDef("Run Time per Unit", true, true, false, 0, null) },
            { "ctlGroupId", new GenericTableColDef("Security Group", true, true, false, 0, null) },
            { "toolId",     new GenericTableColDef("Tool No.", true, true, false, 0, null) },
            { "postTime",   new GenericTableColDef("Wait Time", true, true, false, 0, null) },
            { "wcId",       new GenericTableColDef("Work Center No.", true, true, false, 0, null) },
        };

        /// <summary>
        /// Two-part key: pohId (0) with the first flag set, and pohRev (1) with it clear. Tax data
        /// comes in numbered sets from 1 to 5: taxAmt, taxCode, taxBase, taxClass, taxIncl and
        /// taxRate. Only taxClass1 to taxClass5 set the first two flags, and the unsuffixed taxAmt
        /// is a separate all-clear entry. poDt, prorMeth and suplId set the first flag without the
        /// second. amt, addCostId, glAcct and cmnt set both.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIPOC = new Dictionary<string, GenericTableColDef> 
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "glAcct",     new GenericTableColDef("A/P Invoice Account No.", true, true, false, 0, null) },
            { "addCostId",  new GenericTableColDef("Additional Cost", true, true, false, 0, null) },
            { "amt",        new GenericTableColDef("Amount", true, true, false, 0, null) },
            { "amtInvoiced", new GenericTableColDef("Amount Invoiced", false, false, false, 0, null) },
            { "amtProRate", new GenericTableColDef("Amount To Prorate", false, false, false, 0, null) },
            { "classAxis",  new GenericTableColDef("Class Type - items", false, false, false, 0, null) },
            { "cmnt",       new GenericTableColDef("Comment", true, true, false, 0, null) },
            { "curId",      new GenericTableColDef("Currency", false, false, false, 0, null) },
            { "rate",       new GenericTableColDef("Currency Rate", false, false, false, 0, null) },
            { "poDt",       new GenericTableColDef("Date", true, false, false, 0, null) },
            { "descr",      new GenericTableColDef("Description", false, false, false, 0, null) },
            { "invoiceNo",  new GenericTableColDef("Invoice No.", false, false, false, 0, null) },
            { "invoiced",   new GenericTableColDef("Invoiced", false, false, false, 0, null) },
            { "lineNbr",    new GenericTableColDef("Line", false, false, false, 0, null) },
            { "rateOper",   new GenericTableColDef("Operator", false, false, false, 0, null) },
            { "prorMeth",   new GenericTableColDef("Proration Method", true, false, false, 0, null) },
            { "pohId",      new GenericTableColDef("Purchase Order Id", true, false, true, 0, null) },
            { "pohRev",     new GenericTableColDef("Purchase Order Revision", false, false, true, 1, null) },
            { "dStatus",    new GenericTableColDef("Status", false, false, false, 0, null) },
            { "suplId",     new GenericTableColDef("Supplier", true, false, false, 0, null) },
            { "taxAmt",     new GenericTableColDef("Tax Amount", false, false, false, 0, null) },
            { "taxAmt1",    new GenericTableColDef("Tax Amount 1", false, false, false, 0, null) },
            { "taxAmt2",    new GenericTableColDef("Tax Amount 2", false, false, false, 0, null) },
            { "taxAmt3",    new GenericTableColDef("Tax Amount 3", false, false, false, 0, null) },
            { "taxAmt4",    new GenericTableColDef("Tax Amount 4", false, false, false, 0, null) },
            { "taxAmt5",    new GenericTableColDef("Tax Amount 5", false, false, false, 0, null) },
            { "taxCode1",   new GenericTableColDef("Tax Authority 1", false, false, false, 0, null) },
            { "taxCode2",   new GenericTableColDef("Tax Authority 2", false, false, false, 0, null) },
            { "taxCode3",   new GenericTableColDef("Tax Authority 3", false, false, false, 0, null) },
            { "taxCode4",   new GenericTableColDef("Tax Authority 4", false, false, false, 0, null) },
            { "taxCode5",   new GenericTableColDef("Tax Authority 5", false, false, false, 0, null) },
            { "taxBase1",   new GenericTableColDef("Tax Base 1", false, false, false, 0, null) },
            { "taxBase2",   new GenericTableColDef("Tax Base 2", false, false, false, 0, null) },
            { "taxBase3",   new GenericTableColDef("Tax Base 3", false, false, false, 0, null) },
            { "taxBase4",   new GenericTableColDef("Tax Base 4", false, false, false, 0, null) },
            { "taxBase5",   new GenericTableColDef("Tax Base 5", false, false, false, 0, null) },
            { "taxClass1",  new GenericTableColDef("Tax Class 1", true, true, false, 0, null) },
            { "taxClass2",  new GenericTableColDef("Tax Class 2", true, true, false, 0, null) },
            { "taxClass3",  new GenericTableColDef("Tax Class 3", true, true, false, 0, null) },
            { "taxClass4",  new GenericTableColDef("Tax Class 4", true, true, false, 0, null) },
            { "taxClass5",  new GenericTableColDef("Tax Class 5", true, true, false, 0, null) },
            { "taxIncl1",   new GenericTableColDef("Tax Included 1", false, false, false, 0, null) },
            { "taxIncl2",   new GenericTableColDef("Tax Included 2", false, false, false, 0, null) },
            { "taxIncl3",   new GenericTableColDef("Tax Included 3", false, false, false, 0, null) },
            { "taxIncl4",   new GenericTableColDef("Tax Included 4", false, false, false, 0, null) },
            { "taxIncl5",   new GenericTableColDef("Tax Included 5", false, false, false, 0, null) },
            { "taxRate1",   new GenericTableColDef("Tax Rate 1", false, false, false, 0, null) },
            { "taxRate2",   new GenericTableColDef("Tax Rate 2", false, false, false, 0, null) },
            { "taxRate3",   new GenericTableColDef("Tax Rate 3", false, false, false, 0, null) },
            { "taxRate4",   new GenericTableColDef("Tax Rate 4", false, false, false, 0, null) },
            { "taxRate5",   new GenericTableColDef("Tax Rate 5", false, false, false, 0, null) },
            { "tType",      new GenericTableColDef("Trans Type - purchase", false, false, false, 0, null) },
            { "pocId",      new GenericTableColDef("Uniquifier", false, false, false, 0, null) },
        };

        /// <summary>
        /// Every entry clears both of the first two flags, so nothing in this map is marked
        /// writable or nullable. The key is three-part: pohId (0), pohRev (1), poSuplId (2). The
        /// numbered tax sets repeat MIPOC's keys, but here taxClass1 to taxClass5 are all clear
        /// too. city, state, zip and country are the same keys MIPOHX uses for its ship-to fields,
        /// where they set both flags. The last entry has no trailing comma.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIPOCV = new Dictionary<string, GenericTableColDef> 
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "adr1",       new GenericTableColDef("Address 1", false, false, false, 0, null) },
            { "adr2",       new GenericTableColDef("Address 2", false, false, false, 0, null) },
            { "adr3",       new GenericTableColDef("Address 3", false, false, false, 0, null) },
            { "adr4",       new GenericTableColDef("Address 4", false, false, false, 0, null) },
            { "city",       new GenericTableColDef("City", false, false, false, 0, null) },
            { "classAxis",  new GenericTableColDef("Class Type - supplier", false, false, false, 0, null) },
            { "contact",    new GenericTableColDef("Contact", false, false, false, 0, null) },
            { "country",    new GenericTableColDef("Country", false, false, false, 0, null) },
            { "curId",      new GenericTableColDef("Currency", false, false, false, 0, null) },
            { "dateMatch",  new GenericTableColDef("Date Match", false, false, false, 0, null) },
            { "email",      new GenericTableColDef("E-mail", false, false, false, 0, null) },
            { "fax",        new GenericTableColDef("Fax", false, false, false, 0, null) },
            { "name",       new GenericTableColDef("Name", false, false, false, 0, null) },
            { "pohId",      new GenericTableColDef("Purchase Order Id", false, false, true, 0, null) },
            { "pohRev",     new GenericTableColDef("Purchase Order Revision", false, false, true, 1, null) },
            { "rate",       new GenericTableColDef("Rate", false, false, false, 0, null) },
            { "rateDt",     new GenericTableColDef("Rate Date", false, false, false, 0, null) },
            { "rateOper",   new GenericTableColDef("Rate Operator", false, false, false, 0, null) },
            { "rateType",   new GenericTableColDef("Rate Type", false, false, false, 0, null) },
            { "spread",     new GenericTableColDef("Spread", false, false, false, 0, null) },
            { "state",      new GenericTableColDef("State/Province", false, false, false, 0, null) },
            { "poSuplId",   new GenericTableColDef("Supplier No.", false, false, true, 2, null) },
            { "taxCode1",   new GenericTableColDef("Tax Authority 1", false, false, false, 0, null) },
            { "taxCode2",   new GenericTableColDef("Tax Authority 2", false, false, false, 0, null) },
            { "taxCode3",   new GenericTableColDef("Tax Authority 3", false, false, false, 0, null) },
            { "taxCode4",   new GenericTableColDef("Tax Authority 4", false, false, false, 0, null) },
            { "taxCode5",   new GenericTableColDef("Tax Authority 5", false, false, false, 0, null) },
            { "taxClass1",  new GenericTableColDef("Tax Class 1", false, false, false, 0, null) },
            { "taxClass2",  new GenericTableColDef("Tax Class 2", false, false, false, 0, null) },
            { "taxClass3",  new GenericTableColDef("Tax Class 3", false, false, false, 0, null) },
            { "taxClass4",  new GenericTableColDef("Tax Class 4", false, false, false, 0, null) },
            { "taxClass5",  new GenericTableColDef("Tax Class 5", false, false, false, 0, null) },
            { "txGroup",    new GenericTableColDef("Tax Group", false, false, false, 0, null) },
            { "phone",      new GenericTableColDef("Telephone", false, false, false, 0, null) },
            { "terms",      new GenericTableColDef("Terms", false, false, false, 0, null) },
            { "tType",      new GenericTableColDef("Trans Type - purchase", false, false, false, 0, null) },
            { "zip",        new GenericTableColDef("Zip/Postal", false, false, false, 0, null) }
        };

        /// <summary>
        /// Three-part key: pohId (0), pohRev (1), lineNbr (2). lineNbr appears earlier in the
        /// initializer, because entries follow caption order, but its integer puts it last. podId,
        /// captioned "Detail No.", is an ordinary entry with all flags clear. dType, itemId, jobId
        /// and price set the first flag but not the second. poXStk has the same caption, "Units
        /// Conversion Factor", as uConvFact in MIITEM, so a caption points to a key only within one
        /// map.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIPOD = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "idDist",     new GenericTableColDef("A/P Dist. Code", false, false, false, 0, null) },
            { "acctId",     new GenericTableColDef("A/P Invoice Account No", true, true, false, 0, null) },
            { "adCost",     new GenericTableColDef("Additional Cost", false, false, false, 0, null) },
            { "addCost",    new GenericTableColDef("Additional Cost Total", false, false, false, 0, null) },
            { "classAxis",  new GenericTableColDef("Class Axis - Items", false, false, false, 0, null) },
            { "cmt",        new GenericTableColDef("Comment", true, true, false, 0, null) },
            { "realDueDt",  new GenericTableColDef("Current Due", false, false, false, 0, null) },
            { "rate",       new GenericTableColDef("Current Rate", false, false, false, 0, null) },
            { "descr",      new GenericTableColDef("Description", false, false, false, 0, null) },
            { "podId",      new GenericTableColDef("Detail No.", false, false, false, 0, null) },
            { "dType",      new GenericTableColDef("Detail Type", true, false, false, 0, null) },
            { "initDueDt",  new GenericTableColDef("Initial Due", true, true, false, 0, null) },
            { "invoiced",   new GenericTableColDef("Invoiced", false, false, false, 0, null) },
            { "cInvoiced",  new GenericTableColDef("Invoiced Cost", false, false, false, 0, null) },
            { "qInvoiced",  new GenericTableColDef("Invoiced Qty", false, false, false, 0, null) },
            { "itemId",     new GenericTableColDef("Item No.", true, false, false, 0, null) },
            { "jobId",      new GenericTableColDef("Job No.", true, false, false, 0, null) },
            { "lastRecvDt", new GenericTableColDef("Last Received", false, false, false, 0, null) },
            { "lineNbr",    new GenericTableColDef("Line No.", false, false, true, 2, null) },
            { "locId",      new GenericTableColDef("Location No.", true, true, false, 0, null) },
            { "mfgId",      new GenericTableColDef("Manufacturer No.", true, true, false, 0, null) },
            { "mohId",      new GenericTableColDef("Mfg. Order No.", true, true, false, 0, null) },
            { "momdId",     new GenericTableColDef("MO Material Detail", true, true, false, 0, null) },
            { "rateOper",   new GenericTableColDef("Operator", false, false, false, 0, null) },
            { "ordered",    new GenericTableColDef("Ordered", true, true, false, 0, null) },
            { "pohId",      new GenericTableColDef("PO No.", true, false, true, 0, null) },
            { "pohRev",     new GenericTableColDef("PO Revision", false, false, true, 1, null) },
            { "promisedDt", new GenericTableColDef("Promised Due", false, false, false, 0, null) },
            { "poUOfM",     new GenericTableColDef("Purchase U/M", true, true, false, 0, null) },
            { "received",   new GenericTableColDef("Received", false, false, false, 0, null) },
            { "dStatus",    new GenericTableColDef("Status", false, false, false, 0, null) },
            { "viCode",     new GenericTableColDef("Supplier Item No.", true, true, false, 0, null) },
            { "taxAmt1",    new GenericTableColDef("Tax Amount 1", false, false, false, 0, null) },
            { "taxAmt2",    new GenericTableColDef("Tax Amount 2", false, false, false, 0, null) },
            { "taxAmt3",    new GenericTableColDef("Tax Amount 3", false, false, false, 0, null) },
            { "taxAmt4",    new GenericTableColDef("Tax Amount 4", false, false, false, 0, null) },
            { "taxAmt5",    new GenericTableColDef("Tax Amount 5", false, false, false, 0, null) },
            { "taxCode1",   new GenericTableColDef("Tax Authority 1", false, false, false, 0, null) },
            { "taxCode2",   new GenericTableColDef("Tax Authority 2", false, false, false, 0, null) },
            { "taxCode3",   new GenericTableColDef("Tax Authority 3", false, false, false, 0, null) },
            { "taxCode4",   new GenericTableColDef("Tax Authority 4", false, false, false, 0, null) },
            { "taxCode5",   new GenericTableColDef("Tax Authority 5", false, false, false, 0, null) },
            { "taxBase1",   new GenericTableColDef("Tax Base 1", false, false, false, 0, null) },
            { "taxBase2",   new GenericTableColDef("Tax Base 2", false, false, false, 0, null) },
            { "taxBase3",   new GenericTableColDef("Tax Base 3", false, false, false, 0, null) },
            { "taxBase4",   new GenericTableColDef("Tax Base 4", false, false, false, 0, null) },
            { "taxBase5",   new GenericTableColDef("Tax Base 5", false, false, false, 0, null) },
            { "taxClass1",  new GenericTableColDef("Tax Class 1", true, true, false, 0, null) },
            { "taxClass2",  new GenericTableColDef("Tax Class 2", true, true, false, 0, null) },
            { "taxClass3",  new GenericTableColDef("Tax Class 3", true, true, false, 0, null) },
            { "taxClass4",  new GenericTableColDef("Tax Class 4", true, true, false, 0, null) },
            { "taxClass5",  new GenericTableColDef("Tax Class 5", true, true, false, 0, null) },
            { "taxIncl1",   new GenericTableColDef("Tax Included 1", false, false, false, 0, null) },
            { "taxIncl2",   new GenericTableColDef("Tax Included 2", false, false, false, 0, null) },
            { "taxIncl3",   new GenericTableColDef("Tax Included 3", false, false, false, 0, null) },
            { "taxIncl4",   new GenericTableColDef("Tax Included 4", false, false, false, 0, null) },
            { "taxIncl5",   new GenericTableColDef("Tax Included 5", false, false, false, 0, null) },
            { "taxRate1",   new GenericTableColDef("Tax Rate 1", false, false, false, 0, null) },
            { "taxRate2",   new GenericTableColDef("Tax Rate 2", false, false, false, 0, null) },
            { "taxRate3",   new GenericTableColDef("Tax Rate 3", false, false, false, 0, null) },
            { "taxRate4",   new GenericTableColDef("Tax Rate 4", false, false, false, 0, null) },
            { "taxRate5",   new GenericTableColDef("Tax Rate 5", false, false, false, 0, null) },
            { "tType",      new GenericTableColDef("Trans Type - Purchase", false, false, false, 0, null) },
            { "cost",       new GenericTableColDef("Unit Cost", false, false, false, 0, null) },
            { "price",      new GenericTableColDef("Unit Price", true, false, false, 0, null) },
            { "unitWgt",    new GenericTableColDef("Unit Weight", true, true, false, 0, null) },
            { "poXStk",     new GenericTableColDef("Units Conversion Factor", true, true, false, 0, null) },
        };

        /// <summary>
        /// Every entry clears the first two flags. The key has four parts: pohId (0), pohRev (1),
        /// podLn (2), pocId (3). In the initializer pocId comes before podLn, since entries follow
        /// caption order, yet the integers reverse them, so sorting by integer gives pohId, pohRev,
        /// podLn, pocId. The position-2 key is named podLn here but lineNbr in MIPOD, so matching
        /// rows across the two maps needs the names from each map, not one shared name.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIPODC = new Dictionary<string, GenericTableColDef> 
        {   // Foreign Keys :
            // Param Key     : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "addCostId",  new GenericTableColDef("Additional Cost",               false, false, false, 0, null) },
            { "amt",        new GenericTableColDef("Amount",                        false, false, false, 0, null) },
            { "fAmt",       new GenericTableColDef("Amount (Home Currency)",        false, false, false, 0, null) },
            { "poDt",       new GenericTableColDef("Date",                          false, false, false, 0, null) },
            { "descr",      new GenericTableColDef("Description",                   false, false, false, 0, null) },
            { "extPrice",   new GenericTableColDef("Extended Price",                false, false, false, 0, null) },
            { "extWgt",     new GenericTableColDef("Extended Weight",               false, false, false, 0, null) },
            { "include",    new GenericTableColDef("Include",                       false, false, false, 0, null) },
            { "pocId",      new GenericTableColDef("PO Cost Line No.",              false, false, true, 3, null) },
            { "podLn",      new GenericTableColDef("PO Line No.",                   false, false, true, 2, null) },
            { "pohId",      new GenericTableColDef("PO No.",                        false, false, true, 0, null) },
            { "pohRev",     new GenericTableColDef("PO Revision",                   false, false, true, 1, null) },
            { "processed",  new GenericTableColDef("Processed",                     false, false, false, 0, null) },
            { "qty",        new GenericTableColDef("Prorated Quantity",             false, false, false, 0, null) },
            { "srcCur",     new GenericTableColDef("Source Currency",               false, false, false, 0, null) },
            { "suplId",     new GenericTableColDef("Supplier",                      false, false, false, 0, null) },
            { "fTaxAmt",    new GenericTableColDef("Tax Amount (Home Currency)",    false, false, false, 0, null) },
            { "taxAmt",     new GenericTableColDef("Tax Amount",                    false, false, false, 0, null) },
            { "price",      new GenericTableColDef("Unit Price",                    false, false, false, 0, null) },
        };

        /// <summary>
        /// Two-part key: pohId (0) with the first flag set, and pohRev (1) with it clear, the same
        /// pattern as MIPOC and MIPOHX. taxClass1 to taxClass5 set the first flag but clear the
        /// second here, while MIPOC and MIPOD set both. The unsuffixed taxAmt, captioned
        /// "(manual)", sets both, while taxAmt1 to taxAmt5 clear both. The rate operator key is
        /// rateOp here and rateOper in MIPOC and MIPOD. Because comparison is case-sensitive and
        /// exact, each map accepts only its own spelling.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIPOH = new Dictionary<string, GenericTableColDef> 
        {   // Foreign Keys :
            // Param Key      : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "apBatch",      new GenericTableColDef("A/P Batch No.",             false, false, false, 0, null) },
            { "apEntry",      new GenericTableColDef("A/P Entry No.",             false, false, false, 0, null) },
            { "bLocId",       new GenericTableColDef("Bill to Location",          true, true, false, 0, null) },
            { "buyer",        new GenericTableColDef("Buyer",                     true, true, false, 0, null) },
            { "classAxis",    new GenericTableColDef("Class Type - supplier",     false, false, false, 0, null) },
            { "closeDt",      new GenericTableColDef("Close Date",                false, false, false, 0, null) },
            { "contact",      new GenericTableColDef("Contact",                   true, true, false, 0, null) },
            { "dateMatch",    new GenericTableColDef("Date Match",                false, false, false, 0, null) },
            { "expDt",        new GenericTableColDef("Expedited Date",            false, false, false, 0, null) },
            { "fob",          new GenericTableColDef("FOB",                       true, true, false, 0, null) },
            { "freight",      new GenericTableColDef("Freight",                   true, true, false, 0, null) },
            { "homeCur",      new GenericTableColDef("Home Currency",             false, false, false, 0, null) },
            { "acctId",       new GenericTableColDef("Invoice Distribution Account", false, false, false, 0, null) },
            { "distId",       new GenericTableColDef("Invoice Distribution Code", false, false, false, 0, null) },
            { "invoiced",     new GenericTableColDef("Invoiced",                  false, false, false, 0, null) },
            { "totInvoiced",  new GenericTableColDef("Invoiced Amount",           false, false, false, 0, null) },
            { "jobId",        new GenericTableColDef("Job No.",                   true, true, false, 0, null) },
            { "maintDt",      new GenericTableColDef("Last Maintained",           false, false, false, 0, null) },
            { "name",         new GenericTableColDef("Name",                      false, false, false, 0, null) },
            { "poUser",       new GenericTableColDef("Opened By",                 false, false, false, 0, null) },
            { "ordDt",        new GenericTableColDef("Order Date",                true, true, false, 0, null) },
            { "pohId",        new GenericTableColDef("PO No.",                    true, false, true, 0, null) },
            { "pohRev",       new GenericTableColDef("PO Revision",               false, false, true, 1, null) },
            { "prntStatus",   new GenericTableColDef("Print Status",              true, true, false, 0, null) },
            { "prntDt",       new GenericTableColDef("Printed Date",              false, false, false, 0, null) },
            { "rate",         new GenericTableColDef("Rate",                      false, false, false, 0, null) },
            { "rateDt",       new GenericTableColDef("Rate Date",                 false, false, false, 0, null) },
            { "rateOp",       new GenericTableColDef("Rate Operator",             false, false, false, 0, null) },
            { "rateType",     new GenericTableColDef("Rate Type",                 false, false, false, 0, null) },
            { "totReceived",  new GenericTableColDef("Received Amount",           false, false, false, 0, null) },
            { "locId",        new GenericTableColDef("Ship Location",             true, true, false, 0, null) },
            { "shpVia",       new GenericTableColDef("Ship Via",                  true, true, false, 0, null) },
            { "srcCur",       new GenericTableColDef("Source Currency",           false, false, false, 0, null) },
            { "spread",       new GenericTableColDef("Spread",                    false, false, false, 0, null) },
            { "poStatus",     new GenericTableColDef("Status",                    false, false, false, 0, null) },
            { "idInvc",       new GenericTableColDef("Supplier Invoice No.",      false, false, false, 0, null) },
            { "suplId",       new GenericTableColDef("Supplier No.",              true, false, false, 0, null) },
            { "taxAmt",       new GenericTableColDef("Tax Amount (manual)",       true, true, false, 0, null) },
            { "taxAmt1",      new GenericTableColDef("Tax Amount 1",              false, false, false, 0, null) },
            { "taxAmt2",      new GenericTableColDef("Tax Amount 2",              false, false, false, 0, null) },
            { "taxAmt3",      new GenericTableColDef("Tax Amount 3",              false, false, false, 0, null) },
            { "taxAmt4",      new GenericTableColDef("Tax Amount 4",              false, false, false, 0, null) },
            { "taxAmt5",      new GenericTableColDef("Tax Amount 5",              false, false, false, 0, null) },
            { "taxCode1",     new GenericTableColDef("Tax Authority 1",           false, false, false, 0, null) },
            { "taxCode2",     new GenericTableColDef("Tax Authority 2",           false, false, false, 0, null) },
            { "taxCode3",     new GenericTableColDef("Tax Authority 3",           false, false, false, 0, null) },
            { "taxCode4",     new GenericTableColDef("Tax Authority 4",           false, false, false, 0, null) },
            { "taxCode5",     new GenericTableColDef("Tax Authority 5",           false, false, false, 0, null) },
            { "taxBase1",     new GenericTableColDef("Tax Base 1",                false, false, false, 0, null) },
            { "taxBase2",     new GenericTableColDef("Tax Base 2",                false, false, false, 0, null) },
            { "taxBase3",     new GenericTableColDef("Tax Base 3",                false, false, false, 0, null) },
            { "taxBase4",     new GenericTableColDef("Tax Base 4",                false, false, false, 0, null) },
            { "taxBase5",     new GenericTableColDef("Tax Base 5",                false, false, false, 0, null) },
            { "taxClass1",    new GenericTableColDef("Tax Class 1",               true, false, false, 0, null) },
            { "taxClass2",    new GenericTableColDef("Tax Class 2",               true, false, false, 0, null) },
            { "taxClass3",    new GenericTableColDef("Tax Class 3",               true, false, false, 0, null) },
            { "taxClass4",    new GenericTableColDef("Tax Class 4",               true, false, false, 0, null) },
            { "taxClass5",    new GenericTableColDef("Tax Class 5",               true, false, false, 0, null) },
            { "taxGrp",       new GenericTableColDef("Tax Group",                 true, true, false, 0, null) },
            { "taxIncl1",     new GenericTableColDef("Tax Included 1",            false, false, false, 0, null) },
            { "taxIncl2",     new GenericTableColDef("Tax Included 2",            false, false, false, 0, null) },
            { "taxIncl3",     new GenericTableColDef("Tax Included 3",            false, false, false, 0, null) },
            { "taxIncl4",     new GenericTableColDef("Tax Included 4",            false, false, false, 0, null) },
            { "taxIncl5",     new GenericTableColDef("Tax Included 5",            false, false, false, 0, null) },
            { "terms",        new GenericTableColDef("Terms",                     true, true, false, 0, null) },
            { "totAddTax",    new GenericTableColDef("Total Additional Cost Tax(Hom)", false, false, false, 0, null) },
            { "totAddCost",   new GenericTableColDef("Total Additional Cost(Hom)", false, false, false, 0, null) },
            { "totOrdered",   new GenericTableColDef("Total Amount",              false, false, false, 0, null) },
            { "totTaxAmt",    new GenericTableColDef("Total Tax",                 false, false, false, 0, null) },
            { "tType",        new GenericTableColDef("Trans Type - purchase",     false, false, false, 0, null) },
        };

        /// <summary>
        /// Two-part key: pohId (0) with the first flag set, and pohRev (1) with it clear. Every
        /// non-key entry sets the first two flags. Bill-to keys carry a bill prefix (billCty,
        /// billCntry, billShpTo1 to 4, billZip, billSt), while the ship-to keys are bare (city,
        /// country, shpTo1 to 4, zip, state). Only the captions show which side a bare key belongs
        /// to. Header and footer text comes as hdrTxt1 to hdrTxt4, the same keys and captions MIMOH
        /// uses.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIPOHX = new Dictionary<string, GenericTableColDef> 
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "billCty",    new GenericTableColDef("Bill to City", true, true, false, 0, null) },
            { "billCntry",  new GenericTableColDef("Bill to Country", true, true, false, 0, null) },
            { "billShpTo1", new GenericTableColDef("Bill to Line 1", true, true, false, 0, null) },
            { "billShpTo2", new GenericTableColDef("Bill to Line 2", true, true, false, 0, null) },
            { "billShpTo3", new GenericTableColDef("Bill to Line 3", true, true, false, 0, null) },
            { "billShpTo4", new GenericTableColDef("Bill to Line 4", true, true, false, 0, null) },
            { "billZip",    new GenericTableColDef("Bill to Postal Code", true, true, false, 0, null) },
            { "billSt",     new GenericTableColDef("Bill to State", true, true, false, 0, null) },
            { "docPath",    new GenericTableColDef("Document Path", true, true, false, 0, null) },
            { "hdrTxt1",    new GenericTableColDef("Header/Footer Text 1", true, true, false, 0, null) },
            { "hdrTxt2",    new GenericTableColDef("Header/Footer Text 2", true, true, false, 0, null) },
            { "hdrTxt3",    new GenericTableColDef("Header/Footer Text 3", true, true, false, 0, null) },
            { "hdrTxt4",    new GenericTableColDef("Header/Footer Text 4", true, true, false, 0, null) },
            { "notes",      new GenericTableColDef("Notes", true, true, false, 0, null) },
            { "pohId",      new GenericTableColDef("Purchase Order Header Id", true, false, true, 0, null) },
            { "pohRev",     new GenericTableColDef("Purchase Order Header Revision", false, false, true, 1, null) },
            { "city",       new GenericTableColDef("Ship to City", true, true, false, 0, null) },
            { "country",    new GenericTableColDef("Ship to Country", true, true, false, 0, null) },
            { "shpTo1",     new GenericTableColDef("Ship to Line 1", true, true, false, 0, null) },
            { "shpTo2",     new GenericTableColDef("Ship to Line 2", true, true, false, 0, null) },
            { "shpTo3",     new GenericTableColDef("Ship to Line 3", true, true, false, 0, null) },
            { "shpTo4",     new GenericTableColDef("Ship to Line 4", true, true, false, 0, null) },
            { "zip",        new GenericTableColDef("Ship to Postal Code", true, true, false, 0, null) },
            { "state",      new GenericTableColDef("Ship to State", true, true, false, 0, null) },
        };

        /// <summary>
        /// Two-part key: wohId (0), listed last with the first flag set and the second clear, and
        /// wodId (1), captioned "Entry No.", with both clear. soShipDt is the only non-key entry
        /// that sets the first flag without the second; MIMOH sets both on it. chkValidEndDt is
        /// captioned "Check Late Ship" here but "Validate Ship Date" in MIMOH, so one key carries
        /// different captions across maps. lineNbr is an all-clear ordinary entry.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIWOD = new Dictionary<string, GenericTableColDef> 
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "wipQty",         new GenericTableColDef("Allocated", false, false, false, 0, null) },
            { "bomRev",         new GenericTableColDef("BOM Revision No.", true, true, false, 0, null) },
            { "chkValidEndDt",  new GenericTableColDef("Check Late Ship", true, true, false, 0, null) },
            { "cmnt",           new GenericTableColDef("Comment", true, true, false, 0, null) },
            { "endQty",         new GenericTableColDef("Completed", false, false, false, 0, null) },
            { "realEndDt",      new GenericTableColDef("Current Completion Date", true, true, false, 0, null) },
            { "realStartDt",    new GenericTableColDef("Current Start Date", true, true, false, 0, null) },
            { "customer",       new GenericTableColDef("Customer", true, true, false, 0, null) },
            { "wodId",          new GenericTableColDef("Entry No.", false, false, true, 1, null) },
            { "initEndDt",      new GenericTableColDef("Initial Completion Date", false, false, false, 0, null) },
            { "initStartDt",    new GenericTableColDef("Initial Start Date", false, false, false, 0, null) },
            { "partId",         new GenericTableColDef("Item No.", true, true, false, 0, null) },
            { "jobId",          new GenericTableColDef("Job No.", true, true, false, 0, null) },
            { "lineNbr",        new GenericTableColDef("Line No.", false, false, false, 0, null) },
            { "locId",          new GenericTableColDef("Location No.", true, true, false, 0, null) },
            { "mohId",          new GenericTableColDef("Manufacturing Order No.", true, true, false, 0, null) },
            { "reqQty",         new GenericTableColDef("Ordered", true, true, false, 0, null) },
            { "resQty",         new GenericTableColDef("Reserved", false, false, false, 0, null) },
            { "icLoc",          new GenericTableColDef("Sales Location", true, true, false, 0, null) },
            { "oeOrdDtLn",      new GenericTableColDef("Sales Order Detail No.", true, true, false, 0, null) },
            { "oeOrdNo",        new GenericTableColDef("Sales Order No.", true, true, false, 0, null) },
            { "soShipDt",       new GenericTableColDef("Sales Order Ship Date", true, false, false, 0, null) },
            { "icTransQty",     new GenericTableColDef("Sales Transfer Quantity", false, false, false, 0, null) },
            { "status",         new GenericTableColDef("Status", false, false, false, 0, null) },
            { "wohId",          new GenericTableColDef("Work Order No.", true, false, true, 0, null) },
        };

        /// <summary>
        /// Single-column key: wohId at position 0, with the first flag set and the second clear.
        /// creator is the only other entry with that combination. onHold sets both flags here but
        /// only the first in MIMOH, so the maps differ for a request that omits it. The release and
        /// maintenance entries (releaseDt, releaser, lstMaintDt, status) clear every flag. The rest
        /// (descr, docPath, jobId, locId, priority, oeOrdNo) set the first two.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIWOH = new Dictionary<string, GenericTableColDef> 
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "creator",        new GenericTableColDef("Created By", true, false,false, 0, null) },
            { "descr",          new GenericTableColDef("Description", true, true, false, 0, null) },
            { "docPath",        new GenericTableColDef("Document Path", true, true, false, 0, null) },
            { "jobId",          new GenericTableColDef("Job No.", true, true, false, 0, null) },
            { "lstMaintDt",     new GenericTableColDef("Last Maintained", false, false, false, 0, null) },
            { "locId",          new GenericTableColDef("Location No.", true, true, false, 0, null) },
            { "onHold",         new GenericTableColDef("On Hold", true, true, false, 0, null) },
            { "priority",       new GenericTableColDef("Priority", true, true, false, 0, null) },
            { "releaseDt",      new GenericTableColDef("Release Date", false, false, false, 0, null) },
            { "releaser",       new GenericTableColDef("Released By", false, false, false, 0, null) },
            { "oeOrdNo",        new GenericTableColDef("Sales Order No.", true, true, false, 0, null) },
            { "status",         new GenericTableColDef("Status", false, false, false, 0, null) },
            { "wohId",          new GenericTableColDef("Work Order No.", true, false, true, 0, null) },
        };

        /// <summary>
        /// Every entry clears the first two flags. The only key entry is "dummy" at position 0,
        /// which is its whole key. Captions are single PascalCase words without spaces, unlike the
        /// table maps. result, entry, lastEntry, bincnt, sltcnt and restartMsg repeat in MIXWOPC
        /// with identical captions. Other shared keys differ in caption: wohId is "WOID" here and
        /// "WorkOrderID" there, and xvarCId is "XvarItemID" here and "SalesItemID" there. Code that
        /// shows labels will therefore print different text for the same request key.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIXMOPC = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "dummy",          new GenericTableColDef("Dummy", false, false, true, 0, null) },
            { "date",           new GenericTableColDef("Date", false, false, false, 0, null) },
            { "mode",           new GenericTableColDef("Mode", false, false, false, 0, null) },
            { "dbMode",         new GenericTableColDef("DBMode", false, false, false, 0, null) },
            { "type",           new GenericTableColDef("ProcessType", false, false, false, 0, null) },
            { "mohId",          new GenericTableColDef("ManufacturingOrderID", false, false, false, 0, null) },
            { "momdId",         new GenericTableColDef("DetailId", false, false, false, 0, null) },
            { "lineNbr",        new GenericTableColDef("LineNumber", false, false, false, 0, null) },
            { "opCode",         new GenericTableColDef("OpCode", false, false, false, 0, null) },
            { "qty",            new GenericTableColDef("Quantity", false, false, false, 0, null) },
            { "runTime",        new GenericTableColDef("RunTime", false, false, false, 0, null) },
            { "ovride",         new GenericTableColDef("Override", false, false, false, 0, null) },
            { "comment",        new GenericTableColDef("Comment", false, false, false, 0, null) },
            { "inverseDir",     new GenericTableColDef("InverseDirection", false, false, false, 0, null) },
            { "useAltItems",    new GenericTableColDef("UseAlternateItems", false, false, false, 0, null) },
            { "queue",          new GenericTableColDef("Queue", false, false, false, 0, null) },
            { "itemId",         new GenericTableColDef("ItemNumber", false, false, false, 0, null) },
            { "binId",          new GenericTableColDef("BinID", false, false, false, 0, null) },
            { "wohId",          new GenericTableColDef("WOID", false, false, false, 0, null) },
            { "xvarCId",        new GenericTableColDef("XvarItemID", false, false, false, 0, null) },
            { "xvarICLoc",      new GenericTableColDef("XvarItemLocation", false, false, false, 0, null) },
            { "pohId",          new GenericTableColDef("PONumber", false, false, false, 0, null) },
            { "pohRev",         new GenericTableColDef("PORevision", false, false, false, 0, null) },
            { "inclChild",      new GenericTableColDef("IncludeChildren", false, false, false, 0, null) },
            { "inclSubAssy",    new GenericTableColDef("IncludeSubAssemblies", false, false, false, 0, null) },
            { "bolType",        new GenericTableColDef("BOLType", false, false, false, 0, null) },
            { "tranLevel",      new GenericTableColDef("TransactionLevel", false, false, false, 0, null) },
            { "result",         new GenericTableColDef("Result", false, false, false, 0, null) },
            { "entry",          new GenericTableColDef("Entry", false, false, false, 0, null) },
            { "lastEntry",      new GenericTableColDef("LastEntry", false, false, false, 0, null) },
            { "bincnt",         new GenericTableColDef("BinCount", false, false, false, 0, null) },
            { "sltcnt",         new GenericTableColDef("SLTCount", false, false, false, 0, null) },
            { "restartMsg",     new GenericTableColDef("RestartMessage", false, false, false, 0, null) },
        };

        /// <summary>
        /// Four entries with a two-part key: itemId (0) and lotId (1), both with the first flag set
        /// and the second clear. descr and expireDt set both. Captions are PascalCase words such as
        /// "ItemId" and "ExpireDate", matching the style of the X maps rather than the spaced
        /// captions of MIITEM. The itemId key here is the same string as MIITEM's single-column
        /// key, so one request value can be looked up in both maps without renaming.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MISLNH = new Dictionary<string, GenericTableColDef> 
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "itemId",     new GenericTableColDef("ItemId", true, false, true, 0, null) },
            { "lotId",      new GenericTableColDef("LotId", true, false, true, 1, null) },
            { "descr",      new GenericTableColDef("Description", true, true, false, 0, null) },
            { "expireDt",   new GenericTableColDef("ExpireDate", true, true, false, 0, null) },
        };

        /// <summary>
        /// No entry sets the third flag, so collecting key entries from this map yields an empty
        /// set, unlike MIXMOPC, whose "dummy" entry fills position 0. Every entry also clears the
        /// first two flags. The first four keys (date, mode, dbMode, type) carry the same captions
        /// as in MIXMOPC and MIXCHK. wodId here is captioned "WorkOrderDetailID" and is an ordinary
        /// entry, while in MIWOD the same key sits at key position 1.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIXWOPC = new Dictionary<string, GenericTableColDef>
        {   // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "date",           new GenericTableColDef("Date", false, false, false, 0, null) },
            { "mode",           new GenericTableColDef("Mode", false, false, false, 0, null) },
            { "dbMode",         new GenericTableColDef("DBMode", false, false, false, 0, null) },
            { "type",           new GenericTableColDef("ProcessType", false, false, false, 0, null) },
            { "locId",          new GenericTableColDef("LocationID", false, false, false, 0, null) },
            { "binId",          new GenericTableColDef("BinID", false, false, false, 0, null) },
            { "jobId",          new GenericTableColDef("JobID", false, false, false, 0, null) },
            { "qty",            new GenericTableColDef("Quantity", false, false, false, 0, null) },
            { "ovride",         new GenericTableColDef("Override", false, false, false, 0, null) },
            { "comment",        new GenericTableColDef("Comment", false, false, false, 0, null) },
            { "useAltItems",    new GenericTableColDef("UseAlternateItems", false, false, false, 0, null) },
            { "wohId",          new GenericTableColDef("WorkOrderID", false, false, false, 0, null) },
            { "wodId",          new GenericTableColDef("WorkOrderDetailID", false, false, false, 0, null) },
            { "xvarCId",        new GenericTableColDef("SalesItemID", false, false, false, 0, null) },
            { "xvarICLoc",      new GenericTableColDef("SalesLocatinID", false, false, false, 0, null) },
            { "itemId",         new GenericTableColDef("ItemNumber", false, false, false, 0, null) },
            { "result",         new GenericTableColDef("Result", false, false, false, 0, null) },
            { "entry",          new GenericTableColDef("Entry", false, false, false, 0, null) },
            { "lastEntry",      new GenericTableColDef("LastEntry", false, false, false, 0, null) },
            { "bincnt",         new GenericTableColDef("BinCount", false, false, false, 0, null) },
            { "sltcnt",         new GenericTableColDef("SLTCount", false, false, false, 0, null) },
            { "restartMsg",     new GenericTableColDef("RestartMessage", false, false, false, 0, null) },
        };

        /// <summary>
        /// Nine entries, none with any flag set, so this map defines no key columns and marks
        /// nothing writable or nullable. date, mode, dbMode and type share their captions with
        /// MIXMOPC and MIXWOPC, and itemId and locId match MIXWOPC's "ItemNumber" and "LocationID".
        /// The three keys with an xvar prefix occur only in this map, and each caption carries a
        /// lowercase x prefix. A lookup of any other X-map key, such as qty or wohId, finds nothing
        /// here.
        /// </summary>
        public static readonly Dictionary<string, GenericTableColDef> MIXCHK = new Dictionary<string, GenericTableColDef>
        { // Foreign Keys :
            // Param Key    : Class Key     : Pkey : Nullable : PkeyIndex : FKeys
            { "date",           new GenericTableColDef("Date", false, false, false, 0, null) },
            { "mode",           new GenericTableColDef("Mode", false, false, false, 0, null) },
            { "dbMode",         new GenericTableColDef("DBMode", false, false, false, 0, null) },
            { "type",           new GenericTableColDef("ProcessType", false, false, false, 0, null) },
            { "itemId",         new GenericTableColDef("ItemNumber", false, false, false, 0, null) },
            { "locId",          new GenericTableColDef("LocationID", false, false, false, 0, null) },
            { "xvarPOId",       new GenericTableColDef("xPurchaseOrderID", false, false, false, 0, null) },
            { "xvarXol",        new GenericTableColDef("xXol", false, false, false, 0, null) },
            { "xvarXDtl",       new GenericTableColDef("xDetail", false, false, false, 0, null) },
        };
    }
}
