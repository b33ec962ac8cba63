// Stand-in for the QBFC 12 COM interop: the enumerations 006 uses, with the members it names.
// ENAccountType takes the values that 006's comments state (3, 4, 7, 11, 12, 13); the others are
// only kept distinct.
namespace Interop.QBFC12
{
    public enum ENAccountType
    {
        atAccountsPayable = 0,
        atAccountsReceivable = 4,
        atBank = 3,
        atCostOfGoodsSold = 5,
        atCreditCard = 6,
        atOtherAsset = 7,
        atExpense = 8,
        atFixedAsset = 9,
        atNonPosting = 10,
        atLongTermLiability = 11,
        atEquity = 12,
        atIncome = 13,
        atOtherCurrentAsset = 14,
        atOtherCurrentLiability = 15,
        atOtherExpense = 16,
        atOtherIncome = 17,
    }

    public enum ENActiveStatus { asActiveOnly, asAll }
    public enum ENMatchCriterion { mcStartsWith, mcContains, mcEndsWith }
    public enum ENORSalesPurchase { orspSalesOrPurchase, orspSalesAndPurchase }
    public enum ENiterator { itStart, itContinue }
    public enum ENTxnDisplayModType { tdmtEstimate, tdmtSalesOrder, tdmtSalesReceipt }
    public enum ENTxnDelType { tdtVendorCredit }
    public enum ENUnitOfMeasureType { uomtOther }
    public enum ENDecimalPlaces { dp2 }
    public enum ENDecimalSeparator { dsComma }
    public enum ENThousandSeparator { tsPeriod }

    /// <summary>The kind of object a response holds; 006 compares its name (GetAsString).</summary>
    public enum ENObjectType { ItemInventoryRet, ItemInventoryAssemblyRet, ItemNonInventoryRet }
}
