Imports System.Drawing
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.ClientGlobals
Imports CalmeRia.CalvoVan.Enums
Imports System.Linq
Imports System.Collections.Generic
Imports CalmeRia.CalvoVan

Partial Public Class MIQBOInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' _service and _callback are always handed to RefreshService together before a request is
    ''' sent, and every request in this class is skipped when RefreshService returns False.
    ''' </summary>
    ' Repeats the WithEvents field _callback in MIQBOInterface.vb, which is the one built.
#If False Then
    Private Property _callback As CalvoVanRequestCallback
#End If

#Region "Accounts"

    ''' <summary>
    ''' Answers from memory where it can, then falls back to a filtered query. _allAccountsList
    ''' answers any name list, while AccountList is used only when every distinct requested name
    ''' is in it. For example, names {"Sales","Sales","COGS"} give two distinct names; if
    ''' AccountList holds only Sales the count is 1, not 2, so a query is made.
    ''' </summary>
    Public Function GetAccounts(Optional accountNames As List(Of String) = Nothing, Optional accountType As String = Nothing, Optional includeInactive As Boolean = False) As List(Of QBOAccount)
        If accountNames IsNot Nothing Then
            If _allAccountsList IsNot Nothing Then 'Most encompassing list
                ' Matching either the short Name or the FullyQualifiedName lets a nested
                ' account such as "Parent:Child" be requested either way.
                Return _allAccountsList.Where(Function(x) accountNames.Contains(x.Name) OrElse accountNames.Contains(x.FullyQualifiedName)).ToList
            ElseIf AccountList IsNot Nothing Then 'BasicAccountList layers upon AllAccounts, so it would be a subset of that if it existed
                Dim distinctAcctNames = accountNames.Distinct.ToList()
                Dim count As Integer = 0
                For Each actName In distinctAcctNames
                    Dim thisName = actName
                    If AccountList.Exists(Function(x) x.Name = thisName OrElse x.FullyQualifiedName = thisName) Then
                        count += 1
                    End If
                Next
                If count = distinctAcctNames.Count Then
                    Return AccountList.Where(Function(x) accountNames.Contains(x.Name) OrElse accountNames.Contains(x.FullyQualifiedName)).ToList()
                End If
            End If
        End If

        Dim filters As New List(Of String)
        If accountNames IsNot Nothing Then
            Dim distinctAcctNames = accountNames.Distinct.ToList()

            'Sanitize any single quote characters in the search string to get around the API bug.
            For i As Integer = 0 To distinctAcctNames.Count - 1
                SanitizeQBOSearchString(distinctAcctNames(i))
            Next
            ' The distinct names become one IN clause, e.g. FullyQualifiedName IN
            ' ('Sales','COGS'); here names are compared only against FullyQualifiedName,
            ' unlike the in-memory matches above.
            filters.Add(String.Format("FullyQualifiedName IN ('{0}')", String.Join("','", distinctAcctNames)))
        End If
        ' Under VB string comparison Nothing equals the empty string, so an empty accountType
        ' also adds no AccountType filter.
        If accountType <> Nothing Then
            Dim searchAccountType As String = accountType
            SanitizeQBOSearchString(searchAccountType)
            filters.Add(String.Format("AccountType = '{0}'", searchAccountType))
        End If
        ' Listing both values widens the query so inactive accounts come back alongside active
        ' ones.
        If includeInactive Then
            filters.Add("Active IN (True, False)")
        End If
        ' The result replaces AccountList, so later calls check their names against this
        ' latest query only.
        AccountList = getAllAccountRecords(rmLocal.GetString("gettingAccountData"), filters)
        If AccountList IsNot Nothing Then
            If accountNames IsNot Nothing Then
                Return AccountList.Where(Function(x) accountNames.Contains(x.Name) OrElse accountNames.Contains(x.FullyQualifiedName)).ToList
            Else
                Return AccountList.ToList
            End If
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Reads the QBAPAccount option and turns it into a name/Id reference. If the account
    ''' cannot be confirmed, an error row naming it is added and Nothing is returned, so callers
    ''' must cope with a missing reference.
    ''' </summary>
    Private Function getAPAccountRef() As QBOReferenceType
        Dim accountName As String = IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBAPAccount")

        If CheckAccountExists(Nothing, accountName) Then
            Dim fullAcct As QBOAccount = getAccount(accountName)
            Return New QBOReferenceType() With {.name = fullAcct.Name, .Value = fullAcct.Id}
        Else
            Dim errMsg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "transAccountMissing", {accountName})
            InsertErrRow(errTable, 0, "", errMsg, 0, "", "", False)
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Returns Nothing instead of raising when getAccount finds no match, leaving reporting to
    ''' the caller.
    ''' </summary>
    Private Function getAccountRef(accountName As String) As QBOReferenceType
        Dim fullAcct As QBOAccount = getAccount(accountName)
        If fullAcct Is Nothing Then
            Return Nothing
        Else
            Return New QBOReferenceType() With {.name = fullAcct.Name, .Value = fullAcct.Id}
        End If
    End Function

    ''' <summary>
    ''' When an account with the same number or fully qualified name already exists, the
    ''' argument itself is returned rather than the stored record.
    ''' </summary>
    Private Function createQBOAccount(account As QBOAccount) As QBOAccount


        If CheckAccountExists(account.AcctNum, account.FullyQualifiedName) Then
            Return account
        Else
            If RefreshService(_service, _callback) Then
                ' The flag is raised before the request and awaited until it drops to False;
                ' the reset after the wait clears it whatever ended the wait, so later guarded
                ' calls are not left blocked.
                _accountCreationInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("creatingAccount"), 0)

                _service.CreateAccount(account)

                'Create a task returning a boolean to replace waitForServiceRequest like QBORestService does.
                waitForServiceResults(Function() _accountCreationInProgress = False, True)
                _accountCreationInProgress = False

            End If
            ' The new account is looked up in AccountList by FullyQualifiedName against the
            ' requested FullyQualifiedName. This runs even when RefreshService failed, SingleOrDefault
            ' throws if two entries share the name, and no match produces an error row and
            ' Nothing.
            Dim result As QBOAccount = AccountList.SingleOrDefault(Function(acct) acct.FullyQualifiedName = account.FullyQualifiedName)
            If result Is Nothing Then
                InsertErrRow(errTable, 0, "", rmLocal.GetString("errorCreatingAccount"), 0, "", "", False)
            End If
            Return result
        End If


    End Function

#End Region

#Region "Bills"

    Private Function checkBillExists(docNumber As String) As Boolean
        Return getBill(docNumber) IsNot Nothing
    End Function

    ''' <summary>
    ''' Searches _billsList first. Only on a miss, with no bill query running and the connection
    ''' check passing, is the service queried for that one DocNumber. The list is cleared before
    ''' the query so that anything in it afterwards came from this query, and its first entry is
    ''' returned.
    ''' </summary>
    Private Function getBill(docNumber As String) As QBOBill
        Dim result As QBOBill = Nothing

        If _billsList IsNot Nothing Then
            result = _billsList.FirstOrDefault(Function(b) b.DocNumber = docNumber)
            If result IsNot Nothing Then
                Return result
            End If
        End If

        If Not _billsRetrievalInProgress AndAlso IsQBOConnected(True, False) Then
            _billsList = Nothing
            If RefreshService(_service, _callback) Then
                _billsRetrievalInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("gettingBillData"), 0)
                Dim searchDocNumber As String = docNumber
                SanitizeQBOSearchString(searchDocNumber)
                ' The sanitized number becomes a single equality filter, e.g. DocNumber =
                ' 'INV-100'.
                _service.GetBills(New SQLQueryParams() With {.AndFilters = New List(Of String) From {String.Format("DocNumber = '{0}'", searchDocNumber)}}, False)
                waitForServiceResults(Function() _billsRetrievalInProgress = False, True)
                _billsRetrievalInProgress = False

            End If
        End If

        ' An empty result list is treated the same as a failed query, giving Nothing.
        If _billsList IsNot Nothing AndAlso _billsList.Any Then
            result = _billsList(0)
        End If

        Return result
    End Function

#End Region

#Region "Classes"

    ''' <summary>
    ''' Returns True at once when the class is already known. Otherwise it splits a colon path
    ''' into parent path and leaf, makes sure the parent chain exists by calling itself, then
    ''' creates the leaf under the parent reference and reports whether creation succeeded.
    ''' </summary>
    Private Function createQBOClass(className As String) As Boolean
        If Not checkClassExists(className) Then

            ' If this Class is under a Parent Class or Classes, instantiate that and link it here.
            ' As a default case, if no parent is found, the Class will be assigned as a top level Class.
            ' It is up to the user to manually manage Parent Classes if subclasses do not import correctly.
            ' We *do* let users send over multiple subclasses (up to the QBO limit) if multiple parent level
            ' needs to be created but not because of the true subclass-parent structure is maintained, but because
            ' of limitations presented by Sage50 (cat1\cat2\cat3\...\GrandParent:Parent:Child ...)
            Dim parentClassName As String = Nothing
            ' Example: "Dept:East:Sales" splits into three parts, so parentClassName becomes
            ' "Dept:East" and the class created here is named "Sales".
            Dim splitClasses() As String = className.Split(":"c)
            If splitClasses.Length > 1 Then
                Dim parentClasses(splitClasses.Length - 2) As String
                For i As Integer = 0 To splitClasses.Length - 2
                    parentClasses(i) = splitClasses(i)
                Next

                parentClassName = String.Join(":", parentClasses)
                className = splitClasses(splitClasses.Length - 1)
            End If


            ' Only the leaf name is truncated to QBOMaximumOtherNameLength; the parent path
            ' stays whole for the recursive call and the parent lookup.
            Dim newClass As New QBOClass() With {.Name = Truncate(className, IxviLor.ClientGlobals.MIConfigManager.AppSettings.QBOMaximumOtherNameLength)}

            If parentClassName IsNot Nothing Then

                ' Recursively create the entire parent Class tree if it doesn't exist.
                ' This will continue up until the top most parent is reached.
                createQBOClass(parentClassName)
                ' For "Dept:East" the recursion creates "Dept" before "East", so ancestors are
                ' made from the top down. If the lookup finds nothing, ParentRef stays Nothing
                ' and the class is created at the top level.
                newClass.ParentRef = getClassRef(parentClassName)

            End If

            ' Cleared so a class left from an earlier creation cannot be mistaken for success
            ' of this one.
            _newlyCreatedClass = Nothing

            ' Create the Class
            If RefreshService(_service, _callback) Then
                _classCreationInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("creatingClass"), 0)

                _service.CreateClass(newClass)

                ' Create a task returning a boolean to replace waitForServiceRequest like QBORestService does.
                waitForServiceResults(Function() _classCreationInProgress = False, True)
                _classCreationInProgress = False

            End If

            ' The error message names only the leaf class, not its parent path.
            If _newlyCreatedClass Is Nothing Then
                ' The Class did not successfully get created; add the error row and return false.
                InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") &
                             IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "unableToCreateClass", {className}), 0, "", "", False)
            End If

            Return _newlyCreatedClass IsNot Nothing

        Else

            Return True

        End If
    End Function

    Private Function checkClassExists(className As String) As Boolean

        Return getClass(className) IsNot Nothing

    End Function

    ''' <summary>
    ''' Calls getClasses each time, but a fetch happens only while the list is unloaded. The
    ''' match is on the exact colon path built from Name and its parents, and SingleOrDefault
    ''' throws when two classes share it.
    ''' </summary>
    Private Function getClass(className As String) As QBOClass
        getClasses()

        If _classesList Is Nothing Then
            Return Nothing
        Else
            Return _classesList.SingleOrDefault(Function(m) getClassPath(m) = className)
        End If

    End Function

    Private Function getClassPath(cls As QBOClass) As String
        Dim path As String = cls.Name
        Dim parentRef As QBOReferenceType = cls.ParentRef
        Do While parentRef IsNot Nothing
            Dim parentId = parentRef.Value
            Dim parent As QBOClass = _classesList.FirstOrDefault(Function(c) c.Id = parentId)
            If parent Is Nothing Then Exit Do
            path = parent.Name & ":" & path
            parentRef = parent.ParentRef
        Loop
        Return path
    End Function

    ''' <summary>
    ''' Three guards apply: the list is unloaded, no retrieval is running and the connection
    ''' check passes. The retrieval flag keeps a nested call from starting a second fetch while
    ''' one is outstanding.
    ''' </summary>
    Private Sub getClasses()
        If _classesList Is Nothing AndAlso Not _classesRetrievalInProgress AndAlso IsQBOConnected(True, False) Then

            If RefreshService(_service, _callback) Then
                _classesRetrievalInProgress = True
                ChangeConnectionStatus(rmLocal.GetString("gettingClassData"), 0)

                _service.GetClasses(New SQLQueryParams(), False)
                waitForServiceResults(Function() _classesRetrievalInProgress = False, True)
                _classesRetrievalInProgress = False

            End If

        End If
    End Sub

    ''' <summary>
    ''' Same pattern as getAccountRef: Nothing when the class is not found, otherwise its name
    ''' and Id.
    ''' </summary>
    Private Function getClassRef(className As String) As QBOReferenceType
        Dim fullClass As QBOClass = getClass(className)
        If fullClass Is Nothing Then
            Return Nothing
        Else
            Return New QBOReferenceType() With {.name = fullClass.Name, .Value = fullClass.Id}
        End If
    End Function

