Imports System.Xml.Linq
Imports System.Collections.Generic
''' <summary>
''' Builds the create_glaccount request from the properties below. The constructor derives Account
''' and PeriodEndClosing from the category it is given, and GetFunction can overwrite
''' PeriodEndClosing again before writing it.
''' </summary>
Public Class CreateGLAccount
    Inherits IntacctFunctionBase

#Region "Properties"
    Public Property AccountNumber As String = ""
    Public Property Title As String = ""
    Public Property NormalBalance As NormalBalanceType = NormalBalanceType.DEBIT
    Public Property Account As AccountType = AccountType.BALANCE_SHEET
    Public Property PeriodEndClosing As ClosingType = ClosingType.NON_CLOSING
    Public Property Status As StatusType = StatusType.ACTIVE
    Public Property RequireDepartment As Boolean = False
    Public Property RequireLocation As Boolean = False
    Public Property Taxable As Boolean = False
    ''' <summary>
    ''' Category is never written to the XML; the constructor only uses it to derive Account through
    ''' GetAccountTypeFromCategory. Its default UNKNOWN would map to INCOME_STATEMENT.
    ''' </summary>
    Public Property Category As AccountType = AccountType.UNKNOWN
    ''' <summary>
    ''' Written only for income-statement accounts, as closingaccountno; when left unset, an empty
    ''' element is sent.
    ''' </summary>
    Public Property CloseToAccountNumber As String = ""
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The order of assignments matters, because the closing type reads Me.Account, which must
    ''' already be derived. For example, category COGS gives Account INCOME_STATEMENT and then
    ''' CLOSING, while category CASH gives BALANCE_SHEET and then NON_CLOSING.
    ''' </summary>
    Public Sub New(accountNumber As String, _
                   title As String, _
                   category As AccountType, _
                   normalBalance As NormalBalanceType)
        Me.AccountNumber = accountNumber
        Me.Title = title
        Me.Category = category
        Me.Account = GetAccountTypeFromCategory(category)
        Me.NormalBalance = normalBalance
        Me.PeriodEndClosing = IIf(Me.Account = AccountType.INCOME_STATEMENT, ClosingType.CLOSING, ClosingType.NON_CLOSING) 'cannot be an income stmt account and non-closing
    End Sub
