''' <summary>
''' CREDIT, declared first, is value 0 and so is the default for an unset field of this type.
''' </summary>
Public Enum NormalBalanceType
    CREDIT
    DEBIT
End Enum
Public Enum ClosingType
    NON_CLOSING 'Normal
    CLOSING 'Closing Entry
End Enum
Public Enum StatusType
    ACTIVE
    INACTIVE
End Enum
''' <summary>
''' UNKNOWN is value 0, so it is the default for an unset field of this type.
''' </summary>
Public Enum AccountType
    UNKNOWN
    BALANCE_SHEET
    INCOME_STATEMENT
    INVENTORY_ASSET
    CASH
    OTHER_EXPENSE
    OTHER_INCOME
    EXPENSE
    COGS
    INCOME
    EQUITY
    LONGTERM_LIABILITY
    OTHER_CURRENT_LIABILITY
    CREDIT_CARD
    ACCOUNTS_PAYABLE
    OTHER_ASSETT
    FIXED_ASSET
    OTHER_CURRENT_ASSETS
    ACCOUNT_RECEIVABLE
    BANK
    RETAINED_EARNINGS
    ' Names 006 MIIntacctInterface.ConvertToIntacctCategory uses, by meaning.
    IncomeStatement = INCOME_STATEMENT
    Liability = OTHER_CURRENT_LIABILITY
    OtherExpense = OTHER_EXPENSE
    OtherIncome = OTHER_INCOME
    FixedAsset = FIXED_ASSET
    CashReceipts = CASH
    CashDisbursements = CASH
    AccountsReceivable = ACCOUNT_RECEIVABLE
    AccountsPayable = ACCOUNTS_PAYABLE
    PrepaidExpenses = OTHER_CURRENT_ASSETS
    Inventory = INVENTORY_ASSET
    EmployeeLiability = OTHER_CURRENT_LIABILITY
    AccruedEmployeeExpense = OTHER_CURRENT_LIABILITY
    EmployeeExpense = EXPENSE
    Payroll = EXPENSE
    PayrollTaxes = EXPENSE
    ContraIncome = INCOME
    Header = UNKNOWN
End Enum
Public Enum TransactionType
    CREDIT
    DEBIT
End Enum
''' <summary>
''' Each member carries a string through its attribute, apart from its member name.
''' </summary>
Public Enum ICTransactionType
    <Toolkit.stringvalue("undefined")> UNDEFINED
    <Toolkit.stringvalue("IxviLor Inventory Transfer In")> IXVILOR_INV_TRANSFER_IN
    <Toolkit.stringvalue("IxviLor Inventory Transfer Out")> IXVILOR_INV_TRANSFER_OUT
    ' Names 006 uses (MIIntacctInterface.RangeTransfer, MIIntacctInterface.SalesOrdersAndItemTransfer): stock into sales is a transfer in.
    <Toolkit.StringValue("IxviLor Inventory Transfer In")> Debit = IXVILOR_INV_TRANSFER_IN
    <Toolkit.StringValue("IxviLor Inventory Transfer Out")> Credit = IXVILOR_INV_TRANSFER_OUT
    ' No counterpart: the kit build and unbuild documents 006 MIIntacctInterface.SalesOrdersAndItemTransfer posts.
    <Toolkit.StringValue("Build Kits")> Assembly = 3
    <Toolkit.StringValue("Disassemble Kits")> Disassembly = 4
End Enum

Public Enum DTDVersion
    <Toolkit.StringValue("2.1")> TwoOne
    <Toolkit.StringValue("3.0")> ThreeZero
End Enum
 
''' <summary>
''' Backed by a Byte; only 0, 1 and 2 are named here.
''' </summary>
Public Enum WarnDuplicate As Byte
    DoNothing = 0
    Warn = 1
    DontAllow = 2
End Enum
