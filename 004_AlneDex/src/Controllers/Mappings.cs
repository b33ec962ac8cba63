/*
 * Translates the field names a REST client uses into database columns, with one dictionary for
 * each table. Every field is a Dictionary<string, TableColDef> keyed by the client-facing name.
 * Each value gives the column in dbCol, whether it is a key column, its position in the key, and
 * the isBool, isKeyReturnExprCol and isAdvancedSecurity flags. A dbCol is either a plain column or
 * a reference written as localColumns@TABLE>column, where TABLE is the name of another dictionary
 * here and the local columns are this table's own columns. The same table can appear as a
 * lower-case "MASTER"/"DETAILS" map that keeps the column names, or as a map that renames columns
 * to names such as ID and Description.
 */
using DordeDex;
using System.Collections.Generic;
using System.Web;
namespace AlneDex.Controllers
{
    /// <summary>
    /// The class is static, so every dictionary is built once, the first time any member is
    /// touched, and the same instances are shared by all callers. The collection initializers call
    /// Dictionary.Add, which throws on a duplicate key. One repeated API name in any table would
    /// therefore fail the type initializer and make every mapping in the class unusable, not just
    /// that table. The fields are readonly, but their entries can still be added or changed at run
    /// time, and every user of the class would see the change.
    /// </summary>
    public static class Mappings
    {
        /// <summary>
        /// API names here equal the column names, so a client field passes through unchanged;
        /// itemId is the only key column, which is why its KeyOrder of 0 is the whole key. The
        /// table has a status column that MIITEM does not map, and the MIPOD reference
        /// "itemId@MIITEM&gt;status" targets that column. Lookups use the default ordinal,
        /// case-sensitive comparer, so "ItemId" or "itemid" would not match "itemId".
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIITEMMASTER = new Dictionary<string, TableColDef>
       {
              {"itemId", new TableColDef{dbCol = "itemId", isKeyCol = true, KeyOrder = 0}},
		      {"descr", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
		      {"xdesc", new TableColDef{dbCol = "xdesc", isKeyCol = false, KeyOrder = 0}},
		      {"type", new TableColDef{dbCol = "type", isKeyCol = false, KeyOrder = 0}},
		      {"status", new TableColDef{dbCol = "status", isKeyCol = false, KeyOrder = 0}},
		      {"totQStk", new TableColDef{dbCol = "totQStk", isKeyCol = false, KeyOrder = 0}},
		      {"totQWip", new TableColDef{dbCol = "totQWip", isKeyCol = false, KeyOrder = 0}},
		      {"totQOrd", new TableColDef{dbCol = "totQOrd", isKeyCol = false, KeyOrder = 0}},
		      {"ref", new TableColDef{dbCol = "ref", isKeyCol = false, KeyOrder = 0}},
		      {"sales", new TableColDef{dbCol = "sales", isKeyCol = false, KeyOrder = 0}},
		      {"pick", new TableColDef{dbCol = "pick", isKeyCol = false, KeyOrder = 0}},
		      {"uOfM", new TableColDef{dbCol = "uOfM", isKeyCol = false, KeyOrder = 0}},
		      {"poUOfM", new TableColDef{dbCol = "poUOfM", isKeyCol = false, KeyOrder = 0}},
		      {"uConvFact", new TableColDef{dbCol = "uConvFact", isKeyCol = false, KeyOrder = 0}},
		      {"cycle", new TableColDef{dbCol = "cycle", isKeyCol = false, KeyOrder = 0}},
		      {"unitWgt", new TableColDef{dbCol = "unitWgt", isKeyCol = false, KeyOrder = 0}},
		      {"itemCost", new TableColDef{dbCol = "itemCost", isKeyCol = false, KeyOrder = 0}},
		      {"track", new TableColDef{dbCol = "track", isKeyCol = false, KeyOrder = 0}},
		      {"lotMeth", new TableColDef{dbCol = "lotMeth", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Uses the same pass-through style for the job table, keyed on jobId alone. The non-key
        /// entries carry KeyOrder 0 only as a filler value; isKeyCol, not KeyOrder, separates key
        /// columns from the rest. A client naming a field not listed here finds no entry in this
        /// dictionary.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIJOBHMASTER = new Dictionary<string, TableColDef>
       {
              {"jobId", new TableColDef{dbCol = "jobId", isKeyCol = true, KeyOrder = 0}},
		      {"jobName", new TableColDef{dbCol = "jobName", isKeyCol = false, KeyOrder = 0}},
		      {"status", new TableColDef{dbCol = "status", isKeyCol = false, KeyOrder = 0}},
		      {"class", new TableColDef{dbCol = "class", isKeyCol = false, KeyOrder = 0}},
		      {"docPath", new TableColDef{dbCol = "docPath", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Has the same single key, jobId, as MIJOBHMASTER and repeats jobName, status and docPath,
        /// but leaves out class and adds the totC* columns. Picking this map instead of the master
        /// map changes which of those fields a request can name, even though both read rows keyed
        /// the same way.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIJOBHDETAILS = new Dictionary<string, TableColDef>
       {
              {"jobId", new TableColDef{dbCol = "jobId", isKeyCol = true, KeyOrder = 0}},
		      {"jobName", new TableColDef{dbCol = "jobName", isKeyCol = false, KeyOrder = 0}},
		      {"status", new TableColDef{dbCol = "status", isKeyCol = false, KeyOrder = 0}},
		      {"docPath", new TableColDef{dbCol = "docPath", isKeyCol = false, KeyOrder = 0}},
		      {"totCStk", new TableColDef{dbCol = "totCStk", isKeyCol = false, KeyOrder = 0}},
		      {"totCWip", new TableColDef{dbCol = "totCWip", isKeyCol = false, KeyOrder = 0}},
		      {"totCRes", new TableColDef{dbCol = "totCRes", isKeyCol = false, KeyOrder = 0}},
		      {"totCOrd", new TableColDef{dbCol = "totCOrd", isKeyCol = false, KeyOrder = 0}},
		      {"totCUsed", new TableColDef{dbCol = "totCUsed", isKeyCol = false, KeyOrder = 0}},
		      {"totCRecd", new TableColDef{dbCol = "totCRecd", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The key has two parts: bomItem at position 0 and bomRev at position 1. For example, item
        /// X at revision A and item X at revision B are separate rows. The key "totQres" has a
        /// lower-case r, while MIBOMHDETAILS spells it "totQRes". Because lookups are
        /// case-sensitive, a field name that works against one map finds no entry in the other.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBOMHMASTER = new Dictionary<string, TableColDef>
       {
              {"bomItem", new TableColDef{dbCol = "bomItem", isKeyCol = true, KeyOrder = 0}},
              {"bomRev", new TableColDef{dbCol = "bomRev", isKeyCol = true, KeyOrder = 1}},
		      {"revCmnt", new TableColDef{dbCol = "revCmnt", isKeyCol = false, KeyOrder = 0}},
		      {"author", new TableColDef{dbCol = "author", isKeyCol = false, KeyOrder = 0}},
		      {"lstMainDt", new TableColDef{dbCol = "lstMainDt", isKeyCol = false, KeyOrder = 0}},
		      {"ecoNum", new TableColDef{dbCol = "ecoNum", isKeyCol = false, KeyOrder = 0}},
		      {"revDt", new TableColDef{dbCol = "revDt", isKeyCol = false, KeyOrder = 0}},
		      {"effStartDt", new TableColDef{dbCol = "effStartDt", isKeyCol = false, KeyOrder = 0}},
		      {"effEndDt", new TableColDef{dbCol = "effEndDt", isKeyCol = false, KeyOrder = 0}},
		      {"ovride", new TableColDef{dbCol = "ovride", isKeyCol = false, KeyOrder = 0}},
		      {"docPath", new TableColDef{dbCol = "docPath", isKeyCol = false, KeyOrder = 0}},
		      {"totQWip", new TableColDef{dbCol = "totQWip", isKeyCol = false, KeyOrder = 0}},
		      {"totQres", new TableColDef{dbCol = "totQres", isKeyCol = false, KeyOrder = 0}},
		      {"descr", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
		      {"ecoDocPath", new TableColDef{dbCol = "ecoDocPath", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Extends the two-part header key with bomEntry at position 2, so one header row (bomItem,
        /// bomRev) can own many rows that differ only in bomEntry. lineNbr is a plain column here
        /// and takes no part in identifying a row. opCode is also a plain column here, while
        /// MIBORDMASTER uses it as a key column.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBOMDMASTER = new Dictionary<string, TableColDef>
       {
              {"bomItem", new TableColDef{dbCol = "bomItem", isKeyCol = true, KeyOrder = 0}},
              {"bomRev", new TableColDef{dbCol = "bomRev", isKeyCol = true, KeyOrder = 1}},
              {"bomEntry", new TableColDef{dbCol = "bomEntry", isKeyCol = true, KeyOrder = 2}},
		      {"lineNbr", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
		      {"dType", new TableColDef{dbCol = "dType", isKeyCol = false, KeyOrder = 0}},
		      {"partId", new TableColDef{dbCol = "partId", isKeyCol = false, KeyOrder = 0}},
		      {"srcLoc", new TableColDef{dbCol = "srcLoc", isKeyCol = false, KeyOrder = 0}},
		      {"qty", new TableColDef{dbCol = "qty", isKeyCol = false, KeyOrder = 0}},
		      {"lead", new TableColDef{dbCol = "lead", isKeyCol = false, KeyOrder = 0}},
		      {"cmnt", new TableColDef{dbCol = "cmnt", isKeyCol = false, KeyOrder = 0}},
		      {"opCode", new TableColDef{dbCol = "opCode", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The key has four parts. The first three are exactly the MIBOMDMASTER key (bomItem 0,
        /// bomRev 1, bomEntry 2), and uniquifier at position 3 separates rows that share them. For
        /// example, two altPartId rows for the same entry E of item X revision A differ only in
        /// uniquifier.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBOMDAMASTER = new Dictionary<string, TableColDef>
       {
              {"bomItem", new TableColDef{dbCol = "bomItem", isKeyCol = true, KeyOrder = 0}},
              {"bomRev", new TableColDef{dbCol = "bomRev", isKeyCol = true, KeyOrder = 1}},
              {"bomEntry", new TableColDef{dbCol = "bomEntry", isKeyCol = true, KeyOrder = 2}},
              {"uniquifier", new TableColDef{dbCol = "uniquifier", isKeyCol = true, KeyOrder = 3}},
		      {"lineNbr", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
		      {"altPartId", new TableColDef{dbCol = "altPartId", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The key is bomItem, bomRev and opCode at positions 0, 1 and 2. The first two parts match
        /// the BOM header key, and opCode picks the step within it. The same opCode column name
        /// appears as a plain column in MIBOMDMASTER, so a value read there can be matched against
        /// this key.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBORDMASTER = new Dictionary<string, TableColDef>
       {
              {"bomItem", new TableColDef{dbCol = "bomItem", isKeyCol = true, KeyOrder = 0}},
              {"bomRev", new TableColDef{dbCol = "bomRev", isKeyCol = true, KeyOrder = 1}},
              {"opCode", new TableColDef{dbCol = "opCode", isKeyCol = true, KeyOrder = 2}},
		      {"lineNbr", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
		      {"wcId", new TableColDef{dbCol = "wcId", isKeyCol = false, KeyOrder = 0}},
		      {"toolId", new TableColDef{dbCol = "toolId", isKeyCol = false, KeyOrder = 0}},
		      {"batchSize", new TableColDef{dbCol = "batchSize", isKeyCol = false, KeyOrder = 0}},
		      {"cycleTime", new TableColDef{dbCol = "cycleTime", isKeyCol = false, KeyOrder = 0}},
		      {"setupTime", new TableColDef{dbCol = "setupTime", isKeyCol = false, KeyOrder = 0}},
		      {"preopTime", new TableColDef{dbCol = "preopTime", isKeyCol = false, KeyOrder = 0}},
		      {"postTime", new TableColDef{dbCol = "postTime", isKeyCol = false, KeyOrder = 0}},
		      {"cmnt", new TableColDef{dbCol = "cmnt", isKeyCol = false, KeyOrder = 0}},
		      {"overlap", new TableColDef{dbCol = "overlap", isKeyCol = false, KeyOrder = 0}},
		      {"milestone", new TableColDef{dbCol = "milestone", isKeyCol = false, KeyOrder = 0}},
		      {"ctlGroupId", new TableColDef{dbCol = "ctlGroupId", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Keyed on the pair itemId (0) and locId (1), so the same item at two locations gives two
        /// rows. The column spellings differ from other maps (qWIP here, qWip in MIBLOC), and the
        /// API names copy them exactly. A client must use the spelling of the map being queried.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIILOCMASTER = new Dictionary<string, TableColDef>
       {
              {"itemId", new TableColDef{dbCol = "itemId", isKeyCol = true, KeyOrder = 0}},
              {"locId", new TableColDef{dbCol = "locId", isKeyCol = true, KeyOrder = 1}},
		      {"pick", new TableColDef{dbCol = "pick", isKeyCol = false, KeyOrder = 0}},
		      {"qStk", new TableColDef{dbCol = "qStk", isKeyCol = false, KeyOrder = 0}},
		      {"qWIP", new TableColDef{dbCol = "qWIP", isKeyCol = false, KeyOrder = 0}},
		      {"qRes", new TableColDef{dbCol = "qRes", isKeyCol = false, KeyOrder = 0}},
		      {"qOrd", new TableColDef{dbCol = "qOrd", isKeyCol = false, KeyOrder = 0}},
		      {"maxLvl", new TableColDef{dbCol = "maxLvl", isKeyCol = false, KeyOrder = 0}},
		      {"ordLvl", new TableColDef{dbCol = "ordLvl", isKeyCol = false, KeyOrder = 0}},
		      {"minLvl", new TableColDef{dbCol = "minLvl", isKeyCol = false, KeyOrder = 0}},
		      {"ordQty", new TableColDef{dbCol = "ordQty", isKeyCol = false, KeyOrder = 0}},
		      {"variance", new TableColDef{dbCol = "variance", isKeyCol = false, KeyOrder = 0}},
		      {"lstPIDt", new TableColDef{dbCol = "lstPIDt", isKeyCol = false, KeyOrder = 0}},
		      {"lstUseDate", new TableColDef{dbCol = "lstUseDate", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Shares the bomItem/bomRev key and several columns (revCmnt, author, ecoNum, revDt,
        /// effStartDt, effEndDt, ovride, ecoDocPath) with MIBOMHMASTER. It adds maxLead, autoBuild,
        /// yield, assyLead, qPerLead and rollup. It spells "totQRes" with a capital R, so this is
        /// the map where that name resolves.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBOMHDETAILS = new Dictionary<string, TableColDef>
       {
              {"bomItem", new TableColDef{dbCol = "bomItem", isKeyCol = true, KeyOrder = 0}},
              {"bomRev", new TableColDef{dbCol = "bomRev", isKeyCol = true, KeyOrder = 1}},
		      {"totQWip", new TableColDef{dbCol = "totQWip", isKeyCol = false, KeyOrder = 0}},
		      {"totQRes", new TableColDef{dbCol = "totQRes", isKeyCol = false, KeyOrder = 0}},
		      {"lstMainDt", new TableColDef{dbCol = "lstMainDt", isKeyCol = false, KeyOrder = 0}},
		      {"maxLead", new TableColDef{dbCol = "maxLead", isKeyCol = false, KeyOrder = 0}},
		      {"autoBuild", new TableColDef{dbCol = "autoBuild", isKeyCol = false, KeyOrder = 0}},
		      {"yield", new TableColDef{dbCol = "yield", isKeyCol = false, KeyOrder = 0}},
		      {"assyLead", new TableColDef{dbCol = "assyLead", isKeyCol = false, KeyOrder = 0}},
		      {"qPerLead", new TableColDef{dbCol = "qPerLead", isKeyCol = false, KeyOrder = 0}},
		      {"rollup", new TableColDef{dbCol = "rollup", isKeyCol = false, KeyOrder = 0}},
		      {"revCmnt", new TableColDef{dbCol = "revCmnt", isKeyCol = false, KeyOrder = 0}},
		      {"author", new TableColDef{dbCol = "author", isKeyCol = false, KeyOrder = 0}},
		      {"ecoNum", new TableColDef{dbCol = "ecoNum", isKeyCol = false, KeyOrder = 0}},
		      {"revDt", new TableColDef{dbCol = "revDt", isKeyCol = false, KeyOrder = 0}},
		      {"effStartDt", new TableColDef{dbCol = "effStartDt", isKeyCol = false, KeyOrder = 0}},
		      {"effEndDt", new TableColDef{dbCol = "effEndDt", isKeyCol = false, KeyOrder = 0}},
		      {"ovride", new TableColDef{dbCol = "ovride", isKeyCol = false, KeyOrder = 0}},
		      {"ecoDocPath", new TableColDef{dbCol = "ecoDocPath", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Uses client-facing names rather than column names, and this is the first map with a
        /// reference dbCol. In "itemId@MIITEM&gt;descr", itemId is a column of this table, MIITEM
        /// is the dictionary named after the @, and descr is the column after the &gt;. MIITEM maps
        /// its own Description to descr, so the field returns the same text that MIITEM gives as
        /// Description. The key has five parts, numbered 0 to 4, that run down the entries in
        /// order.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBINH = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "itemID", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "itemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
              {"TransactionDate", new TableColDef{dbCol = "tranDate", isKeyCol = true, KeyOrder = 1}},
              {"UserID", new TableColDef{dbCol = "userId", isKeyCol = true, KeyOrder = 2}},
              {"entry", new TableColDef{dbCol = "entry", isKeyCol = true, KeyOrder = 3}},
              {"detail", new TableColDef{dbCol = "detail", isKeyCol = true, KeyOrder = 4}},
		      {"LocationID", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
		      {"Type", new TableColDef{dbCol = "type", isKeyCol = false, KeyOrder = 0}},
		      {"DetailType", new TableColDef{dbCol = "dType", isKeyCol = false, KeyOrder = 0}},
		      {"TransactionQuantity", new TableColDef{dbCol = "trnQty", isKeyCol = false, KeyOrder = 0}},
		      {"RecordedQTY", new TableColDef{dbCol = "recQty", isKeyCol = false, KeyOrder = 0}},
		      {"POID", new TableColDef{dbCol = "xvarPOId", isKeyCol = false, KeyOrder = 0}},
		      {"MOID", new TableColDef{dbCol = "xvarMOId", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The key order differs from the order of the entries. ID (binId) is written first but has
        /// KeyOrder 1, and LocID (locId) has KeyOrder 0, so a key sorted by KeyOrder is locId then
        /// binId. Two references read from different tables. ItemDescription goes through itemId
        /// into MIITEM, and LocationName goes through locId into MIDLOC, whose Description maps to
        /// the same locName column.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBINQ = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "binId", isKeyCol = true, KeyOrder = 1}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
              {"LocID", new TableColDef{dbCol = "locId", isKeyCol = true, KeyOrder = 0}},
		      {"ItemID", new TableColDef{dbCol = "itemId", isKeyCol = false, KeyOrder = 0}},
		      {"SeqNum", new TableColDef{dbCol = "seqNo", isKeyCol = false, KeyOrder = 0}},
		      {"ItemDescription", new TableColDef{dbCol = "itemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
		      {"LocationName", new TableColDef{dbCol = "locId@MIDLOC>locName", isKeyCol = false, KeyOrder = 0}},
		      {"Quantity", new TableColDef{dbCol = "qStk", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The three-part key is bomItem (0), bomRev (1) and locId (2), the BOM header key with a
        /// location added. Description is not stored in this table. It is read from MIITEM through
        /// bomItem, so every revision and location row for one item shows the same description.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBLOC = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "bomItem", isKeyCol = true, KeyOrder = 0}},
              {"BOMRevision", new TableColDef{dbCol = "bomRev", isKeyCol = true, KeyOrder = 1}},
              {"LocID", new TableColDef{dbCol = "locId", isKeyCol = true, KeyOrder = 2}},
		      {"Description", new TableColDef{dbCol = "bomItem@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
		      {"WIPCount", new TableColDef{dbCol = "qWip", isKeyCol = false, KeyOrder = 0}},
		      {"ReserveCount", new TableColDef{dbCol = "qRes", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Renames the BOM header columns: ID is bomItem and BOMRevision is bomRev, together the
        /// two-part key. Tracked is a reference into MIITEM's track column and carries isBool. The
        /// flag is set on the referenced field, not on a local column. Description uses the same
        /// bomItem local column, so both references read the same MIITEM row.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBOMH = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "bomItem", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "bomItem@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
              {"BOMRevision", new TableColDef{dbCol = "bomRev", isKeyCol = true, KeyOrder = 1}},
		      {"Tracked", new TableColDef{dbCol = "bomItem@MIITEM>track", isKeyCol = false, KeyOrder = 0, isBool = true}},
		      {"ReservedCount", new TableColDef{dbCol = "totQRes", isKeyCol = false, KeyOrder = 0}},
		      {"Allocated", new TableColDef{dbCol = "totQWip", isKeyCol = false, KeyOrder = 0}},
		      {"AssemblyLead", new TableColDef{dbCol = "assyLead", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Here ID is partId, which is not a key column. The row is identified by BomItemID,
        /// BOMRevision and BOMEntry (bomItem, bomRev, bomEntry at 0, 1, 2), and LineNumber is a
        /// plain column. MIITEM is reached through two local columns. BomItemDescription goes
        /// through bomItem, while Description, Tracked, ResourceType and SalesItemID go through
        /// partId. The part before the @ therefore decides which item's data is returned.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBOMD = new Dictionary<string, TableColDef>
       {
              {"BomItemID", new TableColDef{dbCol = "bomItem", isKeyCol = true, KeyOrder = 0}},
		      {"BomItemDescription", new TableColDef{dbCol = "bomItem@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
		      {"LineNumber", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
              {"BOMRevision", new TableColDef{dbCol = "bomRev", isKeyCol = true, KeyOrder = 1}},
		      {"ID", new TableColDef{dbCol = "partId", isKeyCol = false, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "partId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
		      {"Tracked", new TableColDef{dbCol = "partId@MIITEM>track", isKeyCol = false, KeyOrder = 0, isBool = true}},
		      {"ResourceType", new TableColDef{dbCol = "partId@MIITEM>type", isKeyCol = false, KeyOrder = 0}},
		      {"SalesItemID", new TableColDef{dbCol = "partId@MIITEM>sales", isKeyCol = false, KeyOrder = 0, isBool = true}},
		      {"Quantity", new TableColDef{dbCol = "qty", isKeyCol = false, KeyOrder = 0}},
              {"BOMEntry", new TableColDef{dbCol = "bomEntry", isKeyCol = true, KeyOrder = 2, isBool = true}},
		      {"OperationNo", new TableColDef{dbCol = "opCode", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The routing step is keyed on bomItem, bomRev and opCode, and opCode is exposed as ID at
        /// position 2. Description and ToolDescription read descr from MIMOWC and MITOOL through
        /// wcId and toolId. QueueTime and RunTimePerUnit map to the same column names (preopTime,
        /// cycleTime) that MIMOWC uses for its own QueueTime and RunTime.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIBORD = new Dictionary<string, TableColDef>
       {
              {"BomItemID", new TableColDef{dbCol = "bomItem", isKeyCol = true, KeyOrder = 0}},
		      {"BomItemDescription", new TableColDef{dbCol = "bomItem@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
		      {"LineNumber", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
              {"BOMRevision", new TableColDef{dbCol = "bomRev", isKeyCol = true, KeyOrder = 1}},
              {"ID", new TableColDef{dbCol = "opCode", isKeyCol = true, KeyOrder = 2}},
		      {"WorkCenterID", new TableColDef{dbCol = "wcId", isKeyCol = false, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "wcId@MIMOWC>descr", isKeyCol = false, KeyOrder = 0}},
		      {"ToolID", new TableColDef{dbCol = "toolId", isKeyCol = false, KeyOrder = 0}},
		      {"ToolDescription", new TableColDef{dbCol = "toolId@MITOOL>descr", isKeyCol = false, KeyOrder = 0}},
		      {"BatchSize", new TableColDef{dbCol = "batchSize", isKeyCol = false, KeyOrder = 0}},
		      {"RunTimePerUnit", new TableColDef{dbCol = "cycleTime", isKeyCol = false, KeyOrder = 0}},
		      {"BatchSetupTime", new TableColDef{dbCol = "setupTime", isKeyCol = false, KeyOrder = 0}},
		      {"QueueTime", new TableColDef{dbCol = "preopTime", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Holds only the ID/Description pair, with locId as the single key. MIBINQ reads it
        /// through "locId@MIDLOC&gt;locName". That reference names the column locName, not the API
        /// name Description, because the part after the &gt; is a column name.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIDLOC = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "locId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "locName", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// TransactionDate maps to transDate here, while MIBINH, MILOGD and the lot-history maps
        /// map the same API name to tranDate. The column behind an API name is therefore decided
        /// per table, and the dictionary for the table being queried must be used. The key is
        /// itemId (0), transDate (1) and seqNo (2).
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIICST = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "itemId", isKeyCol = true, KeyOrder = 0}},
              {"TransactionDate", new TableColDef{dbCol = "transDate", isKeyCol = true, KeyOrder = 1}},
              {"seqNo", new TableColDef{dbCol = "seqNo", isKeyCol = true, KeyOrder = 2, isBool = true}},
		      {"Description", new TableColDef{dbCol = "itemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
		      {"LocationID", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
		      {"TransactionType", new TableColDef{dbCol = "tranType", isKeyCol = false, KeyOrder = 0}},
		      {"SupplierID", new TableColDef{dbCol = "suplId", isKeyCol = false, KeyOrder = 0}},
		      {"POID", new TableColDef{dbCol = "pohId", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Most references in this class point here. MIBINH, MIBOMD, MIBINQ, MISLTH and others read
        /// descr, track, type, pick, sales, revId and uOfM from this table through whatever item-id
        /// column they hold. The key is itemId alone, so each reference names one local column
        /// before the @. For example, "partId@MIITEM&gt;descr" takes partId as the itemId to match.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIITEM = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "itemId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
		      {"Tracked", new TableColDef{dbCol = "track", isKeyCol = false, KeyOrder = 0}},
		      {"ResourceType", new TableColDef{dbCol = "type", isKeyCol = false, KeyOrder = 0}},
		      {"IsPerson", new TableColDef{dbCol = "bHuman", isKeyCol = false, KeyOrder = 0, isBool = true}},
		      {"RevId", new TableColDef{dbCol = "revId", isKeyCol = false, KeyOrder = 0}},
		      {"SalesItemID", new TableColDef{dbCol = "sales", isKeyCol = false, KeyOrder = 0}},
		      {"Reference", new TableColDef{dbCol = "ref", isKeyCol = false, KeyOrder = 0}},
		      {"PickSequence", new TableColDef{dbCol = "pick", isKeyCol = false, KeyOrder = 0}},
		      {"LastUsedDate", new TableColDef{dbCol = "lstUseDt", isKeyCol = false, KeyOrder = 0}},
		      {"OrderedQty", new TableColDef{dbCol = "ordQty", isKeyCol = false, KeyOrder = 0}},
		      {"UnitsOfMeasure", new TableColDef{dbCol = "uOfM", isKeyCol = false, KeyOrder = 0}},
		      {"StandardCost", new TableColDef{dbCol = "cStd", isKeyCol = false, KeyOrder = 0}},
		      {"AverageCost", new TableColDef{dbCol = "cAvg", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Keyed on itemId (0) and locId (1). The references "partId,srcLoc@MIILOC&gt;pick",
        /// "buildItem,locId@MIILOC&gt;pick", "itemId,locId@MIILOC&gt;pick" and
        /// "partId,locId@MIILOC&gt;pick" each list two local columns in that same order: an item
        /// column first and a location column second. For example, in MIMOMD partId stands against
        /// itemId and srcLoc against locId. Swapping the two names in such a string would pair them
        /// against the other key part.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIILOC = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "itemId", isKeyCol = true, KeyOrder = 0}},
              {"LocationID", new TableColDef{dbCol = "locId", isKeyCol = true, KeyOrder = 1}},
		      {"Description", new TableColDef{dbCol = "pick", isKeyCol = false, KeyOrder = 0}},
		      {"ResourceType", new TableColDef{dbCol = "itemId@MIITEM>type", isKeyCol = false, KeyOrder = 0}},
		      {"RevId", new TableColDef{dbCol = "itemId@MIITEM>revId", isKeyCol = false, KeyOrder = 0}},
		      {"SalesItemID", new TableColDef{dbCol = "itemId@MIITEM>sales", isKeyCol = false, KeyOrder = 0, isBool = true}},
		      {"StockCount", new TableColDef{dbCol = "qStk", isKeyCol = false, KeyOrder = 0}},
		      {"WIPCount", new TableColDef{dbCol = "qWIP", isKeyCol = false, KeyOrder = 0}},
		      {"ReserveCount", new TableColDef{dbCol = "qRes", isKeyCol = false, KeyOrder = 0}},
		      {"OnOrderCount", new TableColDef{dbCol = "qOrd", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Every column except Description is a key column, numbered 0 to 4 from jobId through
        /// type. Two rows for the same job differ only in item, part, location or type. Description
        /// reads jobName from MIJOBH through jobId, so all rows of one job share it.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIJOBD = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "jobId", isKeyCol = true, KeyOrder = 0}},
              {"ItemID", new TableColDef{dbCol = "jobItem", isKeyCol = true, KeyOrder = 1}},
              {"Part", new TableColDef{dbCol = "part", isKeyCol = true, KeyOrder = 2, isBool = true}},
              {"LocationID", new TableColDef{dbCol = "locId", isKeyCol = true, KeyOrder = 3}},
              {"Type", new TableColDef{dbCol = "type", isKeyCol = true, KeyOrder = 4}},
		      {"Description", new TableColDef{dbCol = "jobId@MIJOBH>jobName", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Holds only the job ID and its jobName. MIJOBD reads this table through
        /// "jobId@MIJOBH&gt;jobName", and that reference names the column jobName rather than the
        /// API name Description.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIJOBH = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "jobId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "jobName", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// ID maps to tranDate, not to an item, and is only the first of four key parts: tranDate,
        /// userId, entry and detail at 0 to 3. The first three parts are the whole MILOGH key, so
        /// several rows here can share one MILOGH row and differ only in detail. ItemID is a plain
        /// column, and Description reads MIITEM through it.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MILOGD = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "tranDate", isKeyCol = true, KeyOrder = 0}},
              {"UserId", new TableColDef{dbCol = "userId", isKeyCol = true, KeyOrder = 1}},
              {"Entry", new TableColDef{dbCol = "entry", isKeyCol = true, KeyOrder = 2}},
              {"DetailNumber", new TableColDef{dbCol = "detail", isKeyCol = true, KeyOrder = 3}},
		      {"ItemID", new TableColDef{dbCol = "itemId", isKeyCol = false, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "itemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Keyed on tranDate, userId and entry, the first three parts of the MILOGD key. The two
        /// maps use the same API names (ID, UserId, Entry) for those parts, so a filter built from
        /// one can be reused against the other by dropping DetailNumber.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MILOGH = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "tranDate", isKeyCol = true, KeyOrder = 0}},
              {"UserId", new TableColDef{dbCol = "userId", isKeyCol = true, KeyOrder = 1}},
              {"Entry", new TableColDef{dbCol = "entry", isKeyCol = true, KeyOrder = 2}},
		      {"ItemID", new TableColDef{dbCol = "itemId", isKeyCol = false, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "itemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The header has a single key, mohId. Most computed and quantity fields carry
        /// isKeyReturnExprCol, and some also carry isBool. The only two-column reference,
        /// "buildItem,locId@MIILOC&gt;pick", matches MIILOC's itemId/locId key with this table's
        /// own buildItem and locId. The other BuildItem* references read MIITEM through buildItem
        /// alone. MIMOMD looks up this table's buildItem through mohId, its only key column.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIMOH = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "mohId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
		      {"BuildItem", new TableColDef{dbCol = "buildItem", isKeyCol = false, KeyOrder = 0}},
		      {"LocationID", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
		      {"BuildItemDescription", new TableColDef{dbCol = "buildItem@MIITEM>descr", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true}},
		      {"BuildItemPickSequence", new TableColDef{dbCol = "buildItem@MIITEM>pick", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true, isBool = true}},
		      {"BuildItemTracked", new TableColDef{dbCol = "buildItem@MIITEM>track", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true, isBool = true}},
		      {"BuildItemSalesItemID", new TableColDef{dbCol = "buildItem@MIITEM>sales", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true, isBool = true}},
		      {"BuildItemLocationPickSequence", new TableColDef{dbCol = "buildItem,locId@MIILOC>pick", isKeyCol = false, KeyOrder = 0,isKeyReturnExprCol = true, isBool = true}},
		      {"OpCount", new TableColDef{dbCol = "opCnt", isKeyCol = false, KeyOrder = 0,isKeyReturnExprCol = true, isBool = true}},
		      {"WORefCount", new TableColDef{dbCol = "woRefCount", isKeyCol = false, KeyOrder = 0,isKeyReturnExprCol = true, isBool = true}},
		      {"OrderedQty", new TableColDef{dbCol = "ordQty", isKeyCol = false, KeyOrder = 0}},
		      {"WIPQty", new TableColDef{dbCol = "wipQty", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true}},
		      {"ReservedQty", new TableColDef{dbCol = "resQty", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true}},
		      {"CompletedQty", new TableColDef{dbCol = "endQty", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true}},
		      {"TransferredToSalesQty", new TableColDef{dbCol = "icTransQty", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true}},
		      {"StartDate", new TableColDef{dbCol = "startDt", isKeyCol = false, KeyOrder = 0}},
		      {"CompletionDate", new TableColDef{dbCol = "endDt", isKeyCol = false, KeyOrder = 0}},
		      {"BuildItemBOMRev", new TableColDef{dbCol = "bomRev", isKeyCol = false, KeyOrder = 0,isKeyReturnExprCol = true}},
		      {"JOBID", new TableColDef{dbCol = "jobId", isKeyCol = false, KeyOrder = 0}},
		      {"Status", new TableColDef{dbCol = "moStat", isKeyCol = false, KeyOrder = 0,isKeyReturnExprCol = true}},
		      {"BuildNonItem", new TableColDef{dbCol = "buildNonItem", isKeyCol = false, KeyOrder = 0}},
		      {"BuildNonItemDescription", new TableColDef{dbCol = "buildNonItemDesc", isKeyCol = false, KeyOrder = 0}}, 
       };
        /// <summary>
        /// The key is mohId (0) and momdId (1), so each MO header owns many detail rows. BuildItem
        /// goes one step further, reading buildItem from MIMOH through mohId, so every detail row
        /// of one order reports the same build item. Component data comes from MIITEM through
        /// partId. ItemLocationPickSequence uses partId and srcLoc, not locId, as the pair against
        /// MIILOC's key.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIMOMD = new Dictionary<string, TableColDef>
       {
              {"MOHID", new TableColDef{dbCol = "mohId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "partId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
              {"ItemPickSequence", new TableColDef{dbCol = "partId@MIITEM>pick", isKeyCol = false, KeyOrder = 0, isBool = true}},
		      {"LineNumber", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
              {"BuildItem", new TableColDef{dbCol = "mohId@MIMOH>buildItem", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true}},
		      {"ID", new TableColDef{dbCol = "partId", isKeyCol = false, KeyOrder = 0}},
		      {"LocationID", new TableColDef{dbCol = "srcLoc", isKeyCol = false, KeyOrder = 0}},
		      {"ItemLocationPickSequence", new TableColDef{dbCol = "partId,srcLoc@MIILOC>pick", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true, isBool = true}},
              {"DetailID", new TableColDef{dbCol = "momdId", isKeyCol = true, KeyOrder = 1, isBool = true}},
		      {"Tracked", new TableColDef{dbCol = "partId@MIITEM>track", isKeyCol = false, KeyOrder = 0}},
		      {"Quantity", new TableColDef{dbCol = "reqQty", isKeyCol = false, KeyOrder = 0}},
		      {"WIPQty", new TableColDef{dbCol = "wipQty", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true}},
		      {"CompletedQty", new TableColDef{dbCol = "endQty", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true}},
		      {"ReservedQuantity", new TableColDef{dbCol = "resQty", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true}},
		      {"ScrappedQuantity", new TableColDef{dbCol = "scrapQty", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true}},
		      {"OpCode", new TableColDef{dbCol = "opCode", isKeyCol = false, KeyOrder = 0}},
		      {"Type", new TableColDef{dbCol = "dType", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Uses the same key as MIMORD, mohId (0) then opCode (1), with fewer fields. Description
        /// here is the raw wcId column, while MIMORD returns the work centre's descr through a
        /// MIMOWC reference. Choosing one map or the other changes what a client gets back as
        /// Description for the same row.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIMORD2 = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "opCode", isKeyCol = true, KeyOrder = 1}},
		      {"Description", new TableColDef{dbCol = "wcId", isKeyCol = false, KeyOrder = 0}},
		      {"lineNbr", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
              {"MOHID", new TableColDef{dbCol = "mohId", isKeyCol = true, KeyOrder = 0}},
       };
        /// <summary>
        /// The key is written in reverse: ID (opCode) has KeyOrder 1 and MOID (mohId) has KeyOrder
        /// 0, so the sorted key is mohId then opCode. The API name for mohId here is "MOID", while
        /// MIMOMD and MIWOD call it "MOHID". ToolItemID reads the itemId column of MITOOL through
        /// toolId, a reference whose target is an id rather than a description.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIMORD = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "opCode", isKeyCol = true, KeyOrder = 1}},
		      {"Description", new TableColDef{dbCol = "wcId@MIMOWC>descr", isKeyCol = false, KeyOrder = 0}},
              {"LineNumber", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
              {"MOID", new TableColDef{dbCol = "mohId", isKeyCol = true, KeyOrder = 0}},
		      {"ToolID", new TableColDef{dbCol = "toolId", isKeyCol = false, KeyOrder = 0}},
		      {"ToolItemID", new TableColDef{dbCol = "toolId@MITOOL>itemId", isKeyCol = false, KeyOrder = 0}},
		      {"WorkCenterID", new TableColDef{dbCol = "wcId", isKeyCol = false, KeyOrder = 0}},
		      {"StartedQuantity", new TableColDef{dbCol = "startQty", isKeyCol = false, KeyOrder = 0}},
		      {"CompletedQuantity", new TableColDef{dbCol = "compQty", isKeyCol = false, KeyOrder = 0}},
		      {"ActualRunTime", new TableColDef{dbCol = "runTime", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Keyed on wcId alone. MIBORD and MIMORD read it through "wcId@MIMOWC&gt;descr". The API
        /// names for the time columns are not the column names: RunTime is cycleTime, WaitTime is
        /// postOpTime and QueueTime is preopTime. MIBORD also maps QueueTime to preopTime and
        /// RunTimePerUnit to cycleTime.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIMOWC = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "wcId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
		      {"LocationId", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
		      {"WorkShiftSet", new TableColDef{dbCol = "shiftId", isKeyCol = false, KeyOrder = 0}},
		      {"SetupTime", new TableColDef{dbCol = "setupTime", isKeyCol = false, KeyOrder = 0}},
		      {"RunTime", new TableColDef{dbCol = "cycleTime", isKeyCol = false, KeyOrder = 0}},
		      {"WaitTime", new TableColDef{dbCol = "postOpTime", isKeyCol = false, KeyOrder = 0}},
		      {"QueueTime", new TableColDef{dbCol = "preopTime", isKeyCol = false, KeyOrder = 0}},
		      {"EfficiencyPercent", new TableColDef{dbCol = "efficiency", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Holds only the ID/Description pair, keyed on classId. Description maps to descr, the
        /// same column name MIMOWC uses for its Description.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIMOWCC = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "classId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Keyed on wcId (0) and entry (1), so one work centre can have several rows told apart by
        /// entry. Description is the comment column.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIMOWR = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "wcId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "comment", isKeyCol = false, KeyOrder = 0}},
              {"Entry", new TableColDef{dbCol = "entry", isKeyCol = true, KeyOrder = 1}},
       };
        /// <summary>
        /// ID (itemId) is not part of the key. The key is userId (0), batchId (1), bType (2) and
        /// entry (3), which differs from the order of the entries. For example, UserID is written
        /// after CountedWIP but sorts first. Description reads MIITEM through the non-key itemId.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIPIBD = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "itemId", isKeyCol = false, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "itemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
              {"BatchID", new TableColDef{dbCol = "batchId", isKeyCol = true, KeyOrder = 1}},
		      {"LineNumber", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
		      {"CountedStock", new TableColDef{dbCol = "qty", isKeyCol = false, KeyOrder = 0}},
		      {"CountedWIP", new TableColDef{dbCol = "wip", isKeyCol = false, KeyOrder = 0}},
              {"UserID", new TableColDef{dbCol = "userId", isKeyCol = true, KeyOrder = 0}},
              {"BatchType", new TableColDef{dbCol = "bType", isKeyCol = true, KeyOrder = 2}},
              {"Entry", new TableColDef{dbCol = "entry", isKeyCol = true, KeyOrder = 3}},
		      {"LocationID", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Keyed on userId (0), batchId (1) and bType (2), with ID standing for batchId. MIPIBD
        /// uses the same three parts at the same positions and adds entry at position 3, so its
        /// rows can be grouped by this key.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIPIBH = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "batchId", isKeyCol = true, KeyOrder = 1}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
              {"UserID", new TableColDef{dbCol = "userId", isKeyCol = true, KeyOrder = 0}},
              {"BatchType", new TableColDef{dbCol = "bType", isKeyCol = true, KeyOrder = 2}},
       };
        /// <summary>
        /// The three-part key is pohId (0), pohRev (1) and pocId (2). The API uses "POId" here,
        /// with a lower-case d, while MIPOD uses "POID" for the same column. With case-sensitive
        /// lookup, each map accepts only its own spelling.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIPOC = new Dictionary<string, TableColDef>
       {
              {"POId", new TableColDef{dbCol = "pohId", isKeyCol = true, KeyOrder = 0}},
              {"PORevision", new TableColDef{dbCol = "pohRev", isKeyCol = true, KeyOrder = 1}},
              {"ID", new TableColDef{dbCol = "pocId", isKeyCol = true, KeyOrder = 2}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Shares the pohId/pohRev prefix with MIPOC and MIPOH and takes poSuplId as the third key
        /// part. Description is the name column, which is the same column MISUPL exposes as
        /// Description.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIPOCV = new Dictionary<string, TableColDef>
       {
              {"POId", new TableColDef{dbCol = "pohId", isKeyCol = true, KeyOrder = 0}},
              {"PORevision", new TableColDef{dbCol = "pohRev", isKeyCol = true, KeyOrder = 1}},
              {"ID", new TableColDef{dbCol = "poSuplId", isKeyCol = true, KeyOrder = 2}},
		      {"Description", new TableColDef{dbCol = "name", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The key is pohId (0), pohRev (1) and podId (2), but these entries are spread through the
        /// list, so the key order comes from KeyOrder and not from position. AmountInvoiced,
        /// POUnitPrice and Balance are the only entries in this class flagged isAdvancedSecurity.
        /// Item data is read from MIITEM through itemId, and ItemLocationPickSequence pairs itemId
        /// and locId against MIILOC's key. ConversionFactor is poXStk, and StockingUOfM comes from
        /// the item while PurchaseUOfM is local.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIPOD = new Dictionary<string, TableColDef>
       {
              {"LineNumber", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
              {"ItemPickSequence", new TableColDef{dbCol = "itemId@MIITEM>pick", isKeyCol = false, KeyOrder = 0, isBool = true}},
              {"POID", new TableColDef{dbCol = "pohId", isKeyCol = true, KeyOrder = 0}},
              {"PODetailID", new TableColDef{dbCol = "podId", isKeyCol = true, KeyOrder = 2, isBool = true}},
		      {"ID", new TableColDef{dbCol = "itemId", isKeyCol = false, KeyOrder = 0}},
		      {"Ordered", new TableColDef{dbCol = "ordered", isKeyCol = false, KeyOrder = 0}},
		      {"Received", new TableColDef{dbCol = "received", isKeyCol = false, KeyOrder = 0}},
		      {"LocationID", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
		      {"ItemLocationPickSequence", new TableColDef{dbCol = "itemId,locId@MIILOC>pick", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true, isBool = true}},
		      {"Tracked", new TableColDef{dbCol = "itemId@MIITEM>track", isKeyCol = false, KeyOrder = 0, isBool = true}},
		      {"ItemStatus", new TableColDef{dbCol = "itemId@MIITEM>status", isKeyCol = false, KeyOrder = 0}},
              {"PORev", new TableColDef{dbCol = "pohRev", isKeyCol = true, KeyOrder = 1, isBool = true}},
		      {"JobID", new TableColDef{dbCol = "jobId", isKeyCol = false, KeyOrder = 0}},
		      {"Status", new TableColDef{dbCol = "dStatus", isKeyCol = false, KeyOrder = 0}},
		      {"Type", new TableColDef{dbCol = "dType", isKeyCol = false, KeyOrder = 0}},
		      {"ConversionFactor", new TableColDef{dbCol = "poXStk", isKeyCol = false, KeyOrder = 0}},
		      {"StockingUOfM", new TableColDef{dbCol = "itemId@MIITEM>uOfM", isKeyCol = false, KeyOrder = 0}},
		      {"PurchaseUOfM", new TableColDef{dbCol = "poUOfM", isKeyCol = false, KeyOrder = 0}},
		      {"CurrentDueDate", new TableColDef{dbCol = "realDueDt", isKeyCol = false, KeyOrder = 0}},
		      {"AmountInvoiced", new TableColDef{dbCol = "uInvoicedAmt", isKeyCol = false, KeyOrder = 0, isAdvancedSecurity = true}},
		      {"POUnitPrice", new TableColDef{dbCol = "uPOUnitPrice", isKeyCol = false, KeyOrder = 0, isAdvancedSecurity = true}},
		      {"Balance", new TableColDef{dbCol = "uBalance", isKeyCol = false, KeyOrder = 0, isAdvancedSecurity = true}},
       };
        /// <summary>
        /// The four-part key puts podLn at position 2 between the purchase order key (pohId,
        /// pohRev) and pocId at position 3. It is the MIPOC key with a line part inserted, so two
        /// rows with the same pocId on different lines stay separate.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIPODC = new Dictionary<string, TableColDef>
       {
              {"POId", new TableColDef{dbCol = "pohId", isKeyCol = true, KeyOrder = 0}},
              {"PORevision", new TableColDef{dbCol = "pohRev", isKeyCol = true, KeyOrder = 1}},
              {"POLine", new TableColDef{dbCol = "podLn", isKeyCol = true, KeyOrder = 2}},
              {"ID", new TableColDef{dbCol = "pocId", isKeyCol = true, KeyOrder = 3}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Keyed on pohId (0) and pohRev (1). Description is not stored here. It reads name from
        /// MISUPL through suplId, and MISUPL maps its own Description to that same name column.
        /// SupplierID exposes the raw suplId used for that reference.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIPOH = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "pohId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "suplId@MISUPL>name", isKeyCol = false, KeyOrder = 0}},
		      {"SupplierID", new TableColDef{dbCol = "suplId", isKeyCol = false, KeyOrder = 0}},
              {"PORev", new TableColDef{dbCol = "pohRev", isKeyCol = true, KeyOrder = 1, isBool = true}},
		      {"Status", new TableColDef{dbCol = "poStatus", isKeyCol = false, KeyOrder = 0}},
		      {"OrderDate", new TableColDef{dbCol = "ordDt", isKeyCol = false, KeyOrder = 0}},
		      {"ShipLocation", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Uses the same pohId/pohRev key as MIPOH, so each purchase order revision has at most one
        /// row here. Description is the notes column.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIPOHX = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "pohId", isKeyCol = true, KeyOrder = 0}},
              {"PORevision", new TableColDef{dbCol = "pohRev", isKeyCol = true, KeyOrder = 1}},
		      {"Description", new TableColDef{dbCol = "notes", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Every entry is a key column. They are tranDate (0), userId (1) and entry (2), under the
        /// API names TransactionDate, Description and ID.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIPORCVR = new Dictionary<string, TableColDef>
       {
              {"TransactionDate", new TableColDef{dbCol = "tranDate", isKeyCol = true, KeyOrder = 0}},
              {"Description", new TableColDef{dbCol = "userId", isKeyCol = true, KeyOrder = 1}},
              {"ID", new TableColDef{dbCol = "entry", isKeyCol = true, KeyOrder = 2}},
       };
        /// <summary>
        /// The key is itemId (0) then lotId (1). ID (lotId) is written first but sorts second.
        /// MISLHIST reads descr and expireDate from this table through
        /// "itemId,lotId@MISLNH&gt;...", and those local columns are listed in this key order.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MISLNH = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "lotId", isKeyCol = true, KeyOrder = 1}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
              {"ItemID", new TableColDef{dbCol = "itemId", isKeyCol = true, KeyOrder = 0}},
		      {"qStk", new TableColDef{dbCol = "totQStk", isKeyCol = false, KeyOrder = 0}},
		      {"qWip", new TableColDef{dbCol = "totQWip", isKeyCol = false, KeyOrder = 0}},
		      {"totQRcvd", new TableColDef{dbCol = "totQRcvd", isKeyCol = false, KeyOrder = 0}},
		      {"totQScrp", new TableColDef{dbCol = "totQScrp", isKeyCol = false, KeyOrder = 0}},
		      {"totQBuilt", new TableColDef{dbCol = "totQBuilt", isKeyCol = false, KeyOrder = 0}},
		      {"expireDate", new TableColDef{dbCol = "expireDate", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The key has seven parts: itemId, lotId, tranDate, userId, entry, detail and uniqueId, at
        /// KeyOrder 0 to 6. Its first two parts are the MISLNH key. Description and expireDate both
        /// come from MISLNH through a two-column reference in that key order, so every history row
        /// of one lot shows that lot's description and expiry.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MISLHIST = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "lotId", isKeyCol = true, KeyOrder = 1}},
		      {"Description", new TableColDef{dbCol = "itemId,lotId@MISLNH>descr", isKeyCol = false, KeyOrder = 0}},
              {"ItemID", new TableColDef{dbCol = "itemId", isKeyCol = true, KeyOrder = 0}},
              {"TransactionDate", new TableColDef{dbCol = "tranDate", isKeyCol = true, KeyOrder = 2}},
              {"UserID", new TableColDef{dbCol = "userId", isKeyCol = true, KeyOrder = 3}},
              {"Entry", new TableColDef{dbCol = "entry", isKeyCol = true, KeyOrder = 4, isBool = true}},
              {"Detail", new TableColDef{dbCol = "detail", isKeyCol = true, KeyOrder = 5, isBool = true}},
              {"UniqueID", new TableColDef{dbCol = "uniqueId", isKeyCol = true, KeyOrder = 6, isBool = true}},
		      {"BinID", new TableColDef{dbCol = "binId", isKeyCol = false, KeyOrder = 0}},
		      {"LocationID", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
		      {"expireDate", new TableColDef{dbCol = "itemId,lotId@MISLNH>expireDate", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Keyed on itemId (0), lotId (1) and locId (2), which is the MISLNH item/lot key with a
        /// location added. One lot can therefore have a row at each location. Description reads
        /// MIITEM through itemId.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MISLND = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "itemId", isKeyCol = true, KeyOrder = 0}},
              {"LotID", new TableColDef{dbCol = "lotId", isKeyCol = true, KeyOrder = 1}},
              {"LocID", new TableColDef{dbCol = "locId", isKeyCol = true, KeyOrder = 2}},
		      {"Description", new TableColDef{dbCol = "itemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
		      {"StockQuantity", new TableColDef{dbCol = "qStk", isKeyCol = false, KeyOrder = 0}},
		      {"WIPQuantity", new TableColDef{dbCol = "qWip", isKeyCol = false, KeyOrder = 0}},
		      {"ScrapQuantity", new TableColDef{dbCol = "qScrp", isKeyCol = false, KeyOrder = 0}},
		      {"ReceivedQuantity", new TableColDef{dbCol = "qRcvd", isKeyCol = false, KeyOrder = 0}},
		      {"UsedQuantity", new TableColDef{dbCol = "qUsed", isKeyCol = false, KeyOrder = 0}},
		      {"BuiltQuantity", new TableColDef{dbCol = "qBuilt", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// No entry is a key column, so this map gives nothing from which a row key could be built.
        /// ID maps to lineNbr. The item, lot, location and bin ids are exposed as plain fields.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MISLPRC = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
              {"ItemId", new TableColDef{dbCol = "itemId", isKeyCol = false, KeyOrder = 0}},
              {"LotId", new TableColDef{dbCol = "lotId", isKeyCol = false, KeyOrder = 0}},
              {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
              {"LocId", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
              {"BinId", new TableColDef{dbCol = "binId", isKeyCol = false, KeyOrder = 0}},
              {"qStk", new TableColDef{dbCol = "qStk", isKeyCol = false, KeyOrder = 0}},
              {"qWip", new TableColDef{dbCol = "qWip", isKeyCol = false, KeyOrder = 0}},
              {"recQty", new TableColDef{dbCol = "recQty", isKeyCol = false, KeyOrder = 0}},
              {"seqNo", new TableColDef{dbCol = "seqNo", isKeyCol = false, KeyOrder = 0}},
              {"expireDate", new TableColDef{dbCol = "expireDate", isKeyCol = false, KeyOrder = 0}},
              {"rcvdDate", new TableColDef{dbCol = "rcvdDate", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// ID (itemId) is not part of the key. The rows are keyed on tranDate, userId, entry and
        /// detail at 0 to 3. MIITEM is read through two different local columns. Description uses
        /// itemId, while ParentTrackingType and ParentItemDescription use prntItemId, so the same
        /// target table yields the child's and the parent's data in one row.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MISLTH = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "itemId", isKeyCol = false, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "itemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
		      {"ParentTrackingType", new TableColDef{dbCol = "prntItemId@MIITEM>track", isKeyCol = false, KeyOrder = 0}},
		      {"ParentItemDescription", new TableColDef{dbCol = "prntItemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
              {"TransactionDate", new TableColDef{dbCol = "tranDate", isKeyCol = true, KeyOrder = 0}},
              {"UserID", new TableColDef{dbCol = "userId", isKeyCol = true, KeyOrder = 1}},
              {"Entry", new TableColDef{dbCol = "entry", isKeyCol = true, KeyOrder = 2}},
              {"Detail", new TableColDef{dbCol = "detail", isKeyCol = true, KeyOrder = 3}},
		      {"LocationID", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
		      {"BinID", new TableColDef{dbCol = "binId", isKeyCol = false, KeyOrder = 0}},
		      {"JobID", new TableColDef{dbCol = "jobId", isKeyCol = false, KeyOrder = 0}},
		      {"Type", new TableColDef{dbCol = "type", isKeyCol = false, KeyOrder = 0}},
		      {"POID", new TableColDef{dbCol = "xvarPOId", isKeyCol = false, KeyOrder = 0}},
		      {"WOID", new TableColDef{dbCol = "xvarWOId", isKeyCol = false, KeyOrder = 0}},
		      {"MOID", new TableColDef{dbCol = "xvarMOId", isKeyCol = false, KeyOrder = 0}},
		      {"SupplierID", new TableColDef{dbCol = "xvarSuplId", isKeyCol = false, KeyOrder = 0}},
		      {"Tracked", new TableColDef{dbCol = "track", isKeyCol = false, KeyOrder = 0}},
		      {"TransactionQuantity", new TableColDef{dbCol = "trnQty", isKeyCol = false, KeyOrder = 0}},
		      {"ReadyQuantity", new TableColDef{dbCol = "rdyQty", isKeyCol = false, KeyOrder = 0}},
		      {"RecordedQuantity", new TableColDef{dbCol = "recQty", isKeyCol = false, KeyOrder = 0}},
		      {"ParentFlag", new TableColDef{dbCol = "parentFlag", isKeyCol = false, KeyOrder = 0}},
		      {"ParentItemID", new TableColDef{dbCol = "prntItemId", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The first four key parts (tranDate, userId, entry, detail) match MISLTH, and prntLotId
        /// is added at position 4. Several rows here can share one MISLTH key and differ by parent
        /// lot. ID is itemId and not a key column, as in MISLTH.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MISLTD = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "itemId", isKeyCol = false, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "itemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
              {"TransactionDate", new TableColDef{dbCol = "tranDate", isKeyCol = true, KeyOrder = 0}},
              {"UserID", new TableColDef{dbCol = "userId", isKeyCol = true, KeyOrder = 1}},
              {"Entry", new TableColDef{dbCol = "entry", isKeyCol = true, KeyOrder = 2}},
              {"Detail", new TableColDef{dbCol = "detail", isKeyCol = true, KeyOrder = 3}},
              {"ParentLotID", new TableColDef{dbCol = "prntLotId", isKeyCol = true, KeyOrder = 4}},
		      {"TransactionQuantity", new TableColDef{dbCol = "trnQty", isKeyCol = false, KeyOrder = 0}},
		      {"RecordedQuantity", new TableColDef{dbCol = "recQty", isKeyCol = false, KeyOrder = 0}},
		      {"ParentItemID", new TableColDef{dbCol = "prntItemId", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Holds only the ID/Description pair, keyed on suplId, and Description maps to the name
        /// column. MIPOH reads this table through "suplId@MISUPL&gt;name".
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MISUPL = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "suplId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "name", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Keyed on toolId alone. Other maps read descr and itemId from it through toolId. The
        /// table itself reads MIITEM through its own itemId for ItemDescription, so a reference
        /// into MITOOL for itemId yields an id that MIITEM is keyed on.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MITOOL = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "toolId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
		      {"Used", new TableColDef{dbCol = "cycleUsed", isKeyCol = false, KeyOrder = 0}},
		      {"Expired", new TableColDef{dbCol = "cycleExpr", isKeyCol = false, KeyOrder = 0}},
		      {"Maintenance", new TableColDef{dbCol = "cycleMaint", isKeyCol = false, KeyOrder = 0}},
		      {"ItemID", new TableColDef{dbCol = "itemId", isKeyCol = false, KeyOrder = 0}},
		      {"ItemDescription", new TableColDef{dbCol = "itemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
		      {"MonitoringUnits", new TableColDef{dbCol = "cycleMode", isKeyCol = false, KeyOrder = 0}},
		      {"Status", new TableColDef{dbCol = "status", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// The key is wohId (0) and wodId (1). ID is partId and is not part of the key.
        /// Description, ItemPickSequence, Tracked and SalesItemID read MIITEM through partId.
        /// ItemLocationPickSequence pairs partId and locId against MIILOC's itemId/locId key. The
        /// mohId and jobId columns are exposed as MOHID and JOBID with no reference into those
        /// tables.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIWOD = new Dictionary<string, TableColDef>
       {
              {"Description", new TableColDef{dbCol = "partId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
              {"ItemPickSequence", new TableColDef{dbCol = "partId@MIITEM>pick", isKeyCol = false, KeyOrder = 0, isBool = true}},
              {"WOHID", new TableColDef{dbCol = "wohId", isKeyCol = true, KeyOrder = 0}},
		      {"ID", new TableColDef{dbCol = "partId", isKeyCol = false, KeyOrder = 0}},
		      {"LocationID", new TableColDef{dbCol = "locId", isKeyCol = false, KeyOrder = 0}},
		      {"ItemLocationPickSequence", new TableColDef{dbCol = "partId,locId@MIILOC>pick", isKeyCol = false, KeyOrder = 0, isKeyReturnExprCol = true, isBool = true}},
		      {"LineNumber", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
		      {"Tracked", new TableColDef{dbCol = "partId@MIITEM>track", isKeyCol = false, KeyOrder = 0, isBool = true}},
		      {"Quantity", new TableColDef{dbCol = "reqQty", isKeyCol = false, KeyOrder = 0}},
		      {"ReservedQuantity", new TableColDef{dbCol = "resQty", isKeyCol = false, KeyOrder = 0}},
		      {"WIPQuantity", new TableColDef{dbCol = "wipQty", isKeyCol = false, KeyOrder = 0}},
		      {"CompletedQuantity", new TableColDef{dbCol = "endQty", isKeyCol = false, KeyOrder = 0}},
		      {"TransferredToSalesQty", new TableColDef{dbCol = "icTransQty", isKeyCol = false, KeyOrder = 0,isKeyReturnExprCol = true}},
		      {"BOMRevID", new TableColDef{dbCol = "bomRev", isKeyCol = false, KeyOrder = 0}},
		      {"MOHID", new TableColDef{dbCol = "mohId", isKeyCol = false, KeyOrder = 0}},
		      {"JOBID", new TableColDef{dbCol = "jobId", isKeyCol = false, KeyOrder = 0}},
		      {"SalesItemID", new TableColDef{dbCol = "partId@MIITEM>sales", isKeyCol = false, KeyOrder = 0}},
		      {"SalesLocationID", new TableColDef{dbCol = "icLoc", isKeyCol = false, KeyOrder = 0}},
		      {"WODID", new TableColDef{dbCol = "wodId", isKeyCol = true, KeyOrder = 1, isBool = true}},
		      {"CurrentStartDate", new TableColDef{dbCol = "realStartDt", isKeyCol = false, KeyOrder = 0}},
		      {"CurrentCompletionDate", new TableColDef{dbCol = "realEndDt", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// Keyed on wohId alone. MIWOD's key extends it with wodId at position 1. SalesOrderNo
        /// exposes the oeOrdNo column.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIWOH = new Dictionary<string, TableColDef>
       {
              {"ID", new TableColDef{dbCol = "wohId", isKeyCol = true, KeyOrder = 0}},
		      {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}},
		      {"Status", new TableColDef{dbCol = "status", isKeyCol = false, KeyOrder = 0}},
		      {"ReleaseDate", new TableColDef{dbCol = "releaseDt", isKeyCol = false, KeyOrder = 0}},
		      {"SalesOrderNo", new TableColDef{dbCol = "oeOrdNo", isKeyCol = false, KeyOrder = 0}},
       };
        /// <summary>
        /// All three entries are key columns and all carry isKeyReturnExprCol: dbMode (0), type (1)
        /// and mohId (2). The map has no ID or Description field, unlike most of the renamed maps.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIXMOPC = new Dictionary<string, TableColDef>
       {
            {"DBMode", new TableColDef{dbCol = "dbMode", isKeyCol = true, KeyOrder = 0, isKeyReturnExprCol = true}},
            {"ProcessType", new TableColDef{dbCol = "type", isKeyCol = true, KeyOrder = 1, isKeyReturnExprCol = true}},
            {"ManufacturingOrderID", new TableColDef{dbCol = "mohId", isKeyCol = true, KeyOrder = 2, isKeyReturnExprCol = true}},
        };
        /// <summary>
        /// Holds only the ID/Description pair: setId is the single key and setName the description.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIACCT =
            new Dictionary<string, TableColDef>
            {
                {"ID",  new TableColDef{dbCol = "setId", isKeyCol = true, KeyOrder = 0}},
                {"Description", new TableColDef{dbCol = "setName", isKeyCol = false, KeyOrder = 0}},
            };

        /// <summary>
        /// Description follows altItemId, not the key itemId, into MIITEM. For a row listing item X
        /// with alternate Y, it returns Y's descr, the same value MIITEM gives for Y's Description.
        /// AlternateItemId exposes that altItemId column itself.
        /// </summary>
        public static readonly Dictionary<string, TableColDef> MIITEMA =
            new Dictionary<string, TableColDef>
            {
                {"ID",  new TableColDef{dbCol = "itemId", isKeyCol = true, KeyOrder = 0}},
                {"Description", new TableColDef{dbCol = "altItemId@MIITEM>descr", isKeyCol = false, KeyOrder = 0}},
                {"Uniquifier", new TableColDef{dbCol = "uniquifier", isKeyCol = true, KeyOrder = 0}},
                {"LineNumber", new TableColDef{dbCol = "lineNbr", isKeyCol = false, KeyOrder = 0}},
                {"AlternateItemId", new TableColDef{dbCol = "altItemId", isKeyCol = false, KeyOrder = 0}},
            };
     /// <summary>
     /// Holds only the ID/Description pair: schId is the single key and descr the description.
     /// </summary>
     public static readonly Dictionary<string, TableColDef> MISCHID =
            new Dictionary<string, TableColDef>
            {
                {"ID",  new TableColDef{dbCol = "schId", isKeyCol = true, KeyOrder = 0}},
                {"Description", new TableColDef{dbCol = "descr", isKeyCol = false, KeyOrder = 0}}, 
            };

     /// <summary>
     /// Holds only the ID/Description pair: groupId is the single key and groupDesc the
     /// description.
     /// </summary>
     public static readonly Dictionary<string, TableColDef> MIGROUP =
            new Dictionary<string, TableColDef>
            {
                {"ID",  new TableColDef{dbCol = "groupId", isKeyCol = true, KeyOrder = 0}},
                {"Description", new TableColDef{dbCol = "groupDesc", isKeyCol = false, KeyOrder = 0}},
            };
  }
}
