// Stand-in for the QBFC 12 COM interop: the requests 006 appends to a message set and the
// responses it reads back. Interfaces only, with the members 006 uses: QuickBooks Desktop, which
// would answer them, is not had here (QBSessionManager never opens a session).
using Str = Interop.QBFC12.IQBValue<string>;
using Dbl = Interop.QBFC12.IQBValue<double>;
using Bool = Interop.QBFC12.IQBValue<bool>;
using Date = Interop.QBFC12.IQBValue<System.DateTime>;

namespace Interop.QBFC12
{
    /// <summary>
    /// This interface declares only the Append methods for the request kinds listed here, plus
    /// Attributes, RequestList and ClearRequests. The QBFC IMsgSetRequest has an Append method for
    /// every request type and also members such as ToXMLString, so a request that is not listed
    /// here cannot be built against this stub.
    /// </summary>
    public interface IMsgSetRequest
    {
        IMsgSetRqAttributes Attributes { get; }
        IRequestList RequestList { get; }
        void ClearRequests();
        /// <summary>
        /// These three host, company and preferences Append methods return nothing in this stub. In
        /// QBFC each returns a query object that the caller can fill in, so code here can only send
        /// these queries with their default settings.
        /// </summary>
        void AppendHostQueryRq();
        void AppendCompanyQueryRq();
        void AppendPreferencesQueryRq();
        IAccountAdd AppendAccountAddRq();
        IAccountQuery AppendAccountQueryRq();
        IBillAdd AppendBillAddRq();
        IBillMod AppendBillModRq();
        IBillQuery AppendBillQueryRq();
        IBillPaymentCheckAdd AppendBillPaymentCheckAddRq();
        IClassAdd AppendClassAddRq();
        IClassQuery AppendClassQueryRq();
        ICurrencyQuery AppendCurrencyQueryRq();
        ICustomerQuery AppendCustomerQueryRq();
        IDateDrivenTermsQuery AppendDateDrivenTermsQueryRq();
        IStandardTermsQuery AppendStandardTermsQueryRq();
        IEstimateQuery AppendEstimateQueryRq();
        IInvoiceQuery AppendInvoiceQueryRq();
        IInventoryAdjustmentAdd AppendInventoryAdjustmentAddRq();
        IInventorySiteQuery AppendInventorySiteQueryRq();
        IItemInventoryAdd AppendItemInventoryAddRq();
        IItemInventoryMod AppendItemInventoryModRq();
        IItemInventoryQuery AppendItemInventoryQueryRq();
        IItemInventoryAssemblyAdd AppendItemInventoryAssemblyAddRq();
        IItemInventoryAssemblyMod AppendItemInventoryAssemblyModRq();
        IItemInventoryAssemblyQuery AppendItemInventoryAssemblyQueryRq();
        IItemNonInventoryAdd AppendItemNonInventoryAddRq();
        IItemNonInventoryQuery AppendItemNonInventoryQueryRq();
        IItemSitesQuery AppendItemSitesQueryRq();
        IJournalEntryAdd AppendJournalEntryAddRq();
        ISalesOrderAdd AppendSalesOrderAddRq();
        ISalesOrderMod AppendSalesOrderModRq();
        ISalesOrderQuery AppendSalesOrderQueryRq();
        ISalesReceiptMod AppendSalesReceiptModRq();
        ISalesReceiptQuery AppendSalesReceiptQueryRq();
        ITxnDel AppendTxnDelRq();
        ITxnDisplayMod AppendTxnDisplayModRq();
        IUnitOfMeasureSetAdd AppendUnitOfMeasureSetAddRq();
        IUnitOfMeasureSetQuery AppendUnitOfMeasureSetQueryRq();
        IVendorAdd AppendVendorAddRq();
        IVendorQuery AppendVendorQueryRq();
        IVendorCreditAdd AppendVendorCreditAddRq();
        IVendorCreditQuery AppendVendorCreditQueryRq();
    }

    /// <summary>A list entity (account, class, site, unit set, vendor ...) named in a request or a response.</summary>
    public interface IQBRef
    {
        Str ListID { get; }
        Str FullName { get; }
    }

