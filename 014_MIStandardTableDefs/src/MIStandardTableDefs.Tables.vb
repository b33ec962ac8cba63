Imports IxviLor.Client.MISourceComponent


Partial Public Class MIStandardTableDefs

    ''' <summary>
    ''' Fills every public registry of the class in one pass, one block per table. Each block builds
    ''' an array of DataGridCtl column definitions, a field-to-finder Hashtable, a MyStructureClass
    ''' and a tree icon entry, and files them all under the table name. Nothing is built lazily, so
    ''' all tables are available once the constructor returns. Each new instance repeats the work
    ''' into its own collections. Because the blocks run top to bottom, their order fixes the order
    ''' of tablesInOrder and structureClasses, and any exception, such as a duplicate key or a
    ''' failed resource lookup, stops construction with the later tables unregistered.
    ''' </summary>
    Public sub new()

        ' The base constructor has to run first. VB then runs the New initializers of the fields
        ' declared at the end of the class before the next statement here. That is why
        ' tableFinderInfo, tablesInOrder, tableGridColDefs, structureClasses and treeImage are
        ' already non-null when the first Add runs. Any new collection used in this body needs the
        ' same kind of field initializer, or it must be created before its first use.
        MyBase.New()
        ' Me.GetType() returns the runtime type, not the declared one. If a subclass defined in
        ' another assembly is constructed, captions are therefore looked up in that subclass's
        ' assembly rather than this one. The assembly is used only to construct the
        ' ResourceManager below.
        Dim executingAssembly As System.Reflection.Assembly = Me.GetType().Assembly

        ' Application.CurrentCulture is the culture of the calling thread. Its three-letter ISO
        ' name is lowercase, for example "eng" for an English culture, and ToUpper turns it into
        ' "ENG". The code is read once, at construction. Changing the thread culture later has no
        ' effect on captions that have already been fetched into the column definitions.
        Dim  lang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' Builds the base name from the culture code, so an English culture gives
        ' "MIStandardTableDefs.ResENG", searched in executingAssembly. The ResourceManager loads
        ' nothing at this point. The first GetString call below resolves the resources, and it
        ' throws MissingManifestResourceException if that assembly embeds no resource under this
        ' name. A key that is absent from a resource set that does exist returns Nothing, and that
        ' Nothing is then passed on as the caption. GetString also picks satellite resources by
        ' CurrentUICulture, which is separate from the CurrentCulture used to build this name.
        rmLocal = New Resources.ResourceManager("MIStandardTableDefs.Res" + lang, executingAssembly)

        ' One variable is reused for every finder in every table. Each finder begins with a fresh
        ' New ClassInfoFinder because the Hashtable keeps a reference to the object, not a copy.
        ' If a later block set properties without first assigning a new instance, it would
        ' silently rewrite the finder already filed under an earlier field or table.
        Dim fInfo As IxviLor.ClientGlobals.ClassInfoFinder
        ' Reassigned to a new Hashtable at the start of every table block, for the same reason as
        ' fInfo. tableFinderInfo stores this reference, so a block that reused the previous map
        ' would add its fields into another table's map. Duplicate field names would then also
        ' throw.
        Dim table2FinderInfo As Hashtable
        'MIITEM
        Dim MIITEM() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "descr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "type", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "status", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "track", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "ref", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "pick", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "sales", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, True, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "uOfM", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "poUOfM", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "uConvFact", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "lstUseDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "cycle", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "unitWgt", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "bHuman", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "lotMeth", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "lotSz", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "minLvl", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "maxLvl", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "ordLvl", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "ordQty", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "variance", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "cLast", "mdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "cStd", "mdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "cAvg", "mdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "cLand", "mdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "totQStk", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "totQWip", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "totQRes", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "totQOrd", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIITEM", "itemCost", "mdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}

        ' Files MIITEM's 31 column definitions under the table name. Hashtable.Add throws
        ' ArgumentException when the key already exists, and string keys compare case-sensitively,
        ' so each table name can be registered only once per instance. Only itemId uses the long
        ' constructor form with the thirteenth argument True. That same form marks the identifying
        ' and foreign-id columns of nearly every later table. The quantity and cost columns share
        ' a second long form whose twenty-second argument is True. Formats follow one pattern
        ' throughout: "qdec" on quantities, "mdec" on unit costs and "tdec" on extended totals.
        tableGridColDefs.Add("MIITEM", MIITEM)
        ' Starts MIITEM's own field-to-finder map. Only itemId gets a finder, and it searches
        ' MIITEM itself.
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIITEM"
        ' MIUtils.FinderDispFields chooses the columns that the finder shows, given a table name
        ' and 0. Almost every finder in this constructor gets its columns this way. The few
        ' exceptions assign an explicit string array instead.
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIITEM", 0)
        ' No ReturnFields is set on this finder, unlike the finders on header tables with two-part
        ' keys further down. The map key is the field of the table being browsed.
        table2FinderInfo.Add("itemId", fInfo)
        ' Produces a two-level lookup: tableFinderInfo("MIITEM")("itemId") gives the finder for
        ' that field. A caller must check both levels, because a table may have no entry for a
        ' field, or an empty map, as MISLTH does further down.
        tableFinderInfo.Add("MIITEM", table2FinderInfo)

        ' ArrayList.Add never rejects duplicates, so this list would not catch a table registered
        ' twice. Position follows the order of the blocks, with MIITEM at index 0.
        tablesInOrder.Add("MIITEM")
        ' Declared once and reused for every table, like fInfo. Each block assigns a new instance,
        ' because structureClasses keeps the reference.
        Dim structClass As IxviLor.Client.MISourceComponent.MyStructureClass
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIITEM"
        ' Every table in this constructor is registered with IsReadOnly True and PageSize 1.
        ' Nothing is set per table apart from TableName and ImplicitList.
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' Entries are separated by semicolons, and each one has the form "field@TABLE>field", the
        ' same syntax as the joined column names. MIITEM's list names suplId and locId, and
        ' neither appears in MIITEM's column array. The list is therefore kept independently of
        ' the grid columns, and editing one does not change the other.
        structClass.ImplicitList = "suplId@MISUPL>name;locId@MIDLOC>locName"
        ' structureClasses and tablesInOrder are appended in the same block, exactly once per
        ' table. Index i in each list refers to the same table. Any new block must add to both
        ' lists, in the same order, to keep them aligned.
        structureClasses.Add(structClass)
        ' treeImage maps a table name to an icon constant from miconst. The mapping is
        ' many-to-one, and several later tables reuse the same constant. A second Add for "MIITEM"
        ' would throw, like the other Hashtables.
        treeImage.Add("MIITEM", IxviLor.ClientGlobals.miconst.IDS_MIBOXES_N)

        'MIILOC
        Dim MIILOC() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "itemId@MIITEM>descr", "", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "itemId@MIITEM>type", "", caption:=rmLocal.GetString("colCaption.itemType")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "itemId@MIITEM>revId", "", caption:=rmLocal.GetString("colCaption.currentBOMRevision")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "itemId@MIITEM>sales", "", caption:=rmLocal.GetString("colCaption.salesItemID")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "locId@MIDLOC>locName", "", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "pick", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "minLvl", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "maxLvl", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "ordLvl", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "ordQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "lastPlDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "variance", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "qStk", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "qWIP", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "qRes", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIILOC", "qOrd", "qdec")}

        ' MIILOC mixes plain fields with joined columns such as "itemId@MIITEM>descr", whose
        ' captions come from rmLocal under "colCaption." keys. itemId and locId both use the long
        ' identifying-column form, so the table carries two such columns instead of one. The four
        ' MIITEM joins all hang off the single itemId field.
        tableGridColDefs.Add("MIILOC", MIILOC)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' This finder has the same settings as MIITEM's own itemId finder, but it is a separate
        ' object. Changing one table's item finder therefore never affects another table's.
        fInfo.FinderDataTable = "MIITEM"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIITEM", 0)
        table2FinderInfo.Add("itemId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' The location finder searches MIDLOC, the table registered as its own block further down.
        ' Finders name their tables only as strings, so a table can be referenced before, or
        ' without, its own block having run.
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        tableFinderInfo.Add("MIILOC", table2FinderInfo)

        tablesInOrder.Add("MIILOC")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIILOC"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The list holds four joins through two keys. revId and type are fetched from MIITEM
        ' alongside descr. The sales join that appears in the grid columns is not listed here.
        structClass.ImplicitList = "itemId@MIITEM>descr;locId@MIDLOC>locName;itemId@MIITEM>revId;itemId@MIITEM>type"
        structureClasses.Add(structClass)
        ' MIILOC shares the location icon constant with MIDLOC.
        treeImage.Add("MIILOC", IxviLor.ClientGlobals.miconst.IDS_MILOCATIONS_N)


        'MIICST
        Dim MIICST() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIICST", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "itemId@MIITEM>descr", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", False, -1, False, rmLocal.GetString("colCaption.itemDescr"), Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "itemId@MIITEM>type", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", False, -1, False, rmLocal.GetString("colCaption.itemType"), Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "transDate", "date", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "transDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "seqNo", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "cost", "mdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "qRecd", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "qUsed", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "qWip", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "extCost", "tdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "cLand", "mdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "tranType", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "suplId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "suplId@MISUPL>name", caption:=rmLocal.GetString("colCaption.suplName")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "poId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "poId,poRev@MIPOH>name", caption:=rmLocal.GetString("colCaption.name")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "type", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIICST", "reference", "")}

        ' In MIICST, the joined descr and type columns use the long form. The eleventh argument is
        ' False and the caption is passed positionally as the fourteenth argument, whereas the
        ' other joined columns pass it by name. transDate, in long form, and transDt, in short
        ' form with "date", sit side by side. The "poId,poRev@MIPOH>name" column joins on two
        ' local fields separated by a comma.
        tableGridColDefs.Add("MIICST", MIICST)
        ' MIICST gets four finders. Each one is keyed by a field of MIICST and searches the table
        ' that field refers to.
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIITEM"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIITEM", 0)
        table2FinderInfo.Add("itemId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MISUPL"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MISUPL", 0)
        table2FinderInfo.Add("suplId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' The purchase-order finder is keyed on poId alone and sets no ReturnFields. MIPOD's
        ' finders on the same MIPOH table name pohId and pohRev separately.
        fInfo.FinderDataTable = "MIPOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIPOH", 0)
        table2FinderInfo.Add("poId", fInfo)
        tableFinderInfo.Add("MIICST", table2FinderInfo)

        tablesInOrder.Add("MIICST")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIICST"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' There are six entries. itemId@MIITEM>revId is listed even though the grid has no revId
        ' column. The last entry uses the comma-separated two-key form, which must stay in the
        ' same field order as the matching grid column.
        structClass.ImplicitList = "itemId@MIITEM>descr;locId@MIDLOC>locName;itemId@MIITEM>revId;itemId@MIITEM>type;suplId@MISUPL>name;poId,poRev@MIPOH>name"
        structureClasses.Add(structClass)

        ' IDS_ACCOUNTING is used only for this table.
        treeImage.Add("MIICST", IxviLor.ClientGlobals.miconst.IDS_ACCOUNTING)

        'MIBOMH
        Dim MIBOMH() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "bomItem", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "bomItem@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "bomItem@MIITEM>revId", caption:=rmLocal.GetString("colCaption.currentBOMRevision")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "bomRev", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "bomItem@MIITEM>track", caption:=rmLocal.GetString("colCaption.itemTrack")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "autoBuild", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "descr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "author", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "lstMaintDt", "datetime"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "ecoNum", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "revDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "effStartDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "effEndDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "ovride", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "mult", "6", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "yield", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "qPerLead", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "totQWip", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMH", "totQRes", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}

        ' MIBOMH shows bomRev twice: once as its own column, and once as the item's revision
        ' fetched through "bomItem@MIITEM>revId". Both come from the single bomItem key. mult has
        ' format "6", and like the quantity totals after it, it uses the long form with the
        ' twenty-second argument True.
        tableGridColDefs.Add("MIBOMH", MIBOMH)
        table2FinderInfo = New Hashtable()
        ' Two finders both search MIBOMH with the same display columns. They differ only in
        ' ReturnFields: {"bomItem"} here and {"bomRev"} in the next one. The Hashtable key is the
        ' field being filled, so each half of the item-and-revision pair gets a finder that names
        ' only its own column.
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIBOMH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIBOMH", 0)
        fInfo.ReturnFields = {"bomItem"}
        table2FinderInfo.Add("bomItem", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIBOMH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIBOMH", 0)
        fInfo.ReturnFields = {"bomRev"}
        table2FinderInfo.Add("bomRev", fInfo)

        ' Because the map was built inside this block, MIBOMH's two finders are not shared with
        ' MIBOMD, MIBLOC or MIBORD. Those tables build identical pairs of their own.
        tableFinderInfo.Add("MIBOMH", table2FinderInfo)

        tablesInOrder.Add("MIBOMH")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIBOMH"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The list is limited to the two MIITEM lookups through bomItem. It does not include the
        ' header's own descr, which is a plain column.
        structClass.ImplicitList = "bomItem@MIITEM>descr;bomItem@MIITEM>revId"
        structureClasses.Add(structClass)
        ' IDS_MISCALES_N is shared by MIBOMH, MIBOMD, MIBLOC, MIBORD and MIMORD.
        treeImage.Add("MIBOMH", IxviLor.ClientGlobals.miconst.IDS_MISCALES_N)

        'MIBOMD
        Dim MIBOMD() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "bomItem", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "bomRev", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "bomItem@MIITEM>descr", caption:=rmLocal.GetString("colCaption.bomItemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "bomItem,bomRev@MIBOMH>descr", caption:=rmLocal.GetString("colCaption.bomDesc")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "lineNbr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "partId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "partId@MIITEM>type", caption:=rmLocal.GetString("colCaption.itemType")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "partId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "partId@MIITEM>track", caption:=rmLocal.GetString("colCaption.itemTrack")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "partId@MIITEM>sales", caption:=rmLocal.GetString("colCaption.salesItemID")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "qty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "dType", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "lead", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "comment", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBOMD", "opCode", "")}
        ' MIBOMD joins back to its header through two fields, "bomItem,bomRev@MIBOMH>descr", and
        ' to MIITEM twice over: once through bomItem for the parent's description, and four times
        ' through partId for the component's type, description, track and sales values.
        tableGridColDefs.Add("MIBOMD", MIBOMD)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' This is the same bomItem and bomRev finder pair as in MIBOMH, rebuilt as new objects
        ' because the map belongs to MIBOMD.
        fInfo.FinderDataTable = "MIBOMH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIBOMH", 0)
        fInfo.ReturnFields = {"bomItem"}
        table2FinderInfo.Add("bomItem", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIBOMH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIBOMH", 0)
        fInfo.ReturnFields = {"bomRev"}
        table2FinderInfo.Add("bomRev", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIITEM"
        ' partId is filled from MIITEM without ReturnFields, like the other single-field lookups.
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIITEM", 0)
        table2FinderInfo.Add("partId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' opCode looks up MIBORD, which is defined near the end of the constructor. Since the
        ' lookup is by name string, the order of the blocks does not matter here. ReturnFields
        ' {"opCode"} names the MIBORD column whose value this finder refers to.
        fInfo.FinderDataTable = "MIBORD"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIBORD", 0)
        fInfo.ReturnFields = {"opCode"}
        table2FinderInfo.Add("opCode", fInfo)

        tableFinderInfo.Add("MIBOMD", table2FinderInfo)

        tablesInOrder.Add("MIBOMD")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIBOMD"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The list reaches MIITEM three times through partId, including revId, which has no grid
        ' column in MIBOMD. It reaches MIBOMH once through the two-field key.
        structClass.ImplicitList = "bomItem,bomRev@MIBOMH>descr;partId@MIITEM>descr;partId@MIITEM>revId;partId@MIITEM>type"
        structureClasses.Add(structClass)
        treeImage.Add("MIBOMD", IxviLor.ClientGlobals.miconst.IDS_MISCALES_N)

        'MIBLOC
        Dim MIBLOC() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIBLOC", "bomItem", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBLOC", "bomRev", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBLOC", "bomItem,bomRev@MIBOMH>descr", caption:=rmLocal.GetString("colCaption.bomComment")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBLOC", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBLOC", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBLOC", "qWip", "qdec")}
        ' MIBLOC has only six columns: a BOM key pair, the header description fetched through both
        ' key fields, a location key with its name, and a single quantity column.
        tableGridColDefs.Add("MIBLOC", MIBLOC)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' This is again the bomItem and bomRev pair against MIBOMH, followed by the usual MIDLOC
        ' location finder.
        fInfo.FinderDataTable = "MIBOMH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIBOMH", 0)
        fInfo.ReturnFields = {"bomItem"}
        table2FinderInfo.Add("bomItem", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIBOMH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIBOMH", 0)
        fInfo.ReturnFields = {"bomRev"}
        table2FinderInfo.Add("bomRev", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        tableFinderInfo.Add("MIBLOC", table2FinderInfo)

        tablesInOrder.Add("MIBLOC")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIBLOC"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' Both entries mirror joined grid columns exactly, so this list and the grid show the same
        ' related values.
        structClass.ImplicitList = "bomItem,bomRev@MIBOMH>descr;locId@MIDLOC>locName"
        structureClasses.Add(structClass)
        treeImage.Add("MIBLOC", IxviLor.ClientGlobals.miconst.IDS_MISCALES_N)

        'MIDLOC
        Dim MIDLOC() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "locName", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "status", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "adr1", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "adr2", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "adr3", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "adr4", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "city", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "state", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "zip", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "country", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "phone", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "fax", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "icLoc", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIDLOC", "binMeth", "")}
        ' MIDLOC is the location master. Its first column, locId, is the only one in long form.
        ' The other fourteen are short-form text columns with the empty format "".
        tableGridColDefs.Add("MIDLOC", MIDLOC)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        ' The location master's own finder uses the same FinderDispFields("MIDLOC", 0) columns as
        ' every other table's locId finder. Changing those display fields therefore affects all of
        ' them together.
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        tableFinderInfo.Add("MIDLOC", table2FinderInfo)

        tablesInOrder.Add("MIDLOC")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIDLOC"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' Tables without related fields get an empty string, not Nothing. The same is done for
        ' MISUPL, MIJOBH, MILOGH, MILOGD, MIWOH and MITOOL.
        structClass.ImplicitList = ""
        structureClasses.Add(structClass)
        treeImage.Add("MIDLOC", IxviLor.ClientGlobals.miconst.IDS_MILOCATIONS_N)

        'MIBINQ
        Dim MIBINQ() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIBINQ", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBINQ", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBINQ", "binId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", False, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBINQ", "descr", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", False, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBINQ", "status", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", False, -1, False, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBINQ", "itemId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBINQ", "itemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBINQ", "qStk", "qdec")}
        ' In MIBINQ, binId, descr and status use the long form with the eleventh argument False,
        ' unlike the long-form keys in other tables, which pass True there. itemId is short form
        ' here, although it is the long-form first column in MIITEM and MIILOC.
        tableGridColDefs.Add("MIBINQ", MIBINQ)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIITEM"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIITEM", 0)
        table2FinderInfo.Add("itemId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' The bin finder searches MIBINQ itself and sets no ReturnFields, even though a bin row
        ' also carries a locId, which has its own finder above.
        fInfo.FinderDataTable = "MIBINQ"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIBINQ", 0)
        table2FinderInfo.Add("binId", fInfo)
        tableFinderInfo.Add("MIBINQ", table2FinderInfo)

        tablesInOrder.Add("MIBINQ")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIBINQ"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        structClass.ImplicitList = "itemId@MIITEM>descr;locId@MIDLOC>locName"
        structureClasses.Add(structClass)
        ' IDS_BINTRACKING is used only for MIBINQ.
        treeImage.Add("MIBINQ", IxviLor.ClientGlobals.miconst.IDS_BINTRACKING)

        'MISUPL
        Dim MISUPL() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MISUPL", "suplId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISUPL", "name", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISUPL", "phone", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISUPL", "fax", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISUPL", "contact", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISUPL", "poPrefer", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISUPL", "supStatus", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISUPL", "cur", "")}
        ' MISUPL has one key column in long form and seven short-form text columns. It has no
        ' joins and no formatted numbers.
        tableGridColDefs.Add("MISUPL", MISUPL)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MISUPL"
        ' This supplier finder uses the same display columns as the suplId finder in MIICST.
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MISUPL", 0)
        table2FinderInfo.Add("suplId", fInfo)
        tableFinderInfo.Add("MISUPL", table2FinderInfo)

        tablesInOrder.Add("MISUPL")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MISUPL"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        structClass.ImplicitList = ""
        structureClasses.Add(structClass)
        treeImage.Add("MISUPL", IxviLor.ClientGlobals.miconst.IDS_MITRUCK_N)

        'MIJOBH
        Dim MIJOBH() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "jobId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "jobName", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "status", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "class", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "segId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "docPath", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "totCStk", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "totCWip", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "totCRes", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "totCOrd", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "totCUsed", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBH", "totCRecd", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}
        ' The six job cost totals all use format "tdec" and the long form with the twenty-second
        ' argument True. jobId is the only long-form column with the thirteenth argument True.
        tableGridColDefs.Add("MIJOBH", MIJOBH)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIJOBH"
        ' The display columns are listed explicitly here, instead of using FinderDispFields. The
        ' jobId finders in MIJOBD, MIPOD, MIWOD, MIMOH and MIMORD all call
        ' FinderDispFields("MIJOBH", 0). The job finder on this table can therefore show a
        ' different set of columns from those.
        fInfo.DisplayFields = {"jobId", "jobName", "status"}
        table2FinderInfo.Add("jobId", fInfo)
        tableFinderInfo.Add("MIJOBH", table2FinderInfo)

        tablesInOrder.Add("MIJOBH")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIJOBH"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        structClass.ImplicitList = ""
        structureClasses.Add(structClass)
        treeImage.Add("MIJOBH", IxviLor.ClientGlobals.miconst.IDS_MICARDS_N)

        'MIJOBD
        Dim MIJOBD() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "jobId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "jobId@MIJOBH>jobName", caption:=rmLocal.GetString("colCaption.jobName")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "jobItem", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "jobItem@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "locId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "type", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "qStk", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "qWip", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "qOrd", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "qUsed", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "qRecd", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "qRes", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "cStk", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "cWip", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "cRes", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "cOrd", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "cUsed", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIJOBD", "cRecd", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}

        ' MIJOBD holds both quantities and costs per job line. The quantities use "qdec", and only
        ' qRes uses the long form. The costs use "tdec" and are all in long form. jobId and
        ' jobItem are both identifying columns, and each has a joined name next to it.
        tableGridColDefs.Add("MIJOBD", MIJOBD)
        table2FinderInfo = New Hashtable()
        ' Three finders are built: jobId against MIJOBH, jobItem against MIITEM, and locId against
        ' MIDLOC. jobItem's map key differs from the MIITEM field name, and no ReturnFields is
        ' set.
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIJOBH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIJOBH", 0)
        table2FinderInfo.Add("jobId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIITEM"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIITEM", 0)
        table2FinderInfo.Add("jobItem", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        tableFinderInfo.Add("MIJOBD", table2FinderInfo)

        tablesInOrder.Add("MIJOBD")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIJOBD"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' Each entry matches a joined grid column. The order differs from the grid's, which is
        ' harmless, since only the entries themselves are shown here.
        structClass.ImplicitList = "jobItem@MIITEM>descr;jobId@MIJOBH>jobName;locId@MIDLOC>locName"
        structureClasses.Add(structClass)
        treeImage.Add("MIJOBD", IxviLor.ClientGlobals.miconst.IDS_MICARDS_N)

        'MIPOH
        Dim MIPOH() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "pohId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "poStatus", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "prntStatus", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "suplId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "suplId@MISUPL>name", caption:=rmLocal.GetString("colCaption.suplName")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "ordDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "closeDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "invoiced", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "buyer", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "maintDt", "datetime"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "totAddTax", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "totAddCost", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "totTaxAmt", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "totInvoiced", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "totReceived", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "totOrdered", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxAmt1", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxAmt2", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxAmt3", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxAmt4", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxAmt5", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxBase1", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxBase2", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxBase3", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxBase4", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxBase5", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOH", "taxAmt", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}

        ' MIPOH's key column is pohId. Of the 27 columns, the tax bases, tax amounts and order
        ' totals all use "tdec" and the long form with the twenty-second argument True. suplId is
        ' the only foreign key that has a joined name column.
        tableGridColDefs.Add("MIPOH", MIPOH)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIPOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIPOH", 0)
        ' ReturnFields {"pohId"} and, on the next finder, {"pohRev"} split the header's key in
        ' two, the same way as the bomItem and bomRev pair. pohRev gets a finder even though
        ' MIPOH's column array has no pohRev column.
        fInfo.ReturnFields = {"pohId"}
        table2FinderInfo.Add("pohId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIPOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIPOH", 0)
        fInfo.ReturnFields = {"pohRev"}
        table2FinderInfo.Add("pohRev", fInfo)

        tableFinderInfo.Add("MIPOH", table2FinderInfo)

        tablesInOrder.Add("MIPOH")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIPOH"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' Of the four entries, only suplId is a grid column of MIPOH. jobId, bLocId and locId are
        ' listed with no matching column. bLocId and locId both reach MIDLOC>locName through
        ' different local fields.
        structClass.ImplicitList = "jobId@MIJOBH>jobName;bLocId@MIDLOC>locName;suplId@MISUPL>name;locId@MIDLOC>locName"
        structureClasses.Add(structClass)
        ' IDS_MICART_N is shared by the purchase, work and manufacturing order tables: MIPOH,
        ' MIPOD, MIWOH, MIWOD, MIMOH and MIMOMD.
        treeImage.Add("MIPOH", IxviLor.ClientGlobals.miconst.IDS_MICART_N)

        'MIPOD
        Dim MIPOD() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "pohId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "pohRev", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "podId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "lineNbr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "dStatus", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "dType", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "itemId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "descr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "itemId@MIITEM>type", caption:=rmLocal.GetString("colCaption.itemType")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "itemId@MIITEM>track", caption:=rmLocal.GetString("colCaption.itemTrack")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "itemId@MIITEM>status", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, rmLocal.GetString("colCaption.itemStatus"), Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "poUOfM", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "poXStk", "6"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "viCode", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "jobId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "jobId@MIJOBH>jobName", caption:=rmLocal.GetString("colCaption.jobName")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "realDueDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "ordered", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "received", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "price", "mdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "cost", "mdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "cmt", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "adCost", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "addCost", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "unitWgt", "6", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxBase1", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxBase2", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxBase3", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxBase4", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxBase5", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxRate1", "5", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxRate2", "5", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxRate3", "5", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxRate4", "5", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxRate5", "5", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "qInvoiced", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxAmt1", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxAmt2", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxAmt3", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxAmt4", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIPOD", "taxAmt5", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}

        'OB21017
        Dim pom_unboundColumns(2) As IxviLor.Client.MIUltraDataGrid.UnboundColumn
        ' Assigning Nothing to a Double gives 0.0. The variable serves only as the source of
        ' GetType, which is System.Double, so all three unbound columns are typed Double. No
        ' values for them are computed in this class.
        Dim decData As Double = Nothing

        ' unbound data column
        pom_unboundColumns(0) = New IxviLor.Client.MIUltraDataGrid.UnboundColumn("uInvoicedAmt", rmLocal.GetString("colCaption.amountInvoiced"), _
                                                                                "cmt", decData.GetType, "tdec", -1, _
                                                                                True, False, False, 0, True, False)

        ' unbound data column
        pom_unboundColumns(1) = New IxviLor.Client.MIUltraDataGrid.UnboundColumn("uBalance", rmLocal.GetString("colCaption.balance"), _
                                                                               "itemId", decData.GetType, "qdec", -1, _
                                                                               True, False, False, 0, False, False)

        ' The array was declared with upper bound 2, so it has exactly three slots, indexes 0 to
        ' 2. A fourth column needs the bound raised to 3, or its assignment throws
        ' IndexOutOfRangeException. Each unbound column's third argument names an existing MIPOD
        ' column: "cmt", "itemId" and "poXStk" respectively. The format codes "tdec", "qdec" and
        ' "mdec" are the same ones the bound columns use. Among the trailing flags, this column
        ' passes False where the other two pass True.
        pom_unboundColumns(2) = New IxviLor.Client.MIUltraDataGrid.UnboundColumn("uPOUnitPrice", rmLocal.GetString("colCaption.poUnitPrice"), _
                                                                               "poXStk", decData.GetType, "mdec", -1, _
                                                                               False, False, False, 0, True, False)

        ' MIPOD has 44 bound columns, among them five tax bases, five tax rates with format "5",
        ' and five tax amounts, all in long form. itemId@MIITEM>status passes its caption
        ' positionally, like the long-form joins in MIICST.
        tableGridColDefs.Add("MIPOD", MIPOD)
        ' Only MIPOD gets an entry in _tableGridUnboundColumns, so that Hashtable has no key for
        ' any other table registered here. It uses the same table name key as tableGridColDefs, so
        ' the two can be matched.
        _tableGridUnboundColumns.Add("MIPOD", pom_unboundColumns)

        table2FinderInfo = New Hashtable()
        ' The pohId and pohRev finders repeat MIPOH's own pair as new objects. locId and jobId
        ' follow. MIPOD's map has no finder for itemId.
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIPOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIPOH", 0)
        fInfo.ReturnFields = {"pohId"}
        table2FinderInfo.Add("pohId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIPOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIPOH", 0)
        fInfo.ReturnFields = {"pohRev"}
        table2FinderInfo.Add("pohRev", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIJOBH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIJOBH", 0)
        table2FinderInfo.Add("jobId", fInfo)

        tableFinderInfo.Add("MIPOD", table2FinderInfo)

        tablesInOrder.Add("MIPOD")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIPOD"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The first entry fetches poStatus through the two-field key "pohId,pohRev@MIPOH". The
        ' rest are single-key joins, and itemId@MIITEM>status matches a grid column.
        structClass.ImplicitList = "pohId,pohRev@MIPOH>poStatus;itemId@MIITEM>descr;itemId@MIITEM>type;jobId@MIJOBH>jobName;locId@MIDLOC>locName;itemId@MIITEM>status"
        structureClasses.Add(structClass)
        treeImage.Add("MIPOD", IxviLor.ClientGlobals.miconst.IDS_MICART_N)

        'MILOGH
        Dim MILOGH() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "tranDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "tranDate", "date", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "userId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "userId@MIUSER>userName", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "entry", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "type", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "itemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "revId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "binId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "jobId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "qty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "jrnlNo", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "glFlag", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarItemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarToLoc", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarBinId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarOpCode", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarSuplId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarPOId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarWOId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarMOId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarDtl", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarSalesId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarSOId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, True, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarSOLn", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarNoStk", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarSalesLoc", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarInitVal", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGH", "xvarFinalVal", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}

        ' MILOGH has 32 columns, and many of its ids use the long form: entry, itemId, locId,
        ' jobId and several xvar fields. xvarSOId passes True as both the thirteenth and the
        ' twentieth argument, as oeOrdNo does in MIWOD and MIMOH. userId@MIUSER>userName is the
        ' one joined column here without a caption argument.
        tableGridColDefs.Add("MILOGH", MILOGH)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' The user finder searches MIUSER with an explicit two-column display, userId and
        ' userName. It does not use FinderDispFields. MILOGD builds the same finder.
        fInfo.FinderDataTable = "MIUSER"
        fInfo.DisplayFields = New String() {"userId", "userName"}
        table2FinderInfo.Add("userId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIITEM"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIITEM", 0)
        table2FinderInfo.Add("itemId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        tableFinderInfo.Add("MILOGH", table2FinderInfo)

        tablesInOrder.Add("MILOGH")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MILOGH"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The list is empty, even though the grid joins to MIUSER, MIITEM and MIDLOC. The grid's
        ' joined columns are defined separately from this list.
        structClass.ImplicitList = ""
        structureClasses.Add(structClass)
        ' IDS_REPORTS is shared by the two log tables, MILOGH and MILOGD.
        treeImage.Add("MILOGH", IxviLor.ClientGlobals.miconst.IDS_REPORTS)

        'MILOGD
        Dim MILOGD() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "tranDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "tranDate", "date", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "userId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "userId@MIUSER>userName", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "entry", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "detail", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "type", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "itemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "qty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "drAcctId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "drAmnt", "tdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "crAcctId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "crAmnt", "tdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MILOGD", "adjAcctId", "")}

        ' MILOGD follows MILOGH's layout with an added detail field and debit, credit and
        ' adjustment account columns. drAmnt and crAmnt use "tdec" in short form.
        tableGridColDefs.Add("MILOGD", MILOGD)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIUSER"
        fInfo.DisplayFields = New String() {"userId", "userName"}
        table2FinderInfo.Add("userId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIITEM"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIITEM", 0)
        table2FinderInfo.Add("itemId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        ' MILOGD's finder map has the same three entries as MILOGH's. Each is a new object, so the
        ' two tables' finders are independent.
        tableFinderInfo.Add("MILOGD", table2FinderInfo)
        tablesInOrder.Add("MILOGD")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MILOGD"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        structClass.ImplicitList = ""
        structureClasses.Add(structClass)
        treeImage.Add("MILOGD", IxviLor.ClientGlobals.miconst.IDS_REPORTS)

        'MIWOH
        Dim MIWOH() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIWOH", "wohId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOH", "descr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOH", "status", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOH", "priority", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOH", "creator", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOH", "releaseDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOH", "releaser", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOH", "lstMaintDt", "datetime"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOH", "onHold", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOH", "oeOrdNo", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False)}

        ' MIWOH has ten columns. wohId and oeOrdNo use the long form, and lstMaintDt is the only
        ' "datetime" column.
        tableGridColDefs.Add("MIWOH", MIWOH)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIWOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIWOH", 0)
        ' As on the other header tables, ReturnFields names the key column, here wohId. The
        ' work-order key is a single field, so this table needs no second finder.
        fInfo.ReturnFields = {"wohId"}
        table2FinderInfo.Add("wohId", fInfo)

        tableFinderInfo.Add("MIWOH", table2FinderInfo)

        tablesInOrder.Add("MIWOH")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIWOH"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' MIWOH lists no related fields, while its detail table MIWOD reaches back to it for
        ' status.
        structClass.ImplicitList = ""
        structureClasses.Add(structClass)
        treeImage.Add("MIWOH", IxviLor.ClientGlobals.miconst.IDS_MICART_N)

        'MIWOD
        Dim MIWOD() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "wohId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "lineNbr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "status", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "partId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "partId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "partId@MIITEM>track", caption:=rmLocal.GetString("colCaption.itemTrack")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "jobId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "jobId@MIJOBH>jobName", caption:=rmLocal.GetString("colCaption.jobName")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "reqQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "wipQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "resQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "endQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "icTransQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "customer", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "oeOrdNo", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, True, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "partId@MIITEM>sales", caption:=rmLocal.GetString("colCaption.salesItemID")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "icLoc", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "soShipDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "realStartDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "realEndDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "chkValidEndDt", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIWOD", "cmnt", "")}

        ' MIWOD joins partId to MIITEM three times. Its quantity columns are all short-form
        ' "qdec". oeOrdNo passes True as both the thirteenth and twentieth arguments, as in MIMOH
        ' and MILOGH's xvarSOId.
        tableGridColDefs.Add("MIWOD", MIWOD)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIWOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIWOH", 0)
        ' The wohId finder returns wohId from MIWOH, the same settings as on the header table.
        ' There is no finder for partId.
        fInfo.ReturnFields = {"wohId"}
        table2FinderInfo.Add("wohId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIJOBH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIJOBH", 0)
        table2FinderInfo.Add("jobId", fInfo)

        tableFinderInfo.Add("MIWOD", table2FinderInfo)

        tablesInOrder.Add("MIWOD")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIWOD"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' wohId@MIWOH>status is the only entry without a matching grid column. The other three
        ' match joined columns.
        structClass.ImplicitList = "wohId@MIWOH>status;partId@MIITEM>descr;jobId@MIJOBH>jobName;locId@MIDLOC>locName"
        structureClasses.Add(structClass)
        treeImage.Add("MIWOD", IxviLor.ClientGlobals.miconst.IDS_MICART_N)

        'MIMOH
        Dim MIMOH() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "mohId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "descr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "moStat", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "onHold", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "buildItem", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "buildNonItem", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "buildItem@MIITEM>descr", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, rmLocal.GetString("colCaption.buildItemDescr"), Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "buildItem@MIITEM>track", caption:=rmLocal.GetString("colCaption.itemTrack")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "buildItem@MIITEM>sales", caption:=rmLocal.GetString("colCaption.salesItemID")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "jobId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "ordQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "ordDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "releaseDateDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "startDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "endDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "endQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "customer", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "oeOrdNo", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, True, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "icLoc", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "soShipDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "lstMaintDt", "datetime"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "prStat", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "priority", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "chkValidEndDt", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOH", "creator", "")}

        ' In MIMOH, buildItem@MIITEM>descr uses the long form with a positional caption and the
        ' twenty-second argument True. This is the only joined column built that way in the header
        ' tables. buildItem, jobId and locId are long-form identifying columns.
        tableGridColDefs.Add("MIMOH", MIMOH)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIMOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIMOH", 0)
        ' ReturnFields {"mohId"} matches the pattern of the other order headers. buildItem is
        ' filled from MIITEM with no ReturnFields, and its key name differs from MIITEM's itemId.
        fInfo.ReturnFields = {"mohId"}
        table2FinderInfo.Add("mohId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIITEM"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIITEM", 0)
        table2FinderInfo.Add("buildItem", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIJOBH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIJOBH", 0)
        table2FinderInfo.Add("jobId", fInfo)

        tableFinderInfo.Add("MIMOH", table2FinderInfo)

        tablesInOrder.Add("MIMOH")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIMOH"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The only related field is the build item's description, which also has a grid column.
        structClass.ImplicitList = "buildItem@MIITEM>descr"
        structureClasses.Add(structClass)
        treeImage.Add("MIMOH", IxviLor.ClientGlobals.miconst.IDS_MICART_N)

        'MIMOMD
        Dim MIMOMD() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "mohId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "mohId@MIMOH>onHold", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "mohId@MIMOH>buildItem", caption:=rmLocal.GetString("colCaption.moBuildItemNo")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "mohId@MIMOH>buildNonItem", caption:=rmLocal.GetString("colCaption.moNotStocked")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "mohId@MIMOH>moStat", caption:=rmLocal.GetString("colCaption.moStatus")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "lineNbr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "dType", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "partId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "nonItem", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "bomRev", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "partId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "partId@MIITEM>type", caption:=rmLocal.GetString("colCaption.itemType")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "partId@MIITEM>track", caption:=rmLocal.GetString("colCaption.itemTrack")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "overRide", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "srcLoc", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "relQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "reqQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "wipQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "resQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "endQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "scrapQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "partId@MIITEM>uOfM", caption:=rmLocal.GetString("colCaption.itemuOfM")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "childOrdId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "lead", "5"), _
        New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "cmnt", ""), _
        New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "nonItemDesc", ""), _
        New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "nonItemCost", "mdec"), _
        New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "opCode", ""), _
        New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "qty", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
        New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "podQty", "qdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
        New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "scrapCost", "mdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
        New IxviLor.ClientGlobals.DataGridCtl("MIMOMD", "matCost", "mdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}
        ' MIMOMD reaches its header four times through mohId (onHold, buildItem, buildNonItem,
        ' moStat) and MIITEM four times through partId. The lines after opCode use the long form
        ' for qty, podQty, scrapCost and matCost.
        tableGridColDefs.Add("MIMOMD", MIMOMD)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIMOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIMOH", 0)
        ' This mohId finder has the same settings as MIMOH's own.
        fInfo.ReturnFields = {"mohId"}
        table2FinderInfo.Add("mohId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIITEM"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIITEM", 0)
        table2FinderInfo.Add("partId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIMOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIMOH", 0)
        ' childOrdId is filled from a MIMOH finder whose ReturnFields is {"mohId"}. This is one
        ' place where the map key, a field of MIMOMD, differs from the field that ReturnFields
        ' names in the searched table.
        fInfo.ReturnFields = {"mohId"}
        table2FinderInfo.Add("childOrdId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' The operation finder searches MIMORD, the manufacturing routing table, whereas MIBOMD's
        ' opCode finder searches MIBORD. ReturnFields is {"opCode"} in both.
        fInfo.FinderDataTable = "MIMORD"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIMORD", 0)
        fInfo.ReturnFields = {"opCode"}
        table2FinderInfo.Add("opCode", fInfo)
        tableFinderInfo.Add("MIMOMD", table2FinderInfo)
        tablesInOrder.Add("MIMOMD")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIMOMD"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The list has seven entries. mohId@MIMOH>descr has no grid column here, and the other six
        ' match joined columns.
        structClass.ImplicitList = "mohId@MIMOH>descr;mohId@MIMOH>buildItem;mohId@MIMOH>buildNonItem;mohId@MIMOH>moStat;partId@MIITEM>descr;partId@MIITEM>type;partId@MIITEM>uOfM"
        structureClasses.Add(structClass)
        treeImage.Add("MIMOMD", IxviLor.ClientGlobals.miconst.IDS_MICART_N)

        'MISLNH
        Dim MISLNH() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "itemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "itemId@MIITEM>track", caption:=rmLocal.GetString("colCaption.itemTrack")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "lotId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "descr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "expireDate", "date", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "expireDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "status", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "totQStk", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "totQWip", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "totQUsed", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "totQRcvd", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "totQScrp", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLNH", "totQBuilt", "qdec")}
        ' MISLNH keys a lot by itemId and lotId, both long-form columns. expireDate uses the long
        ' form with the twenty-second argument True, while expireDt is a short-form date, the same
        ' pairing as transDate and transDt in MIICST.
        tableGridColDefs.Add("MISLNH", MISLNH)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' Both finders search MISLNH itself. They differ only in ReturnFields, {"itemId"} versus
        ' {"lotId"}, so the item-and-lot pair works like the bomItem and bomRev pair.
        fInfo.FinderDataTable = "MISLNH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MISLNH", 0)
        fInfo.ReturnFields = {"itemId"}
        table2FinderInfo.Add("itemId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MISLNH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MISLNH", 0)
        fInfo.ReturnFields = {"lotId"}
        table2FinderInfo.Add("lotId", fInfo)
        tableFinderInfo.Add("MISLNH", table2FinderInfo)
        tablesInOrder.Add("MISLNH")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MISLNH"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' lotMeth and type are fetched from MIITEM even though MISLNH shows neither as a grid
        ' column.
        structClass.ImplicitList = "itemId@MIITEM>descr;itemId@MIITEM>type;itemId@MIITEM>track;itemId@MIITEM>lotMeth"
        structureClasses.Add(structClass)
        treeImage.Add("MISLNH", IxviLor.ClientGlobals.miconst.IDS_SLTRACKING)

        'MISLND
        Dim MISLND() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MISLND", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "itemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "itemId@MIITEM>track", caption:=rmLocal.GetString("colCaption.itemTrack")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "lotId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "rcvdDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "qStk", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "qWip", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "qUsed", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "qRcvd", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "qScrp", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLND", "qBuilt", "qdec")}
        ' MISLND adds locId to the item-and-lot key. Its quantities are all short-form "qdec".
        tableGridColDefs.Add("MISLND", MISLND)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' itemId is filled from MISLNH, not MIITEM, so only items with lot records are offered.
        ' The locId finder that follows is the usual MIDLOC one.
        fInfo.FinderDataTable = "MISLNH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MISLNH", 0)
        fInfo.ReturnFields = {"itemId"}
        table2FinderInfo.Add("itemId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MISLNH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MISLNH", 0)
        fInfo.ReturnFields = {"lotId"}
        table2FinderInfo.Add("lotId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIDLOC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIDLOC", 0)
        table2FinderInfo.Add("locId", fInfo)
        tableFinderInfo.Add("MISLND", table2FinderInfo)
        tablesInOrder.Add("MISLND")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MISLND"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' This extends MISLNH's list with the location name. The location name is also a grid
        ' column here.
        structClass.ImplicitList = "itemId@MIITEM>descr;itemId@MIITEM>type;itemId@MIITEM>track;itemId@MIITEM>lotMeth;locId@MIDLOC>locName"
        structureClasses.Add(structClass)
        treeImage.Add("MISLND", IxviLor.ClientGlobals.miconst.IDS_SLTRACKING)

        'MISLTH
        Dim MISLTH() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "itemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "track", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "tranDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "tranDate", "date", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "userId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "entry", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "detail", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "type", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "trnQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "rdyQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "recQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "binId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "prntItemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "prntItemId@MIITEM>track", caption:=rmLocal.GetString("colCaption.parentItemTrack")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "prntItemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.parentItemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "xvarItemId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "xvarToLoc", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "xvarBinId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "xvarPOId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "xvarWOId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "xvarMOId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "jobId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "parentFlag", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTH", "xvarSuplId", "")}
        ' MISLTH has 27 columns. entry and detail use the long form with the eleventh argument
        ' True and the twenty-second True, and are not identifying columns. prntItemId joins to
        ' MIITEM twice, for track and descr.
        tableGridColDefs.Add("MISLTH", MISLTH)
        table2FinderInfo = New Hashtable()
        ' An empty finder map is still registered, so tableFinderInfo has an entry for every table
        ' in tablesInOrder. The same is done for MISLTD, MISLHIST and MITOOL.
        tableFinderInfo.Add("MISLTH", table2FinderInfo)
        tablesInOrder.Add("MISLTH")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MISLTH"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' lotMeth and type are fetched through itemId, and the parent's description through
        ' prntItemId.
        structClass.ImplicitList = "itemId@MIITEM>descr;itemId@MIITEM>type;itemId@MIITEM>lotMeth;locId@MIDLOC>locName;prntItemId@MIITEM>descr"
        structureClasses.Add(structClass)
        treeImage.Add("MISLTH", IxviLor.ClientGlobals.miconst.IDS_SLTRACKING)

        'MISLTD
        Dim MISLTD() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "tranDt", "date", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "tranDate", "date", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "userId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "entry", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "detail", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "itemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "tranDate,userId,entry,detail@MISLTH>locId", caption:=rmLocal.GetString("colCaption.locationNo")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "itemId@MIITEM>type", caption:=rmLocal.GetString("colCaption.itemType")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "prntLotId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "trnQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLTD", "recQty", "qdec")}
        ' MISLTD reaches MISLTH through a four-field key, "tranDate,userId,entry,detail@MISLTH".
        ' The key must name the fields in that order. Both tranDt and tranDate are long-form
        ' identifying columns here, unlike the other log tables, where tranDt is short form.
        tableGridColDefs.Add("MISLTD", MISLTD)
        table2FinderInfo = New Hashtable()
        ' This table has no finders at all, so its map stays empty.
        tableFinderInfo.Add("MISLTD", table2FinderInfo)
        tablesInOrder.Add("MISLTD")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MISLTD"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The four-field key is repeated in four entries, fetching locId, recQty, rdyQty and
        ' trnQty from MISLTH. If MISLTH's key changed, all four entries and the grid column would
        ' need to change together.
        structClass.ImplicitList = "itemId@MIITEM>descr;itemId@MIITEM>type;tranDate,userId,entry,detail@MISLTH>locId;tranDate,userId,entry,detail@MISLTH>recQty;tranDate,userId,entry,detail@MISLTH>rdyQty;tranDate,userId,entry,detail@MISLTH>trnQty"
        structureClasses.Add(structClass)
        treeImage.Add("MISLTD", IxviLor.ClientGlobals.miconst.IDS_SLTRACKING)

        'MISLHIST
        Dim MISLHST() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "itemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "itemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "lotId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "tranDt", "date", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "tranDate", "date", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "userId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "entry", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "detail", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "uniqueId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "assignedBy", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "assignedDt", "datetime"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "type", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "qty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "locId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "locId@MIDLOC>locName", caption:=rmLocal.GetString("colCaption.locationDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "binId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "xvarSalesQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "xvarSalesId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "xvarToLoc", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "xvarBinId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "prntItemId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "prntItemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.parentItemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "prntLotId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "xvarPOId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "xvarWOId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "xvarMOId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "xvarSOId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, True, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "jobId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "itemId,lotId@MISLNH>descr"), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "itemId,lotId@MISLNH>expireDate", caption:=rmLocal.GetString("colCaption.expirationDate")), _
         New IxviLor.ClientGlobals.DataGridCtl("MISLHIST", "xvarSuplId", "")}

        ' The local array is named MISLHST, but the table is registered under the string
        ' "MISLHIST". Only the string key is used by the collections. itemId,lotId@MISLNH joins to
        ' the lot header twice, for descr and expireDate.
        tableGridColDefs.Add("MISLHIST", MISLHST)
        table2FinderInfo = New Hashtable()
        ' The lot history map is left empty, like the other lot-tracking tables.
        tableFinderInfo.Add("MISLHIST", table2FinderInfo)
        tablesInOrder.Add("MISLHIST")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MISLHIST"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The list reaches MIITEM four times through itemId and once through prntItemId, plus the
        ' location name. It does not include the two MISLNH joins that appear in the grid.
        structClass.ImplicitList = "itemId@MIITEM>descr;itemId@MIITEM>type;itemId@MIITEM>track;itemId@MIITEM>sales;locId@MIDLOC>locName;prntItemId@MIITEM>descr"
        structureClasses.Add(structClass)
        treeImage.Add("MISLHIST", IxviLor.ClientGlobals.miconst.IDS_SLTRACKING)

        'MITOOL
        Dim MITOOL() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "toolId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "descr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "status", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "cycleMode", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "cycleUsed", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "cycleMaint", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "cycleExpr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "maintDueDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "exprDateDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "recupDateDt", "date"), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "docPath", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "itemId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "itemId@MIITEM>descr", caption:=rmLocal.GetString("colCaption.itemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MITOOL", "lstUseDt", "date")}
        ' MITOOL has 14 short-form columns. Not even toolId uses the long identifying form. Three
        ' dates use the "Dt" suffix with the "date" format.
        tableGridColDefs.Add("MITOOL", MITOOL)
        table2FinderInfo = New Hashtable()
        ' There is no finder for itemId, although the grid joins itemId to MIITEM.
        tableFinderInfo.Add("MITOOL", table2FinderInfo)
        tablesInOrder.Add("MITOOL")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MITOOL"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        structClass.ImplicitList = ""
        structureClasses.Add(structClass)
        ' IDS_PRODUCTION is shared by MITOOL and MIMOWC.
        treeImage.Add("MITOOL", IxviLor.ClientGlobals.miconst.IDS_PRODUCTION)

        'MIMOWC
        Dim MIMOWC() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "wcId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "descr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "status", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "classId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "classId@MIMOWCC>descr", caption:=rmLocal.GetString("colCaption.wcClassDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "locId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "setupTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "cycleTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "preopTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "postOpTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "capacity", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "efficiency", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "docpath", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "shiftId", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "sunHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "monHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "tueHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "wedHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "thuHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "friHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "satHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "sunOptHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "monOptHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "tueOptHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "wedOptHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "thuOptHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "friOptHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMOWC", "satOptHrs", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}

        ' MIMOWC uses format "4" for the four operation times and for the fourteen per-day hour
        ' columns. The hour columns all use the long form with the twenty-second argument True.
        ' wcId, the first column, is short form.
        tableGridColDefs.Add("MIMOWC", MIMOWC)
        table2FinderInfo = New Hashtable()
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        ' The class finder searches MIMOWCC, which is also the target of the classId@MIMOWCC>descr
        ' join.
        fInfo.FinderDataTable = "MIMOWCC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIMOWCC", 0)
        table2FinderInfo.Add("classId", fInfo)
        tableFinderInfo.Add("MIMOWC", table2FinderInfo)

        tablesInOrder.Add("MIMOWC")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIMOWC"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The single entry matches the joined grid column.
        structClass.ImplicitList = "classId@MIMOWCC>descr"
        structureClasses.Add(structClass)
        treeImage.Add("MIMOWC", IxviLor.ClientGlobals.miconst.IDS_PRODUCTION)

        'MIBORD
        Dim MIBORD() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "bomItem", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "bomRev", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "bomItem@MIITEM>descr", caption:=rmLocal.GetString("colCaption.bomItemDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "bomItem,bomRev@MIBOMH>descr", caption:=rmLocal.GetString("colCaption.bomComment")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "lineNbr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "opCode", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "milestone", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "wcId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "wcId@MIMOWC>descr", caption:=rmLocal.GetString("colCaption.wcDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "toolId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "toolId@MITOOL>descr", caption:=rmLocal.GetString("colCaption.toolDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "batchSize", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "setupTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "cycleTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "preopTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "postOpTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "overlap", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "cmnt", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIBORD", "postTime", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}
        ' MIBORD reaches MIBOMH through the bomItem and bomRev pair, and reaches MIMOWC and MITOOL
        ' through wcId and toolId. Both of those are long-form identifying columns with a joined
        ' description next to them. postTime is the only long-form time column.
        tableGridColDefs.Add("MIBORD", MIBORD)
        table2FinderInfo = New Hashtable()
        ' MIBORD uses the same bomItem and bomRev finder pair as MIBOMH, plus single-field finders
        ' for work centre and tool. opCode has no finder on this table, although MIBOMD's opCode
        ' finder searches MIBORD.
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIBOMH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIBOMH", 0)
        fInfo.ReturnFields = {"bomItem"}
        table2FinderInfo.Add("bomItem", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIBOMH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIBOMH", 0)
        fInfo.ReturnFields = {"bomRev"}
        table2FinderInfo.Add("bomRev", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIMOWC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIMOWC", 0)
        table2FinderInfo.Add("wcId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MITOOL"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MITOOL", 0)
        table2FinderInfo.Add("toolId", fInfo)

        tableFinderInfo.Add("MIBORD", table2FinderInfo)

        tablesInOrder.Add("MIBORD")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIBORD"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' All three entries match joined grid columns, including the two-field BOM header join.
        structClass.ImplicitList = "bomItem,bomRev@MIBOMH>descr;wcId@MIMOWC>descr;toolId@MITOOL>descr"
        structureClasses.Add(structClass)
        treeImage.Add("MIBORD", IxviLor.ClientGlobals.miconst.IDS_MISCALES_N)

        'MIMORD
        Dim MIMORD() As IxviLor.ClientGlobals.DataGridCtl = _
        {New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "mohId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "mohId@MIMOH>descr", caption:=rmLocal.GetString("colCaption.descr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "mohId@MIMOH>buildItem", caption:=rmLocal.GetString("colCaption.moBuildItemNo")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "mohId@MIMOH>buildNonItem", caption:=rmLocal.GetString("colCaption.moNotStocked")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "mohId@MIMOH>moStat", caption:=rmLocal.GetString("colCaption.moStatus")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "lineNbr", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "opCode", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "milestone", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "wcId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "wcId@MIMOWC>descr", caption:=rmLocal.GetString("colCaption.wcDescr")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "toolId", "", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, True, "", Nothing, False, 0, False, Nothing, False, False, False, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "toolId@MITOOL>itemId", caption:=rmLocal.GetString("colCaption.toolItemID")), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "toolId@MITOOL>descr"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "batchSize", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "setupTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "cycleTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "preopTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "postOpTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "overlap", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "startQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "compQty", "qdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "runTime", "4"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "stdMatCost", "tdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "stdLabCost", "tdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "stdOvrhdCost", "tdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "actMatCost", "tdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "actLabCost", "tdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "actOvrhdCost", "tdec"), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "cmnt", ""), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "postTime", "4", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False), _
         New IxviLor.ClientGlobals.DataGridCtl("MIMORD", "cumCost", "tdec", False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, -1, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)}

        ' MIMORD mirrors MIBORD's routing layout and adds four joins to MIMOH through mohId, start
        ' and completed quantities, and standard and actual cost columns in "tdec". postTime and
        ' cumCost use the long form with the twenty-second argument True.
        tableGridColDefs.Add("MIMORD", MIMORD)
        table2FinderInfo = New Hashtable()
        ' The mohId finder again names mohId in ReturnFields. wcId and toolId use the same finders
        ' as in MIBORD.
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIMOH"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIMOH", 0)
        fInfo.ReturnFields = {"mohId"}
        table2FinderInfo.Add("mohId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MIMOWC"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MIMOWC", 0)
        table2FinderInfo.Add("wcId", fInfo)
        fInfo = New IxviLor.ClientGlobals.ClassInfoFinder
        fInfo.FinderDataTable = "MITOOL"
        fInfo.DisplayFields = IxviLor.ClientGlobals.MIUtils.FinderDispFields("MITOOL", 0)
        table2FinderInfo.Add("toolId", fInfo)

        tableFinderInfo.Add("MIMORD", table2FinderInfo)

        tablesInOrder.Add("MIMORD")
        structClass = New IxviLor.Client.MISourceComponent.MyStructureClass()
        structClass.TableName = "MIMORD"
        structClass.IsReadOnly = True
        structClass.PageSize = 1
        ' The six entries match joined grid columns, except toolId@MITOOL>itemId, which is a grid
        ' column but is not listed here.
        structClass.ImplicitList = "mohId@MIMOH>descr;mohId@MIMOH>buildItem;mohId@MIMOH>buildNonItem;mohId@MIMOH>moStat;wcId@MIMOWC>descr;toolId@MITOOL>descr"
        structureClasses.Add(structClass)
        ' This is the last block. tablesInOrder and structureClasses end with MIMORD, at index 29
        ' of the thirty tables registered.
        treeImage.Add("MIMORD", IxviLor.ClientGlobals.miconst.IDS_MISCALES_N)

    End Sub

    ''' <summary>
    ''' Maps each table name to a Hashtable of field name to ClassInfoFinder. Every block in the
    ''' constructor adds an entry, which may be empty. The field is Public and mutable, so callers
    ''' can add entries after construction, but adding a name that is already registered throws
    ''' ArgumentException.
    ''' </summary>
    Public tableFinderInfo As New Hashtable
    ''' <summary>
    ''' Lists the table names in registration order, from MIITEM to MIMORD. It stays index-aligned
    ''' with structureClasses only if both lists are always appended together.
    ''' </summary>
    Public tablesInOrder As New ArrayList
    ''' <summary>
    ''' Maps each table name to its DataGridCtl array. Array order is the order the columns were
    ''' written in the constructor, and each element names its own table again as its first
    ''' argument.
    ''' </summary>
    Public tableGridColDefs As New Hashtable
    ''' <summary>
    ''' Holds one MyStructureClass per table, in the same order as tablesInOrder. Each carries
    ''' TableName, so an entry can also be matched by name rather than by index.
    ''' </summary>
    Public structureClasses As New ArrayList
    ''' <summary>
    ''' Maps each table name to a miconst icon constant. Several tables share one constant, so the
    ''' mapping cannot be inverted to recover a table name.
    ''' </summary>
    Public treeImage As New Hashtable

End Class
