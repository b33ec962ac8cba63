Imports MIUIBase
Imports IxviLor.Client.SharedGlobals
Imports IxviLor.ClientGlobals
Imports CalmeRia.CalvoVan
Imports CalmeRia.CalvoVan.Enums
Imports System.ServiceModel
Imports IxviLor.Client.TblDefManager
Imports IxviLor.Client.NetControlLibrary
Imports Infragistics.Win
Imports IxviLor.Client
Imports Toolkit

Partial Public Class MIQBOInterface
    Inherits MIAccountingInterface

#Region "Class Variables"

    ''' <summary>
    ''' Handed to RefreshService together with _service before each batch is posted.
    ''' </summary>
    ' Repeats the WithEvents field _callback in MIQBOInterface.vb, which is the one built.
#If False Then
    Private Property _callback As CalvoVanRequestCallback
#End If

#End Region

    ''' <summary>
    ''' Takes the ProcTbl0 rows as entry headers and the ProcTbl1 rows as their lines, matched on
    ''' the entry column. It builds one journal entry per header and sends every entry in a single
    ''' CreateJournalEntries call. Any error stops the work before anything is sent.
    ''' </summary>
    Public Overrides Function AddLedgerEntriesFromDS(subledgerDS As DataSet,
                                                     consolidation As Integer) As DataTable

        Try


            Dim rowCount As Integer = subledgerDS.Tables("ProcTbl0").Rows.Count

            Dim statusMessage As String

            ' An empty header table returns errTable unchanged, with no attempt to connect.
            If rowCount <= 0 Then
                Return errTable
            End If

            If Not IsQBOConnected(True, False) Then
                Return errTable
            End If


            ' Cleared first so that values from an earlier call cannot be used if getPreferences
            ' fails to set it.
            _preferences = Nothing
            getPreferences()

            If _preferences IsNot Nothing Then
                If _preferences.AccountingInfoPrefs.BookCloseDateSpecified Then
                    ' Each row is checked in order, and any True result aborts the posting. The
                    ' loop also ends at the first row dated on or before the book close date, once
                    ' that row has been checked, so the rows after it are not checked.
                    For Each dr As DataRow In subledgerDS.Tables("ProcTbl0").Rows
                        If checkBookCloseDateBeforePosting(dr("tranDt")) Then
                            Return errTable
                        End If
                        If dr("tranDt") <= _preferences.AccountingInfoPrefs.BookCloseDate Then
                            Exit For
                        End If
                    Next
                End If

                ' When this preference is on, nothing is posted at all; only the warning row is
                ' returned.
                If _preferences.WarnDuplicateJournalNumber Then
                    InsertErrRow(errTable, 0, "", rmLocal.GetString("periodEndError_WarnDuplicateJournalNumber"), 0, "", "")
                    Return errTable
                End If
            End If

            ' One vendor, found by SBMVendorName, is attached as the entity on every line of every
            ' entry. It is created when the lookup finds none.
            Dim myVendor = GetVendor(SBMVendorName)

            If myVendor Is Nothing Then
                CreateSBMVendor()
                myVendor = _newlyCreatedVendor
            End If

            If errTable.Rows.Count > 0 Then
                Return errTable
            End If

            Dim myRefType As New QBOReferenceType With {.name = myVendor.DisplayName, .Value = myVendor.Id}


            'Automatically create Vendors from Suppliers present in Purchase Orders...
            Dim PurchaseOrders = subledgerDS.Tables("ProcTbl0").Select("type IN (11, 12, 20)")
            ' Supplier rows are matched on types 11, 12 and 20. Every supplier must exist as a
            ' vendor before any entry is built.
            statusMessage = rmLocal.GetString("creatingPOVendors")
            Dim percent As Integer = 0
            Dim percentComplete As Double

            For Each PurchaseOrder As DataRow In PurchaseOrders
                ' Progress is measured against all header rows, not just the supplier rows, and is
                ' computed before the increment. For example, 3 supplier rows among 10 headers
                ' report 0, 10 and 20 percent.
                percentComplete = ((percent / subledgerDS.Tables("ProcTbl0").Rows.Count) * 100)
                percent += 1
                ChangeConnectionStatus(statusMessage, percentComplete)
                ' The same supplier can appear on many rows. CreateVendorFromSupplier creates a
                ' vendor only when none exists with that name, so repeats add no duplicates, but
                ' any error it records aborts the whole posting.
                CreateVendorFromSupplier(PurchaseOrder.Item("suplId"))
                If errTable.Rows.Count > 0 Then
                    Return errTable
                End If

            Next

            If consolidation = 0 Then

                ' Classes are only needed when consolidation is 0, because that is the only case
                ' where lines get a class reference below.
                CreateNeededClasses(subledgerDS.Tables("ProcTbl0"))
            End If

            ' Accounts already fetched are kept for later lines. The cache is searched by the
            ' line's id column, while a miss fetches by its name column and adds the result.
            Dim accountsList As New List(Of QBOAccount)

            Dim entryList As New List(Of QBOJournalEntry)

            Dim j As Integer = 0

            For Each dr As DataRow In subledgerDS.Tables("ProcTbl0").Rows

                percentComplete = ((j / subledgerDS.Tables("ProcTbl0").Rows.Count) * 100)
                j += 1

                statusMessage = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal,
                                                                "preparingTransactionsToSend",
                                                                {subledgerDS.Tables("ProcTbl0").Rows.Count.ToString})
                ChangeConnectionStatus(statusMessage, percentComplete)


                ' DocNumber is the prefix plus the journal number; for example, jrnlNo 42 gives
                ' "IxviLor-42".
                Dim jrnlNo As Integer = dr("jrnlNo")
                Dim entry As New QBOJournalEntry With {.TxnDate = dr("tranDt"),
                                                       .DocNumber = "IxviLor-" & jrnlNo.ToString
                                                       }
                ' The entry value goes through CDbl so that the filter compares numbers; for
                ' example, entry 17 gives "entry = 17".
                Dim selectCriteria As Object = "entry = " & CDbl(dr("entry")).ToString()

                Dim lines() As DataRow = subledgerDS.Tables("ProcTbl1").Select(selectCriteria)

                If lines.Length > 0 Then
                    Dim memo As String = String.Empty
                    ' The memo format depends on the consolidation level. Any value outside 0 to 3
                    ' leaves the memo empty.
                    Select Case consolidation
                        'v6.1 Delphi.net
                        Case 0
                            ' The text before the first "/" in the first line's desc must convert
                            ' to an Integer. For example, "105/abc" gives ENTRY: 105, while text
                            ' that is not numeric throws into the outer Catch.
                            Dim linesDescription() As String = CStr(lines(0)("desc")).Split("/"c)
                            memo = String.Format("{0}, USER: {1}, DATE: {2}, ENTRY: {3}",
                                                 rmLocal.GetString("consolidation0"),
                                                 dr("userId"),
                                                 CType(dr("tranDt"), DateTime).ToShortDateString,
                                                 CType(linesDescription(0), Integer).ToString)
                            memo &= String.Format(", JOURNAL: {0}, COMMENT: {1}",
                                                  jrnlNo.ToString,
                                                  dr("comment"))
                        Case 1
                            memo = String.Format("{0}, DATE: {1}, JOURNAL: {2}, COMMENT: {3}",
                                                 rmLocal.GetString("consolidation1"),
                                                 CType(dr("tranDt"), DateTime).ToShortDateString,
                                                 jrnlNo.ToString, dr("comment"))
                        Case 2
                            memo = String.Format("{0}, DATE: {1}, JOURNAL: {2}, COMMENT: {3}",
                                                rmLocal.GetString("consolidation2"),
                                                CType(dr("tranDt"), DateTime).ToShortDateString,
                                                jrnlNo.ToString, dr("comment"))
                        Case 3
                            memo = String.Format("{0}, DATE: {1}, JOURNAL: {2}, COMMENT: {3}",
                                                rmLocal.GetString("consolidation3"),
                                                CType(dr("tranDt"), DateTime).ToShortDateString,
                                                jrnlNo.ToString, dr("comment"))
                    End Select

                    Dim classRef As QBOReferenceType = Nothing

                    ' A class is attached only for consolidation 0, a non-empty jobId and an
                    ' option value other than "0". The same class then goes on every line of that
                    ' entry.
                    If consolidation = 0 AndAlso Not IsDBNull(dr("jobId")) AndAlso _
                       dr("jobId").Length > 0 AndAlso
                       MIConfigManager.GetOptionXML("QBOClassesFromJobs") <> "0" Then
                        classRef = getClassRef(ClassNameFromJob(dr("jobId"), dr("jobName")))
                    End If

                    Dim entryLines As New List(Of QBOLine)

                    For Each AcctngEntry As DataRow In lines

                        ' The sign of Amnt picks the posting side, and the amount sent is always
                        ' its absolute value. For example, -250.00 posts as a Debit of 250.00,
                        ' while 0 posts as a Credit of 0.
                        Dim amount As Decimal = CDec(AcctngEntry("Amnt"))

                        Dim acctLine = New QBOLine() With {.Amount = Math.Abs(amount),
                                               .Description = memo,
                                               .DetailType = LineDetailTypeEnum.JournalEntryLineDetail}

                        Dim myAccount = (From a In accountsList
                                          Where a.Id = AcctngEntry("id")).SingleOrDefault

                        If myAccount Is Nothing Then

                            ' If the account cannot be found, the whole call returns at once with
                            ' whatever getAccount recorded, and the entries prepared so far are
                            ' not sent.
                            myAccount = getAccount(AcctngEntry("name"))

                            If myAccount IsNot Nothing Then
                                accountsList.Add(myAccount)
                            Else
                                Return errTable
                            End If

                        End If

                        ' Every line carries the shared vendor reference as its entity, whatever
                        ' the account.
                        Dim lineDetail = New QBOJournalEntryLineDetail With {.AccountRef = New QBOReferenceType With {.Value = myAccount.Id,
                                                                                                                     .name = myAccount.Name},
                                                                                                                     .Entity = New QBOEntityTypeRef With {.EntityRef = myRefType,
                                                                                                                                                          .Type = EntityTypeEnum.Vendor},
                                                                                                                     .PostingType = If(amount >= 0,
                                                                                                      PostingTypeEnum.Credit,
                                                                                                      PostingTypeEnum.Debit)}

                        'Move the record here and outside the IF block (it should always be added to the current Journal Entry)
                        'Included if-statement below to allow saving in case where no class ref exists, and to avoid runtime error
                        'On Variant Or Null string.

                        If classRef IsNot Nothing Then
                            lineDetail.ClassRef = classRef
                        End If

                        acctLine.JournalEntryLineDetail = lineDetail

                        entryLines.Add(acctLine)

                    Next

                    'Only add the Journal Entry if it has lines to send
                    If entryLines.Count > 0 Then
                        entry.Line = entryLines
                        entryList.Add(entry)
                    End If

                End If
            Next
            'v2018
            If entryList.Count > 0 Then

                ' The counter must be set before the call, because the wait below finishes only
                ' when it reads zero.
                _totalJournalEntriesToBePosted = entryList.Count

                ' When RefreshService returns False, nothing is posted and no row is added here.
                If RefreshService(_service, _callback) Then
                    ChangeConnectionStatus(rmLocal.GetString("glPosting"), 0)

                    _service.CreateJournalEntries(entryList)
                    waitForServiceResults(Function() _totalJournalEntriesToBePosted = 0, False)
                End If
            Else
                ' Reached when no header produced lines; it records the nothing-to-post message as
                ' an error row.
                InsertErrRow(errTable, 0, "", rmLocal.GetString("glNoEntriesToPost"), 0, "", "")
            End If

        Catch ex As Exception
            ' Any exception, including failed conversions while building memos or filters, clears
            ' the service client and records one errorAddingGLEntry row carrying the exception
            ' message.
            _service = Nothing
            InsertErrRow(errTable, 0, "", rmLocal.GetString("errorAddingGLEntry"), 0, ex.Message, "")
        Finally
            ' Runs on every path, including the early returns inside the Try, so the status
            ' display is always closed.
            CloseConnectionStatus()
        End Try

        Return errTable

    End Function

    Public Overrides Sub AddLedgerEntry(memo As String, creditAccountName As String,
                                        creditAmount As Decimal, debitAccountName As String,
                                        debitAmount As Decimal, tranDate As Date)


    End Sub

    ''' <summary>
    ''' Fetches a list of warehouses from Quickbooks Online
    ''' </summary>
    Public Overrides Function GetSalesLocs() As ArrayList
        ' When multilocation inventory is off, this returns Nothing rather than an empty list.
        If Not UsingMultilocationInventory() Then Return Nothing

        Dim arrList As New ArrayList
        Dim locals As New ArrayList


        ' A cached "QBOSites" list is returned as ValueListItems at once, without contacting the
        ' service.
        If ContextManager.TempSettings Is Nothing Then
            ContextManager.TempSettings = New Hashtable
        ElseIf ContextManager.TempSettings.ContainsKey("QBOSites") Then
            arrList = CType(ContextManager.TempSettings("QBOSites"), ArrayList)

            For Each item As String In arrList
                locals.Add(New ValueListItem(item, item))
            Next

            Return locals

        End If

        ' Locations are fetched only when none are held yet, no fetch is already running, and the
        ' connection check passes.
        If LocationsList Is Nothing AndAlso
            Not _locationsRetrievalInProgress AndAlso
            IsQBOConnected(True, True) Then

            If Not IsLoggedOn AndAlso Not LogOn(False, False) Then
                Return Nothing
            End If

            getLocations()
            If MIShowErrors.CheckForErrors(errTable, "", True, False, "") Then
                Return Nothing
            End If

        End If


        ' Each location name goes into both the returned items and the cache, and the cache entry
        ' is replaced. Without a list the key is removed, which is harmless when it is absent.
        If LocationsList IsNot Nothing Then
            For Each site In LocationsList
                locals.Add(New ValueListItem(site.Name, site.Name))
                arrList.Add(site.Name)
            Next

            If ContextManager.TempSettings.Contains("QBOSites") Then
                ContextManager.TempSettings.Remove("QBOSites")
            End If
            ContextManager.TempSettings.Add("QBOSites", arrList)
        Else
            ContextManager.TempSettings.Remove("QBOSites")
        End If

        Return locals


    End Function


    Public Overrides Function CheckVendorExists(vendorName As String) As Boolean

        ' A vendor exists exactly when the name lookup returns an object.
        Return GetVendor(vendorName) IsNot Nothing

    End Function

    Public Overrides Function CheckCustomerExists(customerName As String) As Boolean

        ' A customer exists exactly when the name lookup returns an object.
        Return getCustomer(customerName) IsNot Nothing

    End Function

    ''' <summary>
    ''' Reads one supplier row from MISUPL and creates a matching vendor when none with its name
    ''' exists. Failures are recorded in errTable rather than thrown to the caller.
    ''' </summary>
    Public Overrides Sub CreateVendorFromSupplier(suplId As String)

        If Not IsQBOConnected(True, False) Then
            Return
        End If

        Dim misuplDR As DataRow = Nothing
        Dim vendorName As String

        Try
            Using MySourceComponent As New IxviLor.Client.MISourceComponent.MISourceComponent
                Dim MyList As New IxviLor.Client.MISourceComponent.MyStructureClass
                MyList.TableName = "MISUPL"
                MyList.IsReadOnly = True
                MyList.PageSize = 1
                MyList.ImplicitList = ""
                ' Quotes are doubled inside the filter literal, and a Nothing id becomes an empty
                ' string. For example, O'Neil gives suplId = 'O''Neil'.
                MyList.TableFilter = "suplId = '" & If(suplId, "").Replace("'", "''") & "'"
                MySourceComponent.ListCollection.Add(MyList)
                MySourceComponent.CreateDataSet(False, False)
                ' No matching supplier records supplierNotExist and creates nothing.
                If MySourceComponent.DS.Tables("MISUPL").Rows.Count = 0 Then
                    InsertErrRow(errTable, 0, "", IxviLor.ClientGlobals.MIUtils.MessageReplace(rmCommon, "supplierNotExist", {suplId}), 0, "", "")
                    Return
                End If
                misuplDR = MySourceComponent.DS.Tables("MISUPL").Rows(0)
            End Using
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("unexpectedErrorNoMessage"), 0, ex.Message, "")
            Return
        End Try

        ' The name is trimmed before use, so a name made only of spaces is rejected below.
        vendorName = misuplDR("name").ToString.Trim

        If String.IsNullOrWhiteSpace(vendorName) Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("supplierMissingName"), 0, "", "")
            Return
        End If

        ' The trimmed supplier name becomes the vendor DisplayName, and that name is also the
        ' existence test.
        If Not CheckVendorExists(vendorName) Then

            ' Address, phone, email, fax, contact and currency are copied from supplier columns, a
            ' null one as an empty string. The website is kept only when it passes
            ' IsValidWebsiteURL; otherwise it becomes an empty string.
            Dim newVendor As QBOVendor = New QBOVendor With {
              .DisplayName = vendorName,
              .BillAddr = New QBOPhysicalAddress With {
                .Line1 = If(IsDBNull(misuplDR("adr1")), "", misuplDR("adr1")),
                .Line2 = If(IsDBNull(misuplDR("adr2")), "", misuplDR("adr2")),
                .Line3 = If(IsDBNull(misuplDR("adr3")), "", misuplDR("adr3")),
                .Line4 = If(IsDBNull(misuplDR("adr4")), "", misuplDR("adr4")),
                .City = If(IsDBNull(misuplDR("city")), "", misuplDR("city")),
                .CountrySubDivisionCode = If(IsDBNull(misuplDR("state")), "", misuplDR("state")),
                .PostalCode = If(IsDBNull(misuplDR("zip")), "", misuplDR("zip")),
                .Country = If(IsDBNull(misuplDR("country")), "", misuplDR("country"))
              },
              .PrimaryPhone = If(IsDBNull(misuplDR("phone")), "", misuplDR("phone")),
              .PrimaryEmailAddr = If(IsDBNull(misuplDR("email1")), "", misuplDR("email1")),
              .WebAddr = If(misuplDR("website").ToString.IsValidWebsiteURL, misuplDR("website"), ""),
              .Fax = If(IsDBNull(misuplDR("fax")), "", misuplDR("fax")),
              .ContactName = If(IsDBNull(misuplDR("contact")), "", misuplDR("contact")),
              .CurrencyRef = New QBOReferenceType With {.Value = If(IsDBNull(misuplDR("cur")), "", misuplDR("cur"))}
            }

            createQBOVendor(newVendor)

        End If

    End Sub

    Public Overrides Function CanReadCustomers() As Boolean

        Return True

    End Function

    'Overridden to allow for MI Subledger Sales on a 'regular' GL Account for QBO integration.
    'Same method used for SYBT integration (and mostly implemented in parent, MIAccountingInterface.vb)
    Public Overrides Function TransferItemToSales(salesItem As String,
                                                  quantity As Decimal, cost As Decimal,
                                                  transDate As Date, refId As String,
                                                  reverse As Boolean,
                                                  transAcctId As String, transAcctName As String,
                                                  ByRef accountingTxnId As String,
                                                  jobId As Object, jobName As Object,
                                                  salesLoc As Object,
                                                  Optional ByRef dtslprc As DataTable = Nothing) As DataTable

        ' Each check runs in turn: connection, cost sign, location, logon, book close date,
        ' account, job class and item. Each failure adds a row and returns errTable without
        ' posting.
        If Not IsQBOConnected(True, True) Then
            Return errTable
        End If

        ' A negative cost is rejected only for a forward transfer of a positive quantity. For
        ' example, cost -5 with quantity 2 fails, but the same call with reverse True continues,
        ' and the cost is made positive below.
        If cost < 0 AndAlso Not reverse AndAlso quantity > 0 Then
            Dim errMsg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "qboNegativeItemCost", {salesItem})
            InsertErrRow(errTable, 0, "", errMsg, 0, "", "")
            Return errTable
        End If

        ' With multilocation inventory on, a null or empty location is rejected before any logon.
        If UsingMultilocationInventory() AndAlso
            (IsDBNull(salesLoc) OrElse String.IsNullOrEmpty(salesLoc)) Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("locationNotAvailableForMfgToSales"), 0, "", "")
            Return errTable
        End If

        If Not IsLoggedOn AndAlso Not LogOn(False, False) Then
            Return errTable
        End If

        If checkBookCloseDateBeforePosting(transDate) Then
            Return errTable
        End If

        If Not silent Then
            ' The interactive account check runs only when silent is False.
            CheckMatchingGLAccounts(transAcctId, transAcctName, Me)
        End If

        Try
            ' A missing transfer account records transAccountMissing with the account name.
            If Not CheckAccountExists(transAcctId, transAcctName) Then
                Dim errMsg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "transAccountMissing", {transAcctName})

                InsertErrRow(errTable, 0, "", errMsg, 0, "", "")
                Return errTable
            End If

            'ensure that the job class is set up in qbo if appropriate
            If Not IsDBNull(jobId) AndAlso
                            Not String.IsNullOrWhiteSpace(jobId) AndAlso
                            Not createClassFromJob(jobId, jobName) Then
                Return errTable
            End If

            Dim myItem = GetSalesItem(salesItem)

            'If no item, return the error table

            If myItem Is Nothing OrElse errTable.Rows.Count > 0 Then
                InsertErrRow(errTable, 0, "", IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "qboItemNotFound", {salesItem}), 0, "", "")
                Return errTable
            End If

            Dim salesQBOItem As QBOItem = CType(myItem, QBOItem)

            'Typical scenario of Manufacturing to Sales | On Standard Average GL Account | Qty >=0 and cost >=0
            cost = (Math.Abs(Math.Round(cost, 2)))

            ' A negative quantity flips the direction instead of being sent as negative; for
            ' example, quantity -3 with reverse False becomes quantity 3 with reverse True.
            If quantity < 0 Then
                reverse = Not reverse
                quantity = Math.Abs(quantity)
            End If

            ' A DBNull location becomes an empty string here. Without multilocation inventory a
            ' missing location is allowed, and Nothing is passed on as the name.
            Dim myLocation = getLocation(Convert.ToString(salesLoc))

            If UsingMultilocationInventory() AndAlso myLocation Is Nothing Then
                InsertErrRow(errTable, 0, "", rmLocal.GetString("locationNotAvailableForMfgToSales"), 0, "", "")
                Return errTable
            End If

            Dim myLine As QBOLine = buildItemBasedExpenseLineDetail(quantity,
                                                            salesQBOItem,
                                                            cost, myLocation?.Name,
                                                            jobId,
                                                            jobName)

            'Tells you what accountingTxnId was created and assigned to the accountingTxnId variable
            'Will be updated to the SLPRC table - linking SL and GL together for Transfer to Sales event
            Dim txnResult As New Hashtable
            ' accountingTxnId is set only when the transfer succeeds and the result table holds an
            ' entry keyed by transAcctId; otherwise the caller's value stays as it was.
            If transferToSales(New List(Of QBOLine) From {myLine}, cost, transDate, refId, reverse, transAcctId, transAcctName, txnResult, myLocation?.Name) AndAlso
                txnResult.ContainsKey(transAcctId) Then
                accountingTxnId = txnResult(transAcctId)
            End If

        Catch ex As Exception
            ' Unexpected exceptions are recorded with the qboErrPrefix text in front of the
            ' message.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("qboErrPrefix") & ex.Message, 0, "", "")
        Finally
            CloseConnectionStatus()
        End Try

        Return errTable

    End Function

    ''' <summary>
    ''' Builds one item line in which the unit price is the total divided by the quantity; for
    ''' example, 100 over 4 gives 25. A zero quantity throws DivideByZeroException, which
    ''' TransferItemToSales records through its Catch.
    ''' </summary>
    Private Function buildItemBasedExpenseLineDetail(quantity As Decimal, item As QBOItem,
                                           transferAmt As Decimal,
                                           salesLocationName As Object, jobId As Object,
                                           jobName As Object) As QBOLine


        Dim line As New QBOLine With {
            .ItemBasedExpenseLineDetail = New QBOItemBasedExpenseLineDetail With {
                .Qty = Math.Abs(quantity),
                .ItemRef = New QBOReferenceType With {
                    .name = item.Name,
                    .Value = item.Id
                },
                .UnitPrice = transferAmt / Math.Abs(quantity),
                .ItemElementName = ItemChoiceType.UnitPrice
            },
            .Amount = transferAmt,
            .DetailType = LineDetailTypeEnum.ItemBasedExpenseLineDetail,
            .Description = item.Description
        }

        ' The inventory site is attached only with multilocation inventory on and a location name
        ' that is not blank.
        If UsingMultilocationInventory() AndAlso Not IsDBNull(salesLocationName) AndAlso Not String.IsNullOrWhiteSpace(salesLocationName) Then

            line.ItemBasedExpenseLineDetail.InventorySiteRef = getLocationRef(salesLocationName)

        End If

        ' The class follows the same job and option rules as the journal entry lines, but with no
        ' consolidation condition.
        If Not IsDBNull(jobId) AndAlso
               Not String.IsNullOrWhiteSpace(jobId) AndAlso
               MIConfigManager.GetOptionXML("QBOClassesFromJobs") <> "0" Then

            line.ItemBasedExpenseLineDetail.ClassRef = getClassRef(ClassNameFromJob(jobId, jobName))

        End If

        Return line

    End Function

End Class
