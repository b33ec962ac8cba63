Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class SBAResENG
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CalmeRia.SBAResENG", GetType(SBAResENG).Assembly)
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
        '''  Looks up a localized string similar to &lt;SBM&gt; &lt;color:red&gt;There is already a different (non-stock) account with the same AccountNo &lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property accountAlreadyExists() As String
            Get
                Return ResourceManager.GetString("accountAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt; &lt;color:red&gt;AccountNo is required. Click Export to create the account. &lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property accountMissing() As String
            Get
                Return ResourceManager.GetString("accountMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not found in Sage Intacct.
        '''</summary>
        Friend Shared ReadOnly Property accountNotFound() As String
            Get
                Return ResourceManager.GetString("accountNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account Type cannot be empty..
        '''</summary>
        Friend Shared ReadOnly Property accountTypeInvalid() As String
            Get
                Return ResourceManager.GetString("accountTypeInvalid", resourceCulture)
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
        '''  Looks up a localized string similar to You don&apos;t have the backorder quantities at hand. Do you want to fetch them from SBA?.
        '''</summary>
        Friend Shared ReadOnly Property askFetchSalesOrders() As String
            Get
                Return ResourceManager.GetString("askFetchSalesOrders", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Checking if enough .... (row {0}) {1}{2}.
        '''</summary>
        Friend Shared ReadOnly Property checkingNeededQuantities() As String
            Get
                Return ResourceManager.GetString("checkingNeededQuantities", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Account No..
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
        '''  Looks up a localized string similar to Type..
        '''</summary>
        Friend Shared ReadOnly Property colCaption_AccountType() As String
            Get
                Return ResourceManager.GetString("colCaption.AccountType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to As Assembly.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_AsAssembly() As String
            Get
                Return ResourceManager.GetString("colCaption.AsAssembly", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Lead (Copy From).
        '''</summary>
        Friend Shared ReadOnly Property colCaption_assyLead() As String
            Get
                Return ResourceManager.GetString("colCaption.assyLead", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Back Order.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_BackOrder() As String
            Get
                Return ResourceManager.GetString("colCaption.BackOrder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Description.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_Description() As String
            Get
                Return ResourceManager.GetString("colCaption.Description", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Group.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_Group() As String
            Get
                Return ResourceManager.GetString("colCaption.Group", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Issue.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_Issue() As String
            Get
                Return ResourceManager.GetString("colCaption.Issue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item Name/Number.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_ItemDescr() As String
            Get
                Return ResourceManager.GetString("colCaption.ItemDescr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to OnHand.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_onHand() As String
            Get
                Return ResourceManager.GetString("colCaption.onHand", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Purchase Price.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_PurchasePrice() As String
            Get
                Return ResourceManager.GetString("colCaption.PurchasePrice", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Order No/Line.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SalesOrderRef() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesOrderRef", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SBMItem() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMItem", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to MO No (Docket No)..
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SBMMO() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMMO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Description.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SBMMODescr() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMMODescr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to WO No..
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SBMWO() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMWO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Description.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SBMWODescr() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMWODescr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Line.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_SBMWOLine() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMWOLine", resourceCulture)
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
        '''  Looks up a localized string similar to Type.
        '''</summary>
        Friend Shared ReadOnly Property colCaption_Type() As String
            Get
                Return ResourceManager.GetString("colCaption.Type", resourceCulture)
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
        '''  Looks up a localized string similar to SAGE BUSINESS2000 Company file (.sbatgz or .sbawdf)|*.sbatgz;*.sbawdf|SAGE BUSINESS2000 Xml Company file (.sbaxmlgz or .sbaxml)|*.sbaxmlgz;*.sba [rest of string was truncated].
        '''</summary>
        Friend Shared ReadOnly Property companyFileFilter() As String
            Get
                Return ResourceManager.GetString("companyFileFilter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;Name of Company file has not been specified..
        '''</summary>
        Friend Shared ReadOnly Property companyFileNameNotSpecified() As String
            Get
                Return ResourceManager.GetString("companyFileNameNotSpecified", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Company Name:.
        '''</summary>
        Friend Shared ReadOnly Property companyNameLabel() As String
            Get
                Return ResourceManager.GetString("companyNameLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;&lt;color:blue&gt;Serial and/or lot information is present in SBA. Reporting this information requires that our customer become our Partner. When this is arranged, we can add the information to Intacct sales orders instead of creating notes (as at present). Click Export to show the notes you would create., and either click Export to create the notes (if you want the contents to go to Intacc [rest of string was truncated].
        '''</summary>
        Friend Shared ReadOnly Property confirmAddSLTInfoToSO() As String
            Get
                Return ResourceManager.GetString("confirmAddSLTInfoToSO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do you want to return the item(s) from Sales?.
        '''</summary>
        Friend Shared ReadOnly Property confirmReturnFromSO() As String
            Get
                Return ResourceManager.GetString("confirmReturnFromSO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Confirm Transfer.
        '''</summary>
        Friend Shared ReadOnly Property ConfirmTransfer() As String
            Get
                Return ResourceManager.GetString("ConfirmTransfer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do you want to transfer the item(s) to Sales?.
        '''</summary>
        Friend Shared ReadOnly Property confirmTransferToSO() As String
            Get
                Return ResourceManager.GetString("confirmTransferToSO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do not consilidate.
        '''</summary>
        Friend Shared ReadOnly Property consolidation0() As String
            Get
                Return ResourceManager.GetString("consolidation0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Same Item and Job.
        '''</summary>
        Friend Shared ReadOnly Property consolidation1() As String
            Get
                Return ResourceManager.GetString("consolidation1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item or account per Job.
        '''</summary>
        Friend Shared ReadOnly Property consolidation2() As String
            Get
                Return ResourceManager.GetString("consolidation2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item or account per Location.
        '''</summary>
        Friend Shared ReadOnly Property consolidation3() As String
            Get
                Return ResourceManager.GetString("consolidation3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Creating Bills for Transfer..
        '''</summary>
        Friend Shared ReadOnly Property creatingBillForTransfer() As String
            Get
                Return ResourceManager.GetString("creatingBillForTransfer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Creating Job Classes.
        '''</summary>
        Friend Shared ReadOnly Property creatingJobClasses() As String
            Get
                Return ResourceManager.GetString("creatingJobClasses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Creating vendors for PO lines without vendor defined.
        '''</summary>
        Friend Shared ReadOnly Property creatingPOVendors() As String
            Get
                Return ResourceManager.GetString("creatingPOVendors", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error occured while adding account {0}. {1}.
        '''</summary>
        Friend Shared ReadOnly Property errorAddingAccount() As String
            Get
                Return ResourceManager.GetString("errorAddingAccount", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error Retrieving ChartOfAccounts table for creating SBA Accounts. {0}.
        '''</summary>
        Friend Shared ReadOnly Property errorRetrievingChartOfAccountsTable() As String
            Get
                Return ResourceManager.GetString("errorRetrievingChartOfAccountsTable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error detected. Do you want to continue?.
        '''</summary>
        Friend Shared ReadOnly Property exportErrorAskContinue() As String
            Get
                Return ResourceManager.GetString("exportErrorAskContinue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to exporting &lt;{0}&gt; ....
        '''</summary>
        Friend Shared ReadOnly Property exportingStatus() As String
            Get
                Return ResourceManager.GetString("exportingStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sage BusinessAccounting.
        '''</summary>
        Friend Shared ReadOnly Property interfaceDisplayName() As String
            Get
                Return ResourceManager.GetString("interfaceDisplayName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;&lt;color:red&gt;Job must be non-actual Job&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property invalidJob() As String
            Get
                Return ResourceManager.GetString("invalidJob", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to (Default Location).
        '''</summary>
        Friend Shared ReadOnly Property invalidLocation() As String
            Get
                Return ResourceManager.GetString("invalidLocation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This product does not support the version of SBA that the selected file was created in..
        '''</summary>
        Friend Shared ReadOnly Property invalidSBAVersion() As String
            Get
                Return ResourceManager.GetString("invalidSBAVersion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt; &lt;color:red&gt;There is already an Item with the same Name/No&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property itemAlreadyExists() As String
            Get
                Return ResourceManager.GetString("itemAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Items:.
        '''</summary>
        Friend Shared ReadOnly Property itemImportSuccess() As String
            Get
                Return ResourceManager.GetString("itemImportSuccess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Name of Item must be 1-80 characters long..
        '''</summary>
        Friend Shared ReadOnly Property itemNameTooLong() As String
            Get
                Return ResourceManager.GetString("itemNameTooLong", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item Name too long (1-80 characters). Skipping..
        '''</summary>
        Friend Shared ReadOnly Property itemNameTooLongSkip() As String
            Get
                Return ResourceManager.GetString("itemNameTooLongSkip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 
        '''Lot #{0}
        '''Qty={1}{2}
        '''.
        '''</summary>
        Friend Shared ReadOnly Property LotTrackInfoLine() As String
            Get
                Return ResourceManager.GetString("LotTrackInfoLine", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Lot information for {0}:.
        '''</summary>
        Friend Shared ReadOnly Property LotTrackInfoPrefix() As String
            Get
                Return ResourceManager.GetString("LotTrackInfoPrefix", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to None of the Sales Transaction types are set to be included in MRP forecasts..
        '''</summary>
        Friend Shared ReadOnly Property MIAddSOtoForecast_NoIncludedSalesTxnTypes() As String
            Get
                Return ResourceManager.GetString("MIAddSOtoForecast.NoIncludedSalesTxnTypes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Transfer Item not found..
        '''</summary>
        Friend Shared ReadOnly Property MIQBSOFinder_transferItemNotFound() As String
            Get
                Return ResourceManager.GetString("MIQBSOFinder.transferItemNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;&lt;color:red&gt;Can&apos;t link to this Work Order; Job must enable Automatic Work Order Incrementation.&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property needsAutoWOInc() As String
            Get
                Return ResourceManager.GetString("needsAutoWOInc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click any row for which you want to process a transfer/return, then click OK. To cancel, click Cancel or the X in upper right..
        '''</summary>
        Friend Shared ReadOnly Property needsDetailRowSelection() As String
            Get
                Return ResourceManager.GetString("needsDetailRowSelection", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click any row for which you want to process a transfer/return, then click OK. To cancel, click Cancel or the X in upper right.
        '''NOTE: It would not be highly unusual to do a refresh after selecting a Sales Order, to ensure that you have the latest backorder data..
        '''</summary>
        Friend Shared ReadOnly Property needsHeaderRowSelection() As String
            Get
                Return ResourceManager.GetString("needsHeaderRowSelection", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Order from Sales Order {0}-{1}.
        '''</summary>
        Friend Shared ReadOnly Property newLinkedWODescr() As String
            Get
                Return ResourceManager.GetString("newLinkedWODescr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;There is no Lot/Serial info for the &lt;SO No&gt; sales order..
        '''</summary>
        Friend Shared ReadOnly Property noSLTInfoForSalesOrder() As String
            Get
                Return ResourceManager.GetString("noSLTInfoForSalesOrder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Can&apos;t transfer in Back Orders for the selected item(s).
        '''Can&apos;t return the selected items when you haven&apos;t made a transfer.
        '''Click OK to close.
        '''.
        '''</summary>
        Friend Shared ReadOnly Property noTransferNoBackorders() As String
            Get
                Return ResourceManager.GetString("noTransferNoBackorders", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to One or more SO lines&apos; Item Type is not inventory Item, or the Total Ordered Quantity column has a value of zero.
        '''There are no details that can be transferred, nor returned for the selected Sales Order..
        '''</summary>
        Friend Shared ReadOnly Property noUsefulSODetails() As String
            Get
                Return ResourceManager.GetString("noUsefulSODetails", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to - Done.
        '''</summary>
        Friend Shared ReadOnly Property PostCompleted() As String
            Get
                Return ResourceManager.GetString("PostCompleted", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Preparing {0} Transaction to send ... .
        '''</summary>
        Friend Shared ReadOnly Property preparingTransactionsToSend() As String
            Get
                Return ResourceManager.GetString("preparingTransactionsToSend", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Selected Sales Orders processed successfully..
        '''</summary>
        Friend Shared ReadOnly Property processedSOsSuccessfully() As String
            Get
                Return ResourceManager.GetString("processedSOsSuccessfully", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading Invoices Status, Since {0}.
        '''</summary>
        Friend Shared ReadOnly Property readingInvoicesStatus() As String
            Get
                Return ResourceManager.GetString("readingInvoicesStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading Quote Status, Since {0}.
        '''</summary>
        Friend Shared ReadOnly Property readingQuoteStatus() As String
            Get
                Return ResourceManager.GetString("readingQuoteStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading Sales Invoices status, Since {0}.
        '''</summary>
        Friend Shared ReadOnly Property readingSIStatus() As String
            Get
                Return ResourceManager.GetString("readingSIStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading Sales Orders Status, Since {0}.
        '''</summary>
        Friend Shared ReadOnly Property readingSOsstatus() As String
            Get
                Return ResourceManager.GetString("readingSOsstatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item(s) Returned from {0}-{1} ok.
        '''</summary>
        Friend Shared ReadOnly Property returnPerSo() As String
            Get
                Return ResourceManager.GetString("returnPerSo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sales Order not found in SBA.
        '''</summary>
        Friend Shared ReadOnly Property salesOrderNotFound() As String
            Get
                Return ResourceManager.GetString("salesOrderNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt; &lt;color:red&gt;SBA ERROR{0}: &lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property sbaErrorPrefix() As String
            Get
                Return ResourceManager.GetString("sbaErrorPrefix", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SBA ERROR: .
        '''</summary>
        Friend Shared ReadOnly Property sbaErrPrefix() As String
            Get
                Return ResourceManager.GetString("sbaErrPrefix", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} is already in SBA. Skipping..
        '''</summary>
        Friend Shared ReadOnly Property sbaItemAlreadyExists() As String
            Get
                Return ResourceManager.GetString("sbaItemAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Header Item {0} not found in SBA.
        '''Skipping invoice item of {1}.
        '''.
        '''</summary>
        Friend Shared ReadOnly Property sbaItemNotFound() As String
            Get
                Return ResourceManager.GetString("sbaItemNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} item not found in SBA.
        '''Skipping..
        '''</summary>
        Friend Shared ReadOnly Property sbaItemNotFound2() As String
            Get
                Return ResourceManager.GetString("sbaItemNotFound2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SBA not found in the specified location..
        '''</summary>
        Friend Shared ReadOnly Property SBAnotFound() As String
            Get
                Return ResourceManager.GetString("SBAnotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No items to transfer to Sales Order..
        '''</summary>
        Friend Shared ReadOnly Property sbaTransferListEmpty() As String
            Get
                Return ResourceManager.GetString("sbaTransferListEmpty", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Level may be 1-4..
        '''</summary>
        Friend Shared ReadOnly Property sbaUnsupportedLevel() As String
            Get
                Return ResourceManager.GetString("sbaUnsupportedLevel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;&lt;color:red&gt;No Account first.&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property selectAccountRowFirst() As String
            Get
                Return ResourceManager.GetString("selectAccountRowFirst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;&lt;color:red&gt;No Item first.&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property selectItemRowFirst() As String
            Get
                Return ResourceManager.GetString("selectItemRowFirst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select the top-level directory for .sbalgz files (from unzipped atg file). NOTE: If you select a subdirectory, you will have to select a lower level.
        '''</summary>
        Friend Shared ReadOnly Property selectSBADirectoryTitle() As String
            Get
                Return ResourceManager.GetString("selectSBADirectoryTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;&lt;color:red&gt;No Sales Order first.&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property selectSORowfirst() As String
            Get
                Return ResourceManager.GetString("selectSORowfirst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 
        '''Serial #{0}
        '''.
        '''</summary>
        Friend Shared ReadOnly Property SerialTrackInfoLine() As String
            Get
                Return ResourceManager.GetString("SerialTrackInfoLine", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Serial Information for {0}:.
        '''</summary>
        Friend Shared ReadOnly Property SerialTrackInfoPrefix() As String
            Get
                Return ResourceManager.GetString("SerialTrackInfoPrefix", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 
        '''Qty={0}.
        '''</summary>
        Friend Shared ReadOnly Property SLTInfoLineQty() As String
            Get
                Return ResourceManager.GetString("SLTInfoLineQty", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This Sales Order is already processed. Still continue?.
        '''</summary>
        Friend Shared ReadOnly Property soAlreadyProcessed() As String
            Get
                Return ResourceManager.GetString("soAlreadyProcessed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Committing Changes.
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
        '''  Looks up a localized string similar to Rolling Back Changes.
        '''</summary>
        Friend Shared ReadOnly Property status_Rollback() As String
            Get
                Return ResourceManager.GetString("status.Rollback", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Checking Return/Transfer of {0}-{1}{2} ....
        '''</summary>
        Friend Shared ReadOnly Property status_TransferringToSales() As String
            Get
                Return ResourceManager.GetString("status.TransferringToSales", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item not found in SBA.
        '''Skipping item(s) of {0}.
        '''.
        '''</summary>
        Friend Shared ReadOnly Property templateItemNotFound() As String
            Get
                Return ResourceManager.GetString("templateItemNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Template not found in SBA.
        '''Skipping invoice of {0}.
        '''.
        '''</summary>
        Friend Shared ReadOnly Property templateNotFound() As String
            Get
                Return ResourceManager.GetString("templateNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;&lt;color:red&gt;Transaction Account is missing&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property transAccountMissing() As String
            Get
                Return ResourceManager.GetString("transAccountMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item/Account(s) Transferred to {0}-{1} ok.
        '''.
        '''</summary>
        Friend Shared ReadOnly Property transferPerSo() As String
            Get
                Return ResourceManager.GetString("transferPerSo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating SBA Vendor&apos;s Bill Lot/Serial Tracking Info ....
        '''</summary>
        Friend Shared ReadOnly Property updatingBillSLTInfo() As String
            Get
                Return ResourceManager.GetString("updatingBillSLTInfo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating Sales Order.
        '''</summary>
        Friend Shared ReadOnly Property updatingSO() As String
            Get
                Return ResourceManager.GetString("updatingSO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating Transaction(s) ....
        '''</summary>
        Friend Shared ReadOnly Property updatingTransactions() As String
            Get
                Return ResourceManager.GetString("updatingTransactions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating SBA Vendor&apos;s Credit Lot/Serial Tracking Info ....
        '''</summary>
        Friend Shared ReadOnly Property updatingVendorCreditSLTInfo() As String
            Get
                Return ResourceManager.GetString("updatingVendorCreditSLTInfo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt; &lt;color:red&gt;There is already an identical Vendor Id/Name&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property vendorAlreadyExists() As String
            Get
                Return ResourceManager.GetString("vendorAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Vendors:.
        '''</summary>
        Friend Shared ReadOnly Property vendorImportSuccess() As String
            Get
                Return ResourceManager.GetString("vendorImportSuccess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All of the needed Vendors already exist. {0}.
        '''</summary>
        Friend Shared ReadOnly Property vendorsAllExist() As String
            Get
                Return ResourceManager.GetString("vendorsAllExist", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;&lt;color:red&gt;No Sales Order selected.&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property warnNoSOSelected() As String
            Get
                Return ResourceManager.GetString("warnNoSOSelected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt; &lt;color:red&gt;Phone number is suspect: Is it valid international format?&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property warnPhoneMask() As String
            Get
                Return ResourceManager.GetString("warnPhoneMask", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;&lt;color:red&gt;No Item linked to selected MO.&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property warnSOAlreadyLinkedToMO() As String
            Get
                Return ResourceManager.GetString("warnSOAlreadyLinkedToMO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;SBM&gt;&lt;color:red&gt;No Item linked to selected WO.&lt;/color&gt;.
        '''</summary>
        Friend Shared ReadOnly Property warnSOAlreadyLinkedToWO() As String
            Get
                Return ResourceManager.GetString("warnSOAlreadyLinkedToWO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Warning: SO quantity {0}, less than MO quantity {1}.
        '''</summary>
        Friend Shared ReadOnly Property warnSOQtyLessThanMOQty() As String
            Get
                Return ResourceManager.GetString("warnSOQtyLessThanMOQty", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Warning: SO quantity {0}, less than WO quantity {1}.
        '''</summary>
        Friend Shared ReadOnly Property warnSOQtyLessThanWOQty() As String
            Get
                Return ResourceManager.GetString("warnSOQtyLessThanWOQty", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No or wrong type of Account selected.
        '''An Income (not Income Other) or Asset account is needed for an Item&apos;s SaleAccount.
        '''.
        '''</summary>
        Friend Shared ReadOnly Property wrongAccountType() As String
            Get
                Return ResourceManager.GetString("wrongAccountType", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
