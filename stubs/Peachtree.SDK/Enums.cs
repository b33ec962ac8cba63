// Stand-in for the enumerations of the Peachtree SDK (namespace SDK) that MISPTCustomerFinder passes to
// the exporter. The Peachtree assemblies themselves are loaded by reflection at run time and are not
// stood in. Values follow the numbers that MISPTInterface and MISPTVendorFinder pass for the same
// meaning; the others are only kept distinct.
namespace SDK
{
    public enum DataType
    {
        /// <summary>MISPTInterface.CheckCustomerExists: "an exporter for customers", CreateExporter(4).</summary>
        Customer = 4,
    }

    public enum FileType
    {
        /// <summary>MISPTVendorFinder: SetFileType(1) 'xml.</summary>
        XML = 1,
    }

    public enum FilterMethod
    {
        /// <summary>MISPTInterface.CheckCustomerExists: the Active filter, SetFilterValue(3, 1, "Active", "Active").</summary>
        Equals = 1,
        Contains = 2,
    }

    public enum CustomerField
    {
        /// <summary>MISPTInterface.CheckCustomerExists sorts and filters on field 0 by customer.</summary>
        CustomerId = 0,
        Identifier = 1,
        CompanyName = 2,
        /// <summary>MISPTInterface.CheckCustomerExists: the Active filter, SetFilterValue(3, ...).</summary>
        Active = 3,
        Contact = 4,
        Phone = 5,
        Email = 6,
        Fax = 7,
        BillAddressLine1 = 8,
        BillAddressLine2 = 9,
        BillCity = 10,
        BillState = 11,
        BillPostalCode = 12,
    }
}