    // ---- company, preferences, currency, host
    public interface IHostRet { Str ProductName { get; } }
    public interface ICompanyRet { IAccountantCopy AccountantCopy { get; } }
    public interface IAccountantCopy { Bool AccountantCopyExists { get; } Date DividingDate { get; } }
    public interface IPreferencesRet
    {
        IAccountingPreferences AccountingPreferences { get; }
        IItemsAndInventoryPreferences ItemsAndInventoryPreferences { get; }
        IMultiCurrencyPreferences MultiCurrencyPreferences { get; }
        IMultiLocationInventoryPreferences MultiLocationInventoryPreferences { get; }
    }
    public interface IAccountingPreferences { Date ClosingDate { get; } }
    public interface IItemsAndInventoryPreferences { Bool EnhancedInventoryReceivingEnabled { get; } }
    public interface IMultiCurrencyPreferences { Bool IsMultiCurrencyOn { get; } IQBRef HomeCurrencyRef { get; } }
    public interface IMultiLocationInventoryPreferences { Bool IsMultiLocationInventoryAvailable { get; } Bool IsMultiLocationInventoryEnabled { get; } }

    public interface ICurrencyQuery { IQBValueList<string> IncludeRetElementList { get; } IORListQuery ORListQuery { get; } }
    public interface ICurrencyRet
    {
        Str Name { get; }
        Bool IsActive { get; }
        Str CurrencyCode { get; }
        ICurrencyFormat CurrencyFormat { get; }
        Dbl ExchangeRate { get; }
    }
    public interface ICurrencyRetList : IQBRetList<ICurrencyRet> { }
    public interface ICurrencyFormat
    {
        IQBEnumValue<ENDecimalPlaces> DecimalPlaces { get; }
        IQBEnumValue<ENThousandSeparator> ThousandSeparator { get; }
        IQBEnumValue<ENDecimalSeparator> DecimalSeparator { get; }
    }

    // ---- accounts and classes
    public interface IAccountAdd
    {
        Str Name { get; }
        Str AccountNumber { get; }
        IQBEnumValue<ENAccountType> AccountType { get; }
        IQBRef ParentRef { get; }
    }
    public interface IAccountQuery { IQBValueList<string> IncludeRetElementList { get; } IORAccountListQuery ORAccountListQuery { get; } }
    public interface IAccountRet
    {
        Str Name { get; }
        Str FullName { get; }
        Str AccountNumber { get; }
        IQBEnumValue<ENAccountType> AccountType { get; }
        Bool IsActive { get; }
    }
    public interface IAccountRetList : IQBRetList<IAccountRet> { }
    public interface IClassAdd { Str Name { get; } IQBRef ParentRef { get; } }
    public interface IClassQuery { IORListQuery ORListQuery { get; } }
    /// <summary>
    /// This list declares no members and does not inherit IQBRetList, unlike the other result lists
    /// here. In QBFC, a class query's result list has Count and GetAt for reading each class, so
    /// the classes a class query returns cannot be read through this stub.
    /// </summary>
    public interface IClassRetList { }

    // ---- items
    public interface IItemInventoryAdd
    {
        Str Name { get; }
        IQBRef ParentRef { get; }
        Str SalesDesc { get; }
        Dbl PurchaseCost { get; }
        Dbl ReorderPoint { get; }
        IQBRef IncomeAccountRef { get; }
        IQBRef COGSAccountRef { get; }
        IQBRef AssetAccountRef { get; }
        IQBRef UnitOfMeasureSetRef { get; }
    }
    public interface IItemInventoryAssemblyAdd
    {
        Str Name { get; }
        IQBRef ParentRef { get; }
        Str SalesDesc { get; }
        Dbl PurchaseCost { get; }
        Dbl BuildPoint { get; }
        IQBRef IncomeAccountRef { get; }
        IQBRef COGSAccountRef { get; }
        IQBRef AssetAccountRef { get; }
        IQBRef UnitOfMeasureSetRef { get; }
    }
    public interface IItemNonInventoryAdd { Str Name { get; } IORSalesPurchase ORSalesPurchase { get; } IQBRef UnitOfMeasureSetRef { get; } }
    public interface IItemInventoryMod { Str ListID { get; } Str EditSequence { get; } Str SalesDesc { get; } Dbl PurchaseCost { get; } }
    public interface IItemInventoryAssemblyMod { Str ListID { get; } Str EditSequence { get; } Str SalesDesc { get; } Dbl PurchaseCost { get; } }
    public interface IItemInventoryQuery { IQBValueList<string> IncludeRetElementList { get; } IORListQueryWithOwnerIDAndClass ORListQueryWithOwnerIDAndClass { get; } }
    public interface IItemInventoryAssemblyQuery { IQBValueList<string> IncludeRetElementList { get; } IORListQueryWithOwnerIDAndClass ORListQueryWithOwnerIDAndClass { get; } }
    public interface IItemNonInventoryQuery { IQBValueList<string> IncludeRetElementList { get; } IORListQueryWithOwnerIDAndClass ORListQueryWithOwnerIDAndClass { get; } }

