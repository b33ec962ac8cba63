Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class SAEResENG
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CalmeRia.SAEResENG", GetType(SAEResENG).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account {0} is missing or has no description.
        '''</summary>
        Friend Shared ReadOnly Property accountDescriptionMissing() As String
            Get
                Return ResourceManager.GetString("accountDescriptionMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account {0} is missing.
        '''</summary>
        Friend Shared ReadOnly Property accountMissing() As String
            Get
                Return ResourceManager.GetString("accountMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account &quot;{0}&quot; is longer than 30 characters.  Please change the account name.
        '''</summary>
        Friend Shared ReadOnly Property accountNameTooLong() As String
            Get
                Return ResourceManager.GetString("accountNameTooLong", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account number &quot;{0}&quot; is longer than 40 characters.  Please change the account number.
        '''</summary>
        Friend Shared ReadOnly Property accountNumTooLong() As String
            Get
                Return ResourceManager.GetString("accountNumTooLong", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The account type of account {0} is invalid.
        '''</summary>
        Friend Shared ReadOnly Property accountTypeInvalid() As String
            Get
                Return ResourceManager.GetString("accountTypeInvalid", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to - Batch {0}.
        '''</summary>
        Friend Shared ReadOnly Property APBatchMsg() As String
            Get
                Return ResourceManager.GetString("APBatchMsg", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to - {0} batches.
        '''</summary>
        Friend Shared ReadOnly Property APForceBatchListingMsg() As String
            Get
                Return ResourceManager.GetString("APForceBatchListingMsg", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Inter-Branch Adjustment.
        '''</summary>
        Friend Shared ReadOnly Property APIBCDesc() As String
            Get
                Return ResourceManager.GetString("APIBCDesc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do you want to continue?.
        '''</summary>
        Friend Shared ReadOnly Property askContinue() As String
            Get
                Return ResourceManager.GetString("askContinue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sales Orders will now be checked for approval. Do you want to proceed?.
        '''</summary>
        Friend Shared ReadOnly Property askFetchSalesOrders() As String
            Get
                Return ResourceManager.GetString("askFetchSalesOrders", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Missing or bad item cost for &quot;{0}&quot;.
        '''</summary>
        Friend Shared ReadOnly Property BadItemCost() As String
            Get
                Return ResourceManager.GetString("BadItemCost", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sales location &quot;{0}&quot; is missing or invalid; update or remove the item on the Stock categories tab..
        '''</summary>
        Friend Shared ReadOnly Property BadSalesLoc() As String
            Get
                Return ResourceManager.GetString("BadSalesLoc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Document Date.
        '''</summary>
        Friend Shared ReadOnly Property cap_Date() As String
            Get
                Return ResourceManager.GetString("cap.Date", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invoice Detail.
        '''</summary>
        Friend Shared ReadOnly Property cap_Detail() As String
            Get
                Return ResourceManager.GetString("cap.Detail", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Entry.
        '''</summary>
        Friend Shared ReadOnly Property cap_Entry() As String
            Get
                Return ResourceManager.GetString("cap.Entry", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Job.
        '''</summary>
        Friend Shared ReadOnly Property cap_Job() As String
            Get
                Return ResourceManager.GetString("cap.Job", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AR/AP Journal ID.
        '''</summary>
        Friend Shared ReadOnly Property cap_Journal() As String
            Get
                Return ResourceManager.GetString("cap.Journal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Supplier.
        '''</summary>
        Friend Shared ReadOnly Property cap_Supplier() As String
            Get
                Return ResourceManager.GetString("cap.Supplier", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Transaction.
        '''</summary>
        Friend Shared ReadOnly Property cap_Transaction() As String
            Get
                Return ResourceManager.GetString("cap.Transaction", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User.
        '''</summary>
        Friend Shared ReadOnly Property cap_User() As String
            Get
                Return ResourceManager.GetString("cap.User", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to An internal error occurred while checking the needed quantities.  Do you want to continue anyway?.
        '''</summary>
        Friend Shared ReadOnly Property checkingNeededQuantities() As String
            Get
                Return ResourceManager.GetString("checkingNeededQuantities", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to On Hand.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_onHand() As String
            Get
                Return ResourceManager.GetString("colCaption.onHand", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Track.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_track() As String
            Get
                Return ResourceManager.GetString("colCaption.track", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Simply Accounting SE/Pro company name:.
        '''</summary>
        Friend Shared ReadOnly Property companyNameLabel() As String
            Get
                Return ResourceManager.GetString("companyNameLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Consolidation Level 1.
        '''</summary>
        Friend Shared ReadOnly Property ConsolidationLevel1() As String
            Get
                Return ResourceManager.GetString("ConsolidationLevel1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Consolidation Level 2.
        '''</summary>
        Friend Shared ReadOnly Property ConsolidationLevel2() As String
            Get
                Return ResourceManager.GetString("ConsolidationLevel2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Consolidation Level 3.
        '''</summary>
        Friend Shared ReadOnly Property ConsolidationLevel3() As String
            Get
                Return ResourceManager.GetString("ConsolidationLevel3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Create transfer receipt &quot;{0}&quot;
        '''  TO {0}.
        '''  FROM {1}.
        '''  AF &quot;{2}&quot;.
        '''  FP &quot;{3}&quot;.
        '''  Date &quot;{4}&quot;.
        '''  Track Inv: &quot;{5}&quot;.
        '''</summary>
        Friend Shared ReadOnly Property creatingReceiptForTransfer() As String
            Get
                Return ResourceManager.GetString("creatingReceiptForTransfer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Accounting account not found for &quot;{0}&quot;..
        '''</summary>
        Friend Shared ReadOnly Property err_accountNotFound() As String
            Get
                Return ResourceManager.GetString("err.accountNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The BOM of &quot;{0}&quot; specifies revision tracking but &quot;{1}&quot; does not.  The invoice cannot be created.  Please consult the help engine for instructions on how to configure the system for revision tracking..
        '''</summary>
        Friend Shared ReadOnly Property err_BOMRevSw() As String
            Get
                Return ResourceManager.GetString("err.BOMRevSw", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Couldn&apos;t read GL options.
        '''</summary>
        Friend Shared ReadOnly Property err_CantReadGLOptions() As String
            Get
                Return ResourceManager.GetString("err.CantReadGLOptions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Couldn&apos;t read MIGLOB table.
        '''</summary>
        Friend Shared ReadOnly Property err_CantReadMIGLOB() As String
            Get
                Return ResourceManager.GetString("err.CantReadMIGLOB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid inventory adjustment line detail on inventory count detail ({0}, entry {1}, line {2}).
        '''</summary>
        Friend Shared ReadOnly Property err_ICADED() As String
            Get
                Return ResourceManager.GetString("err.ICADED", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid inventory adjustment header on inventory count detail ({0}, entry {1}, line {2}).
        '''</summary>
        Friend Shared ReadOnly Property err_ICADEH() As String
            Get
                Return ResourceManager.GetString("err.ICADEH", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid inventory cost adjustment line detail on inventory count detail ({0}, entry {1}, line {2}).
        '''</summary>
        Friend Shared ReadOnly Property err_ICREED() As String
            Get
                Return ResourceManager.GetString("err.ICREED", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid inventory cost adjustment header on inventory count detail ({0}, entry {1}, line {2}).
        '''</summary>
        Friend Shared ReadOnly Property err_ICREEH() As String
            Get
                Return ResourceManager.GetString("err.ICREEH", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid item lookup record type ({0}).
        '''</summary>
        Friend Shared ReadOnly Property err_InvalidItemPrimaryKey() As String
            Get
                Return ResourceManager.GetString("err.InvalidItemPrimaryKey", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid PrimaryKey.
        '''</summary>
        Friend Shared ReadOnly Property err_InvalidPrimaryKey() As String
            Get
                Return ResourceManager.GetString("err.InvalidPrimaryKey", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid supplier lookup record type ({0}).
        '''</summary>
        Friend Shared ReadOnly Property err_InvalidSupplierPrimaryKey() As String
            Get
                Return ResourceManager.GetString("err.InvalidSupplierPrimaryKey", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Locked fiscal period ({0}-{1}).
        '''</summary>
        Friend Shared ReadOnly Property err_LockedFiscalPeriod() As String
            Get
                Return ResourceManager.GetString("err.LockedFiscalPeriod", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Locked redirect fiscal period ({0}-{1}).
        '''</summary>
        Friend Shared ReadOnly Property err_LockedRedirectFiscalPeriod() As String
            Get
                Return ResourceManager.GetString("err.LockedRedirectFiscalPeriod", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No fiscal period is available.
        '''</summary>
        Friend Shared ReadOnly Property err_NoFiscalPeriod() As String
            Get
                Return ResourceManager.GetString("err.NoFiscalPeriod", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No invoice document number is assigned for &quot;{0}&quot;.
        '''</summary>
        Friend Shared ReadOnly Property err_NoInvoiceDocumentNumber() As String
            Get
                Return ResourceManager.GetString("err.NoInvoiceDocumentNumber", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No rate type cross reference for &quot;{0}&quot;.
        '''</summary>
        Friend Shared ReadOnly Property err_NoRateType() As String
            Get
                Return ResourceManager.GetString("err.NoRateType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No redirect fiscal period is available.
        '''</summary>
        Friend Shared ReadOnly Property err_NoRedirectFiscalPeriod() As String
            Get
                Return ResourceManager.GetString("err.NoRedirectFiscalPeriod", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No lot number mask specified.
        '''</summary>
        Friend Shared ReadOnly Property err_NoSAELotMask() As String
            Get
                Return ResourceManager.GetString("err.NoSAELotMask", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No serial number mask specified.
        '''</summary>
        Friend Shared ReadOnly Property err_NoSAESerialMask() As String
            Get
                Return ResourceManager.GetString("err.NoSAESerialMask", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Version mismatch, data {0}.
        '''</summary>
        Friend Shared ReadOnly Property err_SAEDataVersion() As String
            Get
                Return ResourceManager.GetString("err.SAEDataVersion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item &quot;{0}&quot; attempted to process with a blank rev with default SA item maintained by lot or serial number.
        '''</summary>
        Friend Shared ReadOnly Property err_SAEInvalidBlankRev() As String
            Get
                Return ResourceManager.GetString("err.SAEInvalidBlankRev", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Version mismatch, library {0}.
        '''</summary>
        Friend Shared ReadOnly Property err_SAELibVersion() As String
            Get
                Return ResourceManager.GetString("err.SAELibVersion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &quot;{0}&quot; needs to be mapped to a lot tracked item.
        '''</summary>
        Friend Shared ReadOnly Property err_SAEMaptoLotItem() As String
            Get
                Return ResourceManager.GetString("err.SAEMaptoLotItem", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &quot;{0}&quot; needs to be mapped to a serial tracked item.
        '''</summary>
        Friend Shared ReadOnly Property err_SAEMaptoSerialItem() As String
            Get
                Return ResourceManager.GetString("err.SAEMaptoSerialItem", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item &quot;{0}&quot; has no blank rev but is expecting a blank rev. Check control table MIIND #15 on the &quot;Stock categories&quot; tab to make sure blank revisions are enabled..
        '''</summary>
        Friend Shared ReadOnly Property err_SAENoBlankRev() As String
            Get
                Return ResourceManager.GetString("err.SAENoBlankRev", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Serial number {0} exists but the stock ID doesn&apos;t match requested stock ID..
        '''</summary>
        Friend Shared ReadOnly Property err_SerialNoExists() As String
            Get
                Return ResourceManager.GetString("err.SerialNoExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Serial number {0} for stock ID {1} is unavailable for sale. Only serial numbers marked as In stock, Sold, or Consigned may be sold..
        '''</summary>
        Friend Shared ReadOnly Property err_SerialNoUnavailable() As String
            Get
                Return ResourceManager.GetString("err.SerialNoUnavailable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unresolved MI field key &quot;{0}&quot; in procfield column number {1}.
        '''</summary>
        Friend Shared ReadOnly Property err_UnresolvedFieldKey() As String
            Get
                Return ResourceManager.GetString("err.UnresolvedFieldKey", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to An error occurred while retrieving the chart of accounts..
        '''</summary>
        Friend Shared ReadOnly Property errorRetrievingChartOfAccountsTable() As String
            Get
                Return ResourceManager.GetString("errorRetrievingChartOfAccountsTable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The maximum number of lines for the inventory adjustment document would be exceeded..
        '''</summary>
        Friend Shared ReadOnly Property ICAdjustmentSeqNoOverflow() As String
            Get
                Return ResourceManager.GetString("ICAdjustmentSeqNoOverflow", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to For item &quot;{0}&quot;, the active and one of the non-active locations (&quot;{1}&quot;) have different stock units specified. Stock units must be the same between locations.
        '''</summary>
        Friend Shared ReadOnly Property ICItemStockUnits() As String
            Get
                Return ResourceManager.GetString("ICItemStockUnits", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The home currency cannot be changed to a different currency.  Please make sure that the home currency matches between {0}.
        '''</summary>
        Friend Shared ReadOnly Property inconsistentHomeCurrency() As String
            Get
                Return ResourceManager.GetString("inconsistentHomeCurrency", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The multicurrency flag cannot be changed on an existing Simply Accounting company.  Please make sure that the multicurrency flag matches between {0}.
        '''</summary>
        Friend Shared ReadOnly Property inconsistentMulticurrency() As String
            Get
                Return ResourceManager.GetString("inconsistentMulticurrency", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Simply Accounting.
        '''</summary>
        Friend Shared ReadOnly Property interfaceDisplayName() As String
            Get
                Return ResourceManager.GetString("interfaceDisplayName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid account segment &quot;{0}&quot; in row &quot;{1}&quot;.
        '''  An account segment field must be separate with hyphens with leading zero&apos;s on the left.
        '''  For instance:  &quot;0-00002-012&quot; would specify a 3-segment account number with the segment values of 0, 2, and 12..
        '''</summary>
        Friend Shared ReadOnly Property InvalidAccountSegment() As String
            Get
                Return ResourceManager.GetString("InvalidAccountSegment", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid job specified on {0}.
        '''  Please make sure that flag &quot;SendJobs&quot; is set to True on MIJOB table..
        '''</summary>
        Friend Shared ReadOnly Property invalidJob() As String
            Get
                Return ResourceManager.GetString("invalidJob", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Template &quot;{0}&quot; requires that the invoice target location be a &quot;Sales&quot; location.
        '''  Please correct this mistake or select a different invoice template..
        '''</summary>
        Friend Shared ReadOnly Property invalidLocation() As String
            Get
                Return ResourceManager.GetString("invalidLocation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Could not find mapping for inventory item {0}.
        '''  Please make sure the sales item associated to inventory item {0} is activated..
        '''</summary>
        Friend Shared ReadOnly Property invalidSalesItemMapping() As String
            Get
                Return ResourceManager.GetString("invalidSalesItemMapping", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item {0} already exists...
        '''</summary>
        Friend Shared ReadOnly Property itemAlreadyExists() As String
            Get
                Return ResourceManager.GetString("itemAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item &quot;{0}&quot; at location &quot;{1}&quot; is inactive in SysPro/Asset Manager..
        '''</summary>
        Friend Shared ReadOnly Property ItemLocationNotActive() As String
            Get
                Return ResourceManager.GetString("ItemLocationNotActive", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item name &quot;{0}{1}&quot; would be longer than 30 characters.
        '''  Please correct the description(s) in SysPro/Asset Manager and try again..
        '''</summary>
        Friend Shared ReadOnly Property itemNameTooLong() As String
            Get
                Return ResourceManager.GetString("itemNameTooLong", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item name &quot;{0}{1}&quot; would be longer than 30 characters.
        '''  Please correct the description(s) in SysPro/Asset Manager.
        '''  This item will not be updated..
        '''</summary>
        Friend Shared ReadOnly Property itemNameTooLongSkip() As String
            Get
                Return ResourceManager.GetString("itemNameTooLongSkip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item &quot;{0}&quot; is inactive in SysPro/Asset Manager.
        '''  Sales transaction for this item cannot be processed.
        '''  Please activate item {0} and try again..
        '''</summary>
        Friend Shared ReadOnly Property ItemNotActive() As String
            Get
                Return ResourceManager.GetString("ItemNotActive", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The item &quot;{0}&quot; cannot be found in SysPro/Asset Manager..
        '''</summary>
        Friend Shared ReadOnly Property ItemNotFound() As String
            Get
                Return ResourceManager.GetString("ItemNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item &quot;{0}&quot; not found in SysPro/Asset Manager. This inventory item was not entered in {1}. Please correct MI/Simply Accounts II settings and try again..
        '''</summary>
        Friend Shared ReadOnly Property ItemNotFound2() As String
            Get
                Return ResourceManager.GetString("ItemNotFound2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Document no..
        '''</summary>
        Friend Shared ReadOnly Property lblDocNo() As String
            Get
                Return ResourceManager.GetString("lblDocNo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No included sales transaction types specified for location &quot;{0}&quot;.
        '''  Skipping association of Infinity Planning sales documents with Infinity Planning forecast records..
        '''</summary>
        Friend Shared ReadOnly Property MIAddSOtoForecast_NoIncludedSalesTxnTypes() As String
            Get
                Return ResourceManager.GetString("MIAddSOtoForecast.NoIncludedSalesTxnTypes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No validated locations are associated with company &quot;{0}&quot;.
        '''  Skipping association of Infinity Planning sales documents with Infinity Planning forecast records..
        '''</summary>
        Friend Shared ReadOnly Property MIAddSOtoForecast_NoLocs() As String
            Get
                Return ResourceManager.GetString("MIAddSOtoForecast.NoLocs", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cannot find period end date for company &quot;{0}&quot; and period &quot;{1}&quot;..
        '''</summary>
        Friend Shared ReadOnly Property IxviLorSBMPeriodEnd() As String
            Get
                Return ResourceManager.GetString("IxviLorSBMPeriodEnd", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Manufacturing order already processed..
        '''</summary>
        Friend Shared ReadOnly Property MOSOAlreadyProcessed() As String
            Get
                Return ResourceManager.GetString("MOSOAlreadyProcessed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Automatic work order numbering is enabled.
        '''  Please check that the following item(s):.
        '''  {0}
        '''  can have work orders created for them before proceeding..
        '''</summary>
        Friend Shared ReadOnly Property needsAutoWOInc() As String
            Get
                Return ResourceManager.GetString("needsAutoWOInc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please select at least one detail row first..
        '''</summary>
        Friend Shared ReadOnly Property needsDetailRowSelection() As String
            Get
                Return ResourceManager.GetString("needsDetailRowSelection", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please select at least one header row first..
        '''</summary>
        Friend Shared ReadOnly Property needsHeaderRowSelection() As String
            Get
                Return ResourceManager.GetString("needsHeaderRowSelection", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Linked from sales order(s) &quot;{0}&quot;.
        '''  &quot;{1}&quot;.
        '''  Date {2}..
        '''</summary>
        Friend Shared ReadOnly Property newLinkedWODescr() As String
            Get
                Return ResourceManager.GetString("newLinkedWODescr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No sales location specified.
        '''</summary>
        Friend Shared ReadOnly Property NoSalesLoc() As String
            Get
                Return ResourceManager.GetString("NoSalesLoc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The transfer cannot be created, because no detail rows for this transfer have been subject to backorder in the past..
        '''</summary>
        Friend Shared ReadOnly Property noTransferNoBackorders() As String
            Get
                Return ResourceManager.GetString("noTransferNoBackorders", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There are no useful detail rows for the selected sales orders, so no transfer receipt was created..
        '''</summary>
        Friend Shared ReadOnly Property noUsefulSODetails() As String
            Get
                Return ResourceManager.GetString("noUsefulSODetails", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No sales location specified.
        '''</summary>
        Friend Shared ReadOnly Property NullSalesLoc() As String
            Get
                Return ResourceManager.GetString("NullSalesLoc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parent account {0} is missing or has no description.
        '''</summary>
        Friend Shared ReadOnly Property parentAccountMissing() As String
            Get
                Return ResourceManager.GetString("parentAccountMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Preparing transactions to send to Simply Accounting.
        '''  Please wait..
        '''</summary>
        Friend Shared ReadOnly Property preparingTransactionsToSend() As String
            Get
                Return ResourceManager.GetString("preparingTransactionsToSend", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Finished Processing Sales Orders..
        '''</summary>
        Friend Shared ReadOnly Property processedSOsSuccessfully() As String
            Get
                Return ResourceManager.GetString("processedSOsSuccessfully", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Checking SBAI invoices table status, read account {0}.
        '''  Please wait....
        '''</summary>
        Friend Shared ReadOnly Property readingInvoicesStatus() As String
            Get
                Return ResourceManager.GetString("readingInvoicesStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Checking SBAI shipments status, read account {0}.
        '''  Please wait....
        '''</summary>
        Friend Shared ReadOnly Property readingSIStatus() As String
            Get
                Return ResourceManager.GetString("readingSIStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Checking SBAI sales order table status, read account {0}.
        '''  Please wait....
        '''</summary>
        Friend Shared ReadOnly Property readingSOsstatus() As String
            Get
                Return ResourceManager.GetString("readingSOsstatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Could not process the update transaction..
        '''</summary>
        Friend Shared ReadOnly Property SAEErrPrefix() As String
            Get
                Return ResourceManager.GetString("SAEErrPrefix", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Data migration succeeded, currency links = ({0})..
        '''</summary>
        Friend Shared ReadOnly Property SAEMigrationComplete() As String
            Get
                Return ResourceManager.GetString("SAEMigrationComplete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The home currency migration to hard coded extra field values and links is not reversible.
        '''  
        '''Do you still wish to proceed with the migration?.
        '''</summary>
        Friend Shared ReadOnly Property SAEMigrationConfirmation() As String
            Get
                Return ResourceManager.GetString("SAEMigrationConfirmation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Migrating home currency to extra field data links...
        '''  Please wait..
        '''</summary>
        Friend Shared ReadOnly Property SAEMigrationStatus() As String
            Get
                Return ResourceManager.GetString("SAEMigrationStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Currency Migration Tool.
        '''</summary>
        Friend Shared ReadOnly Property SAEMigrationTitle() As String
            Get
                Return ResourceManager.GetString("SAEMigrationTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item &quot;{0}&quot; has a negative item cost. AutoRcv can&apos;t support negative item cost. Please reverse the transaction in SimplyAccounting and adjust item cost..
        '''</summary>
        Friend Shared ReadOnly Property saeNegativeItemCost() As String
            Get
                Return ResourceManager.GetString("saeNegativeItemCost", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Simply Accounting/Pro is not installed..
        '''</summary>
        Friend Shared ReadOnly Property SAENotInstalled() As String
            Get
                Return ResourceManager.GetString("SAENotInstalled", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating the currency rate...
        '''  Please wait..
        '''</summary>
        Friend Shared ReadOnly Property SAEUpdateCurrencyRateStatus() As String
            Get
                Return ResourceManager.GetString("SAEUpdateCurrencyRateStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vendor number {0} is missing or has no name.
        '''</summary>
        Friend Shared ReadOnly Property SBMVendorMissing() As String
            Get
                Return ResourceManager.GetString("SBMVendorMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please select at least one account row first.
        '''</summary>
        Friend Shared ReadOnly Property selectAccountRowFirst() As String
            Get
                Return ResourceManager.GetString("selectAccountRowFirst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Serial number &quot;{0}&quot; would result in a tracking number that&apos;s more than 20 characters in length, which is not supported in Simply Accounting. Reduce the length of the serial number and try again.
        '''</summary>
        Friend Shared ReadOnly Property SerialNumberTooLong() As String
            Get
                Return ResourceManager.GetString("SerialNumberTooLong", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sales order already processed..
        '''</summary>
        Friend Shared ReadOnly Property soAlreadyProcessed() As String
            Get
                Return ResourceManager.GetString("soAlreadyProcessed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Accounts receivable.
        '''</summary>
        Friend Shared ReadOnly Property SrceDescAD() As String
            Get
                Return ResourceManager.GetString("SrceDescAD", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cost adjustments/adders bills.
        '''</summary>
        Friend Shared ReadOnly Property SrceDescCO() As String
            Get
                Return ResourceManager.GetString("SrceDescCO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Inventory adjustments.
        '''</summary>
        Friend Shared ReadOnly Property SrceDescIC() As String
            Get
                Return ResourceManager.GetString("SrceDescIC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Manufacturing orders.
        '''</summary>
        Friend Shared ReadOnly Property SrceDescMO() As String
            Get
                Return ResourceManager.GetString("SrceDescMO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Product invoices.
        '''</summary>
        Friend Shared ReadOnly Property SrceDescPI() As String
            Get
                Return ResourceManager.GetString("SrceDescPI", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Purchase orders.
        '''</summary>
        Friend Shared ReadOnly Property SrceDescPO() As String
            Get
                Return ResourceManager.GetString("SrceDescPO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sales invoices.
        '''</summary>
        Friend Shared ReadOnly Property SrceDescST() As String
            Get
                Return ResourceManager.GetString("SrceDescST", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sales orders.
        '''</summary>
        Friend Shared ReadOnly Property SrceDescSU() As String
            Get
                Return ResourceManager.GetString("SrceDescSU", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Work orders.
        '''</summary>
        Friend Shared ReadOnly Property SrceDescWO() As String
            Get
                Return ResourceManager.GetString("SrceDescWO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Transferring {0} to sales department.
        '''  Please wait..
        '''</summary>
        Friend Shared ReadOnly Property status_TransferringToSales() As String
            Get
                Return ResourceManager.GetString("status.TransferringToSales", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to An invoice will be created that has a distributed account. The Simply Accounting template &quot;{0}&quot; requires that one or more itemized records are included as distributed accounts.  Would you like to create the batch with no itemized records?.
        '''</summary>
        Friend Shared ReadOnly Property templateItemNotFound() As String
            Get
                Return ResourceManager.GetString("templateItemNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Transaction {0} missing account number.
        '''</summary>
        Friend Shared ReadOnly Property TransAccountMissing() As String
            Get
                Return ResourceManager.GetString("TransAccountMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The QTY Off list is empty.
        '''</summary>
        Friend Shared ReadOnly Property TransferListEmpty() As String
            Get
                Return ResourceManager.GetString("TransferListEmpty", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vendor {0} already exists..
        '''</summary>
        Friend Shared ReadOnly Property vendorAlreadyExists() As String
            Get
                Return ResourceManager.GetString("vendorAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} vendor(s) successfully imported..
        '''</summary>
        Friend Shared ReadOnly Property vendorImportSuccess() As String
            Get
                Return ResourceManager.GetString("vendorImportSuccess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All String vendor number exist and were imported..
        '''</summary>
        Friend Shared ReadOnly Property vendorsAllExist() As String
            Get
                Return ResourceManager.GetString("vendorsAllExist", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Work order/Sales order already processed..
        '''</summary>
        Friend Shared ReadOnly Property WOSOAlreadyProcessed() As String
            Get
                Return ResourceManager.GetString("WOSOAlreadyProcessed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account &quot;{0}&quot; does not match the account type required for the {1} integration.
        '''  The account has been skipped. Please correct the account type and try again..
        '''</summary>
        Friend Shared ReadOnly Property wrongAccountType() As String
            Get
                Return ResourceManager.GetString("wrongAccountType", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
