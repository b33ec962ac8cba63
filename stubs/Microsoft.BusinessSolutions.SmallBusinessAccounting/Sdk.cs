// Stand-in for the Microsoft Office Accounting (Small Business Accounting) SDK that MISBAInterface and
// the MISBA* forms compile against. Interfaces and enumerations only, with the members 006 uses: the
// SDK itself is loaded at run time through Loader (Assembly.Load by strong name) and SBAUI.DLL
// (Assembly.LoadFrom), which are not had here, so LogOn reports the accounting program as not found.
using System;
using System.Collections;
using System.Data;
using System.Data.SqlTypes;

namespace Microsoft.BusinessSolutions.SmallBusinessAccounting
{
    /// <summary>
    /// Declares only interfaces and enumerations, so nothing here has a body or behaviour of its
    /// own. ISbaObjects hands out a company instance, which offers lists of records through
    /// IBaseMasterView (rows in a DataView, looked up as IBaseEntity by row, name or Guid) and
    /// Create methods for new records. Documents and journal entries make their lines through a
    /// Create…Line method that takes a DocumentLineType and returns object, which the caller casts
    /// to IItemLine, IExpenseLine, IDescriptionLine or IJournalEntryLine. Records are written back
    /// through IBaseEntity.Save.
    /// </summary>
    public enum FinancialAccountType { StatutoryAccount }
    public enum DocumentLineType { ItemLine, ExpenseLine, DescriptionLine, JournalEntryLine }
    public enum InvoicedStatus { Open, NotInvoiced, Invoiced }
    public enum CustomerVendorAddressType { Address, Mailing }
    public enum CustomerVendorPhoneType { Phone, Business }
    public enum CustomerVendorFaxType { Fax, Primary }
    public enum CustomerVendorEmailType { Email, Primary }

    /// <summary>Objects returned by the loader for one company file.</summary>
    public interface ISbaObjects
    {
        ISmallBusinessInstanceV2 SmallBusinessInstance { get; }
    }

    public interface IVersionInfo
    {
        int BuildNumberMajor { get; }
    }

    /// <summary>An open company file.</summary>
    public interface ISmallBusinessInstance
    {
        bool IsConnected { get; }
        void LogOn(string companyName, string serverName);
        void LogOff();
        IVersionInfo GetDatabaseVersionInformation();
        IBaseMasterView FinancialAccounts { get; }
        IBaseMasterView VendorAccounts { get; }
        IBaseMasterView ItemAccounts { get; }
        IBaseMasterView Classes { get; }
        IBaseMasterView PaymentMethods { get; }
        IBaseMasterView SalesOrders { get; }
        IBaseMasterView SalesInvoices { get; }
        IBaseMasterView SalesQuotes { get; }
        IClass CreateClass();
        IFinancialAccount CreateFinancialAccount(FinancialAccountType type);
        IInventoryItemAccount CreateInventoryItemAccount();
        IVendorAccount CreateVendorAccount();
        IJournalEntry CreateJournalEntry();
        IVendorBill CreateVendorBill(bool isRecurring, bool isReceiveItems);
        IVendorCreditMemo CreateVendorCreditMemo(bool isRecurring);
        IPayBillsWorkSheet CreatePayBillsWorkSheet();
    }

    public interface ISmallBusinessInstanceV2 : ISmallBusinessInstance
    {
    }

    /// <summary>A list of records shown as a DataView.</summary>
    public interface IBaseView
    {
        DataView DataView { get; }
    }

    /// <summary>A list whose rows are also had as objects.</summary>
    public interface IBaseMasterView : IBaseView
    {
        IBaseEntity GetByDataRow(DataRow row);
        IBaseEntity GetByName(string name);
        IBaseEntity GetByGuid(Guid guid);
    }

    public interface IContactView : IBaseView
    {
        IContact GetContact(int contactId);
    }

    public interface IBaseEntity
    {
        void Save();
    }

    public interface IAccount : IBaseEntity
    {
        string Name { get; set; }
    }

    public interface IFinancialAccount : IAccount
    {
        bool Active { get; set; }
        string DisplayNumber { get; set; }
        FinancialAccountType FinancialAccountType { get; }
    }

    public interface IClass : IBaseEntity
    {
        string Name { get; set; }
    }

    public interface IItemAccount : IAccount
    {
        string SalesDescription { get; set; }
    }

    public interface IInventoryItemAccount : IItemAccount
    {
        bool Active { get; set; }
        object ItemGroup { get; set; }
        decimal PurchasePrice { get; set; }
        decimal OnHandQuantity { get; }
        decimal QuantityOnSalesOrder { get; }
        SqlDecimal ReorderPoint { get; set; }
        IFinancialAccount SalesFinancialAccount { get; set; }
        IFinancialAccount PurchaseFinancialAccount { get; set; }
        IFinancialAccount CogsFinancialAccount { get; set; }
    }

    public interface IVendorAccount : IAccount
    {
        IContactView Contacts { get; }
        IContact CreateContact();
        ICustomerVendorAddresses CustomerVendorAddresses { get; }
        ICustomerVendorPhones CustomerVendorPhones { get; }
        ICustomerVendorFaxes CustomerVendorFaxes { get; }
        ICustomerVendorEmails CustomerVendorEmails { get; }
    }