    /// <summary>The members that 006 reads from every kind of item it handles.</summary>
    public interface IItemRet
    {
        IQBEnumValue<ENObjectType> Type { get; }
        Str ListID { get; }
        Str Name { get; }
        Str FullName { get; }
        Str EditSequence { get; }
        Bool IsActive { get; }
        IQBRef ParentRef { get; }
        IQBRef UnitOfMeasureSetRef { get; }
    }
    public interface IItemInventoryRet : IItemRet
    {
        Str SalesDesc { get; }
        Dbl PurchaseCost { get; }
        Dbl AverageCost { get; }
        Dbl QuantityOnHand { get; }
        Dbl QuantityOnSalesOrder { get; }
        Dbl ReorderPoint { get; }
        IQBRef IncomeAccountRef { get; }
        IQBRef COGSAccountRef { get; }
        IQBRef AssetAccountRef { get; }
    }
    public interface IItemInventoryAssemblyRet : IItemRet
    {
        Str SalesDesc { get; }
        Dbl PurchaseCost { get; }
        Dbl AverageCost { get; }
        Dbl QuantityOnHand { get; }
        Dbl QuantityOnSalesOrder { get; }
        Dbl BuildPoint { get; }
        IQBRef IncomeAccountRef { get; }
        IQBRef COGSAccountRef { get; }
        IQBRef AssetAccountRef { get; }
        IItemInventoryAssemblyLineList ItemInventoryAssemblyLineList { get; }
    }
    public interface IItemNonInventoryRet : IItemRet { IORSalesPurchase ORSalesPurchase { get; } }
    public interface IItemInventoryRetList : IQBRetList<IItemInventoryRet> { }
    public interface IItemInventoryAssemblyRetList : IQBRetList<IItemInventoryAssemblyRet> { }
    public interface IItemNonInventoryRetList : IQBRetList<IItemNonInventoryRet> { }
    public interface IItemInventoryAssemblyLine { IQBRef ItemInventoryRef { get; } Dbl Quantity { get; } }
    public interface IItemInventoryAssemblyLineList : IQBRetList<IItemInventoryAssemblyLine> { }
    public interface IORSalesPurchase { ENORSalesPurchase ortype { get; } ISalesAndPurchase SalesAndPurchase { get; } ISalesOrPurchase SalesOrPurchase { get; } }
    public interface ISalesAndPurchase { Str SalesDesc { get; } Dbl PurchaseCost { get; } IQBRef IncomeAccountRef { get; } IQBRef ExpenseAccountRef { get; } }
    public interface ISalesOrPurchase { Str Desc { get; } IQBRef AccountRef { get; } IORPrice ORPrice { get; } }
    public interface IORPrice { Dbl Price { get; } }

