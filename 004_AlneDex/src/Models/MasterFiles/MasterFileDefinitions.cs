/*
 * Describes a fixed set of inventory tables column by column and publishes them through a lookup
 * keyed by table name. Each table definition is a static list of column entries, and each entry
 * gives an id, a display label and a value type. Where set, an entry also gives a primary-key
 * flag, enum code-to-label pairs or a precision. Static initializers run top to bottom once, when
 * the class is first touched, so the shared enum list comes first, the per-table definitions next
 * and the Tables dictionary last, which collects them. Every definition is a single instance that
 * all callers share.
 */
using AlneDex.Models.Query;
using System.Collections.Generic;

namespace AlneDex.Models.MasterFiles
{
    /// <summary>
    /// Every member is a static field, so the whole set is built in one pass when any of them is
    /// first read. An exception from any initializer surfaces as a TypeInitializationException and
    /// leaves the class unusable for the rest of the process. The readonly modifier only stops
    /// reassignment: the lists, the dictionary and the column objects stay mutable and are shared
    /// by every caller, so changing one at runtime changes it for all of them.
    /// </summary>
    public static class MasterFileDefinitions
    {
        /// <summary>
        /// Item-type codes shared by reference: MIITEM's type column, MIBOMD's component type and
        /// MIBOMDA's alternate type all point at this one list, so adding or relabelling a code
        /// here changes all three. It must stay declared above those tables, because static
        /// initializers run in text order and a definition placed earlier would capture null for
        /// EnumMappings. Each code is kept as a string paired with its label, for example "2" with
        /// Assembled.
        /// </summary>
        private static readonly List<EnumMapping> ItemEnumMapping = new List<EnumMapping>()
        {
            new EnumMapping("0", "Raw Material"),
            new EnumMapping("1", "Resource"),
            new EnumMapping("2", "Assembled"),
            new EnumMapping("3", "Bulk Issue"),
            new EnumMapping("4", "Outside Processing")
        };

        /// <summary>
        /// Item master definition, published under the key MIITEM. itemId is its only primary-key
        /// column, so one id picks out one row. Its status list is its own instance with codes 0 to
        /// 2. The four totQ columns are all Quantity typed. uConvFact and unitWgt use
        /// NumberColumnDefinition to carry a Precision of 6, which the plain Number column cycle
        /// does not have.
        /// </summary>
        public static readonly TableDefinition MIItemDefinition = new TableDefinition()
        {
            Columns = new List<ColumnDefinition>()
            {
                new ColumnDefinition()
                {
                    // IsPrimaryKey marks a key column; position alone does not, since MIBOMH lists
                    // its second key column after two non-key columns.
                    ColumnId = "itemId",
                    ColumnName = "Item Number",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "descr",
                    ColumnName = "Description",
                    ColumnType = ColumnType.String
                },
                new EnumerationColumnDefinition()
                {
                    ColumnId = "type",
                    ColumnName = "Item Type",
                    ColumnType = ColumnType.Enumeration,
                    EnumMappings = ItemEnumMapping,
                },
                new EnumerationColumnDefinition()
                {
                    ColumnId = "status",
                    ColumnName = "Status",
                    ColumnType = ColumnType.Enumeration,
                    EnumMappings = new List<EnumMapping>() {
                        new EnumMapping("0", "Active"),
                        new EnumMapping("1", "Inactive"),
                        new EnumMapping("2", "Engineering"),
                    }
                },
                new ColumnDefinition()
                {
                    ColumnId = "totQStk",
                    ColumnName = "Stock",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "totQRes",
                    ColumnName = "Reserve",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "totQWip",
                    ColumnName = "WIP",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "totQOrd",
                    ColumnName = "On Order",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "ref",
                    ColumnName = "Reference",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "pick",
                    ColumnName = "Pick Sequence",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "uOfM",
                    ColumnName = "Stocking Units",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "poUOfM",
                    ColumnName = "Purchasing Units",
                    ColumnType = ColumnType.String
                },
                new NumberColumnDefinition()
                {
                    ColumnId = "uConvFact",
                    ColumnName = "Units Conversion Factor",
                    ColumnType = ColumnType.Number,
                    Precision = 6
                },
                new ColumnDefinition()
                {
                    ColumnId = "cycle",
                    ColumnName = "Inventory Cycle",
                    ColumnType = ColumnType.Number
                },
                new NumberColumnDefinition()
                {
                    ColumnId = "unitWgt",
                    ColumnName = "Unit Weight",
                    ColumnType = ColumnType.Number,
                    Precision = 6
                },
                new ColumnDefinition()
                {
                    ColumnId = "itemCost",
                    ColumnName = "Unit Cost",
                    ColumnType = ColumnType.Money
                }
            }
        };