#End Region

    ''' <summary>
    ''' Elements are added in a fixed order, and each enum is turned into the service's wording by
    ''' the GetEnumString overload that matches its type. The call also changes PeriodEndClosing on
    ''' this instance when Account is INCOME_STATEMENT.
    ''' </summary>
    Public Overrides Function GetFunction() As XElement
        Dim _create As XElement = New XElement("create_glaccount")


        _create.Add(New XElement("glaccountno", AccountNumber))
        ' An empty or Nothing title falls back to the account number: AccountNumber "4000" with
        ' Title "" sends title "4000".
        _create.Add(New XElement("title", If(String.IsNullOrEmpty(Me.Title), Me.AccountNumber, Me.Title)))
        _create.Add(New XElement("normalbalance", GetEnumString(Me.NormalBalance)))
        _create.Add(New XElement("accounttype", GetEnumString(Me.Account)))
        _create.Add(New XElement("closingtype", GetEnumString(Me.PeriodEndClosing)))
        _create.Add(New XElement("status", GetEnumString(Me.Status)))
        ' Boolean.ToString gives "True" or "False", and ToLower turns these into "true" or
        ' "false"; the same holds for requireloc and taxable.
        _create.Add(New XElement("requiredept", Me.RequireDepartment.ToString().ToLower))
        _create.Add(New XElement("requireloc", Me.RequireLocation.ToString().ToLower))
        _create.Add(New XElement("taxable", Me.Taxable.ToString().ToLower))

        ' Account and PeriodEndClosing are public and can be changed after construction, so the
        ' income-statement rule is applied again here. Both the property and the closingtype
        ' element that is already written are forced to closing.
        If Me.Account = AccountType.INCOME_STATEMENT Then
            If Me.PeriodEndClosing <> ClosingType.CLOSING Then
                Me.PeriodEndClosing = ClosingType.CLOSING
                ' Setting Value on the element sequence sets the text of its first element, which
                ' is the single closingtype added above.
                _create.Elements("closingtype").Value = GetEnumString(Me.PeriodEndClosing)
            End If
            'must add closingaccountno
            With _create.Elements("closingtype")(0)
                ' The closing account goes directly after closingtype instead of at the end, so
                ' the two stay next to each other in the request.
                .AddAfterSelf(New XElement("closingaccountno", Me.CloseToAccountNumber))
            End With
        End If

        Return _create
    End Function

#Region "Get Enum String"
    'no need for a dictionary since there are only 2 results
    Public Shared Function GetAccountTypeFromCategory(category As AccountType)
        ' Only the balance-sheet categories listed here return BALANCE_SHEET. Every other value,
        ' including INCOME, OTHER_INCOME, INCOME_STATEMENT and UNKNOWN, falls through to
        ' INCOME_STATEMENT, as the expense case does. The function declares no return type, so its
        ' result is an Object that the caller converts back to AccountType.
        Select Case category
            Case AccountType.BALANCE_SHEET, _
                 AccountType.INVENTORY_ASSET, _
                 AccountType.CASH, _
                 AccountType.EQUITY, _
                 AccountType.LONGTERM_LIABILITY, _
                 AccountType.OTHER_CURRENT_LIABILITY, _
                 AccountType.CREDIT_CARD, _
                 AccountType.ACCOUNTS_PAYABLE, _
                 AccountType.OTHER_ASSETT, _
                 AccountType.FIXED_ASSET, _
                 AccountType.OTHER_CURRENT_ASSETS, _
                 AccountType.ACCOUNT_RECEIVABLE, _
                 AccountType.BANK, _
                 AccountType.RETAINED_EARNINGS
                Return AccountType.BALANCE_SHEET
            Case AccountType.OTHER_EXPENSE, _
                 AccountType.EXPENSE, _
                 AccountType.COGS
                Return AccountType.INCOME_STATEMENT
            Case Else
                Return AccountType.INCOME_STATEMENT
        End Select
    End Function

    ''' <summary>
    ''' Any value other than CREDIT is written as "debit".
    ''' </summary>
    Private Function GetEnumString(ByVal value As NormalBalanceType) As String
        Select Case value
            Case NormalBalanceType.CREDIT
                Return "credit"
            Case NormalBalanceType.DEBIT
                Return "debit"
            Case Else
                Return "debit"
        End Select
    End Function
    ''' <summary>
    ''' GetFunction passes Account here, and the constructor only ever sets Account to BALANCE_SHEET
    ''' or INCOME_STATEMENT. The category wordings are returned only if a caller assigns another
    ''' value to Account. Several members, and any unlisted value, return empty text.
    ''' </summary>
    Private Function GetEnumString(ByVal value As AccountType) As String
        Select Case value
            Case AccountType.BALANCE_SHEET
                Return "balancesheet"
            Case AccountType.INCOME_STATEMENT
                Return "incomestatement"
            Case AccountType.ACCOUNT_RECEIVABLE
                Return "Accounts Receivable"
            Case AccountType.ACCOUNTS_PAYABLE
                Return "Accounts Payable"
            Case AccountType.BANK
                Return ""
            Case AccountType.CASH
                Return "Cash and Cash Equivalents"
            Case AccountType.COGS
                Return "Cost of Goods Sold"
            Case AccountType.CREDIT_CARD
                Return "Credit Card and Other Service Expense"
            Case AccountType.EQUITY
                Return ""
            Case AccountType.EXPENSE
                Return ""
            Case AccountType.FIXED_ASSET
                Return "Fixed Assets"
            Case AccountType.INCOME
                Return ""
            Case AccountType.INVENTORY_ASSET
                Return "Inventory"
            Case AccountType.LONGTERM_LIABILITY
                Return ""
            Case AccountType.OTHER_ASSETT
                Return "Other Assets"
            Case AccountType.OTHER_CURRENT_ASSETS
                Return "Other Current Assets"
            Case AccountType.OTHER_CURRENT_LIABILITY
                Return "Other Current Liabilities"
            Case AccountType.OTHER_EXPENSE
                Return "Other Expenses"
            Case AccountType.OTHER_INCOME
                Return "Other Income"
            Case AccountType.RETAINED_EARNINGS
                Return "Retained Earnings"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Anything other than CLOSING is written as the non-closing wording.
    ''' </summary>
    Private Function GetEnumString(ByVal value As ClosingType) As String
        Select Case value
            Case ClosingType.NON_CLOSING
                Return "non-closing account"
            Case ClosingType.CLOSING
                Return "closing account"
            Case Else
                Return "non-closing account"
        End Select
    End Function
    ''' <summary>
    ''' Any value other than INACTIVE is written as "active".
    ''' </summary>
    Private Function GetEnumString(ByVal value As StatusType) As String
        Select Case value
            Case StatusType.ACTIVE
                Return "active"
            Case StatusType.INACTIVE
                Return "inactive"
            Case Else
                Return "active"
        End Select
    End Function
#End Region

    ''' <summary>
    ''' Returns False, whereas CreateGLTransaction, CreateProject and GLEntry return True.
    ''' </summary>
    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