#End Region

#Region "Currencies"

    ''' <summary>
    ''' Same load-once guard as getClasses; the list is fetched unfiltered and kept once loaded.
    ''' </summary>
    Private Sub getCurrencies()
        If _currenciesList Is Nothing AndAlso Not _currenciesRetrievalInProgress AndAlso IsQBOConnected(True, False) Then

            If RefreshService(_service, _callback) Then
                _currenciesRetrievalInProgress = True

                ChangeConnectionStatus(rmLocal.GetString("gettingCurrenciesData"), 0)

                _service.GetCurrencies(New SQLQueryParams())
                waitForServiceResults(Function() _currenciesRetrievalInProgress = False, True)
                _currenciesRetrievalInProgress = False

            End If

        End If

    End Sub

#End Region

#Region "Items"

    ''' <summary>
    ''' Wraps the single name in a list, then picks the exact Name match from the result, so
    ''' cache use and the estimate option pass straight through. Duplicate names make
    ''' SingleOrDefault throw.
    ''' </summary>
    Private Function getQBOSalesItem(itemName As String, Optional includeQtyOnSalesEstimate As Boolean = False, Optional useCache As Boolean = True) As QBOItem
        Dim itmList = getAllItemRecords({itemName}.ToList, includeQtyOnSalesEstimate, useCache)
        If itmList IsNot Nothing Then
            Return itmList.SingleOrDefault(Function(c) c.Name = itemName)
        Else
            Return Nothing
        End If
    End Function

