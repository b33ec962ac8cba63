Option Explicit On
Imports System.Xml.Linq

Public Class CreateICTransaction
    Inherits IntacctFunctionBase

    ''' <summary>
    ''' The only constructor shown overwrites both TransactionDate and TransactionType, so these
    ''' initial values are replaced on construction.
    ''' </summary>
    Public Property TransactionDate As Date = Now
    Public Property TransactionType As ICTransactionType = ICTransactionType.UNDEFINED

    ''' <summary>
    ''' Empty values are still written, as empty referenceno and basecurr elements, rather than left
    ''' out.
    ''' </summary>
    Public Property ReferenceNumber As String = ""
    Public Property Currency As String = ""

    ''' <summary>
    ''' Returns the list itself, so items added through it are written by GetFunction just like
    ''' those added by AddItem.
    ''' </summary>
    Public ReadOnly Property Items() As List(Of ICTransactionItem)
        Get
            Return Me._items
        End Get
    End Property

    Private _items As New List(Of ICTransactionItem)

    Sub New(ByVal type As ICTransactionType, ByVal created As Date)
        Me.TransactionType = type
        Me.TransactionDate = created
    End Sub
    Public Sub AddItem(ByVal item As ICTransactionItem)
        _items.Add(item)
    End Sub

    Public Overrides Function GetFunction() As System.Xml.Linq.XElement

        ' The date is split into year, month and day written with plain Integer.ToString, so a day
        ' of 5 comes out as 5, not 05; the customfields block is the same for every transaction.
        Dim node As XElement =
            <create_ictransaction>
                <transactiontype><%= Me.TransactionType.GetStringValue() %></transactiontype>
                <datecreated>
                    <year><%= Me.TransactionDate.Year.ToString() %></year>
                    <month><%= Me.TransactionDate.Month.ToString() %></month>
                    <day><%= Me.TransactionDate.Day.ToString() %></day>
                </datecreated>
                <referenceno><%= Me.ReferenceNumber %></referenceno>
                <basecurr><%= Me.Currency %></basecurr>
                <customfields>
                    <customfield>
                        <customfieldname>IxviLorKey</customfieldname>
                        <customfieldvalue>ixvilor</customfieldvalue>
                    </customfield>
                </customfields>
                <ictransitems>
                </ictransitems>
            </create_ictransaction>

        ' Items are appended in list order into the existing ictransitems element; with no items,
        ' that element is still sent, empty.
        If (_items.Count > 0) Then
            Dim itemsNode As XElement = node.Elements("ictransitems").ElementAtOrDefault(0)

            For Each i As ICTransactionItem In _items
                itemsNode.Add(i.GetFunction)
            Next
        End If

        Return node
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return True
    End Function
End Class