    public interface IItemSitesQuery { IORItemSitesQuery ORItemSitesQuery { get; } }
    public interface IORItemSitesQuery { IItemSitesFilter ItemSitesFilter { get; } }
    public interface IItemSitesFilter { IORItemSitesFilter ORItemSitesFilter { get; } }
    public interface IORItemSitesFilter { IItemSiteFilter ItemSiteFilter { get; } }
    public interface IItemSiteFilter { IItemFilter ItemFilter { get; } ISiteFilter SiteFilter { get; } }
    public interface IItemFilter { IORListFilter ORItemFilter { get; } }
    public interface ISiteFilter { IORListFilter ORSiteFilter { get; } }
    public interface IORListFilter { IQBValueList<string> FullNameList { get; } }
    public interface IItemSitesRet
    {
        IORItemAssemblyORInventory ORItemAssemblyORInventory { get; }
        Dbl QuantityOnHand { get; }
        Dbl QuantityOnSalesOrders { get; }
        Dbl ReorderLevel { get; }
        Dbl AssemblyBuildPoint { get; }
    }
    public interface IItemSitesRetList : IQBRetList<IItemSitesRet> { }
    public interface IORItemAssemblyORInventory { IQBRef ItemInventoryRef { get; } IQBRef ItemInventoryAssemblyRef { get; } }
    public interface IInventorySiteQuery { IORInventorySiteQuery ORInventorySiteQuery { get; } }
    public interface IORInventorySiteQuery { IListFilter InventorySiteFilter { get; } }
    public interface IInventorySiteRet { Str Name { get; } Str SiteDesc { get; } IQBRef ParentSiteRef { get; } }
    public interface IInventorySiteRetList : IQBRetList<IInventorySiteRet> { }
    public interface IUnitOfMeasureSetAdd { Str Name { get; } IQBEnumValue<ENUnitOfMeasureType> UnitOfMeasureType { get; } IBaseUnit BaseUnit { get; } }
    public interface IBaseUnit { Str Name { get; } Str Abbreviation { get; } }
    public interface IUnitOfMeasureSetQuery { IQBValueList<string> IncludeRetElementList { get; } IORListQuery ORListQuery { get; } }
    public interface IUnitOfMeasureSetRet { Str Name { get; } IBaseUnit BaseUnit { get; } }
    public interface IUnitOfMeasureSetRetList : IQBRetList<IUnitOfMeasureSetRet> { }
    public interface IInventoryAdjustmentAdd
    {
        IQBRef AccountRef { get; }
        IQBRef ClassRef { get; }
        IQBRef InventorySiteRef { get; }
        Date TxnDate { get; }
        Str RefNumber { get; }
        Str Memo { get; }
        IQBAddList<IInventoryAdjustmentLineAdd> InventoryAdjustmentLineAddList { get; }
    }
    public interface IInventoryAdjustmentLineAdd { IQBRef ItemRef { get; } IORTypeAdjustment ORTypeAdjustment { get; } }
    public interface IORTypeAdjustment { IValueAdjustment ValueAdjustment { get; } }
    public interface IValueAdjustment { IORQuantityAdjustment ORQuantityAdjustment { get; } IORValueAdjustment ORValueAdjustment { get; } }
    public interface IORQuantityAdjustment { Dbl QuantityDifference { get; } }
    public interface IORValueAdjustment { Dbl ValueDifference { get; } }

    // ---- vendors, customers, terms
    public interface IVendorAdd
    {
        Str Name { get; }
        Str CompanyName { get; }
        Str Contact { get; }
        Str Phone { get; }
        Str Fax { get; }
        Str Email { get; }
        IAddress VendorAddress { get; }
        IQBRef CurrencyRef { get; }
    }
    public interface IVendorQuery { IQBValueList<string> IncludeRetElementList { get; } IORVendorListQuery ORVendorListQuery { get; } }
    public interface IVendorRet
    {
        Str Name { get; }
        Str CompanyName { get; }
        Str Contact { get; }
        Str Phone { get; }
        Str Fax { get; }
        Str Email { get; }
        Bool IsActive { get; }
        IAddress VendorAddress { get; }
        IQBRef CurrencyRef { get; }
        IQBRef TermsRef { get; }
    }
    public interface IVendorRetList : IQBRetList<IVendorRet> { }
    public interface IAddress
    {
        Str Addr1 { get; }
        Str Addr2 { get; }
        Str Addr3 { get; }
        Str Addr4 { get; }
        Str City { get; }
        Str State { get; }
        Str PostalCode { get; }
        Str Country { get; }
    }
    public interface ICustomerQuery { IORCustomerListQuery ORCustomerListQuery { get; } }
    public interface IDateDrivenTermsQuery { IQBValueList<string> IncludeRetElementList { get; } IORListQuery ORListQuery { get; } }
    public interface IStandardTermsQuery { IQBValueList<string> IncludeRetElementList { get; } IORListQuery ORListQuery { get; } }
    public interface IStandardTermsRet { Str Name { get; } IQBValue<int> StdDueDays { get; } }
    public interface IStandardTermsRetList : IQBRetList<IStandardTermsRet> { }
    public interface ICustomerRet
    {
        Str FullName { get; }
        Str CompanyName { get; }
        Str Contact { get; }
        Str Phone { get; }
        Str Fax { get; }
        Str Email { get; }
        IAddress BillAddress { get; }
    }
    public interface ICustomerRetList : IQBRetList<ICustomerRet> { }

