Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class QBResENG

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CalmeRia.QBResENG", GetType(QBResENG).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property accountAlreadyExists() As String
            Get
                Return ResourceManager.GetString("accountAlreadyExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property accountDescriptionMissing() As String
            Get
                Return ResourceManager.GetString("accountDescriptionMissing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property accountMissing() As String
            Get
                Return ResourceManager.GetString("accountMissing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property accountNameTooLong() As String
            Get
                Return ResourceManager.GetString("accountNameTooLong", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property accountNotFound() As String
            Get
                Return ResourceManager.GetString("accountNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property accountNumTooLong() As String
            Get
                Return ResourceManager.GetString("accountNumTooLong", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property accountParentNameTooLong() As String
            Get
                Return ResourceManager.GetString("accountParentNameTooLong", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property accountTypeInvalid() As String
            Get
                Return ResourceManager.GetString("accountTypeInvalid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property actionAbortedByUser() As String
            Get
                Return ResourceManager.GetString("actionAbortedByUser", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property askContinue() As String
            Get
                Return ResourceManager.GetString("askContinue", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property askCreateBOMs() As String
            Get
                Return ResourceManager.GetString("askCreateBOMs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property askFetchSalesOrdersReceipts() As String
            Get
                Return ResourceManager.GetString("askFetchSalesOrdersReceipts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property checkingNeededQuantities() As String
            Get
                Return ResourceManager.GetString("checkingNeededQuantities", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property checkingSalesLocationExists() As String
            Get
                Return ResourceManager.GetString("checkingSalesLocationExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property checkingSIExists() As String
            Get
                Return ResourceManager.GetString("checkingSIExists", resourceCulture)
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

        Friend Shared ReadOnly Property colCaption_SalesOrderRef() As String
            Get
                Return ResourceManager.GetString("colCaption.SalesOrderRef", resourceCulture)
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

        Friend Shared ReadOnly Property colCaption_track() As String
            Get
                Return ResourceManager.GetString("colCaption.track", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property colCaption_Usage() As String
            Get
                Return ResourceManager.GetString("colCaption.Usage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property companyFileFilter() As String
            Get
                Return ResourceManager.GetString("companyFileFilter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property companyNameLabel() As String
            Get
                Return ResourceManager.GetString("companyNameLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property confirmAddSLTInfoToSalesOrder() As String
            Get
                Return ResourceManager.GetString("confirmAddSLTInfoToSalesOrder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property confirmAddSLTInfoToSalesReceipt() As String
            Get
                Return ResourceManager.GetString("confirmAddSLTInfoToSalesReceipt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property confirmReturnFromSO() As String
            Get
                Return ResourceManager.GetString("confirmReturnFromSO", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConfirmTransfer() As String
            Get
                Return ResourceManager.GetString("ConfirmTransfer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property confirmTransferToSO() As String
            Get
                Return ResourceManager.GetString("confirmTransferToSO", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property consolidation0() As String
            Get
                Return ResourceManager.GetString("consolidation0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property consolidation1() As String
            Get
                Return ResourceManager.GetString("consolidation1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property consolidation2() As String
            Get
                Return ResourceManager.GetString("consolidation2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property consolidation3() As String
            Get
                Return ResourceManager.GetString("consolidation3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property creatingBillForTransfer() As String
            Get
                Return ResourceManager.GetString("creatingBillForTransfer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property creatingJobClasses() As String
            Get
                Return ResourceManager.GetString("creatingJobClasses", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property creatingPOVendors() As String
            Get
                Return ResourceManager.GetString("creatingPOVendors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property err_inactiveItemOnBOMDFix() As String
            Get
                Return ResourceManager.GetString("err.inactiveItemOnBOMDFix", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property errorRetrievingChartOfAccountsTable() As String
            Get
                Return ResourceManager.GetString("errorRetrievingChartOfAccountsTable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property estimateLinesWithoutSite() As String
            Get
                Return ResourceManager.GetString("estimateLinesWithoutSite", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property exportingStatus() As String
            Get
                Return ResourceManager.GetString("exportingStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property inconsistentHomeCurrency() As String
            Get
                Return ResourceManager.GetString("inconsistentHomeCurrency", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property inconsistentMulticurrency() As String
            Get
                Return ResourceManager.GetString("inconsistentMulticurrency", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property interfaceDisplayName() As String
            Get
                Return ResourceManager.GetString("interfaceDisplayName", resourceCulture)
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

        Friend Shared ReadOnly Property invalidLocId() As String
            Get
                Return ResourceManager.GetString("invalidLocId", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property invoiceAcctsMissing() As String
            Get
                Return ResourceManager.GetString("invoiceAcctsMissing", resourceCulture)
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

        Friend Shared ReadOnly Property LotTrackInfoLine() As String
            Get
                Return ResourceManager.GetString("LotTrackInfoLine", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LotTrackInfoPrefix() As String
            Get
                Return ResourceManager.GetString("LotTrackInfoPrefix", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MIAddSOtoForecast_NoIncludedSalesTxnTypes() As String
            Get
                Return ResourceManager.GetString("MIAddSOtoForecast.NoIncludedSalesTxnTypes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MIAddSOtoForecast_NoLocs() As String
            Get
                Return ResourceManager.GetString("MIAddSOtoForecast.NoLocs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MIPOInvoice_noVendor() As String
            Get
                Return ResourceManager.GetString("MIPOInvoice.noVendor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MIQBSOFinder_transferItemNotFound() As String
            Get
                Return ResourceManager.GetString("MIQBSOFinder.transferItemNotFound", resourceCulture)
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

        Friend Shared ReadOnly Property noCompanyFileAndQBNotRunning() As String
            Get
                Return ResourceManager.GetString("noCompanyFileAndQBNotRunning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property noSLTInfoForSalesOrder() As String
            Get
                Return ResourceManager.GetString("noSLTInfoForSalesOrder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property noUsefulSODetails() As String
            Get
                Return ResourceManager.GetString("noUsefulSODetails", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property oldLotTrackInfoPrefix() As String
            Get
                Return ResourceManager.GetString("oldLotTrackInfoPrefix", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property oldSerialTrackInfoPrefix() As String
            Get
                Return ResourceManager.GetString("oldSerialTrackInfoPrefix", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property parentAccountMissing() As String
            Get
                Return ResourceManager.GetString("parentAccountMissing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property postCanceledByUser() As String
            Get
                Return ResourceManager.GetString("postCanceledByUser", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PostCompleted() As String
            Get
                Return ResourceManager.GetString("PostCompleted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property postingBeforeClosingDate() As String
            Get
                Return ResourceManager.GetString("postingBeforeClosingDate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property postingBeforeDivideDate() As String
            Get
                Return ResourceManager.GetString("postingBeforeDivideDate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property preparingTransactionsToSend() As String
            Get
                Return ResourceManager.GetString("preparingTransactionsToSend", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property processedSOsSuccessfully() As String
            Get
                Return ResourceManager.GetString("processedSOsSuccessfully", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property provideDefaultSite() As String
            Get
                Return ResourceManager.GetString("provideDefaultSite", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbCompanyOpenInWrongMode() As String
            Get
                Return ResourceManager.GetString("qbCompanyOpenInWrongMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbEIRMustDoAdjustment() As String
            Get
                Return ResourceManager.GetString("qbEIRMustDoAdjustment", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbErrPrefix() As String
            Get
                Return ResourceManager.GetString("qbErrPrefix", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbItemAlreadyExists() As String
            Get
                Return ResourceManager.GetString("qbItemAlreadyExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbItemNotFound() As String
            Get
                Return ResourceManager.GetString("qbItemNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbItemNotFound2() As String
            Get
                Return ResourceManager.GetString("qbItemNotFound2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbNegativeItemCost() As String
            Get
                Return ResourceManager.GetString("qbNegativeItemCost", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbNegativeItemQuantity() As String
            Get
                Return ResourceManager.GetString("qbNegativeItemQuantity", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbNotInstalled() As String
            Get
                Return ResourceManager.GetString("qbNotInstalled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbTransferListEmpty() As String
            Get
                Return ResourceManager.GetString("qbTransferListEmpty", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbUnsupportedLevel() As String
            Get
                Return ResourceManager.GetString("qbUnsupportedLevel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property qbVersionNotSupported() As String
            Get
                Return ResourceManager.GetString("qbVersionNotSupported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property readingInvoicesStatus() As String
            Get
                Return ResourceManager.GetString("readingInvoicesStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property readingQuoteStatus() As String
            Get
                Return ResourceManager.GetString("readingQuoteStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property readingSalesReceiptStatus() As String
            Get
                Return ResourceManager.GetString("readingSalesReceiptStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property readingSIstatus() As String
            Get
                Return ResourceManager.GetString("readingSIstatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property readingSIstatusWithLoc() As String
            Get
                Return ResourceManager.GetString("readingSIstatusWithLoc", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property readingSOsstatus() As String
            Get
                Return ResourceManager.GetString("readingSOsstatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property readingSRsstatus() As String
            Get
                Return ResourceManager.GetString("readingSRsstatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property returnPerSo() As String
            Get
                Return ResourceManager.GetString("returnPerSo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property salesLocationNotFound() As String
            Get
                Return ResourceManager.GetString("salesLocationNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property salesOrderNotFound() As String
            Get
                Return ResourceManager.GetString("salesOrderNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property salesReceiptLinesWithoutSite() As String
            Get
                Return ResourceManager.GetString("salesReceiptLinesWithoutSite", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SBAnotFound() As String
            Get
                Return ResourceManager.GetString("SBAnotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property sbmAccountNameTooLong() As String
            Get
                Return ResourceManager.GetString("sbmAccountNameTooLong", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property selectAccountRowFirst() As String
            Get
                Return ResourceManager.GetString("selectAccountRowFirst", resourceCulture)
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

        Friend Shared ReadOnly Property selectVendorRowFirst() As String
            Get
                Return ResourceManager.GetString("selectVendorRowFirst", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SerialTrackInfoLine() As String
            Get
                Return ResourceManager.GetString("SerialTrackInfoLine", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SerialTrackInfoPrefix() As String
            Get
                Return ResourceManager.GetString("SerialTrackInfoPrefix", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property sessionLostDueToInactivityTimeout() As String
            Get
                Return ResourceManager.GetString("sessionLostDueToInactivityTimeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SLTInfoLineQty() As String
            Get
                Return ResourceManager.GetString("SLTInfoLineQty", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property soAlreadyProcessed() As String
            Get
                Return ResourceManager.GetString("soAlreadyProcessed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property soLinesWithoutSite() As String
            Get
                Return ResourceManager.GetString("soLinesWithoutSite", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property soNotFound() As String
            Get
                Return ResourceManager.GetString("soNotFound", resourceCulture)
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

        Friend Shared ReadOnly Property status_Rollback() As String
            Get
                Return ResourceManager.GetString("status.Rollback", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property statusCheckingAssemblyParts() As String
            Get
                Return ResourceManager.GetString("statusCheckingAssemblyParts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property statusCreatingBOM() As String
            Get
                Return ResourceManager.GetString("statusCreatingBOM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property supplierAlreadyExists() As String
            Get
                Return ResourceManager.GetString("supplierAlreadyExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property templateItemNotFound() As String
            Get
                Return ResourceManager.GetString("templateItemNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property templateNotFound() As String
            Get
                Return ResourceManager.GetString("templateNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property transAccountMissing() As String
            Get
                Return ResourceManager.GetString("transAccountMissing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property transferPerSo() As String
            Get
                Return ResourceManager.GetString("transferPerSo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property updatingBillSLTInfo() As String
            Get
                Return ResourceManager.GetString("updatingBillSLTInfo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property updatingCurrencyData() As String
            Get
                Return ResourceManager.GetString("updatingCurrencyData", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property updatingSO() As String
            Get
                Return ResourceManager.GetString("updatingSO", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property updatingSR() As String
            Get
                Return ResourceManager.GetString("updatingSR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property updatingTransactions() As String
            Get
                Return ResourceManager.GetString("updatingTransactions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property updatingVendorCreditSLTInfo() As String
            Get
                Return ResourceManager.GetString("updatingVendorCreditSLTInfo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property vendorAlreadyExists() As String
            Get
                Return ResourceManager.GetString("vendorAlreadyExists", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property vendorImportSuccess() As String
            Get
                Return ResourceManager.GetString("vendorImportSuccess", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property vendorsAllExist() As String
            Get
                Return ResourceManager.GetString("vendorsAllExist", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property warnNoSOSelected() As String
            Get
                Return ResourceManager.GetString("warnNoSOSelected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property warnPhoneMask() As String
            Get
                Return ResourceManager.GetString("warnPhoneMask", resourceCulture)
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

        Friend Shared ReadOnly Property wrongAccountType() As String
            Get
                Return ResourceManager.GetString("wrongAccountType", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