#End Region

    ''' <summary>
    ''' Serves the names from the shared memory cache when every one is already there. Otherwise
    ''' it queries the service in batches of 200 names and pages of MaxRecordsReturnable,
    ''' optionally adds quantities on sales estimates, merges the results into the cache and
    ''' returns only the requested names.
    ''' </summary>
    Private Function getAllItemRecords(itemNames As List(Of String), Optional includeQtyOnSalesEstimate As Boolean = False, Optional useCache As Boolean = True) As List(Of QBOItem)
        Try
            Dim allItems As List(Of QBOItem)
            Dim itemNamesList = itemNames.Distinct.ToList()
            ' A separate cache entry per flag value, e.g. "QBOItems-True", keeps items with
            ' estimate quantities apart from those without.
            Dim cacheKey As String = $"QBOItems-{includeQtyOnSalesEstimate.ToString()}"
            Dim existingItems As List(Of QBOItem) = IxviLor.SharedGlobals.MIMemoryCache.GetObject(Of List(Of QBOItem))(cacheKey)

            Dim allItemsFound As Boolean = False
            If useCache AndAlso existingItems IsNot Nothing Then
                Dim cntr As Integer = 0
                For Each itm In itemNamesList
                    If existingItems.Exists(Function(i) i.Name = itm) Then
                        cntr += 1
                    End If
                Next
                ' The cache is used only when every distinct requested name is present; one
                ' miss refetches the whole list of names.
                If cntr = itemNamesList.Count Then 'Found object in the cache
                    Return existingItems.Where(Function(i) itemNamesList.Contains(i.Name)).ToList
                End If
            End If

            ' Returns Nothing without touching the cache when not connected or when
            ' RefreshService fails; the Finally block still closes the status.
            If Not (IsQBOConnected(True, False) AndAlso RefreshService(_service, _callback)) Then Return Nothing
            'Sanitize any single quote characters in the search string to get around the API bug.
            Dim searchNamesList As New List(Of String)(itemNamesList)
            For i As Integer = 0 To searchNamesList.Count - 1
                SanitizeQBOSearchString(searchNamesList(i))
            Next

            allItems = New List(Of QBOItem)
            Dim itemPosition As UInteger = 0
            ' The outer loop feeds the IN filter 200 names at a time. With 450 names the
            ' batches start at 0, 200 and 400, and the loop ends when Skip(600) yields
            ' nothing.
            Do
                Dim itemPage As Integer = 1
                Dim pcntCmplt As Integer = 0
                _itemCount = 0
                Dim filters As New List(Of String) From {
                             String.Format("FullyQualifiedName IN ('{0}')", String.Join("','", searchNamesList.Skip(CInt(itemPosition)).Take(200)))
                             }

                Do
                    _itemsList = Nothing

                    ChangeConnectionStatus(rmLocal.GetString("gettingItemData"), pcntCmplt)
                    ' The second argument is True only for the first page of each batch.
                    _service.GetItems(New SQLQueryParams() With {.AndFilters = filters, .Page = itemPage, .PerPage = MaxRecordsReturnable}, itemPage = 1)

                    ' The wait ends once a page has been stored in _itemsList. If it is still
                    ' Nothing afterwards, allItems becomes Nothing, which ends both loops and
                    ' gives a Nothing result.
                    waitForServiceResults(Function() _itemsList IsNot Nothing, True)

                    If _itemsList IsNot Nothing Then
                        allItems.AddRange(_itemsList)
                        ' Progress is pages fetched against _itemCount. With
                        ' MaxRecordsReturnable 100 and _itemCount 250 it runs 40, 80, then 120
                        ' capped to 100, ending after page 3. If _itemCount stays 0, the
                        ' division gives infinity, which is capped to 100, so one page is
                        ' fetched.
                        pcntCmplt = CInt(Math.Min(Math.Floor((itemPage * MaxRecordsReturnable) / _itemCount * 100), 100))
                        itemPage += 1
                    Else
                        allItems = Nothing
                    End If
                Loop Until pcntCmplt = 100 OrElse allItems Is Nothing 'Empty Lists will cannot look through these pages completely.

                itemPosition += CUInt(200)

            Loop Until Not itemNamesList.Skip(CInt(itemPosition)).Any OrElse allItems Is Nothing


            'Update CachedObject
            _itemsList = allItems

            If allItems IsNot Nothing Then
                ' An empty result skips the estimate step and the cache update and returns an
                ' empty list.
                If allItems.Any Then
                    If includeQtyOnSalesEstimate Then
                        ' Estimates are fetched only from the earliest CreateTime among the
                        ' found items onward, with that date formatted yyyy-MM-dd.
                        Dim minCreateDate = allItems.Min(Function(i) i.MetaData.CreateTime)
                        Dim filters As New List(Of String)
                        filters.Add(String.Format("TxnDate >= '{0}'", minCreateDate.ToString("yyyy-MM-dd")))
                        Dim estimates = GetAllSalesTransactions(SalesTransactionTypeEnum.Estimate,
                                                                rmLocal.GetString("gettingSalesEstimateData"),
                                                                filters,
                                                                Nothing,
                                                                True)
                        ' When estimates cannot be fetched the whole call returns Nothing and
                        ' the cache is left unchanged.
                        If estimates Is Nothing Then
                            Return Nothing
                        Else
                            For Each itm In allItems
                                ' Each item's QtyOnSalesEstimate is the sum, over all fetched
                                ' estimates, of the quantity GetItemQtyFromSalesTxn reports
                                ' for that item's Id.
                                itm.QtyOnSalesEstimate = estimates.Sum(Function(t) t.GetItemQtyFromSalesTxn(itm.Id))
                            Next
                        End If
                    End If


                    ' The cache is read again so entries stored since the first check are
                    ' kept; each fetched item replaces any cached item with the same name.
                    existingItems = IxviLor.SharedGlobals.MIMemoryCache.GetObject(Of List(Of QBOItem))(cacheKey)
                    If existingItems Is Nothing Then
                        existingItems = allItems
                    Else
                        For Each itm In allItems
                            existingItems.RemoveAll(Function(i) i.Name = itm.Name)
                            existingItems.Add(itm)
                        Next

                    End If
                    'Update the Cache
                    IxviLor.SharedGlobals.MIMemoryCache.SetObject(Of List(Of QBOItem))(cacheKey, existingItems)
                End If
                Return allItems.Where(Function(i) itemNamesList.Contains(i.Name)).ToList 'Exclude those items that were just added in the cache when not enough where found.
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Any exception is recorded as an error row carrying ex.Message and yields
            ' Nothing.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("errorGettingItems"), 0, ex.Message, "", False)
            Return Nothing
        Finally
            ' Runs on every exit, including the early return of cached items, so the status
            ' display is always closed.
            CloseConnectionStatus()
        End Try
    End Function

    ''' <summary>
    ''' Posts one balanced journal entry: a debit line on debitAccountRef and a credit line on
    ''' creditAccountRef for the same amount, both tagged with the vendor. For example, amount
    ''' 125.50 debits one account and credits the other by 125.50, netting to zero. The optional
    ''' linked transaction is attached to both lines.
    ''' </summary>
    Private Sub createOffsetJournalEntry(transDate As DateTime, amount As Decimal, sbmVendorRef As QBOReferenceType, creditAccountRef As QBOReferenceType, debitAccountRef As QBOReferenceType, Optional linkedTxn As QBOLinkedTxn = Nothing)
        Dim theTxn As New QBOJournalEntry() With {
                                                  .TxnDate = transDate,
                                                  .DocNumber = "SBMOFFSET"
                                                 }
        Dim lines As New List(Of QBOLine)
        ' One entity reference object is shared by both lines, so both carry the same vendor.
        Dim entityTypeRef As New CalvoVan.QBOEntityTypeRef() With {
                                                 .EntityRef = sbmVendorRef,
                                                 .Type = EntityTypeEnum.Vendor
                                                }
        Dim debitLine As New QBOLine() With {
                                              .Amount = amount,
                                              .Description = "SBM Sales Transfer Offset",
                                              .DetailType = LineDetailTypeEnum.JournalEntryLineDetail,
                                              .JournalEntryLineDetail = New QBOJournalEntryLineDetail() With {.PostingType = PostingTypeEnum.Debit,
                                                                                                              .Entity = entityTypeRef,
                                                                                                              .AccountRef = debitAccountRef}
                                            }
        If linkedTxn IsNot Nothing Then
            debitLine.LinkedTxn = New List(Of QBOLinkedTxn) From {linkedTxn}
        End If
        lines.Add(debitLine)
        Dim creditLine As New QBOLine() With {
                                              .Amount = amount,
                                              .Description = "SBM Sales Transfer Offset",
                                              .DetailType = LineDetailTypeEnum.JournalEntryLineDetail,
                                              .JournalEntryLineDetail = New QBOJournalEntryLineDetail() With {.PostingType = PostingTypeEnum.Credit,
                                                                                                              .Entity = entityTypeRef,
                                                                                                              .AccountRef = creditAccountRef}
                                            }
        If linkedTxn IsNot Nothing Then
            creditLine.LinkedTxn = New List(Of QBOLinkedTxn) From {linkedTxn}
        End If
        lines.Add(creditLine)
        theTxn.Line = lines

        ChangeConnectionStatus(rmLocal.GetString("creatingJournalEntry"), 0)
        ' Unlike the lookups, this call is not preceded by RefreshService or followed by a
        ' wait, so nothing here checks that the entry was created.
        _service.CreateJournalEntry(theTxn)
    End Sub