    // ---- transactions
    public interface IBillAdd
    {
        IQBRef VendorRef { get; }
        IQBRef APAccountRef { get; }
        Date TxnDate { get; }
        Date DueDate { get; }
        Str RefNumber { get; }
        Str Memo { get; }
        Dbl ExchangeRate { get; }
        IExpenseLineAddList ExpenseLineAddList { get; }
        IORItemLineAddList ORItemLineAddList { get; }
    }
    public interface IBillMod { Str TxnID { get; } Str EditSequence { get; } IORItemLineModList ORItemLineModList { get; } }
    public interface IBillQuery { Bool IncludeLineItems { get; } IORTxnQuery ORBillQuery { get; } }
    public interface IBillRet
    {
        Str TxnID { get; }
        Str EditSequence { get; }
        IQBRef APAccountRef { get; }
        IORItemLineRetList ORItemLineRetList { get; }
    }
    public interface IBillRetList : IQBRetList<IBillRet> { }
    public interface IBillPaymentCheckAdd
    {
        IQBRef PayeeEntityRef { get; }
        IQBRef APAccountRef { get; }
        IQBRef BankAccountRef { get; }
        Date TxnDate { get; }
        IORCheckPrint ORCheckPrint { get; }
        IAppliedToTxnAddList AppliedToTxnAddList { get; }
    }
    public interface IORCheckPrint { Bool IsToBePrinted { get; } }
    public interface IAppliedToTxnAdd
    {
        Str TxnID { get; }
        Dbl PaymentAmount { get; }
        Dbl DiscountAmount { get; }
        IQBRef DiscountAccountRef { get; }
    }
    public interface IAppliedToTxnAddList : IQBAddList<IAppliedToTxnAdd> { }
    public interface IVendorCreditAdd
    {
        IQBRef VendorRef { get; }
        IQBRef APAccountRef { get; }
        Date TxnDate { get; }
        Str RefNumber { get; }
        Str Memo { get; }
        Dbl ExchangeRate { get; }
        IExpenseLineAddList ExpenseLineAddList { get; }
        IORItemLineAddList ORItemLineAddList { get; }
    }
    public interface IVendorCreditQuery { Bool IncludeLineItems { get; } IORTxnQuery ORTxnQuery { get; } }
    public interface IVendorCreditRet
    {
        Str TxnID { get; }
        Date TxnDate { get; }
        Str Memo { get; }
        IQBRef APAccountRef { get; }
        IORItemLineRetList ORItemLineRetList { get; }
    }
    public interface IVendorCreditRetList : IQBRetList<IVendorCreditRet> { }
    public interface IExpenseLineAdd
    {
        IQBRef AccountRef { get; }
        IQBRef ClassRef { get; }
        Dbl Amount { get; }
        Str Memo { get; }
    }
    public interface IExpenseLineAddList : IQBAddList<IExpenseLineAdd> { }
    public interface IItemLineAdd
    {
        IQBRef ItemRef { get; }
        IQBRef InventorySiteRef { get; }
        IQBRef ClassRef { get; }
        Str Desc { get; }
        Dbl Quantity { get; }
        Dbl Cost { get; }
        Dbl Amount { get; }
    }
    public interface IORItemLineAdd { IItemLineAdd ItemLineAdd { get; } }
    public interface IORItemLineAddList : IQBAddList<IORItemLineAdd> { }
    public interface IORItemLineRet { IItemLineRet ItemLineRet { get; } }
    public interface IItemLineRet
    {
        Str TxnLineID { get; }
        IQBRef ItemRef { get; }
        IQBRef InventorySiteRef { get; }
        Str Desc { get; }
        Dbl Quantity { get; }
        Dbl Cost { get; }
    }
    public interface IORItemLineRetList : IQBRetList<IORItemLineRet> { }
    public interface IORItemLineMod { IItemLineMod ItemLineMod { get; } }
    public interface IORItemLineModList : IQBAddList<IORItemLineMod> { }
    public interface IItemLineMod { Str TxnLineID { get; } Str Desc { get; } }
    public interface IJournalEntryAdd
    {
        Date TxnDate { get; }
        Str RefNumber { get; }
        Str Memo { get; }
        IORJournalLineList ORJournalLineList { get; }
    }
    public interface IORJournalLine { IJournalLine JournalDebitLine { get; } IJournalLine JournalCreditLine { get; } }
    public interface IORJournalLineList : IQBAddList<IORJournalLine> { }
    public interface IJournalLine { IQBRef AccountRef { get; } IQBRef EntityRef { get; } IQBRef ClassRef { get; } Dbl Amount { get; } Str Memo { get; } }
    public interface ITxnDel { IQBEnumValue<ENTxnDelType> TxnDelType { get; } Str TxnID { get; } }
    public interface ITxnDisplayMod { IQBEnumValue<ENTxnDisplayModType> TxnDisplayModType { get; } Str TxnID { get; } }