        /// <summary>
        /// Job header definition, keyed by jobId alone. Its status list is a separate instance from
        /// the item one and holds only codes 0 and 1. A value coded 2 therefore has no label here,
        /// even though the item status list maps 2 to Engineering.
        /// </summary>
        public static readonly TableDefinition MIJobHDefinition = new TableDefinition()
        {
            Columns = new List<ColumnDefinition>()
            {
                new ColumnDefinition()
                {
                    // This is the single key column. The remaining columns are plain strings,
                    // apart from the status enumeration.
                    ColumnId = "jobId",
                    ColumnName = "Job No.",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "jobName",
                    ColumnName = "Description",
                    ColumnType = ColumnType.String
                },
                new EnumerationColumnDefinition()
                {
                    ColumnId = "status",
                    ColumnName = "Status",
                    ColumnType = ColumnType.Enumeration,
                    EnumMappings = new List<EnumMapping>() {
                        new EnumMapping("0", "Active"),
                        new EnumMapping("1", "Inactive"),
                    }
                },
                new ColumnDefinition()
                {
                    ColumnId = "class",
                    ColumnName = "Account Set",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "docPath",
                    ColumnName = "Document Path",
                    ColumnType = ColumnType.String
                }

            }
        };

        /// <summary>
        /// Bill-of-materials header definition with a two-part key, bomItem plus bomRev, so one
        /// item can appear in several rows that differ by revision. Ids containing '@' and '&gt;'
        /// join three parts: a field of this table, a table name such as MIITEM, and a column of
        /// that table. These are the same three parts that ReferencedField carries as IDField,
        /// RefTable and RefField. Here bomItem@MIITEM&gt;descr and bomItem@MIITEM&gt;revId pair the
        /// item's description and revision with the header. lstMainDt, revDt, effStartDt and
        /// effEndDt are Date columns, and ovride is Boolean.
        /// </summary>
        public static readonly TableDefinition MIBomHDefinition = new TableDefinition()
        {
            Columns = new List<ColumnDefinition>()
            {
                new ColumnDefinition()
                {
                    // First of two key columns. bomRev further down is the second, with two
                    // referenced item columns listed between them.
                    ColumnId = "bomItem",
                    ColumnName = "Item No.",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "bomItem@MIITEM>descr",
                    ColumnName = "Description",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "bomItem@MIITEM>revId",
                    ColumnName = "Item Revision",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "bomRev",
                    ColumnName = "Revision No.",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "revCmnt",
                    ColumnName = "Revision Comment",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "author",
                    ColumnName = "Author",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "lstMainDt",
                    ColumnName = "Last Maintained",
                    ColumnType = ColumnType.Date
                },
                new ColumnDefinition()
                {
                    ColumnId = "ecoNum",
                    ColumnName = "ECO No.",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "revDt",
                    ColumnName = "Revision Date",
                    ColumnType = ColumnType.Date
                },
                new ColumnDefinition()
                {
                    ColumnId = "effStartDt",
                    ColumnName = "Effective From",
                    ColumnType = ColumnType.Date
                },
                new ColumnDefinition()
                {
                    ColumnId = "effEndDt",
                    ColumnName = "Effective To",
                    ColumnType = ColumnType.Date
                },
                new ColumnDefinition()
                {
                    ColumnId = "ovride",
                    ColumnName = "Allows Effective Date override",
                    ColumnType = ColumnType.Boolean
                },
                new ColumnDefinition()
                {
                    ColumnId = "docPath",
                    ColumnName = "Document Path",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "totQWip",
                    ColumnName = "Allocated",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "totQres",
                    ColumnName = "Reserved",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "descr",
                    ColumnName = "Comment",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "ecoDocPath",
                    ColumnName = "ECO Document Path",
                    ColumnType = ColumnType.String
                }
            }
        };

