Imports System.Xml.Linq

''' <summary>
''' Handles parsing output from a General Ledger Account List request.
''' </summary>
Public Class GLAccountList
    Inherits ListResponse

#Region " Constructors "
    ''' <summary>
    ''' Reads a general ledger account list reply into GLAccount objects kept in reply order.
    ''' ParseResult finds the result element for the control ID, maps each glaccount element at
    ''' any depth below it to a GLAccount, and appends the results to one list shared by
    ''' Accounts and Count. GLAccount is a plain holder nested in this class, with DisplayName
    ''' combining its number and title.
    ''' </summary>
    Sub New()

    End Sub
#End Region

#Region " Public Attributes "
    ''' <summary>
    ''' Appended to on every ParseResult call and never cleared.
    ''' </summary>
    Private _accounts As New List(Of GLAccount)

    Public ReadOnly Property Accounts As List(Of GLAccount)
        Get
            Return _accounts
        End Get
    End Property

    Public Class GLAccount

        Sub New()
            ' These empty-string defaults hold only for accounts built directly. ParseResult's
            ' initializer overwrites all four, and a missing child element sets that field to
            ' Nothing.
            AccountNumber = ""
            Title = ""
            AccountType = ""
            Status = ""
        End Sub

        Public Property AccountNumber As String
        Public Property Title As String
        Public Property AccountType As String
        Public Property Status As String

        Public ReadOnly Property DisplayName
            Get
                ' For AccountNumber "1000" and Title "Cash" this gives "1000 Cash"; a Nothing
                ' part concatenates as an empty string, leaving a leading or trailing space.
                Return AccountNumber & " " & Title
            End Get
        End Property
    End Class
#End Region

#Region " Public Properties/Methods "

    ''' <summary>
    ''' Friendly name of the response operation
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Operation As String
        Get
            Return "Get General Ledger Account List"
        End Get
    End Property

    ''' <summary>
    ''' Process XML response from Intacct API and populate the list of Accounts.
    ''' </summary>
    ''' <param name="xmlResponse"></param>
    ''' <remarks></remarks>
    Protected Friend Overrides Sub ParseResult(xmlResponse As XDocument, controlID As String)

        Dim data = GetResultElement(xmlResponse, controlID).Descendants(XName.Get("glaccount", ""))
        ' The query is deferred, so the GLAccount objects are built only as the loop below
        ' enumerates it.
        Dim accts = (From a In data Select New GLAccount() With {.AccountNumber = a.Elements(XName.Get("glaccountno", "")).Value,
                                                          .Title = a.Elements(XName.Get("title", "")).Value,
                                                          .AccountType = a.Elements(XName.Get("accounttype", "")).Value,
                                                          .Status = a.Elements(XName.Get("status", "")).Value
                                                      })

        For Each acct In accts
            _accounts.Add(acct)
        Next

    End Sub

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return _accounts.Count
        End Get
    End Property

#End Region

End Class
