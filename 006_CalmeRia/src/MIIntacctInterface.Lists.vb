Imports IA = IntacctAPI
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceProcess
Imports System.ServiceModel
Imports Simply.ConnectionManagerService
Imports System.Text
Imports Toolkit
Imports ClientGlobals = IxviLor.ClientGlobals

Partial Public Class MIIntacctInterface
    Inherits MIAccountingInterface

#Region " Public"
    ''' <summary>
    ''' Asks for at most 1000 accounts in a single request and makes no follow-up reads. A service
    ''' error is logged and turned into Nothing; any other exception reaches the caller.
    ''' </summary>
    Public Function GetAccounts() As List(Of IA.GLAccountList.GLAccount)
        Try
            Dim acctsRequest As New IA.GetGLAccountList(1000)
            Dim response = GetIntacctResponse(Of IA.GLAccountList)(acctsRequest, 0)

            Return response.Accounts
        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "accounts"), ex.Errors)
            Return Nothing
        End Try
    End Function

    Public Function GetAPTerms() As List(Of IA.APTerm)
        Try
            ' Integer.MaxValue is passed as the list size so that all terms are requested in one
            ' call rather than paged.
            Dim response = GetIntacctResponse(Of IA.APTermsResponse)(New IA.GetAPTermsList(Integer.MaxValue), 0)
            Return response.Terms
        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "AP terms"), ex.Errors)
            Return Nothing
        End Try
    End Function

    Public Function GetCurrencies() As List(Of IA.Currency)
        Try
            ' The first query returns one page. The loop below keeps reading until the service
            ' reports nothing remaining.
            Dim response = GetIntacctResponse(Of IA.ReadCurrenciesByQueryResponse)(New IA.ReadCurrenciesByQuery(), 0)
            Dim currencies As List(Of IA.Currency) = response.Currencies

            While response.NumberRemaining > 0
                ' Progress is the latest response's Count over TotalCount. For example, Count 100
                ' and TotalCount 250 gives 100 / 250 * 100 = 40.0, and CInt makes it 40.
                Dim ratio = CInt(CDbl(response.Count) / CDbl(response.TotalCount) * 100)
                RaiseEvent ConnectionStatusChange("Reading " & response.NumberRemaining.ToString() & " more currencies from Intacct...", ratio)
                ' ReadMore continues the query on the named object rather than repeating it. Each
                ' response replaces the variable, so NumberRemaining is re-checked against the
                ' newest page.
                Dim moreRequest As New IA.ReadMore("TRXCURRENCIES")
                response = GetIntacctResponse(Of IA.ReadCurrenciesByQueryResponse)(moreRequest, 0)
                currencies.AddRange(response.Currencies)
            End While

            Return currencies
        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "currencies"), ex.Errors)
            Return Nothing
        Catch ex As Exception
            ' Rethrowing with Throw keeps the original stack trace, and the Finally block still
            ' raises ConnectionClosed.
            Throw
        Finally
            RaiseEvent ConnectionClosed()
        End Try
    End Function

    Public Function GetCustomers() As List(Of IA.Customer)
        Try
            ' Requests every customer in one call. A logged service error yields Nothing rather
            ' than an empty list.
            Dim cReader = GetIntacctResponse(Of IA.CustomerListResponse)(New IA.GetCustomerList(Integer.MaxValue), 0)
            Return cReader.Customers
        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "customers"), ex.Errors)
            Return Nothing
        End Try
    End Function

    Public Function GetCustomers(ByVal fields As String()) As List(Of IA.Customer)
        Try
            ' This overload passes the caller's field names to the list request and handles errors
            ' the same way as the overload without parameters.
            Dim cReader = GetIntacctResponse(Of IA.CustomerListResponse)(New IA.GetCustomerList(fields), 0)
            Return cReader.Customers
        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "customers"), ex.Errors)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' tCount caps how many items are requested and defaults to Integer.MaxValue.
    ''' </summary>
    Public Function GetICItems(Optional ByVal tCount As Integer = Integer.MaxValue) As List(Of IA.Item)
        Try
            Dim iReader As New IA.GetItemList(tCount)
            ' add filters for mat'l, non-stock and makeup
            iReader.Filter = New IA.ListFilter().
                BeginLogical(IA.ListFilter.LogicalOperators._AND).
                    BeginLogical(IA.ListFilter.LogicalOperators._OR).
                        AddExpression("itemtype", IA.ListFilter.ExpressionOperators._EQ, IA.Item.ItemType.NonInventory.GetStringValue()).
                        AddExpression("itemtype", IA.ListFilter.ExpressionOperators._EQ, IA.Item.ItemType.Service.GetStringValue()).
                        AddExpression("itemtype", IA.ListFilter.ExpressionOperators._EQ, IA.Item.ItemType.Inventory.GetStringValue()).
                    EndLogical().
                    BeginLogical(IA.ListFilter.LogicalOperators._OR).
                        AddExpression("enable_bins", IA.ListFilter.ExpressionOperators._EQ, "false").
                        AddExpression("enable_bins", IA.ListFilter.ExpressionOperators._ISBLANK, String.Empty).
                    EndLogical().
                EndLogical()

            ' Items are read in a single request with no paging loop.
            Dim response = GetIntacctResponse(Of IA.ItemListResponse)(iReader, 0)
            Return response.Items
        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "items"), ex.Errors)
            Return Nothing
        End Try
    End Function

    Public Function GetLocations() As List(Of IA.Location)
        Try
            Dim reader = GetIntacctResponse(Of IA.LocationListResponse)(New IA.GetLocationList(Integer.MaxValue), 0)
            Return reader.Locations
        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "locations"), ex.Errors)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' With no classes, no filter is set and every PO transaction the request returns comes back.
    ''' </summary>
    Public Function GetPOTransactions(ByVal ParamArray classes As IA.POTransaction.Classes()) As List(Of IA.POTransaction)
        Try
            Dim request As New IA.GetPOTransactionList
            If classes.Length > 0 Then
                ' find all visible transaction definitions that could be PO documents.  let's get the 'PO documents' for the specified classes
                Dim tds = (From def In GetTransactionDefs(IA.TransactionDef.Types.PO)
                           Where classes.Any(Function(c) c.GetStringValue() = def.[Class])).ToList()
                ' No definition for these classes means no transaction of them.
                If tds.Count = 0 Then Return New List(Of IA.POTransaction)
                Dim filter As New IA.ListFilter
                ' With two or more matching definitions, for example IDs A and B, the filter
                ' becomes (transactiontype = A OR transactiontype = B). With one, it is a single
                ' expression without an OR group.
                If tds.Count > 1 Then
                    filter.BeginLogical(IA.ListFilter.LogicalOperators._OR)
                    For Each td In tds
                        filter.AddExpression("transactiontype", IA.ListFilter.ExpressionOperators._EQ, td.ID)
                    Next
                    filter.EndLogical()
                Else
                    filter.AddExpression("transactiontype", IA.ListFilter.ExpressionOperators._EQ, tds(0).ID)
                End If
                request.Filter = filter
            End If

            Dim response = GetIntacctResponse(Of IA.POTransactionListResponse)(request, 0)
            Return response.Transactions

        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "PO transactions"), ex.Errors)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' With no classes, the query is skipped and soDocs stays empty, so an empty list is returned
    ''' rather than Nothing.
    ''' </summary>
    Public Function GetSOTransactions(ByVal ParamArray classes As IA.SOTransaction.Classes()) As List(Of IA.SOTransaction)
        Try
            Dim soDocs As New List(Of IA.SOTransaction)

            If classes.Any() Then
                Dim filter As New IA.FilterExpression
                filter.BeginLogical(IA.FilterExpression.LogicalOperators._AND)

                ' Duplicate classes are removed first, so passing the same class twice still
                ' yields one expression and no OR group.
                Dim docClasses = (From c In classes Distinct).ToList()

                ' The OR group is opened only for two or more classes. It sits inside the outer
                ' AND together with the three STATE exclusions below.
                If docClasses.Count > 1 Then
                    filter.BeginLogical(IA.FilterExpression.LogicalOperators._OR)
                End If
                docClasses.ForEach(Sub(c) filter.AddExpression("CLASSDOCUMENT", IA.FilterExpression.ExpressionOperators._EQ, c.GetStringValue))
                If docClasses.Count > 1 Then
                    filter.EndLogical()
                End If

                ' we don't need canceled or closed invoices
                filter.AddExpression("STATE", IA.FilterExpression.ExpressionOperators._NOTEQ, IA.SOTransaction.States.Canceled.GetStringValue())
                filter.AddExpression("STATE", IA.FilterExpression.ExpressionOperators._NOTEQ, IA.SOTransaction.States.Closed.GetStringValue())
                ' Expired documents are excluded as well as canceled and closed ones.
                filter.AddExpression("STATE", IA.FilterExpression.ExpressionOperators._NOTEQ, IA.SOTransaction.States.Expired.GetStringValue())

                filter.EndLogical()

                ' The third argument is the starting offset for the page and the second is 1000.
                Dim request As New IA.QuerySODocument(filter, 1000, 0, Nothing)
                Dim response = GetIntacctResponse(Of IA.QuerySODocumentsResponse)(request, 0)
                soDocs = response.OrderEntryTransactionList

                While response.NumberRemaining > 0
                    ' Paging here moves the offset forward by Count + Offset. For example, a first
                    ' page at offset 0 with Count 1000 makes the next request start at 1000, then
                    ' 2000, and so on.
                    response = GetIntacctResponse(Of IA.QuerySODocumentsResponse)(New IA.QuerySODocument(filter, 1000, response.Count + response.Offset, Nothing), 0)
                    soDocs.AddRange(response.OrderEntryTransactionList)
                End While
            End If

            If soDocs.Count > 0 Then
                ' Builds one OR condition over the distinct header Record values. For example,
                ' records S1 and S2 give "(DOCHDRNO = 'S1' OR DOCHDRNO = 'S2') ".
                Dim whereClause As String = String.Format("(DOCHDRNO = '{0}') ", String.Join("' OR DOCHDRNO = '", (From txn In soDocs Select txn.Record).Distinct()))
                ' Lines are read 1000 at a time. Further pages come through ReadMore on
                ' SODOCUMENTENTRY, like the currency loop.
                Dim soDocDetailsReader = GetIntacctResponse(Of IA.ReadOrderEntryTransactionLinesByQueryResponse)(New IA.ReadOrderEntryTransactionLinesByQuery(whereClause, 1000), 0)
                Dim soDocLines = soDocDetailsReader.OrderEntryTransactionLineList

                While soDocDetailsReader.NumberRemaining > 0
                    Dim moreRequest As New IA.ReadMore("SODOCUMENTENTRY")
                    soDocDetailsReader = GetIntacctResponse(Of IA.ReadOrderEntryTransactionLinesByQueryResponse)(moreRequest, 0)
                    soDocLines.AddRange(soDocDetailsReader.OrderEntryTransactionLineList)
                End While

                ' put some items in each sales order invoice
                For Each soDoc In soDocs
                    ' Only the line's DocId is uppercased before it is compared with the header's
                    ' Record. Every header gets a list here, which may be empty when no line
                    ' matches.
                    soDoc.Items = (From li In soDocLines
                                   Where UCase(li.HeaderRecord) = soDoc.Record).ToList()
                Next

                ' For some reason, Intacct sometimes returns negative quantities on Sales Order documents.  I have
                ' no explanation for this, thus, I assume it's just a data error on their side.  In MI, negative
                ' sales prices are perfectly reasonable, but negative quantities are not.  We can treat them as returns, 
                ' but in MI that's different and I don't think they're part of any sales order.

                ' So, we have to strip out any items with a qty of 0 or less.
                ' This is also true for the SO and DO formulas, but they already filter out anything less than 0.
                Dim filteredSoTxns As New List(Of IA.SOTransaction)
                ' Lazy defers building the SalesOrder type-string list until the first document
                ' that keeps at least one positive line needs it.
                Dim salesDocTypes = New Lazy(Of List(Of String))(Function() IA.IntacctExtensions.GetStringValues(IA.SOTransaction.Classes.SalesOrder))
                For Each r In soDocs
                    ' The loop fills a new Items list on the clone, so the list held by r is not
                    ' reassigned. Lines with quantities 5, 0 and -2 leave only the line with 5.
                    Dim newTxn As IA.SOTransaction = r.Clone()
                    newTxn.Items = New List(Of IA.SOTransaction.Item)
                    For Each i In r.Items
                        If i.Quantity > 0 Then
                            newTxn.Items.Add(i.Clone())
                        End If
                    Next

                    ' The setting is read again for every document. Any value other than
                    ' Boolean.TrueString counts as false.
                    Dim considerInvoice = ParseConfigSetting("IntacctConsiderInvoiceAsDemand") = Boolean.TrueString
                    ' remove Sales Docs that are invoices if the config setting is false
                    Dim addTxn = True
                    ' A document left with no positive-quantity lines is dropped whatever its type
                    ' or the setting.
                    If newTxn.Items.Count > 0 Then
                        ' Only types listed in the SalesOrder string values depend on the setting;
                        ' every other type is always kept. For example, with the setting False, a
                        ' document of a listed type is dropped.
                        If salesDocTypes.Value.Contains(newTxn.Type) Then
                            addTxn = considerInvoice
                        End If

                        If addTxn Then
                            filteredSoTxns.Add(newTxn)
                        End If
                    End If
                Next
                ' The filtered clones replace the fetched list, so the caller never sees the
                ' unfiltered documents.
                soDocs = filteredSoTxns
            End If

            Return soDocs

        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "SO transactions"), ex.Errors)
            Return Nothing
        Catch ex As Exception
            ' Unlike GetCurrencies, an unexpected exception is not rethrown. Its message is added
            ' to errTable and Nothing is returned.
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message, "", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' GetPOTransactions uses this list to turn PO classes into definition IDs. A service error
    ''' makes it return Nothing.
    ''' </summary>
    Public Function GetTransactionDefs(ByVal type As IA.TransactionDef.Types) As List(Of IA.TransactionDef)
        Try
            Dim td As New IA.GetTransactionDefList(type)
            Dim response = GetIntacctResponse(Of IA.TransactionDefListResponse)(td, 0)
            Return response.Defs

        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "transaction definitions"), ex.Errors)
            Return Nothing
        End Try
    End Function

    Public Function GetVendors() As List(Of IA.Vendor)
        Try
            Dim getvList As New IA.GetVendorList
            Dim response = GetIntacctResponse(Of IA.VendorListResponse)(getvList, 0)

            ' Only vendors whose Status is True are returned; all others are left out of the
            ' result.
            Return (From v In response.Vendors Where v.Status = True).ToList()
        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "vendors"), ex.Errors)
            Return Nothing
        End Try
    End Function

    Private Function GetVendorsLike(ByVal id As String) As List(Of IA.Vendor)
        Try
            Dim getvList As New IA.GetVendorList

            Dim filter As New IA.ListFilter
            ' The id is passed unchanged to the like operator, and no wildcard is added here.
            ' Unlike GetVendors, vendors are not filtered by status.
            filter.AddExpression("vendorid", IA.ListFilter.ExpressionOperators._LK, id)
            getvList.Filter = filter

            Dim response = GetIntacctResponse(Of IA.VendorListResponse)(getvList, 0)
            Return response.Vendors
        Catch ex As IA.IntacctResponseException
            logErrors(ClientGlobals.MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "vendors"), ex.Errors)
            Return Nothing
        End Try
    End Function

#End Region

#Region " MI funcs"

    Public Overrides Function CanHaveCaseSensitiveVendors() As Boolean
        ' Always reports True for this interface.
        Return True
    End Function

#End Region


End Class