        /// <summary>
        /// Bill-of-materials detail definition, keyed by bomItem, bomRev and bomEntry. It shares
        /// the MIBOMH key columns and adds bomEntry to tell lines apart. dType has its own
        /// four-code list. Component columns read through partId into MIITEM for the description,
        /// type, stocking units, standard cost and average cost, and through srcLoc into MIDLOC for
        /// the location name. partId@MIITEM&gt;type reuses ItemEnumMapping, so component types show
        /// the same labels as the item master.
        /// </summary>
        public static readonly TableDefinition MIBomDDefinition = new TableDefinition()
        {
            Columns = new List<ColumnDefinition>()
            {
                new ColumnDefinition()
                {
                    // Of the three key columns, only bomEntry is Number typed. It is a plain
                    // ColumnDefinition, so it carries no Precision, and neither do lineNbr or
                    // lead.
                    ColumnId = "bomItem",
                    ColumnName = "Bom Item ID",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "bomRev",
                    ColumnName = "Bom Revision",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "bomEntry",
                    ColumnName = "Bom Entry",
                    ColumnType = ColumnType.Number,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "lineNbr",
                    ColumnName = "Line",
                    ColumnType = ColumnType.Number
                },
                new EnumerationColumnDefinition()
                {
                    ColumnId = "dType",
                    ColumnName = "Detail Type",
                    ColumnType = ColumnType.Enumeration,
                    EnumMappings = new List<EnumMapping>() {
                        new EnumMapping("0", "Standard"),
                        new EnumMapping("1", "Comment"),
                        new EnumMapping("2", "Setup"),
                        new EnumMapping("3", "Consumed")
                    }
                },
                new ColumnDefinition()
                {
                    ColumnId = "partId",
                    ColumnName = "Component Item No.",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "partId@MIITEM>descr",
                    ColumnName = "Description",
                    ColumnType = ColumnType.String
                },
                new EnumerationColumnDefinition()
                {
                    ColumnId = "partId@MIITEM>type",
                    ColumnName = "Item Type",
                    ColumnType = ColumnType.Enumeration,
                    EnumMappings = ItemEnumMapping,
                },
                new ColumnDefinition()
                {
                    ColumnId = "srcLoc",
                    ColumnName = "Source Location",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "srcLoc@MIDLOC>locName",
                    ColumnName = "Location Description",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "qty",
                    ColumnName = "Required Quantity",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "partId@MIITEM>uOfM",
                    ColumnName = "Stocking Units",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "partId@MIITEM>cStd",
                    ColumnName = "Standard Cost",
                    ColumnType = ColumnType.Money
                },
                new ColumnDefinition()
                {
                    ColumnId = "partId@MIITEM>cAvg",
                    ColumnName = "Average Cost",
                    ColumnType = ColumnType.Money
                },
                new ColumnDefinition()
                {
                    ColumnId = "lead",
                    ColumnName = "Lead (Days)",
                    ColumnType = ColumnType.Number
                },
                new ColumnDefinition()
                {
                    ColumnId = "cmnt",
                    ColumnName = "Comment",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "opCode",
                    ColumnName = "Operation No",
                    ColumnType = ColumnType.String
                },
            }
        };

