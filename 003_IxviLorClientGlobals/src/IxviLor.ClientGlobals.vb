''' <summary>
''' Every member is a Shared field, so callers read topics through the class name and never need an
''' instance. The class has no methods and computes nothing. Each topic field is declared As String
''' but given an Integer literal, so VB stores its decimal text: 100001 becomes "100001", and code
''' that needs a number must parse it back. No field is Const or ReadOnly, so one assignment
''' anywhere changes the value every later reader in the application domain sees. IDs are grouped by
''' screen: a dialog's _base value, its tabs at base plus 1, 2 and so on, and related dialogs in the
''' next free slots.
''' </summary>
Public Class HelpIndex
    ''' <summary>
    ''' Holds only a file name with no folder part, so the directory it is found in depends on the
    ''' code that opens it. Like the topic fields it is Shared and writable, so replacing it at
    ''' startup switches the file for every later lookup.
    ''' </summary>
    Public Shared HelpFileName As String = "misbmhelp_eng.chm"
    ''' <summary>
    ''' A second help file name, held apart from HelpFileName. This class does not record which
    ''' topic IDs belong to which file, so pairing an ID with the right name is left to the caller.
    ''' </summary>
    Public Shared AdminHelpFileName As String = "misbmadminhelp_eng.chm"

    'IxviLor Desktop (IXVILOR_DESKTOP)
    Public Shared IxviLorDesktop_base As String = 100000
    ''' <summary>
    ''' Panel topics count up from the desktop base one at a time. DashboardPanel is 100000 + 1 =
    ''' 100001 and ShortcutsPanel is 100000 + 10 = 100010. A new panel would take 100011, and 100100
    ''' is where the toolbar topics begin.
    ''' </summary>
    Public Shared IxviLorDesktop_DashboardPanel As String = 100001
    Public Shared IxviLorDesktop_PlanningPanel As String = 100002
    Public Shared IxviLorDesktop_ProductionPanel As String = 100003
    Public Shared IxviLorDesktop_StockControlPanel As String = 100004
    Public Shared IxviLorDesktop_PurchasingPanel As String = 100005
    Public Shared IxviLorDesktop_MasterFilesPanel As String = 100006
    Public Shared IxviLorDesktop_ReportsPanel As String = 100007
    Public Shared IxviLorDesktop_AccountingPanel As String = 100008
    Public Shared IxviLorDesktop_AdminPanel As String = 100009
    Public Shared IxviLorDesktop_ShortcutsPanel As String = 100010

    ''' <summary>
    ''' Toolbars start a second run at 100100, which leaves 100011 to 100099 free for panels. The
    ''' five toolbar topics run from 100100 to 100104, and Getting Started begins the next hundred
    ''' at 100200.
    ''' </summary>
    Public Shared IxviLorDesktop_MainToolbar As String = 100100
    Public Shared IxviLorDesktop_FindToolbar As String = 100101
    Public Shared IxviLorDesktop_AdvancedFind As String = 100102
    Public Shared IxviLorDesktop_ItemEditToolbar As String = 100103
    Public Shared IxviLorDesktop_POToolbar As String = 100104

    'Getting Started (IXVILOR_WELCOME)
    Public Shared MIGettingStarted_base As String = 100200

    '
    'Common Dialogs
    '

    'User Details (IXVILOR_USER_DETAILS)
    Public Shared MIUserDetails_base As String = 101000

    'Group Details (IXVILOR_GROUP_DETAILS)
    Public Shared MIGroupDetails_base As String = 101100
    ''' <summary>
    ''' Group Details tabs are base + 1 to base + 4, 101101 to 101104. The User Details dialog above
    ''' has only its base topic, 101000, and no tab entries.
    ''' </summary>
    Public Shared MIGroupDetails_PermissionsTab As String = 101101
    Public Shared MIGroupDetails_UsersTab As String = 101102
    Public Shared MIGroupDetails_ShortcutsTab As String = 101103
    Public Shared MIGroupDetails_DisplayTab As String = 101104

    'System Options (IXVILOR_OPTIONS)
    Public Shared IxviLorOptions_base As String = 101200
    ''' <summary>
    ''' Options tabs run from 101201 to 101207 on the 101200 base. Test Format takes 101210, so
    ''' another tab fits at 101208 or 101209 without a clash. The accounting and engineering Options
    ''' tabs sit far from here, at 716100 and 750000.
    ''' </summary>
    Public Shared IxviLorOptions_InterfaceTab As String = 101201
    Public Shared IxviLorOptions_PreferencesTab As String = 101202
    Public Shared IxviLorOptions_DisplayTab As String = 101203
    Public Shared IxviLorOptions_AccountsTab As String = 101204
    Public Shared IxviLorOptions_FormatsTab As String = 101205
    Public Shared IxviLorOptions_EmailTab As String = 101206
    Public Shared IxviLorOptions_InactiveTab As String = 101207

    'Test Format (IXVILOR_TEST_FORMAT)
    Public Shared MITestFormat_base As String = 101210

    'Company Profile (IXVILOR_COMPANY)
    Public Shared IxviLorCompanyProfile_base As String = 101300

    'Purge Master Log (IXVILOR_PURGE_MASTER_LOG)
    Public Shared MIPurgeMasterLog_base As String = 101400

    'Backup Company (IXVILOR_BACKUP_COMPANY)
    Public Shared MIBackupCompany_Housekeeping As String = 101410

    'Replace Item Number (IXVILOR_REPLACE_ITEM_NUMBER_KEY)
    Public Shared MIReplaceItemNumbers_base As String = 101500

    'Replace Supplier Numbers (IXVILOR_REPLACE_SUPPLIER_NUMBERS_KEY)
    Public Shared MIReplaceSupplierNumbers_base As String = 101501

    'Replace Location Numbers (IXVILOR_REPLACE_LOCATION_NUMBERS_KEY)
    Public Shared MIReplaceLocationNumbers_base As String = 101502

    'Replace BOM Part (IXVILOR_REPLACE_BOM_PART_KEY)
    Public Shared MIReplaceBOMPart_base As String = 101510

    'Check Recursive BOMs (IXVILOR_CHECK_RECURSIVE_BOM)
    Public Shared MICheckRecursiveBOM_base As String = 101520

    'Delete Obsolete Items
    Public Shared MIDeleteObsoleteItems_base As String = 101530

    'Reset Statistics (IXVILOR_RESET_STATISTICS)
    Public Shared MIResetStatistics_base As String = 101540

    'Purge Job Details
    Public Shared MIPurgeJobDetails_base As String = 101550

    'Purge Closed POs
    Public Shared MIPurgeClosedPOs_base As String = 101560

    'Restart Maintenance
    Public Shared MIRestartMaintenance_base As String = 101570

    'Purge Closed WOs
    Public Shared MIPurgeClosedWOs_base As String = 101580

    'Purge Item Costs
    Public Shared MIPurgeItemCosts_base As String = 101590

    'Purge Closed MOs
    Public Shared MIPurgeClosedMOs_base As String = 101595

    'Monitor Activity
    Public Shared MIMonitorActivity_base As String = 101600

    'Integrity Check
    Public Shared MIIntegrityCheck_base As String = 101610

    'Table Info (IXVILOR_TABLE_INFO)
    Public Shared MITableInfo_base As String = 101620

    'Purchase Orders
    Public Shared MIPOMain_base As String = 310000
    ''' <summary>
    ''' Purchase order tabs are base + 1 to base + 8, 310001 to 310008, in the order listed. No tab
    ''' uses 310009, and the next PO dialogs start at 310010.
    ''' </summary>
    Public Shared MIPOMain_supplierTab As String = 310001
    Public Shared MIPOMain_shippingTab As String = 310002
    Public Shared MIPOMain_billingTab As String = 310003
    Public Shared MIPOMain_taxesTab As String = 310004
    Public Shared MIPOMain_miscTab As String = 310005
    Public Shared MIPOMain_historyTab As String = 310006
    Public Shared MIPOMain_addCostsTab As String = 310007
    Public Shared MIPOMain_notesTab As String = 310008

    ''' <summary>
    ''' Open, Receive, Expedite and Close each have their own dialog topic, 310010 to 310013, ten
    ''' above the PO main base. They are not tab offsets of the main screen.
    ''' </summary>
    Public Shared MIPOOpen_base As String = 310010
    Public Shared MIPOReceive_base As String = 310011
    Public Shared MIPOExpedite_base As String = 310012
    Public Shared MIPOClose_base As String = 310013
    ''' <summary>
    ''' Card-view topics follow the dialogs they belong to: Receive card view is 310014, Close card
    ''' view is 310015 and Invoice card view is 310017. No field here has 310016.
    ''' </summary>
    Public Shared MIPOReceive_CardView As String = 310014
    Public Shared MIPOClose_CardView As String = 310015
    Public Shared MIPOInvoice_CardView As String = 310017

    ''' <summary>
    ''' The qualify-supplier and item-detail dialogs reached from a PO share the 310020 decade, at
    ''' 310020 and 310021.
    ''' </summary>
    Public Shared MIPOQualifyItemSupplier_base As String = 310020
    Public Shared MIPOItemDetails_base As String = 310021

    ''' <summary>
    ''' The additional-cost topics are split up. The detail dialog is 310027, the log drilldown
    ''' 310029, prorating 310030 and print/send 310031, and 310028 is left unassigned.
    ''' </summary>
    Public Shared MIPOAddCostDetails_base As String = 310027
    Public Shared MIPOLogDrilldown_base As String = 310029
    Public Shared MIProrateAddCosts_base As String = 310030
    Public Shared MIPOPrintSend_base As String = 310031

    ''' <summary>
    ''' Three more additional-cost dialogs carry straight on from print/send at 310032 to 310034,
    ''' instead of sitting next to MIPOAddCostDetails_base at 310027.
    ''' </summary>
    Public Shared MIPOAddCostBreakdown_base As String = 310032
    Public Shared MIPOAddCostSupplier_base As String = 310033
    Public Shared MIPOAddCostInvoice_base As String = 310034

    ''' <summary>
    ''' The purchasing Gantt chart opens a new hundred at 310100, above every other purchase-order
    ''' topic. The highest topic below it is 310034.
    ''' </summary>
    Public Shared MIPurchasingGannt_base As String = 310100

    'Item details
    Public Shared MIItemDetails_base As String = 711000
    ''' <summary>
    ''' Item detail tabs are numbered from base + 1, from master at 711001 to the work-center
    ''' where-used tab at 711019. 711011 is skipped, so bomWhereUsedTab is base + 12, not base + 11.
    ''' Tab numbers therefore cannot be read as list positions.
    ''' </summary>
    Public Shared MIItemDetails_masterTab As String = 711001
    Public Shared MIItemDetails_stockTab As String = 711002
    Public Shared MIItemDetails_supplyTab As String = 711003
    Public Shared MIItemDetails_costsTab As String = 711004
    Public Shared MIItemDetails_activityTab As String = 711005
    Public Shared MIItemDetails_notesTab As String = 711006
    Public Shared MIItemDetails_taxesTab As String = 711007
    Public Shared MIItemDetails_invoiceTab As String = 711008
    Public Shared MIItemDetails_historyTab As String = 711009
    Public Shared MIItemDetails_purchaseOrdersTab As String = 711010
    Public Shared MIItemDetails_bomWhereUsedTab As String = 711012
    Public Shared MIItemDetails_workOrdersTab As String = 711013
    Public Shared MIItemDetails_woWhereUsedTab As String = 711014
    Public Shared MIItemDetails_mfgOrdersTab As String = 711015
    Public Shared MIItemDetails_moWhereUsedTab As String = 711016
    Public Shared MIItemDetails_slNumbersTab As String = 711017
    Public Shared MIItemDetails_salesStockTab As String = 711018
    Public Shared MIItemDetails_wcWhereUsedTab As String = 711019

    '
    Public Shared MIItemBinDetails_base As String = 711020
    '

    Public Shared MILogDrillDown_base As String = 711022

    ''' <summary>
    ''' Three later item tabs start a new decade at 711030, because 711020 and 711022 already went
    ''' to the bin-details and log-drilldown dialogs. 711031 is unassigned, so alternates is 711032
    ''' and stock movement is 711033.
    ''' </summary>
    Public Shared MIItemDetails_mfgTab As String = 711030
    Public Shared MIItemDetails_alternatesTab As String = 711032
    Public Shared MIItemDetails_stockMovementTab As String = 711033

    'BOM details
    Public Shared MIBOMDetails_base As String = 712000
    ''' <summary>
    ''' BOM tabs use base + 1, 2 and 3, then jump to base + 6 for production locations, leaving
    ''' 712004 and 712005 unassigned. The last tab, work orders, is 712011.
    ''' </summary>
    Public Shared MIBOMDetails_headerTab As String = 712001
    Public Shared MIBOMDetails_revisionTab As String = 712002
    Public Shared MIBOMDetails_materialTab As String = 712003
    Public Shared MIBOMDetails_prodLocsTab As String = 712006
    Public Shared MIBOMDetails_notesTab As String = 712007
    Public Shared MIBOMDetails_routingTab As String = 712008
    Public Shared MIBOMDetails_boMfgTab As String = 712009
    Public Shared MIBOMDetails_moWhereUsedTab As String = 712010
    Public Shared MIBOMDetails_workOrdersTab As String = 712011

    ''' <summary>
    ''' BOM dialogs outside the tab set sit in decades of their own. Explode is 712021, alternates
    ''' 712030, new BOM item 712040, new part item 712042 and the material/routing selector 712050.
    ''' </summary>
    Public Shared MIBOMExplodeDetails_base As String = 712021

    Public Shared MIBOMAlternates_base As String = 712030

    Public Shared MINewBomItem_base As String = 712040

    Public Shared MINewBomPartItem_base As String = 712042

    Public Shared MIBOM_MtlRoutingSelector As String = 712050

    'Supplier details
    Public Shared MISupplierDetails_base As String = 713000
    ''' <summary>
    ''' Supplier tabs run from 713001 to 713005, then purchase orders follows at 713007. No field
    ''' has 713006, so the PO tab is base + 7.
    ''' </summary>
    Public Shared MISupplierDetails_addressTab As String = 713001
    Public Shared MISupplierDetails_deliveryTab As String = 713002
    Public Shared MISupplierDetails_taxesTab As String = 713003
    Public Shared MISupplierDetails_itemsTab As String = 713004
    Public Shared MISupplierDetails_notesTab As String = 713005
    Public Shared MISupplierDetails_purchaseOrdersTab As String = 713007

    '
    '   Job Maintenance
    '
    Public Shared MIJobDetails_base As String = 714000
    '
    Public Shared MIJobDetails_headerTab As String = 714001
    ''' <summary>
    ''' Job tabs follow the header at base + 1: quantities is 714002 and costs is 714003. 714004 is
    ''' skipped, then purchase orders is 714005, work orders 714006 and manufacturing orders 714007.
    ''' </summary>
    Public Shared MIJobDetails_quantitiesTab As String = 714002
    Public Shared MIJobDetails_costsTab As String = 714003
    Public Shared MIJobDetails_purchaseOrdersTab As String = 714005
    Public Shared MIJobDetails_workOrdersTab As String = 714006
    Public Shared MIJobDetails_mfgOrdersTab As String = 714007
    Public Shared MIJobDetails_historyTab As String = 714008

    'Locations (IXVILOR_LOCATION)
    Public Shared MILocationDetails_base As String = 715000
    ''' <summary>
    ''' Location tabs are consecutive from base + 1 to base + 5. The bin dialogs reached from
    ''' locations start at 715020, which leaves 715006 to 715019 free for more tabs.
    ''' </summary>
    Public Shared MILocationDetails_addressTab As String = 715001
    Public Shared MILocationDetails_itemsTab As String = 715002
    Public Shared MILocationDetails_alternateLocationsTab As String = 715003
    Public Shared MILocationDetails_binsTab As String = 715004
    Public Shared MILocationDetails_binHistoryTab As String = 715005

    '
    Public Shared MILocationItemBinHistory_base As String = 715020
    '
    Public Shared MILocationBinStock_base As String = 715021
    '
    Public Shared MIBinHistory_base As String = 715023

    '
    '   Accounting
    'Account Sets (M_ACCT_SET_KEY)
    Public Shared MIAcctSetDetails_base As String = 716000
    'G/L Accounts (M_GL_ACCT_KEY)
    Public Shared MIGLAccountDetails_base As String = 716010
    'Period End (M_PERIOD_END_KEY)
    Public Shared MIPeriodEnd_base As String = 716020
    'Adjust Item Cost (M_ADJUST_COST_KEY)
    Public Shared MIAdjustItemCost_base As String = 716030
    'Adjust Cost Batches (M_ADJUST_COST_BATCH_KEY)
    Public Shared MIAdjustRangeCosts_base As String = 716040
    'Adjust Cost Batch Item Details (M_ADJUST_COST_BATCH_DETAILS_KEY)
    Public Shared MIEditAdjustCostBatch_base As String = 716050
    'Auto select item for adjusted cost batch (M_ADJUST_COST_BATCH_DETAILS_KEY)
    Public Shared MIAutoSelectCostAdjBatch_base As String = 716060

    ''' <summary>
    ''' These Options tabs live in the accounting range, not beside the other Options tabs at
    ''' 101201. The general accounting tab is 716100, and each accounting package's own tab takes
    ''' one number from 716110 up to 716118.
    ''' </summary>
    Public Shared IxviLorOptions_AccountingTab As String = 716100
    Public Shared IxviLorOptions_AccountingQBTab As String = 716110

    ''' <summary>
    ''' The per-package tabs continue straight on from the QB tab at 716110, one number each, 716111
    ''' to 716117. The QBO tab follows at 716118.
    ''' </summary>
    Public Shared IxviLorOptions_AccountingSBATab As String = 716111
    Public Shared IxviLorOptions_AccountingSSATab As String = 716112
    Public Shared IxviLorOptions_AccountingSAETab As String = 716113
    Public Shared IxviLorOptions_AccountingNoneTab As String = 716114
    Public Shared IxviLorOptions_AccountingSSAOldTab As String = 716115
    Public Shared IxviLorOptions_AccountingSpreadsheetTab As String = 716116
    Public Shared IxviLorOptions_AccountingSPTTab As String = 716117

    Public Shared IxviLorOptions_AccountingQBOTab As String = 716118

    ''' <summary>
    ''' PO invoice dialogs follow the package order used by the Options tabs: QB 716120, SBA 716121,
    ''' SSA 716122, SAE 716123, SPT 716124 and the next package 716125.
    ''' </summary>
    Public Shared MIPOInvoiceQB_base As String = 716120
    Public Shared MIPOInvoiceSBA_base As String = 716121
    Public Shared MIPOInvoiceSSA_base As String = 716122
    Public Shared MIPOInvoiceSAE_base As String = 716123
    Public Shared MIPOInvoiceSPT_base As String = 716124
    Public Shared MIPOInvoiceIntacct_base As String = 716125
    ''' <summary>
    ''' The QBO invoice dialog does not continue that run after 716125. It takes 716800, the first
    ''' number of the hundred the QBO fields below use.
    ''' </summary>
    Public Shared MIPOInvoiceQBO_base As String = 716800


    'QB Stuff ******************************************************************
    Public Shared MIQBProcessSalesOrders_base As String = 716200
    ''' <summary>
    ''' Each accounting package block uses the same offsets from its hundred: +0 process sales
    ''' orders, +10 export items, +20 account finder, +30 matching-account check, +40 item finder,
    ''' +50 SO finder, +60 add SO to forecast, +70 vendor finder, +80 location finder and +90
    ''' customer finder. For QB at 716200, the item finder is 716200 + 40 = 716240.
    ''' </summary>
    Public Shared MIExportIemsToQB_base As String = 716210
    Public Shared MIQBAccountFinder_base As String = 716220
    Public Shared MIQBCheckMatchingAccounts_base As String = 716230
    Public Shared MIQBItemFinder_base As String = 716240
    ''' <summary>
    ''' The import variant of a finder sits two above the finder itself. Item finder 716240 gives
    ''' item import 716242, and vendor finder 716270 gives vendor import 716272 below.
    ''' </summary>
    Public Shared MIQBItemFinder_import As String = 716242
    Public Shared MIQBSOFinder_base As String = 716250
    Public Shared MIQBAddSOToForecast_base As String = 716260
    Public Shared MIQBVendorFinder_base As String = 716270
    Public Shared MIQBVendorFinder_import As String = 716272
    ''' <summary>
    ''' QB has no location finder, so its +80 slot, 716280, stays empty. The customer finder still
    ''' takes +90.
    ''' </summary>
    Public Shared MIQBCustomerFinder_base As String = 716290
    '*******************************************************************************************************


    'SBA Stuff ******************************************************************
    Public Shared MISBAProcessSalesOrders_base As String = 716300
    ''' <summary>
    ''' The SBA block repeats the offsets from 716300, from export at 716310 to vendor finder at
    ''' 716370. It has no import variants, no location finder and no customer finder, so 716342,
    ''' 716372, 716380 and 716390 are unassigned.
    ''' </summary>
    Public Shared MIExportIemsToSBA_base As String = 716310
    Public Shared MISBAAccountFinder_base As String = 716320
    Public Shared MISBACheckMatchingGLAccounts_base As String = 716330
    Public Shared MISBAItemFinder_base As String = 716340
    Public Shared MISBASOFinder_base As String = 716350
    Public Shared MISBAAddSOToForecast_base As String = 716360
    Public Shared MISBAVendorFinder_base As String = 716370
    '*******************************************************************************************************


    'SSA (Single Stage Accounting) Stuff ******************************************************************
    Public Shared MISSAProcessSalesOrders_base As String = 716400
    ''' <summary>
    ''' SSA uses the 716400 hundred with the same offsets. It fills +80 with a location finder but
    ''' has no customer finder at +90.
    ''' </summary>
    Public Shared MIExportIemsToSSA_base As String = 716410
    Public Shared MISSAccountFinder_base As String = 716420
    Public Shared MISSACheckMatchingAccounts_base As String = 716430
    Public Shared MISSAItemFinder_base As String = 716440
    Public Shared MISSASOFinder_base As String = 716450
    Public Shared MISSAAddSOToForecast_base As String = 716460
    Public Shared MISSAVendorFinder_base As String = 716470
    ''' <summary>
    ''' The location finder sits at +80: 716400 + 80 = 716480. The other blocks that have one use
    ''' the same offset, at 716580, 716680 and 716780.
    ''' </summary>
    Public Shared MISSALocFinder_base As String = 716480
    '*******************************************************************************************************


    'SAE (Spreadsheet Accounting Export) Stuff ************************************************************
    Public Shared MISAEProcessSalesOrders_base As String = 716500
    ''' <summary>
    ''' SAE repeats the pattern from 716500. It includes both import variants (716542 and 716572), a
    ''' location finder at 716580 and a customer finder at 716590.
    ''' </summary>
    Public Shared MIExportIemsToSAE_base As String = 716510
    Public Shared MISAEAccountFinder_base As String = 716520
    Public Shared MISAECheckMatchingAccounts_base As String = 716530
    Public Shared MISAEItemFinder_base As String = 716540
    Public Shared MISAEItemFinder_import As String = 716542
    Public Shared MISAESOFinder_base As String = 716550
    Public Shared MISAEAddSOToForecast_base As String = 716560
    Public Shared MISAEVendorFinder_base As String = 716570
    Public Shared MISAEVendorFinder_import As String = 716572
    Public Shared MISAELocFinder_base As String = 716580

    ' CSV Import Wizard
    Public Shared MIImportSAE_base As String = 716599

    ''' <summary>
    ''' The customer finder keeps the +90 offset, 716590, even though it is declared after the
    ''' import wizard at 716599. Both stay inside the SAE hundred, below 716600 where SPT begins.
    ''' </summary>
    Public Shared MISAECustomerFinder_base As String = 716590
    '*******************************************************************************************************

    'SPT (Spreadsheet Accounting Template) Stuff **********************************************************
    Public Shared MISPTProcessSalesOrders_base As String = 716600
    ''' <summary>
    ''' SPT is the first block to fill every offset from +0 to +90, plus both +2 import variants,
    ''' running from 716600 to 716690.
    ''' </summary>
    Public Shared MIExportIemsToSPT_base As String = 716610
    Public Shared MISPTAccountFinder_base As String = 716620
    Public Shared MISPTCheckMatchingAccounts_base As String = 716630
    Public Shared MISPTItemFinder_base As String = 716640
    Public Shared MISPTItemFinder_import As String = 716642
    Public Shared MISPTSOFinder_base As String = 716650
    Public Shared MISPTAddSOToForecast_base As String = 716660
    Public Shared MISPTVendorFinder_base As String = 716670
    Public Shared MISPTVendorFinder_import As String = 716672
    Public Shared MISPTLocFinder_base As String = 716680
    Public Shared MISPTCustomerFinder_base As String = 716690
    '*******************************************************************************************************

    'Intacct Stuff ****************************************************************************************
    Public Shared MIIntacctProcessSalesOrders_base As String = 716700
    ''' <summary>
    ''' The block starting at 716700 matches the SPT block offset for offset, one hundred higher.
    ''' Export is 716710, item import 716742, location finder 716780 and customer finder 716790.
    ''' </summary>
    Public Shared MIExportIemsToIntacct_base As String = 716710
    Public Shared MIIntacctAccountFinder_base As String = 716720
    Public Shared MIIntacctCheckMatchingAccounts_base As String = 716730
    Public Shared MIIntacctItemFinder_base As String = 716740
    Public Shared MIIntacctItemFinder_import As String = 716742
    Public Shared MIIntacctSOFinder_base As String = 716750
    Public Shared MIIntacctAddSOToForecast_base As String = 716760
    Public Shared MIIntacctVendorFinder_base As String = 716770
    Public Shared MIIntacctVendorFinder_import As String = 716772
    Public Shared MIIntacctLocFinder_base As String = 716780
    Public Shared MIIntacctCustomerFinder_base As String = 716790
    '*******************************************************************************************************


    'QBO Keys *********************************************************************************************
    Public Shared MIQBOProcessSalesOrders_base As String = 716842
    ''' <summary>
    ''' Export items keeps the +10 offset within the QBO hundred: 716800 + 10 = 716810. The account
    ''' finder follows at +20, 716820.
    ''' </summary>
    Public Shared MIExportItemsToQBO_base As String = 716810
    'MIQBOAccountFinder
    Public Shared MIQBOAccountFinder_base As String = 716820
    'MIQBOCheckMatchingAccounts
    Public Shared MIQBOCheckMatchingAccounts_base As String = 716230
    'MIQBOItemFinder
    Public Shared MIQBOItemFinder_base As String = 716840
    Public Shared MIQBOItemFinder_import As String = 716872
    'MIQBOSOFinder
    Public Shared MIQBOSOFinder_base As String = 716850
    'MIQBOAddSOToForecast
    Public Shared MIQBOAddSOToForecast_base As String = 716260
    ''' <summary>
    ''' The vendor finder sits at +70 (716870) and the customer finder at +90 (716890), the same
    ''' offsets as the other blocks. The item and SO finders above also follow them, at +40 (716840)
    ''' and +50 (716850).
    ''' </summary>
    Public Shared MIQBOVendorFinder_base As String = 716870
    Public Shared MIQBOVendorFinder_import As String = 716126
    Public Shared MIQBOCustomerFinder_base As String = 716890
    '*******************************************************************************************************

    'Add cost details (IXVILOR_ADD_COST_DETAIL_KEY)
    Public Shared MIAddCostDetails_base As String = 717000

    'Tax Auth Details (M_TAX_AUTH_KEY)
    Public Shared MITaxAuthorityDetails_base As String = 718000
    ''' <summary>
    ''' Tax authority tabs are base + 1 to base + 4. Tax classes, groups and rates each get a whole
    ''' hundred after it, at 718100, 718200 and 718300, with only a base topic each.
    ''' </summary>
    Public Shared MITaxAuthorityDetails_profileTab As String = 718001
    Public Shared MITaxAuthorityDetails_itemClassesTab As String = 718002
    Public Shared MITaxAuthorityDetails_supplierClassesTab As String = 718003
    Public Shared MITaxAuthorityDetails_ratesTab As String = 718004

    'Tax Class Details (M_TAX_CLS_KEY)
    Public Shared MITaxClassDetails_base As String = 718100

    'Tax Group Details (M_TAX_GROUP_DETAILS_KEY)
    Public Shared MITaxGroupDetails_base As String = 718200

    'Tax Rate Details (M_TAX_RATE_DETAILS_KEY)
    Public Shared MITaxRateDetails_base As String = 718300

    'Stock Transfer (M_STOCK_TRANSFER_KEY)
    Public Shared MIStockTransfer_base As String = 719000
    ''' <summary>
    ''' Stock transfer topics are the base plus a fixed offset per transaction type: +1 dispense
    ''' item, +2 commit bulk, +3 dispense reserve, +4 reserve item, +5 move and +6 write off. The
    ''' same offsets recur in the stock check, transaction-batch and check-batch families below. So
    ''' dispense item is 719001 here, 719031 under Stock Check, 719501 in transaction batch items
    ''' and 719901 in check batch items.
    ''' </summary>
    Public Shared MIStockTransfer_dispenseItem As String = 719001
    Public Shared MIStockTransfer_commitBulk As String = 719002
    Public Shared MIStockTransfer_dispenseReserve As String = 719003
    Public Shared MIStockTransfer_reserveItem As String = 719004
    Public Shared MIStockTransfer_moveItem As String = 719005
    Public Shared MIStockTransfer_writeOffItem As String = 719006
    ''' <summary>
    ''' Assembly, build and group types start a second decade at +10. Commit assembly is +10, commit
    ''' reserve +11, build assembly +12, build WIP +13, build reserve +14, reserve assembly +15,
    ''' dispense group +16 and reserve group +17. Offsets +7 to +9 are not used.
    ''' </summary>
    Public Shared MIStockTransfer_commitAssembly As String = 719010
    Public Shared MIStockTransfer_commitReserve As String = 719011
    Public Shared MIStockTransfer_buildAssembly As String = 719012
    Public Shared MIStockTransfer_buildWIP As String = 719013
    Public Shared MIStockTransfer_buildReserve As String = 719014
    Public Shared MIStockTransfer_reserveAssembly As String = 719015
    Public Shared MIStockTransfer_dispenseGroup As String = 719016
    Public Shared MIStockTransfer_reserveGroup As String = 719017
    ''' <summary>
    ''' Dispense reserve group is +18, and Stock Check also has it, at 719048. Neither batch-item
    ''' family defines +18, so 719518 and 719918 are unassigned.
    ''' </summary>
    Public Shared MIStockTransfer_dispenseReserveGroup As String = 719018
    ''' <summary>
    ''' Receiving and sales types start a third decade at +20. Receive supplier is +20, receive PO
    ''' +21, sales item +22, sales kit +23, sales range +24 and scrap component +25.
    ''' </summary>
    Public Shared MIStockTransfer_receiveSupplier As String = 719020
    Public Shared MIStockTransfer_receivePO As String = 719021
    Public Shared MIStockTransfer_salesItem As String = 719022
    Public Shared MIStockTransfer_salesKit As String = 719023
    Public Shared MIStockTransfer_salesRange As String = 719024
    Public Shared MIStockTransfer_scrapComponent As String = 719025

    'Check Stock (M_STOCK_TRANS_CHECK_KEY)
    Public Shared MIStockCheck_base As String = 719030
    ''' <summary>
    ''' Stock Check is the transfer family moved up by 30: its base 719030 plus each transfer
    ''' offset. For example, scrap component is 719030 + 25 = 719055, matching transfer's 719025.
    ''' </summary>
    Public Shared MIStockCheck_dispenseItem As String = 719031
    Public Shared MIStockCheck_commitBulk As String = 719032
    Public Shared MIStockCheck_dispenseReserve As String = 719033
    Public Shared MIStockCheck_reserveItem As String = 719034
    Public Shared MIStockCheck_moveItem As String = 719035
    Public Shared MIStockCheck_writeOffItem As String = 719036
    Public Shared MIStockCheck_commitAssembly As String = 719040
    Public Shared MIStockCheck_commitReserve As String = 719041
    Public Shared MIStockCheck_buildAssembly As String = 719042
    Public Shared MIStockCheck_buildWIP As String = 719043
    Public Shared MIStockCheck_buildReserve As String = 719044
    Public Shared MIStockCheck_reserveAssembly As String = 719045
    Public Shared MIStockCheck_dispenseGroup As String = 719046
    Public Shared MIStockCheck_reserveGroup As String = 719047
    Public Shared MIStockCheck_dispenseReserveGroup As String = 719048
    Public Shared MIStockCheck_receiveSupplier As String = 719050
    Public Shared MIStockCheck_receivePO As String = 719051
    Public Shared MIStockCheck_salesItem As String = 719052
    Public Shared MIStockCheck_salesKit As String = 719053
    Public Shared MIStockCheck_salesRange As String = 719054
    Public Shared MIStockCheck_scrapComponent As String = 719055

    'Replenish Sales Inventory (M_REPLENISH_INV_KEY)
    Public Shared MIReplenishSalesInv_base As String = 719080

    'Flush Mfg Inventory (M_FLUSH_MFG_KEY)
    Public Shared MIFlushMfgInv_base As String = 719090

    'Stock Status Details (M_STOCK_HEALTH_KEY)
    Public Shared MIStockStatusDetails_base As String = 719100

    ' Check Stock Status Details (M_STOCK_HEALTH_VALIDATION)
    Public Shared MICheckStockStatus_base As String = 719200

    ' Check Stock Status Details (M_STOCK_HEALTH_DATA_REPAIR)
    Public Shared MIInitStockStatus_base As String = 719300

    'Edit Transaction Batches (M_TRANSACTION_BATCH_KEY)
    Public Shared MIEditTransBatchDetails_base As String = 719400

    'Edit Transaction Batch Item Details (M_TRANSACTION_BATCH_DETAIL_KEY)
    Public Shared MIEditTransBatchItemDetails_base As String = 719500
    ''' <summary>
    ''' Transaction batch item topics are 719500 plus the transfer offsets. For example, move item
    ''' is 719500 + 5 = 719505 and receive PO is 719500 + 21 = 719521.
    ''' </summary>
    Public Shared MIEditTransBatchItemDetails_dispenseItem As String = 719501
    Public Shared MIEditTransBatchItemDetails_commitBulk As String = 719502
    Public Shared MIEditTransBatchItemDetails_dispenseReserve As String = 719503
    Public Shared MIEditTransBatchItemDetails_reserveItem As String = 719504
    Public Shared MIEditTransBatchItemDetails_moveItem As String = 719505
    Public Shared MIEditTransBatchItemDetails_writeOffItem As String = 719506
    Public Shared MIEditTransBatchItemDetails_commitAssembly As String = 719510
    Public Shared MIEditTransBatchItemDetails_commitReserve As String = 719511
    Public Shared MIEditTransBatchItemDetails_buildAssembly As String = 719512
    Public Shared MIEditTransBatchItemDetails_buildWIP As String = 719513
    Public Shared MIEditTransBatchItemDetails_buildReserve As String = 719514
    Public Shared MIEditTransBatchItemDetails_reserveAssembly As String = 719515
    Public Shared MIEditTransBatchItemDetails_dispenseGroup As String = 719516
    Public Shared MIEditTransBatchItemDetails_reserveGroup As String = 719517
    Public Shared MIEditTransBatchItemDetails_receiveSupplier As String = 719520
    Public Shared MIEditTransBatchItemDetails_receivePO As String = 719521
    Public Shared MIEditTransBatchItemDetails_salesItem As String = 719522
    Public Shared MIEditTransBatchItemDetails_salesKit As String = 719523
    Public Shared MIEditTransBatchItemDetails_salesRange As String = 719524
    Public Shared MIEditTransBatchItemDetails_scrapComponent As String = 719525
    ''' <summary>
    ''' Sales transfer at +26 exists only in the two batch-item families, at 719526 here and 719926
    ''' below. The transfer and check families stop at +25.
    ''' </summary>
    Public Shared MIEditTransBatchItemDetails_salesTransfer As String = 719526

    'Post Transaction Batches (M_POST_TRANS_BATCH_KEY)
    Public Shared MIPostMTB_base As String = 719550
    ''' <summary>
    ''' Post and check batch topics share the 719550 decade, with post at 719550 and check at
    ''' 719552. Posting transaction batches begins the next decade at 719560.
    ''' </summary>
    Public Shared MICheckMTB_base As String = 719552
    Public Shared MIPostTransBatch_base As String = 719560

    'Feed From Worksheet (M_PI_STOCK_FREEZE_KEY)
    Public Shared MIPIFeedFromWorksheet As String = 719600

    'Manage Bins (M_BIN_KEY)
    Public Shared MIManageBins As String = 719700

    'Auto Select/Assign Fixed Bins for Component Dispense/Reserve (M_TRANSACTION_BATCH_BIN_ITEM_KEY)
    Public Shared MIAssignBins As String = 719800

    'Edit Check Batches (M_STOCK_CHECK_BATCH_KEY)
    Public Shared MIEditCheckBatchDetails_base As String = 719850

    'Edit Check Batch Item Details (M_STOCK_CHECK_BATCH_DETAIL_KEY)
    Public Shared MIEditCheckBatchItemDetails_base As String = 719900
    ''' <summary>
    ''' Check batch item topics reuse the transfer offsets from 719900: dispense item is 719901,
    ''' reserve group 719917 and sales transfer 719926. They match the transaction-batch set at
    ''' 719500 one for one.
    ''' </summary>
    Public Shared MIEditCheckBatchItemDetails_dispenseItem As String = 719901
    Public Shared MIEditCheckBatchItemDetails_commitBulk As String = 719902
    Public Shared MIEditCheckBatchItemDetails_dispenseReserve As String = 719903
    Public Shared MIEditCheckBatchItemDetails_reserveItem As String = 719904
    Public Shared MIEditCheckBatchItemDetails_moveItem As String = 719905
    Public Shared MIEditCheckBatchItemDetails_writeOffItem As String = 719906
    Public Shared MIEditCheckBatchItemDetails_commitAssembly As String = 719910
    Public Shared MIEditCheckBatchItemDetails_commitReserve As String = 719911
    Public Shared MIEditCheckBatchItemDetails_buildAssembly As String = 719912
    Public Shared MIEditCheckBatchItemDetails_buildWIP As String = 719913
    Public Shared MIEditCheckBatchItemDetails_buildReserve As String = 719914
    Public Shared MIEditCheckBatchItemDetails_reserveAssembly As String = 719915
    Public Shared MIEditCheckBatchItemDetails_dispenseGroup As String = 719916
    Public Shared MIEditCheckBatchItemDetails_reserveGroup As String = 719917
    Public Shared MIEditCheckBatchItemDetails_receiveSupplier As String = 719920
    Public Shared MIEditCheckBatchItemDetails_receivePO As String = 719921
    Public Shared MIEditCheckBatchItemDetails_salesItem As String = 719922
    Public Shared MIEditCheckBatchItemDetails_salesKit As String = 719923
    Public Shared MIEditCheckBatchItemDetails_salesRange As String = 719924
    Public Shared MIEditCheckBatchItemDetails_scrapComponent As String = 719925
    Public Shared MIEditCheckBatchItemDetails_salesTransfer As String = 719926

    'Print Physical Inventory Worksheet (M_PI_WORKSHEET_KEY)
    Public Shared MIPrintPIWorksheet As String = 720000

    'Preview Physical Inventory Worksheet (M_PI_SHEET_KEY)
    Public Shared MIPreviewPIWorksheet As String = 720010

    'Edit PCheckllPhysical Inventory  Batches (M_PI_STOCK_CHECK_BATCH_KEY)
    Public Shared MIEditPIBatchDetails As String = 720100

    'Edit Physical Inventory  Batch Item Details (M_PI_STOCK_CHECK_BATCH_DETAILS_KEY)
    Public Shared MIEditPIBatchItemDetails As String = 720200

    'Post Physical Inventory  Batches (M_PI_POST_STOCK_CHECK_BATCH_KEY)
    Public Shared MIPostPIBatch As String = 720300

    'Post Physical Inventory  Batches (M_PI_POST_STOCK_CHECK_BATCH_KEY)
    Public Shared MICheckPIBatch As String = 720302

    'Physical Inventory Stock Check (M_PI_STOCK_CHECK_KEY)
    Public Shared MIPIStockCheck As String = 720310

    '
    '   Configure Dashboard (M_CUSTOM_DASHBOARD_LAYOUT_KEY)
    '   Parameters:     Dashboard key, Dashboard name
    '
    Public Shared MIConfigureDash_base As String = 721000
    ''' <summary>
    ''' The alert topics follow the dashboard base at 721000 in a hundred of their own. The custom
    ''' alert dashboard is 721100, and the two push-alert dialogs are 721120 and 721130.
    ''' </summary>
    Public Shared MICustomAlertDashboard_base As String = 721100
    Public Shared MIPushAlertConfig_base As String = 721120
    Public Shared MIPushAlertAdmin_base As String = 721130

    '
    '   Query Builder (M_QUERY_BUILDER_KEY)
    '
    Public Shared MIQueryBuilder_base As String = 721200

    '
    '   AddRemoveRelatedTableFields (M_ADD_REMOVE_RELATED_TABLE_FIELDS_KEY)
    '
    Public Shared MIAddRemoveRelatedTableFields_base As String = 721300

    '
    '   Generic Finders (M_GENERIC_FINDERS_KEY)
    '
    Public Shared MIFinder_base As String = 722000

    'Login dialogs
    Public Shared IxviLorLogin_base As String = 722010
    ''' <summary>
    ''' The client configuration dialog reached from login takes the next decade after the login
    ''' topic: 722010 + 10 = 722020.
    ''' </summary>
    Public Shared IxviLorClientConfig_base As String = 722020

    'Print Reports
    Public Shared MIPrintReport_base As String = 722030

    'Report Viewer
    Public Shared MIReportView_base As String = 722031

    'Customize Shortcuts
    Public Shared MICustomizeShortcuts_base As String = 722040

    'Currency Codes
    Public Shared MICurrencyCodeDetails_base As String = 722050

    'Custom Field Manager
    Public Shared MICustomFieldManager_base As String = 722060
    ''' <summary>
    ''' Unlike most fields, this name has no MI prefix and no _base suffix. The custom field topics
    ''' run in tens: manager 722060, this tab 722070 and custom fields 722080.
    ''' </summary>
    Public Shared CustomFieldsTab As String = 722070
    Public Shared MICustomFields_base As String = 722080

    'Select List
    Public Shared SelectList_base As String = 722090

    'Stock Movement Report
    Public Shared MIStockMovement_record As String = 722094
    ''' <summary>
    ''' Stock movement has three consecutive topics and no base field: record 722094, purge 722095
    ''' and report 722096. They sit between Select List at 722090 and export at 722100.
    ''' </summary>
    Public Shared MIStockMovement_purge As String = 722095
    Public Shared MIStockMovement_report As String = 722096

    '
    '   Import/Export
    '
    Public Shared MIExportTable_base As String = 722100
    ''' <summary>
    ''' Table and company import/export topics are consecutive, with export before import: table is
    ''' 722100/722101 and company is 722102/722103. The import map follows at 722104, the next
    ''' import jumps to 722110 and the wizard starts at 722200.
    ''' </summary>
    Public Shared MIImportTable_base As String = 722101
    Public Shared MIExportCompany_base As String = 722102
    Public Shared MIImportCompany_base As String = 722103
    Public Shared MIImportMap_base As String = 722104
    Public Shared MIImportDOS_base As String = 722110

    'Import/Export Wizard (IXVILOR_IMPORT_WIZARD)
    Public Shared MIImportWizard_base As String = 722200

    '
    '   Shops and MFG Orders
    '   Work Order Maintenance (M_WO_KEY)
    '
    Public Shared MIWorkOrderDetails_base As String = 723000
    ''' <summary>
    ''' Work order tabs are base + 1 to base + 3: header 723001, details 723002 and history 723003.
    ''' </summary>
    Public Shared MIWorkOrderDetails_headerTab As String = 723001
    Public Shared MIWorkOrderDetails_detailsTab As String = 723002
    Public Shared MIWorkOrderDetails_historyTab As String = 723003

    '
    Public Shared MIWOLogDrilldown_base As String = 723100
    ''' <summary>
    ''' The work order log drilldown and the production Gantt chart are fifty apart, at 723100 and
    ''' 723150.
    ''' </summary>
    Public Shared MIProductionGannt_base As String = 723150

    ' MO (Manufacturing Order) Maintenance (M_MO_KEY)
    Public Shared MIMODetails_base As String = 724000
    ''' <summary>
    ''' MO tabs are base + 1 to base + 9, 724001 to 724009. A tenth tab, material POs, comes later
    ''' at 724012, after the explode dialog takes 724010.
    ''' </summary>
    Public Shared MIMODetails_headerTab As String = 724001
    Public Shared MIMODetails_notesTab As String = 724002
    Public Shared MIMODetails_materialTab As String = 724003
    Public Shared MIMODetails_costTab As String = 724004
    Public Shared MIMODetails_whereUsedTab As String = 724005
    Public Shared MIMODetails_historyTab As String = 724006
    Public Shared MIMODetails_woWhereUsedTab As String = 724007
    Public Shared MIMODetails_routingTab As String = 724008
    Public Shared MIMODetails_boMfgTab As String = 724009

    '
    'MO Explode Components (M_EXPLODE_MO_KEY)
    '
    Public Shared MIMOExplode_base As String = 724010
    ''' <summary>
    ''' Although it is declared after the explode dialog, this is an MO details tab: 724000 + 12.
    ''' 724011 is unassigned.
    ''' </summary>
    Public Shared MIMODetails_materialPOsTab As String = 724012

    '
    'Close order base dialog
    '
    Public Shared MIMODetails_base_closeOrder As String = 724020

    'MO Start Process :  Obsolete 04-29-2010
    Public Shared MIMOProcess_start As String = 724100

    'MO Complete Process
    Public Shared MIMOProcess_complete As String = 724101
    ''' <summary>
    ''' MO process topics count up from 724100: complete is 724101, close 724102 and sales transfer
    ''' 724103. The per-detail process topics start a new hundred at 724200.
    ''' </summary>
    Public Shared MIMOProcess_close As String = 724102
    Public Shared MIMOProcess_salesTransfer As String = 724103

    'MO Start Detail Process
    Public Shared MIMOProcessDetail_start As String = 724200
    'MO Scrap Detail Process
    Public Shared MIMOProcessDetail_scrap As String = 724201

    'Log Drilldown
    Public Shared MIMOLogDrilldown_base As String = 724202

    'Material Alternates
    Public Shared MIMOSubAlternates_base As String = 724205

    'Convert Material to Sellable MO (IXVILOR_CONVERT_MTL_TO_INVENTORY)
    Public Shared MIMOConvertMaterialToInventory_base As String = 724207

    'MO Material Qualified Suppliers
    Public Shared MIMOMaterialWOQualifiedSuppliers_base As String = 724208

    'MO Create MRP Wizard
    Public Shared MIMOCreateMRPWizard_base As String = 724210
    ''' <summary>
    ''' MRP wizard pages are base + 1 to base + 3 (724211 to 724213) on the 724210 wizard base. The
    ''' sales order wizard follows at 724220.
    ''' </summary>
    Public Shared MIMOCreateMRPWizard_nonstockMaterialTab As String = 724211
    Public Shared MIMOCreateMRPWizard_noQSUPTab As String = 724212
    Public Shared MIMOCreateMRPWizard_optionsTab As String = 724213

    'MO Create Sales Order Wizard
    Public Shared MIMOCreateSOWizard_base As String = 724220

    '
    'Sales
    '
    'Schedule Setup
    Public Shared MIScheduleSetup_base As String = 725000
    '
    Public Shared MIScheduleSetup_setupTab As String = 725001
    ''' <summary>
    ''' Schedule setup tabs continue from setup at 725001 to options at 725006. The
    ''' resolve-shortages topic at 725010 belongs to the summary tab but takes a number of its own,
    ''' not a tab offset.
    ''' </summary>
    Public Shared MIScheduleSetup_summaryTab As String = 725002
    Public Shared MIScheduleSetup_detailsTab As String = 725003
    Public Shared MIScheduleSetup_auditTab As String = 725004
    Public Shared MIScheduleSetup_filterTab As String = 725005
    Public Shared MIScheduleSetup_optionsTab As String = 725006
    '
    Public Shared MIScheduleSetup_summaryTab_resolveShortages As String = 725010

    ''' <summary>
    ''' Add scheduled event takes 725050 and avail-to-promise 725060. The calendar dialogs start the
    ''' next hundred at 725100.
    ''' </summary>
    Public Shared MIAddScheduledEvent_base As String = 725050

    '725040 - Pick List (no longer used)

    'Avail to Promise
    Public Shared MIAvailToPromise_base As String = 725060
    '
    'Schedule Calendar
    Public Shared MISetWorkCalendar_base As String = 725100
    ''' <summary>
    ''' The holiday dialog opened from the work calendar sits ten above it: 725100 + 10 = 725110.
    ''' </summary>
    Public Shared MIAddCalHoliday_base As String = 725110
    '
    'Forecast
    '
    Public Shared MIForecastForm_base As String = 725200
    ''' <summary>
    ''' Forecast topics are spaced by five, except the view at +1: form 725200, view 725201, create
    ''' 725205, apply 725210 and offset-and-scale 725215.
    ''' </summary>
    Public Shared MIForecastFormView_base As String = 725201
    Public Shared MICreateForecast_base As String = 725205
    Public Shared MIApplyForecast_base As String = 725210
    '
    Public Shared MIOffsetAndScale_base As String = 725215


    '
    '
    ' Production Planning Forms
    '
    '
    'Analyze Buy Requirements (M_BUY_REQ_KEY)
    Public Shared MIProcessBuyRequirements_base As String = 726000

    'Analyze Build Requirements (M_BUILD_REQ_KEY)
    Public Shared MIProcessBuildRequirements_base As String = 726010
    ''' <summary>
    ''' This shared requirements topic sits at 726015, between build requirements at 726010 and the
    ''' buy requirement detail at 726020.
    ''' </summary>
    Public Shared MIProcessRequirements_base As String = 726015

    ' Buy Requirement Detail (M_BUY_REQ_DET_KEY)
    Public Shared MIBuyRequirement_base As String = 726020
    ''' <summary>
    ''' Buy requirement detail tabs are qualified suppliers at base + 1 (726021) and item POs at
    ''' base + 2 (726022).
    ''' </summary>
    Public Shared MIBuyRequirement_QualSuppliersTab As String = 726021
    Public Shared MIBuyRequirement_ItemPOsTab As String = 726022
    '
    'Buy New Purchase Order (M_BUY_ALL_KEY)
    Public Shared MIBuyNewPO_base As String = 726030
    'Buy All (M_BUY_ALL_WIZARD_KEY)
    Public Shared MIBuyAll_base As String = 726040
    ''' <summary>
    ''' Each wizard's results page is its base + 5. Buy all 726040 gives 726045, and build all
    ''' 726080 gives 726085 below.
    ''' </summary>
    Public Shared MIBuyAllResults_base As String = 726045
    'Buy All Add PO Detail (M_BUY_ALL_ADD_PO_DETAIL_KEY)
    Public Shared MIBuyAddPODetail_base As String = 726050

    '
    ' Work Order Detail (M_BUILD_REQ_DET_KEY)
    Public Shared MIBuildRequirement_base As String = 726060

    '
    '   Build New Work Order (M_BUILD_ALL_KEY)
    Public Shared MIBuildNewWO_base As String = 726070

    '
    '   Build All (M_BUILD_ALL_WIZARD_KEY)
    Public Shared MIBuildAll_base As String = 726080
    Public Shared MIBuildAllResults_base As String = 726085
    '
    '
    '   Production Management
    '
    '
    Public Shared MISLNumbers_base As String = 727000
    ''' <summary>
    ''' Serial/lot number tabs are base + 1 to base + 6, 727001 to 727006. The assignment dialogs
    ''' begin at 727050.
    ''' </summary>
    Public Shared MISLNumbers_headerTab As String = 727001
    Public Shared MISLNumbers_stockTab As String = 727002
    Public Shared MISLNumbers_historyTab As String = 727003
    Public Shared MISLNumbers_whereUsedTab As String = 727004
    Public Shared MISLNumbers_componentsTab As String = 727005
    Public Shared MISLNumbers_treeTab As String = 727006


    '
    '   Assign Serial Number Components
    '
    Public Shared MIAssignSLNumbers_base As String = 727050
    ''' <summary>
    ''' Assign-component topics step by two: assign 727050, undo 727052 and assign parent 727054.
    ''' The confirm, delete, purge, repair and archive dialogs keep the same step from 727060 to
    ''' 727068.
    ''' </summary>
    Public Shared MIUndoAssignSLNumbers_base As String = 727052
    Public Shared MIAssignSLNumberParent_base As String = 727054

    '
    '   Confirm Serial Revision Assignment
    '
    Public Shared MIConfirmAssignSLNumbers_base As String = 727060
    Public Shared MIDeleteSLNumbers_base As String = 727062
    Public Shared MIPurgeSLHistory_base As String = 727064
    Public Shared MIRepairSOSLTInfo_base As String = 727066
    Public Shared MIArchiveSLNumbers_base As String = 727068

    '
    '   Assign SL Numbers
    '
    Public Shared MIAssignSerialNumbers_base As String = 727100
    ''' <summary>
    ''' Serial and lot assignment come in pairs, serial first: assign serial 727100, assign lot
    ''' 727101, undo serial 727102 and undo lot 727103. The import follows at 727104.
    ''' </summary>
    Public Shared MIAssignLotNumbers_base As String = 727101
    '
    Public Shared MIUndoAssignSerialNumbers_base As String = 727102
    Public Shared MIUndoAssignLotNumbers_base As String = 727103
    '
    Public Shared MIAssignSLNumbersImport_base As String = 727104
    '
    '   Items and SL Numbers
    '
    Public Shared MIItemsAndSLNumbers_base As String = 727110
    ''' <summary>
    ''' Serial/lot bin details (727120) and bin serial/lot details (727122) are two apart. Item
    ''' transaction details take 727130.
    ''' </summary>
    Public Shared MISLBinDetails_base As String = 727120
    '
    '   Serial/Lot Transaction History Information
    '
    Public Shared MIBinSLDetails_base As String = 727122
    Public Shared MIItemSLTDetails_base As String = 727130
    '
    '   Items and SL Numbers Assignments
    '
    Public Shared MIItemsAndSLAssignments_base As String = 727140
    ''' <summary>
    ''' Undo for the items-and-assignments dialog is base + 2: 727140 + 2 = 727142. This keeps the
    ''' step-of-two pattern.
    ''' </summary>
    Public Shared MIUndoItemsAndSLAssignments_base As String = 727142

    '
    '   Edit Physical Inventory Batch Item SL Numbers
    '
    Public Shared MIEditPIBatchItemSLDetails As String = 727150
    '
    '   Serial/Lot Transaction History Information
    '
    Public Shared MISLHistDetails_base As String = 727160

    '
    '   Export S/L History Information
    '
    Public Shared MISLExportHistory_base As String = 727170

    '
    '   Edit Transaction Batch Item Serial/Lot Information
    '
    Public Shared MIEditTransBatchSLDetails As String = 727180
    ''' <summary>
    ''' Range transfer serial/lot details sit two above the batch serial/lot dialog: 727180 + 2 =
    ''' 727182.
    ''' </summary>
    Public Shared MIRangeTransferSLDetails As String = 727182

    'Work Centers Maintenance (M_WORK_CENTER_KEY)
    Public Shared MIWorkCenter_base As String = 728000
    ''' <summary>
    ''' Work center tabs are the header at base + 1, then base + 3 to base + 6, leaving 728002
    ''' unassigned. The load chart, dispatch chart and dispatch list use 728100, 728110 and 728120.
    ''' </summary>
    Public Shared MIWorkCenter_headerTab As String = 728001
    Public Shared MIWorkCenter_resourcesTab As String = 728003
    Public Shared MIWorkCenter_bomWhereUsedTab As String = 728004
    Public Shared MIWorkCenter_moWhereUsedTab As String = 728005
    Public Shared MIWorkCenter_inquiryTab As String = 728006

    'Work Center load chart (M_WORK_CENTER_LOAD_KEY)
    Public Shared MIWorkCenter_loadChart As String = 728100

    ' Dispatch gantt Chart
    Public Shared MIWorkCenter_dispatchGanttChart As String = 728110

    ' work center dispatch list
    Public Shared MIWorkCenter_dispatchList As String = 728120

    ' Routing Chart (M_LOCATION_ROUTINGS_KEY)
    Public Shared MIRoutingChart_bom As String = 728200
    ''' <summary>
    ''' The routing chart has two variants two apart, BOM at 728200 and MO at 728202, and no base
    ''' field.
    ''' </summary>
    Public Shared MIRoutingChart_mo As String = 728202

    'Work Center Class (M_WORK_CENTER_CLS_KEY)
    Public Shared MIWorkCenterClass_base As String = 728250

    'Work Center Shift Set (M_WC_SHIFT_SET_KEY)
    Public Shared MIWCShiftSet_base As String = 728260
    ''' <summary>
    ''' Shift set tabs are the header at base + 1 and the work centers using the shift set at base +
    ''' 2.
    ''' </summary>
    Public Shared MIWCShiftSet_headerTab As String = 728261
    Public Shared MIWCShiftSet_wcWhereUsedTab As String = 728262

    'Tools Maintenance (M_TOOL_KEY)
    Public Shared MITool_base As String = 729000
    ''' <summary>
    ''' Tool tabs are base + 1 to base + 3. The use-tool window is a decade up, at 729010.
    ''' </summary>
    Public Shared MITool_maintenanceTab As String = 729001
    Public Shared MITool_bomWhereUsedTab As String = 729002
    Public Shared MITool_moWhereUsedTab As String = 729003

    'Use Tool (M_TOOL_ASSIGN_KEY)
    Public Shared MITool_useToolWindow As String = 729010

    'Shop Operations (M_SHOP_OPERATIONS_KEY)
    Public Shared MIShopOperations_base As String = 730000

    'Barcode Input (IXVILOR_USER_BARCODE_INPUT)
    Public Shared MIShopOpsBarcodeInput_base As String = 730004

    'Substitute Shop Ops
    Public Shared MISubstituteShopOps_tool As String = 730010
    ''' <summary>
    ''' Substitute shop ops has two variants, tool at 730010 and work center at 730011, and no base
    ''' field.
    ''' </summary>
    Public Shared MISubstituteShopOps_wc As String = 730011

    ' Update Shop Ops and Material Reqs (M_WC_UPDATE_MO_KEY)
    Public Shared MIWCUpdateRoutings_base As String = 730020

    ' Shop Ops Data Collection Selector (M_SHOP_OPERATIONS_COLLECTION_KEY)
    Public Shared MIShopOpsSelector_base As String = 730030

    'Shop Ops Planner (IXVILOR_SHOP_OPERATIONS_PLANNER)
    Public Shared MIShopOpsPlanner_base As String = 730100

    'Shop Ops Planner WC Finder (IXVILOR_SHOP_OPERATIONS_PLANNER_WC_FINDER)
    Public Shared MIShopOpsPlannerWCFinder_base As String = 730150

    'Shop Ops Batch (IXVILOR_SHOP_OPERATIONS_BATCH)
    Public Shared MIShopOperationsBatch_base As String = 730500

    'Report Designer (IXVILOR_CUSTOMIZE_REPORTS)
    Public Shared MIReportCustomizer_base As String = 731000
    ''' <summary>
    ''' Report designer topics run from base + 1 to base + 11, 731001 to 731011. Properties, UI
    ''' parameters and test input each have two consecutive numbers, the second in the name ending
    ''' in 2; properties is 731001 and properties2 is 731002.
    ''' </summary>
    Public Shared MIReportCustomizer_properties As String = 731001
    Public Shared MIReportCustomizer_properties2 As String = 731002
    Public Shared MIReportCustomizer_uiparameters As String = 731003
    Public Shared MIReportCustomizer_uiparameters2 As String = 731004
    Public Shared MIReportCustomizer_xml As String = 731005
    Public Shared MIReportCustomizer_testinput As String = 731006
    Public Shared MIReportCustomizer_testinput2 As String = 731007
    Public Shared MIReportCustomizer_testdata As String = 731008
    Public Shared MIReportCustomizer_wizardTab As String = 731009
    Public Shared MIReportCustomizer_filtersTab As String = 731010
    Public Shared MIReportCustomizer_relatedTableFieldsTab As String = 731011
    'Report Group Properties (IXVILOR_REPORT_GROUP_PROPERTIES_KEY)
    Public Shared MIReportGroupProperties_base As String = 731020
    'Create Custom Report (IXVILOR_CREATE_CUSTOM_REPORT_KEY)
    Public Shared MICreateCustomReport_base As String = 731021
    'Manage Custom Reports (IXVILOR_MANAGE_CUSTOM_REPORTS_KEY)
    Public Shared MIManageCustomReports_base As String = 731022


    'Chart Configuration (IXVILOR_CHART_CONFIGURATION_KEY)
    Public Shared MIChartConfig_base As String = 732000

    'Chart Configuration (IXVILOR_CHART_CONFIGURATION_KEY)
    Public Shared MIEditCustomChartLayout_base As String = 732001

    'WebBrowser (IXVILOR_WEBBROWSER_KEY)
    Public Shared MIWebBrowser_base As String = 733000

    '
    '   Planning Action Map
    '
    'Buyer's Advice (IXVILOR_PLANNING_ACTION_MAP_BUYERS_ADVICE_KEY)
    Public Shared MIPlanningActionMap_buyersAdvice As String = 740000
    ''' <summary>
    ''' The planning action map gives each action one number from 740000 upward. Buyer's advice, its
    ''' create MRP, stock check create MRP, MPS initialize, MPS create MRP, MPS resolve shortage and
    ''' scheduling batch take 740000 to 740006.
    ''' </summary>
    Public Shared MIPlanningActionMap_buyersAdvice_CreateMRP As String = 740001

    'Stock Check (IXVILOR_PLANNING_ACTION_MAP_STOCK_CHECK_KEY)
    Public Shared MIPlanningActionMap_stockCheck_CreateMRP As String = 740002

    'MPS Initialize (IXVILOR_PLANNING_ACTION_MAP_MPS_KEY)
    Public Shared MIPlanningActionMap_mps_Initialize As String = 740003

    'MPS Create MRP (IXVILOR_PLANNING_ACTION_MAP_MPS_KEY)
    Public Shared MIPlanningActionMap_mps_CreateMRP As String = 740004

    'MPS Resolve Shortages (IXVILOR_PLANNING_ACTION_MAP_MPS_KEY)
    Public Shared MIPlanningActionMap_mps_ResolveShortage As String = 740005

    'Scheduling Batch (IXVILOR_PLANNING_ACTION_MAP_SCHEDULING_BATCH_KEY)
    Public Shared MIPlanningActionMap_schedulingBatch_BatchEntries As String = 740006

    '
    '   Planning Action Map General Help Keys
    '
    Public Shared MIPlanningActionMap_base As String = 740007
    ''' <summary>
    ''' The general planning map keys follow the action topics with no gap: base 740007 and tabs
    ''' 740008 to 740011.
    ''' </summary>
    Public Shared MIPlanningActionMap_tab1 As String = 740008
    Public Shared MIPlanningActionMap_tab2 As String = 740009
    Public Shared MIPlanningActionMap_tab3 As String = 740010
    Public Shared MIPlanningActionMap_tab4 As String = 740011

    '
    '   Purchase Order Action Map
    '
    '
    'Print PO (IXVILOR_POACTIONMAPPRINT_KEY)
    Public Shared MIPOActionMap_print As String = 740100
    'Send PO (IXVILOR_POACTIONMAPPRINT_KEY)
    Public Shared MIPOActionMap_send As String = 740101

    '
    '   Purchase Order Action Map General Help Keys
    '
    Public Shared MIPOActionMap_base As String = 740102

    '
    '   Physical Inventory Action Map General Help Keys
    '
    Public Shared MIPIActionMap_base As String = 740150

    '
    '   Production Action Map
    '
    'Work Order
    '
    Public Shared MIProductionActionMap_WO_createNew As String = 740200
    ''' <summary>
    ''' Work order actions are numbered from 740200 in this order: create new, release, print, pick
    ''' list, process, transfer to sales, close and execute shop ops (740207).
    ''' </summary>
    Public Shared MIProductionActionMap_WO_release As String = 740201
    Public Shared MIProductionActionMap_WO_print As String = 740202
    Public Shared MIProductionActionMap_WO_pickList As String = 740203
    Public Shared MIProductionActionMap_WO_process As String = 740204
    Public Shared MIProductionActionMap_WO_transferToSales As String = 740205
    Public Shared MIProductionActionMap_WO_close As String = 740206
    Public Shared MIProductionActionMap_WO_executeShopOps As String = 740207
    '
    'MO
    '
    Public Shared MIProductionActionMap_MO_release As String = 740300
    ''' <summary>
    ''' MO actions start a new hundred at 740300 and end with accept order at 740309. The production
    ''' map's general keys continue immediately at 740310.
    ''' </summary>
    Public Shared MIProductionActionMap_MO_print As String = 740301
    Public Shared MIProductionActionMap_MO_pickList As String = 740302
    Public Shared MIProductionActionMap_MO_shopTraveler As String = 740303
    Public Shared MIProductionActionMap_MO_process As String = 740304
    Public Shared MIProductionActionMap_MO_transferToSales As String = 740305
    Public Shared MIProductionActionMap_MO_subAlternates As String = 740306
    Public Shared MIProductionActionMap_MO_createQuote As String = 740307
    Public Shared MIProductionActionMap_MO_printQuote As String = 740308
    Public Shared MIProductionActionMap_MO_acceptOrder As String = 740309

    '
    '   Production Action Map General Help Keys
    '
    Public Shared MIProductionActionMap_base As String = 740310
    ''' <summary>
    ''' Production map tabs are 740310 + 1 to + 3. The convert non-stock action skips to 740320
    ''' instead of following accept order at 740309.
    ''' </summary>
    Public Shared MIProductionActionMap_tab1 As String = 740311
    Public Shared MIProductionActionMap_tab2 As String = 740312
    Public Shared MIProductionActionMap_tab3 As String = 740313
    Public Shared MIProductionActionMap_MO_convertNonStockToInventory As String = 740320


    'Options system (IXVILOR_ENGINEERING_SOLIDWORKS_OPTIONS_KEY)
    Public Shared IxviLorOptions_EngineeringTab As String = 750000
    ''' <summary>
    ''' Engineering Options tabs are ten apart, at 750000, 750010 and 750020, in a range away from
    ''' the other Options tabs. The MISW item finder dialogs follow from 750200 in steps of ten.
    ''' </summary>
    Public Shared IxviLorOptions_EngineeringNoneTab As String = 750010
    Public Shared IxviLorOptions_EngineeringSWTab As String = 750020

    'SolidWorks-IxviLor (IXVILOR_SOLIDWORKS_PREPARE_ASSEMBLIES)
    Public Shared MISWItemFinderPrepareAssemblies As String = 750200

    'SolidWorks-IxviLor (IXVILOR_SOLIDWORKS_PREPARE_IMPORT)
    Public Shared MISWItemFinderPrepareImport As String = 750210

    'SolidWorks-IxviLor (IXVILOR_SOLIDWORKS_IMPORT)
    Public Shared MISWItemFinderImport As String = 750220

    'MIServer Admin Dialog (M_SERVER_ADMIN_KEY)
    Public Shared MIServerAdmin_base As String = 800000
    ''' <summary>
    ''' Server admin tabs are base + 1 to base + 7, 800001 to 800007. The login and related dialogs
    ''' start at 800100 and step by ten up to 800130.
    ''' </summary>
    Public Shared MIServerAdmin_systemTab As String = 800001
    Public Shared MIServerAdmin_ownerTab As String = 800002
    Public Shared MIServerAdmin_databaseTab As String = 800003
    Public Shared MIServerAdmin_licensesTab As String = 800004
    Public Shared MIServerAdmin_companiesTab As String = 800005
    Public Shared MIServerAdmin_currencyTab As String = 800006
    Public Shared MIServerAdmin_utilitiesTab As String = 800007

    'Server Admin Login (M_SERVER_ADMIN_LOGIN_KEY)
    Public Shared MIServerAdminLogin_base As String = 800100
    ''' <summary>
    ''' The admin client config takes 800110, ten above its login. The desktop login (722010) and
    ''' its client config (722020) use the same step.
    ''' </summary>
    Public Shared MIServerAdminClientConfig_base As String = 800110
    Public Shared MINewCompany_base As String = 800120
    Public Shared MIServerAdmin_EditCompanyDbConnection_base As String = 800130

    'User Already Logged In notification form (IXVILOR_USER_ALREADY_LOGGED_IN)
    Public Shared MIUserAlreadyLoggedIn_base As String = 900000

    'Log In Timed Out notification form (IXVILOR_LOG_IN_TIMEOUT)
    Public Shared MILoginTimeout_base As String = 900001

    'HTTP Error form (M_HTTP_ERROR_KEY)
    Public Shared MIShowErrors_base As String = 900100

End Class
