Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class SPTResENG
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CalmeRia.SPTResENG", GetType(SPTResENG).Assembly)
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
        '''  Looks up a localized string similar to Account {0} already exists in {1}..
        '''</summary>
        Friend Shared ReadOnly Property accountAlreadyExists() As String
            Get
                Return ResourceManager.GetString("accountAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account description is missing..
        '''</summary>
        Friend Shared ReadOnly Property accountDescriptionMissing() As String
            Get
                Return ResourceManager.GetString("accountDescriptionMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account field cannot be empty..
        '''</summary>
        Friend Shared ReadOnly Property accountMissing() As String
            Get
                Return ResourceManager.GetString("accountMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account name is too long (more than 17 characters)..
        '''</summary>
        Friend Shared ReadOnly Property accountNameTooLong() As String
            Get
                Return ResourceManager.GetString("accountNameTooLong", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account {0} not found in {1}.
        '''</summary>
        Friend Shared ReadOnly Property accountNotFound() As String
            Get
                Return ResourceManager.GetString("accountNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account {1} is more than 16 digits.
        '''</summary>
        Friend Shared ReadOnly Property accountNumTooLong() As String
            Get
                Return ResourceManager.GetString("accountNumTooLong", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parent account name is more than 15 characters..
        '''</summary>
        Friend Shared ReadOnly Property accountParentNameTooLong() As String
            Get
                Return ResourceManager.GetString("accountParentNameTooLong", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SBM Account type {0} has no corresponding {1} account type..
        '''</summary>
        Friend Shared ReadOnly Property accountTypeInvalid() As String
            Get
                Return ResourceManager.GetString("accountTypeInvalid", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to An error occurred transferring SB to SPT because {0}.
        '''</summary>
        Friend Shared ReadOnly Property anErrorOccurredTransferringToSales() As String
            Get
                Return ResourceManager.GetString("anErrorOccurredTransferringToSales", resourceCulture)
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
        '''  Looks up a localized string similar to Process &lt;${0}&gt; selected items to BOM in SPT. Continue?.
        '''</summary>
        Friend Shared ReadOnly Property askCreateBOMs() As String
            Get
                Return ResourceManager.GetString("askCreateBOMs", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sales orders can no longer be edited in SPT. Would you still like to import rows from the selected Sales Order in SPT?.
        '''</summary>
        Friend Shared ReadOnly Property askFetchSalesOrders() As String
            Get
                Return ResourceManager.GetString("askFetchSalesOrders", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to checking window for needed quantities.....
        '''</summary>
        Friend Shared ReadOnly Property checkingNeededQuantities() As String
            Get
                Return ResourceManager.GetString("checkingNeededQuantities", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to checking quantities for {0}, {1} ....
        '''</summary>
        Friend Shared ReadOnly Property checkingNeededQuantitiesFor() As String
            Get
                Return ResourceManager.GetString("checkingNeededQuantitiesFor", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to checking SI exists ....
        '''</summary>
        Friend Shared ReadOnly Property checkingSIExists() As String
            Get
                Return ResourceManager.GetString("checkingSIExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account No.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_AccountNo() As String
            Get
                Return ResourceManager.GetString("colCaption.AccountNo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account Set.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_AccountSet() As String
            Get
                Return ResourceManager.GetString("colCaption.AccountSet", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account Type.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_AccountType() As String
            Get
                Return ResourceManager.GetString("colCaption.AccountType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Assembly.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_asAssembly() As String
            Get
                Return ResourceManager.GetString("colCaption.asAssembly", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Ass&apos;y Lead Time.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_assyLead() As String
            Get
                Return ResourceManager.GetString("colCaption.assyLead", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Description.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_descr() As String
            Get
                Return ResourceManager.GetString("colCaption.descr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Full Name.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_fullName() As String
            Get
                Return ResourceManager.GetString("colCaption.fullName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Issue?.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_Issue() As String
            Get
                Return ResourceManager.GetString("colCaption.Issue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item Description.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_ItemDescr() As String
            Get
                Return ResourceManager.GetString("colCaption.ItemDescr", resourceCulture)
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
        '''  Looks up a localized string similar to SO Number.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SalesOrderRef() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesOrderRef", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SB Master Item.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SBMItem() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMItem", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Work Order.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SBMWO() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMWO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Work Order Descr.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SBMWODescr() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMWODescr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Work Order Line.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SBMWOLine() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMWOLine", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Line No.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_sptLineNumber() As String
            Get
                Return ResourceManager.GetString("colCaption.sptLineNumber", resourceCulture)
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
        '''  Looks up a localized string similar to Usage.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_Usage() As String
            Get
                Return ResourceManager.GetString("colCaption.Usage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SPT Company Name is: {0}. Please check the correct SPT Company is open..
        '''</summary>
        Friend Shared ReadOnly Property companyNameLabel() As String
            Get
                Return ResourceManager.GetString("companyNameLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Transactions or descriptions may differ..
        '''</summary>
        Friend Shared ReadOnly Property consolidation0() As String
            Get
                Return ResourceManager.GetString("consolidation0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Description, Cost or Reference may differ..
        '''</summary>
        Friend Shared ReadOnly Property consolidation1() As String
            Get
                Return ResourceManager.GetString("consolidation1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Description or Cost may differ..
        '''</summary>
        Friend Shared ReadOnly Property consolidation2() As String
            Get
                Return ResourceManager.GetString("consolidation2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to transactions may differ..
        '''</summary>
        Friend Shared ReadOnly Property consolidation3() As String
            Get
                Return ResourceManager.GetString("consolidation3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Creating bill for transfer .....
        '''</summary>
        Friend Shared ReadOnly Property creatingBillForTransfer() As String
            Get
                Return ResourceManager.GetString("creatingBillForTransfer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Retrieving job classes from SPT .....
        '''</summary>
        Friend Shared ReadOnly Property creatingJobClasses() As String
            Get
                Return ResourceManager.GetString("creatingJobClasses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Retrieving vendors from SPT .....
        '''</summary>
        Friend Shared ReadOnly Property creatingPOVendors() As String
            Get
                Return ResourceManager.GetString("creatingPOVendors", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Sales Order specified to transfer..
        '''</summary>
        Friend Shared ReadOnly Property EnterSONumber() As String
            Get
                Return ResourceManager.GetString("EnterSONumber", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error retrieving chart of accounts table from SPT..
        '''</summary>
        Friend Shared ReadOnly Property errorRetrievingChartOfAccountsTable() As String
            Get
                Return ResourceManager.GetString("errorRetrievingChartOfAccountsTable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Exporting .......
        '''</summary>
        Friend Shared ReadOnly Property exportingStatus() As String
            Get
                Return ResourceManager.GetString("exportingStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sage 50 US (SPT).
        '''</summary>
        Friend Shared ReadOnly Property interfaceDisplayName() As String
            Get
                Return ResourceManager.GetString("interfaceDisplayName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SB Job {0} does not exist for SB item.
        '''</summary>
        Friend Shared ReadOnly Property invalidJob() As String
            Get
                Return ResourceManager.GetString("invalidJob", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SB Location {0} does not exist for SB item at sub-item level.
        '''</summary>
        Friend Shared ReadOnly Property invalidLocation() As String
            Get
                Return ResourceManager.GetString("invalidLocation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item {0} already exists in {1}..
        '''</summary>
        Friend Shared ReadOnly Property itemAlreadyExists() As String
            Get
                Return ResourceManager.GetString("itemAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item Import to SPT Success.
        '''</summary>
        Friend Shared ReadOnly Property itemImportSuccess() As String
            Get
                Return ResourceManager.GetString("itemImportSuccess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item description is more than 30 characters. 
        '''Item will be saved with truncated 30 characters..
        '''</summary>
        Friend Shared ReadOnly Property itemNameTooLongSkip() As String
            Get
                Return ResourceManager.GetString("itemNameTooLongSkip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SPT does not have any accepted (Included) sales transaction types..
        '''</summary>
        Friend Shared ReadOnly Property MIAddSOtoForecast_NoIncludedSalesTxnTypes() As String
            Get
                Return ResourceManager.GetString("MIAddSOtoForecast.NoIncludedSalesTxnTypes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to WO Needs Auto Increment *.
        '''</summary>
        Friend Shared ReadOnly Property needsAutoWOInc() As String
            Get
                Return ResourceManager.GetString("needsAutoWOInc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No SO Number.
        '''</summary>
        Friend Shared ReadOnly Property noSODisplay() As String
            Get
                Return ResourceManager.GetString("noSODisplay", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SB or SPT credentials incorrect. Please check SenseBiz Connection Manager..
        '''</summary>
        Friend Shared ReadOnly Property NoSPTAccessCredentials() As String
            Get
                Return ResourceManager.GetString("NoSPTAccessCredentials", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SPT company does not exist in SenseBiz Connection Manager.
        '''</summary>
        Friend Shared ReadOnly Property NoSPTCompanyExists() As String
            Get
                Return ResourceManager.GetString("NoSPTCompanyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No useful sales order detail rows were found to import..
        '''</summary>
        Friend Shared ReadOnly Property noUsefulSODetails() As String
            Get
                Return ResourceManager.GetString("noUsefulSODetails", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parent account is missing..
        '''</summary>
        Friend Shared ReadOnly Property parentAccountMissing() As String
            Get
                Return ResourceManager.GetString("parentAccountMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please check correct SPT company is open..
        '''</summary>
        Friend Shared ReadOnly Property PlsCheckSPTCompany() As String
            Get
                Return ResourceManager.GetString("PlsCheckSPTCompany", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please check correct SPT company is open or continue..
        '''</summary>
        Friend Shared ReadOnly Property PlsCheckSPTCompanyContinue() As String
            Get
                Return ResourceManager.GetString("PlsCheckSPTCompanyContinue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please open SPT .....
        '''</summary>
        Friend Shared ReadOnly Property PlsOpenSPT() As String
            Get
                Return ResourceManager.GetString("PlsOpenSPT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please open the following SPT company: {0} and then advance to the next window..
        '''</summary>
        Friend Shared ReadOnly Property PlsOpenSPTCompany() As String
            Get
                Return ResourceManager.GetString("PlsOpenSPTCompany", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to preparing transactions....
        '''</summary>
        Friend Shared ReadOnly Property preparingTransactionsToSend() As String
            Get
                Return ResourceManager.GetString("preparingTransactionsToSend", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to reading invoices.....
        '''</summary>
        Friend Shared ReadOnly Property readingInvoicesStatus() As String
            Get
                Return ResourceManager.GetString("readingInvoicesStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading SI Templates from SPT .....
        '''</summary>
        Friend Shared ReadOnly Property readingSIsfromSPT() As String
            Get
                Return ResourceManager.GetString("readingSIsfromSPT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading SIs.....
        '''</summary>
        Friend Shared ReadOnly Property readingSIsstatus() As String
            Get
                Return ResourceManager.GetString("readingSIsstatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading SI .....
        '''</summary>
        Friend Shared ReadOnly Property readingSIstatus() As String
            Get
                Return ResourceManager.GetString("readingSIstatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading SOs from SPT .....
        '''</summary>
        Friend Shared ReadOnly Property readingSOsfromSPT() As String
            Get
                Return ResourceManager.GetString("readingSOsfromSPT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to reading SOs.....
        '''</summary>
        Friend Shared ReadOnly Property readingSOsstatus() As String
            Get
                Return ResourceManager.GetString("readingSOsstatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading SQs from SPT .....
        '''</summary>
        Friend Shared ReadOnly Property readingSQsfromSPT() As String
            Get
                Return ResourceManager.GetString("readingSQsfromSPT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to reading SQs.....
        '''</summary>
        Friend Shared ReadOnly Property readingSQsstatus() As String
            Get
                Return ResourceManager.GetString("readingSQsstatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SBM Account name is more than 15 characters..
        '''</summary>
        Friend Shared ReadOnly Property sbmAccountNameTooLong() As String
            Get
                Return ResourceManager.GetString("sbmAccountNameTooLong", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Expense account assigned to selected vendor is missing..
        '''</summary>
        Friend Shared ReadOnly Property SBMVendorExpenseAccountMissing() As String
            Get
                Return ResourceManager.GetString("SBMVendorExpenseAccountMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please select an Account row first..
        '''</summary>
        Friend Shared ReadOnly Property selectAccountRowFirst() As String
            Get
                Return ResourceManager.GetString("selectAccountRowFirst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select SPT directory for import..
        '''</summary>
        Friend Shared ReadOnly Property selectBrowseDirectory() As String
            Get
                Return ResourceManager.GetString("selectBrowseDirectory", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please select an Item row first..
        '''</summary>
        Friend Shared ReadOnly Property selectItemRowFirst() As String
            Get
                Return ResourceManager.GetString("selectItemRowFirst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please select a Sales Order row first..
        '''</summary>
        Friend Shared ReadOnly Property selectSORowfirst() As String
            Get
                Return ResourceManager.GetString("selectSORowfirst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please select a Vendor row first..
        '''</summary>
        Friend Shared ReadOnly Property selectVendorRowFirst() As String
            Get
                Return ResourceManager.GetString("selectVendorRowFirst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} not allowed as SBM serial FROM number. Please modify item master details..
        '''</summary>
        Friend Shared ReadOnly Property sltLotsNotAllowed() As String
            Get
                Return ResourceManager.GetString("sltLotsNotAllowed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SLTs can only be mapped to a non-serialized SPT Pro item.
        '''</summary>
        Friend Shared ReadOnly Property SLTMaptononSLTsPTitem() As String
            Get
                Return ResourceManager.GetString("SLTMaptononSLTsPTitem", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SBM Serial Number exceeds 29 characters limit. Please change SBM Serial Number..
        '''</summary>
        Friend Shared ReadOnly Property sltMustBeLessThanThirty() As String
            Get
                Return ResourceManager.GetString("sltMustBeLessThanThirty", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to For Master Item {0} there are no serial numbers chosen in the SB  item master. You need to enter SerialNumbersLots in SenseBiz before proceeding..
        '''</summary>
        Friend Shared ReadOnly Property sltNeedSerialNumbersForTransfer() As String
            Get
                Return ResourceManager.GetString("sltNeedSerialNumbersForTransfer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Quantity must be a whole number..
        '''</summary>
        Friend Shared ReadOnly Property sltQuantityMustBeWholeNumber() As String
            Get
                Return ResourceManager.GetString("sltQuantityMustBeWholeNumber", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Quantity - Serial Number mismatch. Quantity {0} must make comma separated list of serial numbers..
        '''</summary>
        Friend Shared ReadOnly Property sltQuantitySerialNumMismatch() As String
            Get
                Return ResourceManager.GetString("sltQuantitySerialNumMismatch", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SPT Pro item not set up for serial numbers..
        '''</summary>
        Friend Shared ReadOnly Property sltSerialforNonSerialItem() As String
            Get
                Return ResourceManager.GetString("sltSerialforNonSerialItem", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Row for SO number {0} is already processed..
        '''</summary>
        Friend Shared ReadOnly Property soAlreadyProcessed() As String
            Get
                Return ResourceManager.GetString("soAlreadyProcessed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sales Order {0} created..
        '''</summary>
        Friend Shared ReadOnly Property SOCreated() As String
            Get
                Return ResourceManager.GetString("SOCreated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sales order number {0} exists in SB as Work Order number {1} and cannot be transferred. Please enter another Sales Order number..
        '''</summary>
        Friend Shared ReadOnly Property SOinUseEnterSONumber() As String
            Get
                Return ResourceManager.GetString("SOinUseEnterSONumber", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sales Order Number is a required field. Please enter a Sales Order number..
        '''</summary>
        Friend Shared ReadOnly Property soNumberRequired() As String
            Get
                Return ResourceManager.GetString("soNumberRequired", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error occurred in Sage 50 US: Could not create G/L account {0} ..
        '''</summary>
        Friend Shared ReadOnly Property sptAnErrorOccurredCreatingGLAccount() As String
            Get
                Return ResourceManager.GetString("sptAnErrorOccurredCreatingGLAccount", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error occurred updating Sage 50 US. Could not create item {0}..
        '''</summary>
        Friend Shared ReadOnly Property sptAnErrorOccurredCreatingItem() As String
            Get
                Return ResourceManager.GetString("sptAnErrorOccurredCreatingItem", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Open SPT to {0} Company and come back to this screen to try import transfer again..
        '''</summary>
        Friend Shared ReadOnly Property SPTcompanyChange() As String
            Get
                Return ResourceManager.GetString("SPTcompanyChange", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SPT G/L account {0} does not exist in SB..
        '''</summary>
        Friend Shared ReadOnly Property sptErrGLAccount() As String
            Get
                Return ResourceManager.GetString("sptErrGLAccount", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SPT Error:.
        '''</summary>
        Friend Shared ReadOnly Property sptErrorPrefix() As String
            Get
                Return ResourceManager.GetString("sptErrorPrefix", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SPT Error: exception adding {0} to SB. {1}. Press F1 to access the Support Web Page.
        '''</summary>
        Friend Shared ReadOnly Property sptErrPrefix() As String
            Get
                Return ResourceManager.GetString("sptErrPrefix", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Accessing SPT for Accounting Methods.
        '''</summary>
        Friend Shared ReadOnly Property sPTForTechSupport() As String
            Get
                Return ResourceManager.GetString("sPTForTechSupport", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item {0} already exists as {1}..
        '''</summary>
        Friend Shared ReadOnly Property sptItemAlreadyExists() As String
            Get
                Return ResourceManager.GetString("sptItemAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to no longer exists in SenseBiz..
        '''</summary>
        Friend Shared ReadOnly Property sptItemNotFound() As String
            Get
                Return ResourceManager.GetString("sptItemNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to no longer exists in SenseBiz. You can export this item again to SenseBiz Via the export button below..
        '''</summary>
        Friend Shared ReadOnly Property sptItemNotFound2() As String
            Get
                Return ResourceManager.GetString("sptItemNotFound2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SLTs can only be mapped to a Serial/Lot SPT Pro item..
        '''</summary>
        Friend Shared ReadOnly Property SPTMaptoSLTitem() As String
            Get
                Return ResourceManager.GetString("SPTMaptoSLTitem", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SB Item {0} cost {1} is negative. This item will not be transferred..
        '''</summary>
        Friend Shared ReadOnly Property sptNegativeItemCost() As String
            Get
                Return ResourceManager.GetString("sptNegativeItemCost", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SPT not logged in.
        '''</summary>
        Friend Shared ReadOnly Property SPTnoLogin() As String
            Get
                Return ResourceManager.GetString("SPTnoLogin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to One or more element of SPT Interface could not be found. Please contact Technical Support.
        '''</summary>
        Friend Shared ReadOnly Property SPTnotFound() As String
            Get
                Return ResourceManager.GetString("SPTnotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating.
        '''</summary>
        Friend Shared ReadOnly Property SPTProcessSalesOrders_updating() As String
            Get
                Return ResourceManager.GetString("SPTProcessSalesOrders.updating", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Waiting SPT.
        '''</summary>
        Friend Shared ReadOnly Property SPTProcessSalesOrders_WaitingSPT() As String
            Get
                Return ResourceManager.GetString("SPTProcessSalesOrders.WaitingSPT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Template name entered. Please enter a valid template name..
        '''</summary>
        Friend Shared ReadOnly Property sptTemplateBlank() As String
            Get
                Return ResourceManager.GetString("sptTemplateBlank", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SPT Pro Template selected is non-serial. Please go back to SPTpro  to add serial numbers to template setup details..
        '''</summary>
        Friend Shared ReadOnly Property sptTemplateNonStock() As String
            Get
                Return ResourceManager.GetString("sptTemplateNonStock", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SLTs can only be imported to a SPT Pro item. Please update SB item..
        '''</summary>
        Friend Shared ReadOnly Property sptTemplateSerialnoSLT() As String
            Get
                Return ResourceManager.GetString("sptTemplateSerialnoSLT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unable to transfer this Sales Order because there is no Detail to transfer..
        '''</summary>
        Friend Shared ReadOnly Property sptTransferListEmpty() As String
            Get
                Return ResourceManager.GetString("sptTransferListEmpty", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unsupported Show consolidated option..
        '''</summary>
        Friend Shared ReadOnly Property sptUnsupportedLevel() As String
            Get
                Return ResourceManager.GetString("sptUnsupportedLevel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Post Credit Card Invoices to Accounts Payable / or to Net Pay Related Accruals.
        '''</summary>
        Friend Shared ReadOnly Property status_Commit() As String
            Get
                Return ResourceManager.GetString("status.Commit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processing ....
        '''</summary>
        Friend Shared ReadOnly Property status_processing() As String
            Get
                Return ResourceManager.GetString("status.processing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Delete Loaded and Committed Pay Rates for Date Range.
        '''</summary>
        Friend Shared ReadOnly Property status_Rollback() As String
            Get
                Return ResourceManager.GetString("status.Rollback", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SPT Pro Template does not contain {0}.
        '''</summary>
        Friend Shared ReadOnly Property templateItemNotFound() As String
            Get
                Return ResourceManager.GetString("templateItemNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must assign an SPT Pro Template for this department item. Please enter a valid template in the Item Template field or create one in SPT Pro and then come back to this screen and try again..
        '''</summary>
        Friend Shared ReadOnly Property templateNotFound() As String
            Get
                Return ResourceManager.GetString("templateNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to An error occurred while transferring this Sales Order because {0}.
        '''</summary>
        Friend Shared ReadOnly Property thisErrorOccurredTransferringToSales() As String
            Get
                Return ResourceManager.GetString("thisErrorOccurredTransferringToSales", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Transactions account {0} does not exist in SPT Interface..
        '''</summary>
        Friend Shared ReadOnly Property transAccountMissing() As String
            Get
                Return ResourceManager.GetString("transAccountMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating transactions... and will be ready for inspection when finished.
        '''</summary>
        Friend Shared ReadOnly Property updatingTransactions() As String
            Get
                Return ResourceManager.GetString("updatingTransactions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vendor Import to SPT Success.
        '''</summary>
        Friend Shared ReadOnly Property vendorImportSuccess() As String
            Get
                Return ResourceManager.GetString("vendorImportSuccess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All vendors are present in SPT Vendor database..
        '''</summary>
        Friend Shared ReadOnly Property vendorsAllExist() As String
            Get
                Return ResourceManager.GetString("vendorsAllExist", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Waiting on Sage 50 US; status to update items.
        '''</summary>
        Friend Shared ReadOnly Property WaitingonPeachtreeImportStatus() As String
            Get
                Return ResourceManager.GetString("WaitingonPeachtreeImportStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} is later than your desired date after {1}.
        '''</summary>
        Friend Shared ReadOnly Property warnPastSessionDateAfter() As String
            Get
                Return ResourceManager.GetString("warnPastSessionDateAfter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to ${0} is earlier than your desired deposit date before {1}.
        '''</summary>
        Friend Shared ReadOnly Property warnPastSessionDateBefore() As String
            Get
                Return ResourceManager.GetString("warnPastSessionDateBefore", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property warnPastSessionDateNone() As String
            Get
                Return ResourceManager.GetString("warnPastSessionDateNone", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A valid Phone number is required for Simply Billing users..
        '''</summary>
        Friend Shared ReadOnly Property warnPhoneMask() As String
            Get
                Return ResourceManager.GetString("warnPhoneMask", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Wrong SBM account type.
        '''</summary>
        Friend Shared ReadOnly Property wrongAccountType() As String
            Get
                Return ResourceManager.GetString("wrongAccountType", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