        /// <summary>
        /// Alternate-part definition keyed four ways: the three MIBOMD key columns plus uniquifier,
        /// so one detail line can have several alternate rows. Columns is built here as an array
        /// rather than a List. The compiler types it as ColumnDefinition[] because every element
        /// converts to ColumnDefinition, and TableDefinition accepts it because Columns is
        /// IEnumerable. Code that casts Columns to List&lt;ColumnDefinition&gt; or adds to it would
        /// therefore fail for this table only, so read it by iterating.
        /// </summary>
        public static readonly TableDefinition MIBomDADefinition = new TableDefinition()
        {
            Columns = new[] {
               new ColumnDefinition()
                {
                    // Same ids and types as the MIBOMD key, followed by uniquifier as the fourth
                    // key column.
                    ColumnId = "bomItem",
                    ColumnName = "Bom Item ID",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "bomRev",
                    ColumnName = "Bom Revision",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "bomEntry",
                    ColumnName = "Bom Entry",
                    ColumnType = ColumnType.Number,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "uniquifier",
                    ColumnName = "Uniquifier",
                    ColumnType = ColumnType.Number,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "lineNbr",
                    ColumnName = "Line No.",
                    ColumnType = ColumnType.Number
                },
                new ColumnDefinition()
                {
                    ColumnId = "altPartId",
                    ColumnName = "Alernate Item No.",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "altPartId@MIITEM>descr",
                    ColumnName = "Description",
                    ColumnType = ColumnType.String
                },
                new EnumerationColumnDefinition()
                {
                    ColumnId = "altPartId@MIITEM>type",
                    ColumnName = "Item Type",
                    ColumnType = ColumnType.Enumeration,
                    EnumMappings = ItemEnumMapping,
                }
            }
        };


        /// <summary>
        /// Routing detail definition keyed by bomItem, bomRev and opCode, so within one bill
        /// revision each operation code can appear only once. Work-center columns read through wcId
        /// into MIMOWC, and the tool description reads through toolId into MITOOL. Precision varies
        /// by column: 2 for the referenced efficiency, and 4 for cycleTime, setupTime, preopTime
        /// and postTime. batchSize is a Quantity with none. milestone and overlap are Boolean.
        /// </summary>
        public static readonly TableDefinition MIBorDDefinition = new TableDefinition()
        {
            Columns = new List<ColumnDefinition>()
            {
                new ColumnDefinition()
                {
                    // Shares its first two key columns with MIBOMH and MIBOMD. The third key is
                    // the string opCode rather than a numbered entry. MIBOMD also has an opCode
                    // column, but not as a key.
                    ColumnId = "bomItem",
                    ColumnName = "Bom Item ID",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "bomRev",
                    ColumnName = "Bom Revision",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "opCode",
                    ColumnName = "Operation",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "milestone",
                    ColumnName = "Milestone",
                    ColumnType = ColumnType.Boolean
                },
                new ColumnDefinition()
                {
                    ColumnId = "lineNbr",
                    ColumnName = "Line",
                    ColumnType = ColumnType.Number
                },
                new ColumnDefinition()
                {
                    ColumnId = "wcId",
                    ColumnName = "Work Center No.",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "wcId@MIMOWC>descr",
                    ColumnName = "Work Center Description",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "wcId@MIMOWC>locId",
                    ColumnName = "Work Center Location",
                    ColumnType = ColumnType.String
                },
                new NumberColumnDefinition()
                {
                    ColumnId = "wcId@MIMOWC>efficiency",
                    ColumnName = "Efficiency Percent ",
                    ColumnType = ColumnType.Number,
                    Precision = 2
                },
                new ColumnDefinition()
                {
                    ColumnId = "ctlGroupId",
                    ColumnName = "Security Group",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "batchSize",
                    ColumnName = "Batch Size",
                    ColumnType = ColumnType.Quantity
                },
                new NumberColumnDefinition()
                {
                    ColumnId = "cycleTime",
                    ColumnName = "Run Time Per Unit (Min.)",
                    ColumnType = ColumnType.Number,
                    Precision = 4
                },
                new NumberColumnDefinition()
                {
                    ColumnId = "setupTime",
                    ColumnName = "Batch Setup Time (Min.)",
                    ColumnType = ColumnType.Number,
                    Precision = 4
                },
                new NumberColumnDefinition()
                {
                    ColumnId = "preopTime",
                    ColumnName = "Queue Time (Min.)",
                    ColumnType = ColumnType.Number,
                    Precision = 4
                },
                new NumberColumnDefinition()
                {
                    ColumnId = "postTime",
                    ColumnName = "Wait Time (Min.)",
                    ColumnType = ColumnType.Number,
                    Precision = 4
                },
                new ColumnDefinition()
                {
                    ColumnId = "overlap",
                    ColumnName = "Overlap",
                    ColumnType = ColumnType.Boolean
                },
                new ColumnDefinition()
                {
                    ColumnId = "toolId",
                    ColumnName = "Tool No.",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "toolId@MITOOL>descr",
                    ColumnName = "Tool Description",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "cmnt",
                    ColumnName = "Comment",
                    ColumnType = ColumnType.String
                }
            }
        };

