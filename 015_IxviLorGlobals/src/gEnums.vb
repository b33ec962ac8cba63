''' <summary>
''' Values are explicit, so reordering members does not change their numbers; 10 to 19 are unused.
''' </summary>
Public Enum ImportFileFormats
    Excel = 0
    Single_CSV = 1
    CSV = 2
    Access = 3
    XML = 4
    ACCPAC_CSV = 5
    Quick_Books_IIF = 6
    Simply_Acc_CSV = 7
    Peachtree_CSV = 8
    Simply_Acc2008_TXT = 9
    Generic_Single_CSV = 20
    Excel365 = 21
End Enum

''' <summary>
''' Explicit numbers again, with gaps before OpenExcel at 21 and Manual at 100.
''' </summary>
Public Enum ExportImportFileFormats
    Excel = 0
    Single_CSV_File = 1
    CSV_File = 2
    Access = 3
    XML = 4
    Transactions_for_QuickBooks = 5
    Transactions_for_Simply_Acct = 6
    Transactions_for_Adagio = 7
    Transactions_for_Peachtree = 8
    Transactions_for_MSSBF = 9
    Transactions_for_Simply_Acct2008 = 10
    OpenExcel = 21
    Manual = 100
End Enum

Public Enum gAccessResource
    ORGID
    MIXPEND
    MIXCHK
    MIXCRU
End Enum

Public Enum gAccessCtl
    EXCLUSIVE
    GLSUBLEDGER
End Enum

''' <summary>
''' Implicit values run 0 to 11 in declaration order, so inserting a member renumbers those after
''' it.
''' </summary>
Public Enum LineNumberedTables
    MIBOMD
    MIBORD
    MIPOD
    MIPOC
    MIMTBD
    MIPIBD
    MIWOD
    MIMOMD
    MIMORD
    MINBTD
    MISHOPD
    MIDLOCA
End Enum

''' <summary>
''' Also implicit, 0 to 3 in this order.
''' </summary>
Public Enum AllowMrpToConsiderStock
    [Never]
    Prompt
    IncludeSubAssemblies
    ExcludeSubAssemblies
End Enum
