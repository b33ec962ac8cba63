''' <summary>
''' The column names of the account finder's table (MIAccountingAccountFinder) and its grid band,
''' as the connector account finders fill them.
''' </summary>
Public Module CPAAccountFinderDS
    Public Const ROOT_GRID_BAND As Integer = 0
    Public Const DESCRIPTION_FN As String = "Name"
    Public Const FULLNAME_FN As String = "FullName"
    Public Const ACCT_NUM_FN As String = "AcctNum"
    Public Const ACCT_TYPE_FN As String = "Type"
    Public Const ISACTIVE_FN As String = "Active"
End Module