    public interface IContact : IBaseEntity
    {
        string Name { get; set; }
        string Title { get; set; }
        bool IsPrimary { get; set; }
    }

    public interface ICountry
    {
        string Name { get; }
    }

    public interface ICustomerVendorAddress
    {
        string Address1 { get; set; }
        string Address2 { get; set; }
        string City { get; set; }
        string State { get; set; }
        string ZipCode { get; set; }
        ICountry Country { get; }
    }

    public interface ICustomerVendorPhone { string PhoneNumber { get; set; } }
    public interface ICustomerVendorFax { string FaxNumber { get; set; } }
    public interface ICustomerVendorEmail { string EmailAddress { get; set; } }
    public interface ICustomerVendorAddresses { ICustomerVendorAddress GetByType(CustomerVendorAddressType type); }
    public interface ICustomerVendorPhones { ICustomerVendorPhone GetByType(CustomerVendorPhoneType type); }
    public interface ICustomerVendorFaxes { ICustomerVendorFax GetByType(CustomerVendorFaxType type); }
    public interface ICustomerVendorEmails { ICustomerVendorEmail GetByType(CustomerVendorEmailType type); }

    /// <summary>The lines of a document; each is an IItemLine, IExpenseLine or IDescriptionLine.</summary>
    public interface IDocumentLines
    {
        int Count { get; }
        object this[int index] { get; }
    }

    /// <summary>A document with a delivery date: orders, quotes, invoices, bills and credits.</summary>
    public interface IContract : IBaseEntity
    {
        Guid Guid { get; }
        string ReferenceNumber { get; set; }
        string InternalComments { get; set; }
        DateTime FinancialDateTime { get; set; }
        SqlDateTime DeliveryDate { get; set; }
    }

    public interface ISalesOrder : IContract
    {
        string CustomerName { get; }
        string DocumentDisplayNumber { get; }
        InvoicedStatus InvoicedStatus { get; }
        IDocumentLines SalesOrderLines { get; }
        object CreateSalesOrderLine(DocumentLineType type);
    }

    public interface ISalesQuote : IContract
    {
        string DocumentDisplayNumber { get; }
        DateTime ExpirationDate { get; }
        IDocumentLines SalesQuoteLines { get; }
    }

    public interface ISalesInvoice : IContract
    {
        IDocumentLines SalesInvoiceLines { get; }
    }

    public interface IVendorBill : IContract
    {
        int DocumentID { get; }
        DateTime DueDate { get; set; }
        IVendorAccount VendorAccount { get; set; }
        IFinancialAccount FinancialAccount { get; set; }
        object CreateVendorBillLine(DocumentLineType type);
    }

    public interface IVendorCreditMemo : IContract
    {
        IVendorAccount VendorAccount { get; set; }
        object CreateVendorCreditMemoLine(DocumentLineType type);
    }

    public interface IItemLine
    {
        IItemAccount LineItem { get; set; }
        decimal Quantity { get; set; }
        decimal UnitPrice { get; set; }
        SqlDecimal BackOrder { get; }
    }

    public interface IExpenseLine
    {
        IFinancialAccount FinancialAccount { get; set; }
        string Description { get; set; }
        decimal Quantity { get; set; }
        decimal UnitPrice { get; set; }
    }

    public interface IDescriptionLine
    {
        string Description { get; set; }
        bool IsDelete { get; set; }
        bool HasBeenDeleted { get; }
    }

    public interface IJournalEntry : IBaseEntity
    {
        DateTime FinancialDateTime { get; set; }
        string Memo { get; set; }
        object CreateJournalEntryLine(DocumentLineType type);
    }

    public interface IJournalEntryLine
    {
        IAccount Account { get; set; }
        IClass Class { get; set; }
        decimal Debit { get; set; }
        decimal Credit { get; set; }
        string Memo { get; set; }
        string VoucherNumber { get; set; }
    }

    public interface IPayBillsWorkSheet
    {
        IFinancialAccount FinancialAccount { get; set; }
        object PaymentMethod { get; set; }
        IChildList OpenVendorPostings { get; }
        void PerformPosting();
    }

    public interface IChildList
    {
        ArrayList ChildList { get; }
    }

    public interface IOpenVendorPostingV2
    {
        int DocumentID { get; }
        bool BillSelected { get; set; }
        decimal CashDiscountAmount { get; set; }
        IFinancialAccount DiscountFinancialAccount { get; set; }
    }
}

namespace Microsoft.BusinessSolutions.SmallBusinessAccounting.Loader
{
    /// <summary>Opens a company file (.sbc).</summary>
    public interface ILoader
    {
        ISbaObjects GetSbaObjects(string companyFile);
    }
}

namespace Microsoft.BusinessSolutions.SmallBusinessAccounting.UI
{
    /// <summary>Shows the accounting program's own forms.</summary>
    public interface IFormsFactory
    {
        void Initialize(ISmallBusinessInstance instance);
        System.Windows.Forms.Form CreateForm(IBaseEntity entity);
        void UnInitialize(bool dispose);
    }
}