    // ---- sales orders, receipts, estimates, invoices
    public interface ISalesOrderAdd
    {
        IQBRef CustomerRef { get; }
        Date TxnDate { get; }
        Date ShipDate { get; }
        Str RefNumber { get; }
        Str Memo { get; }
        IORSalesOrderLineAddList ORSalesOrderLineAddList { get; }
    }
    public interface IORSalesOrderLineAdd { ISalesOrderLineAdd SalesOrderLineAdd { get; } }
    public interface IORSalesOrderLineAddList : IQBAddList<IORSalesOrderLineAdd> { }
    public interface ISalesOrderLineAdd { IQBRef ItemRef { get; } Dbl Quantity { get; } IORRatePriceLevel ORRatePriceLevel { get; } }
    public interface IORRatePriceLevel { Dbl Rate { get; } }
    public interface ISalesOrderMod { Str TxnID { get; } Str EditSequence { get; } IORSalesOrderLineModList ORSalesOrderLineModList { get; } }
    public interface IORSalesOrderLineMod { ILineMod SalesOrderLineMod { get; } ILineMod SalesOrderLineGroupMod { get; } }
    public interface IORSalesOrderLineModList : IQBAddList<IORSalesOrderLineMod> { }
    /// <summary>A line of a sales order or sales receipt that a request changes.</summary>
    public interface ILineMod { Str TxnLineID { get; } Str Desc { get; } }
    public interface ISalesOrderQuery
    {
        Bool IncludeLineItems { get; }
        IORTxnNoAccountQuery ORTxnNoAccountQuery { get; }
        IQBEnumValue<ENiterator> iterator { get; }
        Str iteratorID { get; }
    }
    public interface ISalesOrderRet
    {
        Str TxnID { get; }
        Str EditSequence { get; }
        Str RefNumber { get; }
        Str Memo { get; }
        Date TxnDate { get; }
        Date ShipDate { get; }
        IQBRef CustomerRef { get; }
        Bool IsFullyInvoiced { get; }
        Bool IsManuallyClosed { get; }
        IORSalesOrderLineRetList ORSalesOrderLineRetList { get; }
    }
    public interface ISalesOrderRetList : IQBRetList<ISalesOrderRet> { }
    public interface IORSalesOrderLineRet { ISalesOrderLineRet SalesOrderLineRet { get; } ISalesOrderLineGroupRet SalesOrderLineGroupRet { get; } }
    public interface IORSalesOrderLineRetList : IQBRetList<IORSalesOrderLineRet> { }
    public interface ISalesOrderLineRet
    {
        Str TxnLineID { get; }
        IQBRef ItemRef { get; }
        IQBRef InventorySiteRef { get; }
        Str Desc { get; }
        Dbl Quantity { get; }
        Dbl Invoiced { get; }
        Bool IsManuallyClosed { get; }
    }
    public interface ISalesOrderLineGroupRet { Str TxnLineID { get; } IQBRetList<ISalesOrderLineRet> SalesOrderLineRetList { get; } }
    public interface ISalesReceiptMod { Str TxnID { get; } Str EditSequence { get; } IORSalesReceiptLineModList ORSalesReceiptLineModList { get; } }
    public interface IORSalesReceiptLineMod { ILineMod SalesReceiptLineMod { get; } ILineMod SalesReceiptLineGroupMod { get; } }
    public interface IORSalesReceiptLineModList : IQBAddList<IORSalesReceiptLineMod> { }
    public interface ISalesReceiptQuery
    {
        Bool IncludeLineItems { get; }
        IORTxnQuery ORTxnQuery { get; }
        IQBEnumValue<ENiterator> iterator { get; }
        Str iteratorID { get; }
    }
    public interface ISalesReceiptRet
    {
        Str TxnID { get; }
        Str EditSequence { get; }
        Str RefNumber { get; }
        Str Memo { get; }
        Date TxnDate { get; }
        Date DueDate { get; }
        Date ShipDate { get; }
        IQBRef CustomerRef { get; }
        IORSalesReceiptLineRetList ORSalesReceiptLineRetList { get; }
    }
    public interface ISalesReceiptRetList : IQBRetList<ISalesReceiptRet> { }
    public interface IORSalesReceiptLineRet { ISalesReceiptLineRet SalesReceiptLineRet { get; } ISalesReceiptLineGroupRet SalesReceiptLineGroupRet { get; } }
    public interface IORSalesReceiptLineRetList : IQBRetList<IORSalesReceiptLineRet> { }
    public interface ISalesReceiptLineRet
    {
        Str TxnLineID { get; }
        IQBRef ItemRef { get; }
        IQBRef InventorySiteRef { get; }
        Str Desc { get; }
        Dbl Quantity { get; }
    }
    public interface ISalesReceiptLineGroupRet { Str TxnLineID { get; } IQBRetList<ISalesReceiptLineRet> SalesReceiptLineRetList { get; } }
    public interface IEstimateQuery
    {
        Bool IncludeLineItems { get; }
        IORTxnQuery ORTxnQuery { get; }
        IQBEnumValue<ENiterator> iterator { get; }
        Str iteratorID { get; }
    }
    public interface IEstimateRet
    {
        Str TxnID { get; }
        Str RefNumber { get; }
        Date TxnDate { get; }
        Date DueDate { get; }
        Bool IsActive { get; }
        IQBRef CustomerRef { get; }
        IOREstimateLineRetList OREstimateLineRetList { get; }
    }
    public interface IEstimateRetList : IQBRetList<IEstimateRet> { }
    public interface IEstimateLineRet { IQBRef ItemRef { get; } IQBRef InventorySiteRef { get; } Dbl Quantity { get; } }
    public interface IOREstimateLineRet { IEstimateLineRet EstimateLineRet { get; } IEstimateLineGroupRet EstimateLineGroupRet { get; } }
    public interface IOREstimateLineRetList : IQBRetList<IOREstimateLineRet> { }
    public interface IEstimateLineGroupRet { IQBRetList<IEstimateLineRet> EstimateLineRetList { get; } }
    public interface IInvoiceQuery
    {
        Bool IncludeLineItems { get; }
        IORInvoiceQuery ORInvoiceQuery { get; }
        IQBEnumValue<ENiterator> iterator { get; }
        Str iteratorID { get; }
    }
    public interface IORInvoiceQuery { ITxnFilter InvoiceFilter { get; } }
    public interface IInvoiceRet
    {
        Str TxnID { get; }
        Str RefNumber { get; }
        Date ShipDate { get; }
        IORInvoiceLineRetList ORInvoiceLineRetList { get; }
    }
    public interface IInvoiceRetList : IQBRetList<IInvoiceRet> { }
    public interface IInvoiceLineRet { IQBRef ItemRef { get; } IQBRef InventorySiteRef { get; } Dbl Quantity { get; } }
    public interface IORInvoiceLineRet { IInvoiceLineRet InvoiceLineRet { get; } IInvoiceLineGroupRet InvoiceLineGroupRet { get; } }
    public interface IORInvoiceLineRetList : IQBRetList<IORInvoiceLineRet> { }
    public interface IInvoiceLineGroupRet { IQBRetList<IInvoiceLineRet> InvoiceLineRetList { get; } }
    public interface IDateDrivenTermsRet { Str Name { get; } IQBValue<int> DayOfMonthDue { get; } IQBValue<int> DueNextMonthDays { get; } }
    public interface IDateDrivenTermsRetList : IQBRetList<IDateDrivenTermsRet> { }

