Imports IntacctAPI
Imports IxviLor.ClientGlobals

Partial Public Class MIIntacctInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Sender identity passed with the decoded key from LogOn to build the control
    ''' authentication for every new service session.
    ''' </summary>
    ' Repeats SENDER_ID in MIIntacctInterface.vb (a placeholder value); that one is built.
#If False Then
    Private Const SENDER_ID As String = "YOUR_SENDER_ID"
#End If

    ''' <summary>
    ''' Builds one cost bill with a single line for a purchase-order additional cost and sends
    ''' it to the accounting service. The steps are a duplicate check, a vendor lookup, a terms
    ''' lookup, optional job creation, and then the bill itself. Failures are written to the
    ''' error table instead of being thrown.
    ''' </summary>
    Public Overrides Sub CreatePOAddCostBill(ByRef drPOH As DataRow, ByRef pocRow As DataRow, amount As Decimal, vendorName As String, memo As String, txnDate As Date, dueDate As Date, jobId As Object, jobName As Object, billRefId As String, taxAmount As Decimal, srcAmount As Decimal, srcTaxAmount As Decimal, rate As Decimal)
        Try
            ' Zero or negative amounts skip all work, but the Finally block still raises
            ' ConnectionClosed.
            If amount > 0 Then
                RaiseEvent ConnectionStatusChange(MIUtils.MessageReplace(rmLocal, "creatingPOAddCostBill", billRefId), 0)

                If POBillCanBeCreated(billRefId, GetVendor(vendorName)?.Id) Then
                    Dim vendor As Vendor = GetVendor(vendorName)
                    If vendor IsNot Nothing Then
                        ' A missing supplier terms value becomes an empty name. The service is
                        ' then queried for a term with an empty name, and if none matches, the
                        ' bill's Term stays empty.
                        Dim termName As String = If(IsDBNull(pocRow("suplId@MISUPL>terms")), "", pocRow("suplId@MISUPL>terms"))
                        Dim termsList As New GetAPTermsList(Integer.MaxValue)
                        termsList.Filter = New ListFilter().AddExpression("name", ListFilter.ExpressionOperators.EqualTo, termName)
                        Dim terms = GetIntacctResponse(Of APTermsResponse)(termsList, 0).Terms
                        ' Only the first matching term is used; if none is found, Term is set
                        ' to an empty string below.
                        Dim terminfo As APTerm = terms.FirstOrDefault

                        ' Currency comes from the cost row and the base currency from the PO
                        ' header, so a foreign-currency bill carries both along with the cost
                        ' row's rate.
                        Dim costBill As New POBill(vendor, txnDate) With {
                            .Due = dueDate,
                            .PONumber = drPOH("pohId"),
                            .Currency = If(IsDBNull(pocRow("curId")), "", pocRow("curId")),
                            .BaseCurrency = If(IsDBNull(drPOH("homeCur")), "", drPOH("homeCur")),
                            .ID = billRefId,
                            .Term = If(terminfo Is Nothing, "", terminfo.Name),
                            .Description = memo,
                            .ExchangeRate = If(IsDBNull(pocRow("rate")), "", pocRow("rate"))
                            }

                        ' The job is created before the line is built so the line can
                        ' reference it. A DBNull job id is replaced by an empty string, which
                        ' leaves the line without a job.
                        If Not IsDBNull(jobId) Then
                            ' When no job name is supplied, the id doubles as the name.
                            If jobName Is Nothing Then jobName = jobId
                            CreateJobIfNeeded(jobId, jobName)
                        Else
                            jobId = ""
                        End If

                        ' Any error recorded so far stops the bill. This includes errors from
                        ' CreateJobIfNeeded, which records its failures instead of throwing
                        ' them.
                        If Not HasErrors Then
                            ' The line amount is the source-currency amount plus tax, rounded
                            ' to two places with .NET's default to-even midpoint rule. For
                            ' example, 100.125 + 7.00 = 107.125 rounds to 107.12.
                            Dim item As New POBill.Item(pocRow("glAcct"), Math.Round(srcAmount + srcTaxAmount, 2)) With {
                                .Job = jobId,
                                .Vendor = vendor,
                                .Memo = If(IsDBNull(pocRow("descr")), String.Empty, pocRow("descr"))
                                }
                            costBill.Items.Add(item)

                            Dim req As IntacctFunctionBase = New CreatePOBill(costBill)
                            ' The response is not inspected; an error from the service is
                            ' expected to surface as IntacctResponseException and be logged by
                            ' the handler below.
                            GetIntacctResponse(Of CreateObjectResponse)(req, 0)
                        End If
                    Else
                        InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "vendorNotExist", vendorName), 0, "", "", False)
                    End If
                Else
                    InsertErrRow(errTable, 1, "", MIUtils.MessageReplace(rmLocal, "POBillExistsAndDuplicateNumbersNotAllowed", billRefId, vendorName), 0, "", "", False)
                End If
            End If
        Catch ex2 As IntacctResponseException
            ' Service-side errors carry their own error list, which is logged under the bill
            ' reference. Any other exception is recorded as a single row that includes its
            ' message.
            logErrors(MIUtils.MessageReplace(rmLocal, "errorCreatingPOBill", billRefId), ex2.Errors)
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "errorCreatingPOBill", billRefId), 0, ex.Message, "", False)
        Finally
            RaiseEvent ConnectionClosed()
        End Try
    End Sub

    ''' <summary>
    ''' Creates a job only when the service reports the id as missing from the jobs dimension,
    ''' so calling it for an existing job sends no create request. Errors are recorded, not
    ''' thrown, so the caller keeps running and reaches its HasErrors check.
    ''' </summary>
    Private Sub CreateJobIfNeeded(jobID As String, jobName As String)
        Try
            Dim ids As New List(Of String) From {
                jobID
            }
            If findMissingObjects(ids, WrittenAsDimensions.JOBS).Count > 0 Then
                ' An empty name falls back to the id so the created job always has a name.
                If String.IsNullOrEmpty(jobName) Then
                    jobName = jobID
                End If
                Dim req As IIntacctFunction = getCreateJobFunction(jobID, jobName)
                GetIntacctResponse(Of CreateObjectResponse)(req, 0)
            End If
        Catch ex2 As IntacctResponseException
            logErrors(MIUtils.MessageReplace(rmLocal, "errorCreatingJob", jobName), ex2.Errors)
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "errorCreatingJob", jobName), 0, ex.Message, "", False)
        End Try
    End Sub

    Protected Overrides Function CreateVendor(vendorName As String) As Boolean
        'Not permitted to do this operation in Sage Intacct per certification requirement.
        Return True
    End Function

    ''' <summary>
    ''' Reads one supplier record from the local database and creates a matching vendor in the
    ''' accounting service, using the supplier id as the vendor id. Both a contact and, when
    ''' present, valid terms are required.
    ''' </summary>
    Public Overrides Sub CreateVendorFromSupplier(suplId As String)
        Dim lists As IxviLor.Client.MISourceComponent.MyStructureClass
        Dim suplRow As DataRow = Nothing
        Using sourceComponent As New IxviLor.Client.MISourceComponent.MISourceComponent
            lists = New IxviLor.Client.MISourceComponent.MyStructureClass
            Try
                lists.TableName = "MISUPL"
                lists.IsReadOnly = True
                lists.PageSize = 1
                lists.ImplicitList = ""
                ' Single quotes are doubled so an id such as O'Neil becomes the filter value
                ' 'O''Neil'. A Nothing id is treated as an empty string.
                lists.TableFilter = "suplId = '" + If(suplId, "").Replace("'", "''") + "'"
                sourceComponent.ListCollection.Add(lists)
                ' Only one row is wanted, since the filter is on the key and the page size is
                ' 1.
                sourceComponent.CreateDataSet(False, False)

                'Make sure we got something
                If sourceComponent.DS.Tables("MISUPL").Rows.Count = 0 Then
                    InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmCommon, "supplierNotExist", suplId), 0, "", "", False)
                    ' Exit Sub inside the Using block still disposes the source component
                    ' before leaving.
                    Exit Sub
                Else
                    suplRow = sourceComponent.DS.Tables("MISUPL").Rows(0)
                End If
            Catch ex As Exception
                InsertErrRow(errTable, 0, "", "Unexpected error", 0, ex.Message, "", False)
                Exit Sub
            End Try
        End Using
        'check for contact
        If IsDBNull(suplRow("contact")) OrElse suplRow("contact") = "" Then
            InsertErrRow(errTable, 0, "", rmLocal.GetString("vendorNoContact"), 0, "", "", False)
            Exit Sub
        End If

        Try
            Dim vendor As New Vendor With {
                .Id = suplId,
                .Name = suplRow("name"),
                .Address1 = If(IsDBNull(suplRow("adr1")), "", suplRow("adr1")),
                .Address2 = If(IsDBNull(suplRow("adr2")), "", suplRow("adr2")),
                .City = If(IsDBNull(suplRow("city")), "", suplRow("city")),
                .State = If(IsDBNull(suplRow("state")), "", suplRow("state")),
                .Zip = If(IsDBNull(suplRow("zip")), "", suplRow("zip")),
                .Country = If(IsDBNull(suplRow("country")), "", suplRow("country")),
                .Phone = If(IsDBNull(suplRow("phone")), "", suplRow("phone")),
                .Email1 = If(IsDBNull(suplRow("email1")), "", suplRow("email1")),
                .Email2 = If(IsDBNull(suplRow("email2")), "", suplRow("email2")),
                .Website = If(IsDBNull(suplRow("website")), "", suplRow("website")),
                .Fax = If(IsDBNull(suplRow("fax")), "", suplRow("fax")),
                .Contact = If(IsDBNull(suplRow("contact")), "", suplRow("contact")),
                .Currency = If(IsDBNull(suplRow("cur")), "", suplRow("cur"))
            }
            ' Terms are copied to the vendor only after the service confirms a term with that
            ' exact name exists. An unknown term records an error and leaves without creating
            ' the vendor.
            If Not IsDBNull(suplRow("terms")) AndAlso Not String.IsNullOrEmpty(suplRow("terms")) Then
                ' Only the name field is requested, because the lookup only checks whether the
                ' term exists.
                Dim req As New GetAPTermsList({"name"})
                Dim filter As New ListFilter
                filter.AddExpression("name", ListFilter.ExpressionOperators.EqualTo, suplRow("terms"))
                req.Filter = filter
                Dim resp As APTermsResponse = GetIntacctResponse(Of APTermsResponse)(req, 0)
                If resp.Terms.Count > 0 Then
                    vendor.Term = suplRow("terms")
                Else
                    InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "invalidVendorTerms", suplRow("terms"), suplId), 0, "", "", False)
                    Exit Sub
                End If
            End If
            Dim req2 As New IntacctAPI.CreateVendor(vendor)
            ' The create request is sent only after every local check has passed, so a
            ' rejected supplier never produces a partial vendor.
            GetIntacctResponse(Of CreateObjectResponse)(req2, 0)
        Catch ex2 As IntacctResponseException
            logErrors(MIUtils.MessageReplace(rmLocal, "createIntacctObjectError", "vendor"), ex2.Errors)
        End Try
    End Sub

    ''' <summary>
    ''' Has no effect beyond an informational message box; no lookup is performed.
    ''' </summary>
    Public Overrides Sub DisplaySalesOrder(id As String, Optional lineNum As Integer = 0)
        MessageBox.Show("This functionality is not currently supported by Intacct.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Works out a due date from a named payment term. A month offset takes precedence over a
    ''' day offset, and if the term is not found the transaction date is returned unchanged.
    ''' </summary>
    Public Overrides Function GetInvoiceDueDate(terms As String, txnDate As Date) As Date
        Dim dueDate As Date = txnDate
        Try
            ' An empty terms name throws ArgumentNullException. Neither Catch handles it, so
            ' it reaches the caller after the Finally closes the status.
            If String.IsNullOrEmpty(terms) Then Throw New ArgumentNullException("terms")

            ChangeConnectionStatus(rmLocal.GetString("gettingTerms"), 0)
            Dim req As New GetAPTermsList(Integer.MaxValue)
            Dim filter As New ListFilter()
            filter.AddExpression("name", ListFilter.ExpressionOperators.EqualTo, terms)
            req.Filter = filter
            Dim term = GetIntacctResponse(Of APTermsResponse)(req, 0).Terms
            If term.Count > 0 Then
                If term(0).Due.MonthsForward > 0 Then
                    ' Example: a transaction dated 31 Jan 2023 with MonthsForward = 1 gives 28
                    ' Feb 2023, because AddMonths clamps to the month's last day.
                    dueDate = dueDate.AddMonths(term(0).Due.MonthsForward)
                    ' When the term also fixes a day of the month, the date is moved to that
                    ' day within the target month. For example, day 31 in February 2023
                    ' becomes min(28, 31) = 28.
                    If term(0).Due.DayOfMonth > 0 Then
                        Dim numDaysInMonth As Integer = Date.DaysInMonth(dueDate.Year, dueDate.Month)
                        'Make sure the day we use as the day of month isn't past the end of the month.
                        Dim day As Integer = Math.Min(numDaysInMonth, term(0).Due.DayOfMonth)
                        dueDate = New Date(dueDate.Year, dueDate.Month, day)
                    End If
                ElseIf term(0).Due.DaysForward > 0 Then
                    dueDate = dueDate.AddDays(term(0).Due.DaysForward)
                End If
            End If
        Catch ex1 As System.ArgumentOutOfRangeException
            ' AddMonths or AddDays throw this when the result would pass Date.MaxValue. In
            ' that case dueDate keeps the transaction date and a warning row is recorded.
            InsertErrRow(errTable, 1, "", rmLocal.GetString("dateOutOfRange"), 0, ex1.Message, "", False)
        Catch ex2 As IntacctResponseException
            logErrors(MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "invoice due date"), ex2.Errors)
        Finally
            CloseConnectionStatus()
        End Try
        Return dueDate
    End Function

    ''' <summary>
    ''' Resolves the vendor, returns its term name through termsDesc, and delegates the date
    ''' calculation to the terms overload. Any recorded errors are shown and cleared before
    ''' returning.
    ''' </summary>
    Public Overrides Function GetInvoiceDueDate(vendorName As String, txnDate As Date, ByRef termsDesc As String) As Date
        Dim dueDate As Date = txnDate
        Try
            ChangeConnectionStatus(rmLocal.GetString("gettingTerms"), 0)
            ' The name is first turned into an id, and the vendor is then fetched by that id.
            Dim vendorID As String = SelectVendor(vendorName)
            Dim vendor As Vendor = GetVendor(vendorID)
            If vendor IsNot Nothing Then
                ' termsDesc is only set when the vendor is found; otherwise the caller's value
                ' is left as it was.
                termsDesc = vendor.Term
                ' The nested call opens and closes its own status, and the Finally below
                ' closes it again.
                If Not String.IsNullOrEmpty(termsDesc) Then dueDate = GetInvoiceDueDate(termsDesc, txnDate)
            Else
                InsertErrRow(errTable, 2, "0", MIUtils.MessageReplace(rmLocal, "vendorNotExist", vendorName), 0, "", "", False)
            End If
        Catch ex1 As System.ArgumentOutOfRangeException
            InsertErrRow(errTable, 1, "", rmLocal.GetString("dateOutOfRange"), 0, ex1.Message, "", False)
        Catch ex2 As IntacctResponseException
            logErrors(MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "invoice due date"), ex2.Errors)
        Finally
            CloseConnectionStatus()
            ' Errors collected either here or in the nested call are displayed under a
            ' due-date heading. The table is cleared after display so later operations start
            ' empty.
            If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, rmLocal.GetString("errorDueDate"), True, False, "") Then
                ClearErrors()
            End If
        End Try

        Return dueDate
    End Function

    ''' <summary>
    ''' Returns the single item whose name or id equals the argument. It returns Nothing when
    ''' the service reports an error, when no item matches, or when more than one item matches.
    ''' </summary>
    Friend Overrides Function GetSalesItem(itemName As String) As Object
        Dim salesItem As Object = Nothing
        Try
            Dim req As New GetItemList
            Dim filter As New ListFilter
            'We want to match against either the item name or the item id.
            filter.BeginLogical(ListFilter.LogicalOperators.OrLogical)
            filter.AddExpression("itemname", ListFilter.ExpressionOperators.EqualTo, itemName)
            filter.AddExpression("itemid", ListFilter.ExpressionOperators.EqualTo, itemName)
            filter.EndLogical()
            req.Filter = filter
            ' The OR filter means an id that equals another item's name can match two records,
            ' which falls into the multiple-match branch.
            Dim resp As ItemListResponse = GetIntacctResponse(Of ItemListResponse)(req, 0)
            If resp.HasError Then
                logErrors(MIUtils.MessageReplace(rmLocal, "errorFindingSalesItem", itemName), resp.Errors)
            ElseIf resp.Items.Count > 0 Then
                If resp.Items.Count > 1 Then
                    'Shouldn't happen, but just in case...
                    InsertErrRow(errTable, 0, "", MIUtils.MessageReplace(rmLocal, "errorFindingSalesItemMultiple", itemName), 0, "", "", False)
                Else
                    salesItem = resp.Items.Item(0)
                End If
            End If
        Catch ex As IntacctResponseException
            logErrors(MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "item " & itemName), ex.Errors)
        End Try
        Return salesItem
    End Function

    ''' <summary>
    ''' Fetches items by name in batches of 100. For example, 250 names are sent as batches of
    ''' 100, 100 and 50, and the loop stops once 3 × 100 ≥ 250. An empty array still sends one
    ''' request with no names.
    ''' </summary>
    Private Function GetSalesItems(itemNames() As String) As List(Of ExtendedItemInfo)
        Try
            Dim items As New List(Of ExtendedItemInfo)
            Dim error_occurred As Boolean = False
            Dim all_items As New List(Of String)(itemNames)
            Dim count As Integer = 0
            'Max of 100 due to an Intacct limitation.
            Do
                Dim current_items As IEnumerable(Of String) = all_items.Skip(100 * count).Take(100)
                Dim resp As ReadItemsByNameResponse = GetIntacctResponse(Of ReadItemsByNameResponse)(New ReadItemsByName(current_items.ToArray), 0)
                If resp.HasError Then
                    logErrors(rmLocal.GetString("errorFindingSalesItems"), resp.Errors)
                    ' A failed batch does not stop the loop; the remaining batches are still
                    ' requested. The whole result is then discarded and Nothing is returned.
                    error_occurred = True
                Else
                    items.AddRange(resp.ItemsList)
                End If
                count += 1
            Loop Until count * 100 >= itemNames.Length
            If Not error_occurred Then
                Return items
            End If
        Catch ex As IntacctResponseException
            logErrors(MIUtils.MessageReplace(rmLocal, "getIntacctObjectError", "sales items"), ex.Errors)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Logs on if needed, then checks that the item exists. It returns the name unchanged when
    ''' the item is found, and an empty string otherwise.
    ''' </summary>
    Public Overrides Function ParseSalesItemRef(itemName As String, Optional displayErrors As Boolean = True) As String
        If Not IsLoggedOn Then LogOn()
        Dim itemExist As Object = GetSalesItem(itemName)

        If itemExist Is Nothing Then
            ' With displayErrors off, a missing item is reported to the caller only through
            ' the empty return value.
            If Not displayErrors Then Return ""
            Dim msg As String = MIUtils.MessageReplace(rmLocal, "IntacctItemNotFound2", {itemName})
            MessageBox.Show(msg, "", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Return ""
        Else
            Return itemName
        End If
    End Function

    ''' <summary>
    ''' Builds value-list entries for the locations, each with the location id as its value and
    ''' "id - name" as its text, for example "WH1 - Main". It returns Nothing after showing and
    ''' clearing any errors raised while fetching locations.
    ''' </summary>
    Public Overrides Function GetSalesLocs() As ArrayList
        If Not IsLoggedOn Then LogOn()

        Dim locslist As New ArrayList()
        Dim locations As List(Of Location) = GetLocations()

        If Not IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, rmLocal.GetString("errorGettingSalesLocation"), True, False, "") Then
            For Each loc As Location In locations
                locslist.Add(New Infragistics.Win.ValueListItem(loc.Id, loc.Id & " - " & loc.Name))
            Next
            Return locslist
        Else
            ClearErrors()
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The comparison is case-insensitive and ignores surrounding spaces, so " IncomeStatement
    ''' " matches. Any unrecognised type falls back to balance sheet, and a Nothing argument
    ''' throws when ToLower is called.
    ''' </summary>
    Public Overrides Function GetSBMAccountType(accountingAccountType As String) As IxviLor.Globals.gGLAcctTypes
        Select Case accountingAccountType.ToLower().Trim()
            Case "balancesheet"
                Return IxviLor.Globals.gGLAcctTypes.Balance_Sheet
            Case "incomestatement"
                Return IxviLor.Globals.gGLAcctTypes.income_statement
            Case Else
                Return IxviLor.Globals.gGLAcctTypes.Balance_Sheet
        End Select
    End Function

    ''' <summary>
    ''' Must run before LogOn, because it loads the company file, credentials and location id
    ''' that LogOn compares against the existing session.
    ''' </summary>
    Public Overrides Sub InitializeInterface()
        ClearErrors()
        ParseCompanyFileAndCredentials(GetSBMAppSetting("IntacctCompanyFile"))
        Me._locationId = ParseConfigSetting("IntacctLocationId")
        _resolvedVendors.Clear()
        useVendorId = True
    End Sub

    Public Overrides Sub LogOff(Optional forceClose As Boolean = False)
        'Nothing to do here.
    End Sub

    ''' <summary>
    ''' Reuses the current service session unless there is none, or the user, password, company,
    ''' location or client id has changed; any of these forces a new session. The return value
    ''' reflects only whether a session object exists, so no request is sent to verify it here.
    ''' </summary>
    Public Overrides Function LogOn(Optional multiUser As Boolean = False, Optional doingRelogin As Boolean = False) As Boolean
        ClearErrors()
        Dim reset As Boolean
        If _service Is Nothing Then
            reset = True
        Else
            reset = False
            If interfaceUserName <> _service.UserID Then
                reset = True
            ElseIf interfacePassword <> _service.Password Then
                reset = True
            ElseIf companyFileName <> _service.CompanyName Then
                reset = True
            ElseIf _locationId <> _service.LocationID Then
                reset = True
            ElseIf _clientId <> _service.ClientID Then
                reset = True
            End If
        End If
        If reset Then
            ' The old session is dropped before validation. If the credentials are incomplete,
            ' the method therefore ends with no session and returns False.
            _service = Nothing
            Dim errorMsg As String = System.String.Empty
            ' Or evaluates all three comparisons; any single empty value produces the
            ' basic-authentication failure message.
            If interfaceUserName = System.String.Empty Or interfacePassword = System.String.Empty Or companyFileName = System.String.Empty Then
                errorMsg = MIUtils.MessageReplace(rmLocal, "connectionUnsuccessful", rmLocal.GetString("basicAuthFailed"))
            End If
            If errorMsg <> System.String.Empty Then
                MessageBox.Show(errorMsg, rmLocal.GetString("optionsAccountingTitle"), MessageBoxButtons.OK)
            Else
                Dim key As String = System.String.Empty
                Using MISourceComponent As New IxviLor.Client.MISourceComponent.MISourceComponent
                    ' The license value is read through the system-maintenance admin service.
                    ' If that call records errors, the key stays empty and is still passed to
                    ' the key manager.
                    Call MISourceComponent.AdminService("", IxviLor.Globals.gAdminOps.GetSysInfo, True)
                    If MISourceComponent.ErrorTable.Rows.Count = 0 Then
                        key = CType(MISourceComponent.AdminDS.Tables(0).Rows(0)("baseLicense"), String)
                    End If
                End Using

                Dim encodedKey As String = ZenveNor.Client.ZenveNorClient.GetValue(ZenveNor.Client.ZenveNorClient.ReqKey.SRN_IntacctP, key)
                ' The value from the key manager is Base64 text; it is decoded to a UTF-8
                ' string before being used as the control key.
                encodedKey = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(encodedKey))
                _service = New IntacctService(New ControlAuthentication(SENDER_ID, encodedKey), New ClientAuthentication(interfaceUserName, interfacePassword, companyFileName, LocationId, ClientId))
            End If
        End If
        loggedIn = _service IsNot Nothing
        Return loggedIn
    End Function

    ''' <summary>
    ''' Returns on-hand, on-hold and on-order totals for one item at one location. The response
    ''' is keyed by item id and then by location id, so the result is Nothing when either key is
    ''' absent.
    ''' </summary>
    Public Function GetICItemTotal(salesID As String, locationID As String) As ItemTotalsResponse.ItemTotal
        Dim itemTotal As ItemTotalsResponse.ItemTotal = Nothing
        Try
            Dim req As New GetItemTotals(salesID, locationID)
            Dim resp As ItemTotalsResponse = GetIntacctResponse(Of ItemTotalsResponse)(req, 0)
            Dim totals As Dictionary(Of String, Dictionary(Of String, ItemTotalsResponse.ItemTotal)) = resp.ItemTotals
            If totals.ContainsKey(salesID) AndAlso totals(salesID).ContainsKey(locationID) Then
                itemTotal = totals(salesID)(locationID)
            End If
        Catch ex As IntacctResponseException
            ' Only the first error's number is checked. That specific number is turned into an
            ' all-zero total for the item and location, and every other error is logged with
            ' Nothing returned.
            If ex.Errors(0).Number <> "DL03000005" Then
                logErrors(ex.Errors)
            Else
                itemTotal = New ItemTotalsResponse.ItemTotal
                itemTotal.OnHand = 0
                itemTotal.OnHold = 0
                itemTotal.OnOrder = 0
                itemTotal.Id = salesID
                itemTotal.Warehouse = locationID
            End If
        End Try


        ' Callers must handle Nothing when the lookup failed or the item and location pair was
        ' not in the response.
        Return itemTotal
    End Function

End Class