        /// <summary>
        /// Per-location stock definition keyed by itemId and locId, so an item has at most one row
        /// per location. Its quantity ids qStk, qWIP, qRes and qOrd differ from MIITEM's totQStk,
        /// totQWip, totQRes and totQOrd, so the same column id does not read both tables. maxLvl,
        /// ordLvl, minLvl, ordQty and variance are Quantity columns. lstPIDt and lstUseDate are
        /// Dates.
        /// </summary>
        public static readonly TableDefinition MIILocDefinition = new TableDefinition()
        {
            Columns = new List<ColumnDefinition>()
            {
                new ColumnDefinition()
                {
                    // Same id as the MIITEM key column. locId, next, is the second key and also
                    // feeds locId@MIDLOC>locName for the location description.
                    ColumnId = "itemId",
                    ColumnName = "Item ID",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "locId",
                    ColumnName = "Location No.",
                    ColumnType = ColumnType.String,
                    IsPrimaryKey = true
                },
                new ColumnDefinition()
                {
                    ColumnId = "locId@MIDLOC>locName",
                    ColumnName = "Description",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "pick",
                    ColumnName = "Pick Sequence",
                    ColumnType = ColumnType.String
                },
                new ColumnDefinition()
                {
                    ColumnId = "qStk",
                    ColumnName = "Stock",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "qWIP",
                    ColumnName = "WIP",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "qRes",
                    ColumnName = "Reserve",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "qOrd",
                    ColumnName = "On Order",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "maxLvl",
                    ColumnName = "Maximum",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "ordLvl",
                    ColumnName = "Reorder Level",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "minLvl",
                    ColumnName = "Minimum",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "ordQty",
                    ColumnName = "Reorder Quantity",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "variance",
                    ColumnName = "PI Variance",
                    ColumnType = ColumnType.Quantity
                },
                new ColumnDefinition()
                {
                    ColumnId = "lstPIDt",
                    ColumnName = "Last PI Date",
                    ColumnType = ColumnType.Date
                },
                new ColumnDefinition()
                {
                    ColumnId = "lstUseDate",
                    ColumnName = "Last Date Used",
                    ColumnType = ColumnType.Date
                }
            }
        };

        /// <summary>
        /// Lookup from upper-case table name to definition. It must stay the last field: static
        /// initializers run in order, so an entry naming a definition declared below it would store
        /// null. The default string comparer is case-sensitive, so "MIITEM" matches but "miitem"
        /// does not. The indexer throws KeyNotFoundException for an absent name, while TryGetValue
        /// returns false. A repeated key in this initializer throws ArgumentException during type
        /// initialization. A new table needs both a definition above and an entry here.
        /// </summary>
        public static readonly Dictionary<string, TableDefinition> Tables = new Dictionary<string, TableDefinition>()
        {
            { "MIITEM", MIItemDefinition },
            { "MIJOBH", MIJobHDefinition },
            { "MIBOMH", MIBomHDefinition },
            { "MIBOMD", MIBomDDefinition },
            { "MIBOMDA", MIBomDADefinition },
            { "MIBORD", MIBorDDefinition },
            { "MIILOC", MIILocDefinition },
        };
    }
}
