Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class ResENG
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CalmeRia.ResENG", GetType(ResENG).Assembly)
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
        
        Friend Shared ReadOnly Property accountAlreadyExists() As String
            Get
                Return ResourceManager.GetString("accountAlreadyExists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property accountImportSuccess() As String
            Get
                Return ResourceManager.GetString("accountImportSuccess", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property actionAbortedByUser() As String
            Get
                Return ResourceManager.GetString("actionAbortedByUser", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property allLocs() As String
            Get
                Return ResourceManager.GetString("allLocs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property askAlwaysContinueImport() As String
            Get
                Return ResourceManager.GetString("askAlwaysContinueImport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property askContinue() As String
            Get
                Return ResourceManager.GetString("askContinue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property askTransCompReport() As String
            Get
                Return ResourceManager.GetString("askTransCompReport", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property checkingNeededQuantities() As String
            Get
                Return ResourceManager.GetString("checkingNeededQuantities", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_AccountNo() As String
            Get
                Return ResourceManager.GetString("colCaption.AccountNo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_AccountSet() As String
            Get
                Return ResourceManager.GetString("colCaption.AccountSet", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_AccountType() As String
            Get
                Return ResourceManager.GetString("colCaption.AccountType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_asAssembly() As String
            Get
                Return ResourceManager.GetString("colCaption.asAssembly", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_assyLead() As String
            Get
                Return ResourceManager.GetString("colCaption.assyLead", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_descr() As String
            Get
                Return ResourceManager.GetString("colCaption.descr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_fullName() As String
            Get
                Return ResourceManager.GetString("colCaption.fullName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_Issue() As String
            Get
                Return ResourceManager.GetString("colCaption.Issue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_ItemDescr() As String
            Get
                Return ResourceManager.GetString("colCaption.ItemDescr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_onHand() As String
            Get
                Return ResourceManager.GetString("colCaption.onHand", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_PurchasePrice() As String
            Get
                Return ResourceManager.GetString("colCaption.PurchasePrice", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SalesItem() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesItem", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SalesItemDesc() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesItemDesc", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SalesLoc() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesLoc", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SalesLocId() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesLocId", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SalesLocName() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesLocName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SalesOrderRef() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesOrderRef", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SalesQOnSO() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesQOnSO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SalesQStk() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesQStk", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SBMItem() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMItem", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SBMMO() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMMO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SBMMODescr() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMMODescr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SBMWO() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMWO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SBMWODescr() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMWODescr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_SBMWOLine() As String
            Get
                Return ResourceManager.GetString("colCaption.SBMWOLine", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_stockUOfM() As String
            Get
                Return ResourceManager.GetString("colCaption.stockUOfM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_track() As String
            Get
                Return ResourceManager.GetString("colCaption.track", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property colCaption_TxnType() As String
            Get
                Return ResourceManager.GetString("colCaption.TxnType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property confirmReturnFromSO() As String
            Get
                Return ResourceManager.GetString("confirmReturnFromSO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property confirmReturnSelectedFromSO() As String
            Get
                Return ResourceManager.GetString("confirmReturnSelectedFromSO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ConfirmTransfer() As String
            Get
                Return ResourceManager.GetString("ConfirmTransfer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property confirmTransferSelectedToSO() As String
            Get
                Return ResourceManager.GetString("confirmTransferSelectedToSO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property confirmTransferToSO() As String
            Get
                Return ResourceManager.GetString("confirmTransferToSO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property confirmUpdateCCDFromAccting() As String
            Get
                Return ResourceManager.GetString("confirmUpdateCCDFromAccting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property confirmUpdateTaxesFromAccting() As String
            Get
                Return ResourceManager.GetString("confirmUpdateTaxesFromAccting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property err_SelectLinesFromOneSO() As String
            Get
                Return ResourceManager.GetString("err.SelectLinesFromOneSO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errorRetrievingChartOfAccountsTable() As String
            Get
                Return ResourceManager.GetString("errorRetrievingChartOfAccountsTable", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property importItemNameBadChar() As String
            Get
                Return ResourceManager.GetString("importItemNameBadChar", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property invalidItemName() As String
            Get
                Return ResourceManager.GetString("invalidItemName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property invalidItemNameBadChar() As String
            Get
                Return ResourceManager.GetString("invalidItemNameBadChar", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property invalidJob() As String
            Get
                Return ResourceManager.GetString("invalidJob", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property invalidLocation() As String
            Get
                Return ResourceManager.GetString("invalidLocation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property invoiceNumLabel() As String
            Get
                Return ResourceManager.GetString("invoiceNumLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property itemAlreadyExists() As String
            Get
                Return ResourceManager.GetString("itemAlreadyExists", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property itemAndBOMImportSuccess() As String
            Get
                Return ResourceManager.GetString("itemAndBOMImportSuccess", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property itemImportSuccess() As String
            Get
                Return ResourceManager.GetString("itemImportSuccess", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property itemNameTooLong() As String
            Get
                Return ResourceManager.GetString("itemNameTooLong", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property itemNameTooLongSkip() As String
            Get
                Return ResourceManager.GetString("itemNameTooLongSkip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property mappedLocation() As String
            Get
                Return ResourceManager.GetString("mappedLocation", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MIConnectStatus_defaultStatusText() As String
            Get
                Return ResourceManager.GetString("MIConnectStatus.defaultStatusText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MIConnectStatus_title() As String
            Get
                Return ResourceManager.GetString("MIConnectStatus.title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MIExportItems_completion() As String
            Get
                Return ResourceManager.GetString("MIExportItems.completion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MIProcessSalesOrders_name() As String
            Get
                Return ResourceManager.GetString("MIProcessSalesOrders.name", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MISOFinder_transferItemNotFound() As String
            Get
                Return ResourceManager.GetString("MISOFinder.transferItemNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property needsAutoWOInc() As String
            Get
                Return ResourceManager.GetString("needsAutoWOInc", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property needsDetailRowSelection() As String
            Get
                Return ResourceManager.GetString("needsDetailRowSelection", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property needsHeaderRowSelection() As String
            Get
                Return ResourceManager.GetString("needsHeaderRowSelection", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property newLinkedWODescr() As String
            Get
                Return ResourceManager.GetString("newLinkedWODescr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property noUsefulSODetails() As String
            Get
                Return ResourceManager.GetString("noUsefulSODetails", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PostCompleted() As String
            Get
                Return ResourceManager.GetString("PostCompleted", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property processedSOsSuccessfully() As String
            Get
                Return ResourceManager.GetString("processedSOsSuccessfully", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property readingSOsstatus() As String
            Get
                Return ResourceManager.GetString("readingSOsstatus", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property returnPerSo() As String
            Get
                Return ResourceManager.GetString("returnPerSo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property selectCustomerRowFirst() As String
            Get
                Return ResourceManager.GetString("selectCustomerRowFirst", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property selectItemRowFirst() As String
            Get
                Return ResourceManager.GetString("selectItemRowFirst", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property selectSORowfirst() As String
            Get
                Return ResourceManager.GetString("selectSORowfirst", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property soAlreadyProcessed() As String
            Get
                Return ResourceManager.GetString("soAlreadyProcessed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property soCannotLinkAllMultLocs() As String
            Get
                Return ResourceManager.GetString("soCannotLinkAllMultLocs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SOFinder_multipleMOs() As String
            Get
                Return ResourceManager.GetString("SOFinder.multipleMOs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SOFinder_multipleWOs() As String
            Get
                Return ResourceManager.GetString("SOFinder.multipleWOs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property soItemAlreadyProcessed() As String
            Get
                Return ResourceManager.GetString("soItemAlreadyProcessed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property soLineAlreadyProcessed() As String
            Get
                Return ResourceManager.GetString("soLineAlreadyProcessed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property soRefDisplay() As String
            Get
                Return ResourceManager.GetString("soRefDisplay", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SRFinder_multipleMOs() As String
            Get
                Return ResourceManager.GetString("SRFinder.multipleMOs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SRFinder_multipleWOs() As String
            Get
                Return ResourceManager.GetString("SRFinder.multipleWOs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property status_Commit() As String
            Get
                Return ResourceManager.GetString("status.Commit", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property status_processing() As String
            Get
                Return ResourceManager.GetString("status.processing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property supplierNotExist() As String
            Get
                Return ResourceManager.GetString("supplierNotExist", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property transferPerSo() As String
            Get
                Return ResourceManager.GetString("transferPerSo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property vendorImportCurrencyMismatch() As String
            Get
                Return ResourceManager.GetString("vendorImportCurrencyMismatch", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property warnAccountsWithOtherIssues() As String
            Get
                Return ResourceManager.GetString("warnAccountsWithOtherIssues", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property warnInsufficientStk() As String
            Get
                Return ResourceManager.GetString("warnInsufficientStk", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property warnNoSOSelected() As String
            Get
                Return ResourceManager.GetString("warnNoSOSelected", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property warnSOAlreadyLinkedToMO() As String
            Get
                Return ResourceManager.GetString("warnSOAlreadyLinkedToMO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property warnSOAlreadyLinkedToWO() As String
            Get
                Return ResourceManager.GetString("warnSOAlreadyLinkedToWO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property warnSOQtyLessThanMOQty() As String
            Get
                Return ResourceManager.GetString("warnSOQtyLessThanMOQty", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property warnSOQtyLessThanWOQty() As String
            Get
                Return ResourceManager.GetString("warnSOQtyLessThanWOQty", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