    // ---- query filters
    public interface IORListQuery { IQBValueList<string> FullNameList { get; } IQBValueList<string> ListIDList { get; } IListFilter ListFilter { get; } }
    public interface IORAccountListQuery { IQBValueList<string> FullNameList { get; } IAccountListFilter AccountListFilter { get; } }
    public interface IAccountListFilter
    {
        IQBEnumValue<ENActiveStatus> ActiveStatus { get; }
        IQBValueList<ENAccountType> AccountTypeList { get; }
        ICurrencyFilter CurrencyFilter { get; }
    }
    public interface ICurrencyFilter { IORCurrencyFilter ORCurrencyFilter { get; } }
    public interface IORCurrencyFilter { IQBValueList<string> FullNameList { get; } }
    public interface IORListQueryWithOwnerIDAndClass { IQBValueList<string> FullNameList { get; } IListFilter ListWithClassFilter { get; } }
    /// <summary>The filter of a list query.</summary>
    public interface IListFilter
    {
        IQBEnumValue<ENActiveStatus> ActiveStatus { get; }
        IQBValue<int> MaxReturned { get; }
        IORNameFilter ORNameFilter { get; }
    }
    public interface IORNameFilter { INameFilter NameFilter { get; } INameRangeFilter NameRangeFilter { get; } }
    public interface INameFilter { IQBEnumValue<ENMatchCriterion> MatchCriterion { get; } Str Name { get; } }
    public interface INameRangeFilter { Str FromName { get; } Str ToName { get; } }
    /// <summary>The filter of a transaction query.</summary>
    public interface ITxnFilter
    {
        IQBValue<int> MaxReturned { get; }
        IORDateRangeFilter ORDateRangeFilter { get; }
        IORRefNumberFilter ORRefNumberFilter { get; }
    }
    public interface IORDateRangeFilter { ITxnDateRangeFilter TxnDateRangeFilter { get; } }
    public interface ITxnDateRangeFilter { IORTxnDateRangeFilter ORTxnDateRangeFilter { get; } }
    public interface IORTxnDateRangeFilter { ITxnDateFilter TxnDateFilter { get; } }
    public interface ITxnDateFilter { Date FromTxnDate { get; } Date ToTxnDate { get; } }
    public interface IORRefNumberFilter { IRefNumberRangeFilter RefNumberRangeFilter { get; } }
    public interface IRefNumberRangeFilter { Str FromRefNumber { get; } Str ToRefNumber { get; } }
    public interface IORVendorListQuery { IQBValueList<string> FullNameList { get; } IListFilter VendorListFilter { get; } }
    public interface IORCustomerListQuery { IQBValueList<string> FullNameList { get; } IListFilter CustomerListFilter { get; } }
    public interface IORTxnQuery { IQBValueList<string> TxnIDList { get; } ITxnFilter TxnFilter { get; } }
    public interface IORTxnNoAccountQuery { IQBValueList<string> TxnIDList { get; } ITxnFilter TxnFilterNoAccount { get; } }
}