#Region "Locations"

    'Understand that Departments are Locations in QBO
    ''' <summary>
    ''' Loads the departments if needed, then returns the exact Name match; duplicate names make
    ''' SingleOrDefault throw.
    ''' </summary>
    Private Function getLocation(locationName As String) As QBODepartment
        getLocations()
        If LocationsList Is Nothing Then
            Return Nothing
        Else
            Return LocationsList.SingleOrDefault(Function(m) m.Name = locationName)
        End If
    End Function

    ''' <summary>
    ''' Same load-once guard as classes and currencies; a running retrieval blocks a second
    ''' fetch.
    ''' </summary>
    Private Sub getLocations()
        If LocationsList Is Nothing AndAlso Not _locationsRetrievalInProgress AndAlso IsQBOConnected(True, False) Then

            If RefreshService(_service, _callback) Then
                _locationsRetrievalInProgress = True

                ChangeConnectionStatus(rmLocal.GetString("gettingLocationData"), 0)

                _service.GetDepartments(New SQLQueryParams(), False)
                waitForServiceResults(Function() _locationsRetrievalInProgress = False, True)
                _locationsRetrievalInProgress = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing when the location is not found, otherwise its name and Id.
    ''' </summary>
    Private Function getLocationRef(locationName As String) As QBOReferenceType
        Dim itm As QBODepartment = getLocation(locationName)
        If itm Is Nothing Then
            Return Nothing
        Else
            Return New QBOReferenceType() With {.name = itm.Name, .Value = itm.Id}
        End If
    End Function

#End Region

#Region "Preferences"

    ''' <summary>
    ''' Loads preferences on first use and returns the home currency reference, or Nothing when
    ''' they cannot be loaded.
    ''' </summary>
    Private Function getHomeCurrencyRef() As QBOReferenceType
        If _preferences IsNot Nothing Then
            Return _preferences.CurrencyPrefs.HomeCurrency
        Else
            getPreferences()
            If _preferences IsNot Nothing Then
                Return _preferences.CurrencyPrefs.HomeCurrency
            Else
                Return Nothing
            End If
        End If
    End Function

    Private Sub getPreferences()

        ' Here the connection check gets True as its second argument, where the other loaders
        ' pass False.
        If _preferences Is Nothing AndAlso Not _preferencesRetrievalInProgress AndAlso IsQBOConnected(True, True) Then

            If RefreshService(_service, _callback) Then
                _preferencesRetrievalInProgress = True

                ChangeConnectionStatus(rmLocal.GetString("gettingPreferences"), 0)

                _service.GetPreferences()
                waitForServiceResults(Function() _preferencesRetrievalInProgress = False, True)
                _preferencesRetrievalInProgress = False

            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False when preferences cannot be loaded, so callers then treat custom
    ''' transaction numbers as disabled.
    ''' </summary>
    Private Function isCustomTxnNumbersEnabled() As Boolean
        If _preferences IsNot Nothing Then
            Return _preferences.SalesFormsPrefs.CustomTxnNumbers
        Else
            getPreferences()
            If _preferences IsNot Nothing Then
                Return _preferences.SalesFormsPrefs.CustomTxnNumbers
            Else
                Return False
            End If
        End If
    End Function

#End Region

    ''' <summary>
    ''' True only when getSalesTransaction returns a transaction. The error message is passed
    ''' ahead of the document number, with False as the last argument.
    ''' </summary>
    Public Function SalesTransactionExists(transactionType As SalesTransactionTypeEnum, connectionStatusMessage As String, docNumber As String, Optional errorFindingSalesTransactionMessage As String = Nothing) As Boolean
        Return getSalesTransaction(transactionType, connectionStatusMessage, errorFindingSalesTransactionMessage, docNumber, False) IsNot Nothing
    End Function

End Class
