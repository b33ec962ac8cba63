''' <summary>
''' The Simply account classes (nAcctClass) LorsaNix looks accounts up by; 4 is accounts payable in
''' the liability range, as GetAccountTypeDisplayName reads it.
''' </summary>
Public Enum eAcctTypes As Short
    actTypeAccountsPayable = 4
End Enum
