Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Imports IxviLor.Radar.Utilities
Imports IxviLor.Radar.DAL
Imports COMMON_CODE_MODULE
Imports IxviLor.MIPolicy.MIGlobals
Imports MIConnectORM
Partial Public Class MIQBInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Makes sure the vendor named by SBMVendorName exists. It queries by full name, and only when
    ''' the query finds nothing does it build a second request that adds the vendor, in the home
    ''' currency when multicurrency is on.
    ''' </summary>
    Friend Overrides Sub CreateSBMVendor()
        msgSetRq.ClearRequests()

        'Set the IMsgSetRq.Attributes.OnError property to continue in case of error
        msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

        'adds a Vendor query, searching by name
        Dim vendorQueryRq As Interop.QBFC12.IVendorQuery = msgSetRq.AppendVendorQueryRq()
        ' The query cuts the name to 41 characters, the same length the add below stores.
        vendorQueryRq.ORVendorListQuery.FullNameList.Add(MIAccountingInterface.Truncate(SBMVendorName, 41))

        'specify the Fields to be returned on each Vendor record
        Dim retList As Interop.QBFC12.IVendorRetList

        'IncludeRetElementList is of type BSTRList on the IVendorQuery. It is
        'created automatically when the AppendVendorQueryRq method is called.
        For Each field As String In VendorFields
            ' Restricts the returned vendor record to the fields named in VendorFields, which
            ' keeps the response small; only whether a record came back is used.
            vendorQueryRq.IncludeRetElementList.Add(field)
        Next

        'executes the request, and checks for errors
        Dim response As Interop.QBFC12.IResponse = RequestResponse(False)

        ' In the QuickBooks SDK, status 1 means the query matched no record. A missing Detail is
        ' treated the same way, and either one leads to creating the vendor.
        retList = response.Detail
        If response.StatusCode = 1 OrElse retList Is Nothing Then
            Dim currencyName As String = Nothing

            If UsingMulticurrency() Then
                ' The home currency code comes from the "homeCur" option and is turned into the
                ' QuickBooks currency name; a vendor's currency is referenced by that name, not by
                ' the code.
                currencyName = Me.GetCurrencyNameForCode(IxviLor.ClientGlobals.MIConfigManager.Options.Item("homeCur"))
                If currencyName Is Nothing Then
                    ' Without a matching currency in QuickBooks the vendor is not created at all;
                    ' an error row is logged and the method returns before the final reset.
                    MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & "Needed currency code " & IxviLor.ClientGlobals.MIConfigManager.Options.Item("homeCur") & " not present in QuickBooks!", 0, "", "", False)
                    Exit Sub
                End If
            End If

            'build vendor add message set request
            msgSetRq.ClearRequests()
            ' The query request is cleared first so the add goes out alone in its own message set.
            msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

            Dim vendorAddRq As Interop.QBFC12.IVendorAdd = msgSetRq.AppendVendorAddRq
            ' For example, a 50-character vendor name is stored as its first 41 characters.
            vendorAddRq.Name.SetValue(MIAccountingInterface.Truncate(SBMVendorName, 41))

            ' currencyName stays Nothing when multicurrency is off, so CurrencyRef is left unset
            ' and QuickBooks applies its own default.
            If currencyName IsNot Nothing Then
                vendorAddRq.CurrencyRef.FullName.SetValue(currencyName)
            End If

            'make the request, return success or failure
            If Me.RequestResponse(True).StatusCode <> 0 Then
                ' Any nonzero status on the add, including a warning, is logged as a failure to
                ' create the vendor.
                MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & "Unable to create vendor " & SBMVendorName & " in QuickBooks!", 0, "", "", False)
            End If
        End If

        'reset
        msgSetRq.ClearRequests()

        'Set the IMsgSetRq.Attributes.OnError property to continue in case of error
        msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
    End Sub

    ''' <summary>
    ''' Same query-then-add flow as CreateSBMVendor for an arbitrary name, but with no currency and
    ''' no error row. It returns False when the vendor already exists, because no add is attempted
    ''' then.
    ''' </summary>
    Protected Overrides Function CreateVendor(ByVal vendorName As String) As Boolean
        CreateVendor = False
        msgSetRq.ClearRequests()

        'Set the IMsgSetRq.Attributes.OnError property to continue in case of error
        msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

        'adds a Vendor query, searching by name
        Dim vendorQueryRq As Interop.QBFC12.IVendorQuery = msgSetRq.AppendVendorQueryRq()
        ' Looks up the name cut to 41 characters, the same length the add below sends.
        vendorQueryRq.ORVendorListQuery.FullNameList.Add(MIAccountingInterface.Truncate(vendorName, 41))

        'specify the Fields to be returned on each Vendor record
        Dim retList As Interop.QBFC12.IVendorRetList

        'IncludeRetElementList is of type BSTRList on the IVendorQuery. It is
        'created automatically when the AppendVendorQueryRq method is called.
        For Each field As String In VendorFields
            vendorQueryRq.IncludeRetElementList.Add(field)
        Next

        'executes the request, and checks for errors
        Dim response As Interop.QBFC12.IResponse = RequestResponse(False)

        retList = response.Detail
        ' Only a "no match" result (status 1) or an empty Detail leads to the add; any other
        ' status, including a real query error, falls through and returns False.
        If response.StatusCode = 1 OrElse retList Is Nothing Then
            'build vendor add message set request
            msgSetRq.ClearRequests()
            msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

            Dim vendorAddRq As Interop.QBFC12.IVendorAdd = msgSetRq.AppendVendorAddRq
            vendorAddRq.Name.SetValue(MIAccountingInterface.Truncate(vendorName, 41))

            'make the request, return success or failure
            Dim addResponse As Interop.QBFC12.IResponse = Me.RequestResponse(True)
            If Not addResponse Is Nothing AndAlso addResponse.StatusCode = 0 Then
                ' True means RequestResponse gave back a response object for the add with a
                ' zero status.
                CreateVendor = True
            End If
        End If

        'reset
        msgSetRq.ClearRequests()

        'Set the IMsgSetRq.Attributes.OnError property to continue in case of error
        msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
    End Function

    ''' <summary>
    ''' Creates a QuickBooks class, one level at a time when the name has colon-separated levels.
    ''' When the "QBClassesFromJobs" option is "0", it reports success without contacting
    ''' QuickBooks.
    ''' </summary>
    Protected Overrides Function CreateClass(ByVal className As String) As Boolean
        If IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("QBClassesFromJobs") = "0" Then
            Return True
        End If

        ' result turns True only when an add is sent and answered, so a class whose levels all
        ' exist already returns False.
        Dim result As Boolean = False

        'className may be multi-level class (e.g., abc:xyz) - QB Desktop 2004 or later
        If className.Contains(":") = True Then
            ' Holds the current level's name only; it is cleared at the start of each pass.
            Dim name As New System.Text.StringBuilder
            ' The full path of the levels handled so far, built from truncated segments so it
            ' matches the names actually stored in QuickBooks.
            Dim priorFullClassName As String = "" 'Need this to compare names 

            ' Walks the levels from the root down. For "A:B:C" it looks up "A", then "A:B", then
            ' "A:B:C", and adds each missing level under the one before it.
            For Each s As String In className.Split(CChar(":"))
                name.Clear()
                ' Each level is cut to 31 characters, separately from the others.
                name.Append(Truncate(s, 31))

                msgSetRq.ClearRequests()
                msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
                Dim classQueryRq As Interop.QBFC12.IClassQuery = msgSetRq.AppendClassQueryRq
                Dim fullName As String = ""
                If priorFullClassName.Length > 0 Then
                    ' Only the first level has no prefix. Deeper levels are queried by their full
                    ' colon path, because a name alone is not unique across parents.
                    fullName = priorFullClassName & ":"
                End If
                fullName = fullName & name.ToString()
                classQueryRq.ORListQuery.FullNameList.Add(fullName)

                Dim response As Interop.QBFC12.IResponse = RequestResponse(False)
                Dim retCls As Interop.QBFC12.IClassRetList = response.Detail

                If response.StatusCode = 1 OrElse retCls Is Nothing Then
                    msgSetRq.ClearRequests()
                    msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
                    Dim classAddRq As Interop.QBFC12.IClassAdd
                    classAddRq = msgSetRq.AppendClassAddRq
                    classAddRq.Name.SetValue(name.ToString)
                    If priorFullClassName.Length > 0 Then
                        ' The parent must already exist. That holds because the earlier passes
                        ' looked up or created every level above this one.
                        classAddRq.ParentRef.FullName.SetValue(priorFullClassName)  'the parent name 
                    End If
                    response = RequestResponse(True)
                    If Not response Is Nothing Then
                        If response.StatusCode = 0 Then
                            result = True
                        Else
                            ' A failed add stops the loop, since every deeper level would need
                            ' this one as its parent.
                            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & "Unable to create class " & priorFullClassName & ":" & name.ToString() & " in QuickBooks!", 0, "", "", False)
                            result = False
                            Exit For
                        End If
                    End If
                End If
                If priorFullClassName.Length > 0 Then
                    priorFullClassName = priorFullClassName & ":"
                End If
                ' Extends the path even when this level already existed, so the next pass queries
                ' and parents under the right full name.
                priorFullClassName = priorFullClassName & Truncate(s, 31)
            Next
        Else    'className may be single level class (e.g., abc), needed for all versions of QB 
            msgSetRq.ClearRequests()
            msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
            Dim classQueryRq As Interop.QBFC12.IClassQuery = msgSetRq.AppendClassQueryRq
            classQueryRq.ORListQuery.FullNameList.Add(Truncate(className, 31))

            Dim response As Interop.QBFC12.IResponse = RequestResponse(False)
            Dim retCls As Interop.QBFC12.IClassRetList = response.Detail

            If response.StatusCode = 1 OrElse retCls Is Nothing Then
                msgSetRq.ClearRequests()
                msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue
                Dim classAddRq As Interop.QBFC12.IClassAdd
                classAddRq = msgSetRq.AppendClassAddRq
                ' A single-level name gets the same 31-character cut used for each level of a
                ' colon path.
                classAddRq.Name.SetValue(Truncate(className, 31))
                response = RequestResponse(True)
                If Not response Is Nothing Then
                    ' Success here means a response object came back with a zero status.
                    If response.StatusCode = 0 Then
                        result = True
                    Else
                        MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & "Unable to create class " & className & " in QuickBooks!", 0, "", "", False)
                    End If
                End If
            End If
        End If

        ' Leaves the shared request set empty and in continue-on-error mode for whichever method
        ' uses it next.
        msgSetRq.ClearRequests()
        msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

        Return result
    End Function

    ''' <summary>
    ''' Creates a class for every row in procTbl0 that has a job id, updating a progress form as it
    ''' goes. The form is created and closed here only when the caller did not supply one.
    ''' </summary>
    Protected Overrides Sub CreateNeededClasses(ByRef procTbl0 As DataTable, Optional ByRef frm As MIConnectStatus = Nothing)
        Dim createdForm As Boolean = False
        Dim pctDone As Integer = 0
        ' The filter skips rows with an empty jobId; the null and length check inside the loop
        ' handles whatever still gets through.
        Dim dr() As DataRow = procTbl0.Select("jobId <> ''")
        Dim pct As Double

        Dim statusMsg As String = rmLocal.GetString("creatingJobClasses")
        If frm Is Nothing Then
            createdForm = True
            ' frm is ByRef, so a caller that passed Nothing gets back this form after it has been
            ' closed.
            frm = New MIConnectStatus
            frm.Show()
        End If

        For Each testRow As DataRow In dr
            ' Progress counts the filtered rows against their own total. With 4 rows that have a
            ' job, the bar shows 0, 25, 50 and 75 percent. With no such rows the loop is skipped,
            ' so there is no division by zero.
            pct = (CDbl(pctDone) / CDbl(dr.Length)) * 100R
            pctDone += 1
            frm.UpdateStatus(statusMsg, CInt(pct))
            If IsDBNull(testRow.Item("jobId")) = False AndAlso testRow.Item("jobId").Length > 0 Then
                CreateClassFromJob(testRow.Item("jobId"), testRow.Item("jobName"))
            End If
        Next
        If createdForm Then frm.Close()
    End Sub

    Private Sub CreateClassFromJob(ByVal jobId As Object, ByVal jobName As Object)
        ' Late-bound because Option Strict is off, so jobId must be a string by the time Trim is
        ' reached.
        If jobId Is Nothing OrElse IsDBNull(jobId) = True OrElse jobId.Trim.Length = 0 Then
            Return 'Nothing to do so don't do it.
        End If

        ' The Boolean result of CreateClass is dropped; failures show up only through the error
        ' rows CreateClass logs.
        CreateClass(ClassNameFromJob(jobId, jobName))
    End Sub

    ''' <summary>
    ''' Builds the QuickBooks class name for a job. A null job id gives an empty string, and a blank
    ''' or null job name gives the job id unchanged.
    ''' </summary>
    Public Overrides Function ClassNameFromJob(ByVal jobId As Object, ByVal jobName As Object) As String
        If jobId Is Nothing OrElse IsDBNull(jobId) = True Then
            Return ""
        ElseIf jobName Is Nothing OrElse IsDBNull(jobName) = True OrElse CType(jobName, String).Trim.Length = 0 Then
            Return jobId
        Else
            If CType(jobName, String).Contains(":") = True Then
                Dim name As String = ""
                For Each s As String In IxviLor.ClientGlobals.MIUtils.CleanPKString(CStr(jobName), True, True, False).Split(CChar(":"))
                    If name.Length > 0 Then name &= ":"
                    name = name & Truncate(s, 31)
                Next
                Return name
            Else
                ' Otherwise id and name are joined with a space, cleaned, and cut to 31. For
                ' example jobId "J100" and jobName "Plant A" start from "J100 Plant A".
                Return Truncate(IxviLor.ClientGlobals.MIUtils.CleanPKString(jobId & " " & jobName, True, False, True), 31)
            End If
        End If
    End Function

    ''' <summary>
    ''' Reports whether a vendor with this name exists. It looks up the name cut to 41 characters,
    ''' the length the add methods store, so a long name matches its stored form.
    ''' </summary>
    Public Overrides Function CheckVendorExists(ByVal vendorName As String) As Boolean
        msgSetRq.ClearRequests()

        'Set the IMsgSetRq.Attributes.OnError property to continue in case of error
        msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

        'adds a Vendor query, searching by name
        Dim vendorQueryRq As Interop.QBFC12.IVendorQuery = msgSetRq.AppendVendorQueryRq()
        vendorQueryRq.ORVendorListQuery.FullNameList.Add(Truncate(vendorName, 41))

        'specify the Fields to be returned on each Vendor record
        Dim retList As Interop.QBFC12.IVendorRetList

        'IncludeRetElementList is of type BSTRList on the IVendorQuery. It is
        'created automatically when the AppendVendorQueryRq method is called.
        For Each field As String In VendorFields
            vendorQueryRq.IncludeRetElementList.Add(field)
        Next

        'executes the request, and checks for errors
        Dim response As Interop.QBFC12.IResponse = RequestResponse(False)

        retList = response.Detail

        ' Any status other than 1 with a non-empty Detail counts as existing, so a failed query
        ' that still returns a Detail reads as True.
        If response.StatusCode = 1 OrElse retList Is Nothing Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Creates a QuickBooks vendor from one supplier row in MISUPL, filling in company name,
    ''' address, phone, fax, contact, email and currency. It does nothing if the supplier is not
    ''' found or the vendor already exists.
    ''' </summary>
    Public Overrides Sub CreateVendorFromSupplier(ByVal suplId As String)
        Dim row As DataRow
        Dim vendorName As String
        Dim currencyName As String
        Dim vendorAddRq As Interop.QBFC12.IVendorAdd

        Using mis As New IxviLor.Client.MISourceComponent.MISourceComponent()
            Dim ss As New IxviLor.Client.MISourceComponent.MyStructureClass
            ss.TableName = "MISUPL"
            ss.IsReadOnly = True
            ss.PageSize = 1
            ss.ImplicitList = ""
            ' Single quotes are doubled so the id stays inside the quoted filter literal; a
            ' Nothing id becomes an empty string.
            ss.TableFilter = String.Format("suplId = '{0}'", If(suplId, "").Replace("'", "''"))
            mis.ListCollection.Add(ss)
            mis.CreateDataSet(False, False)

            ' An unknown supplier id returns silently, with no error row.
            If mis.DS.Tables("MISUPL").Rows.Count = 0 Then
                Exit Sub
            End If

            ' The row is taken from the DataSet before the component is disposed and is read after
            ' the Using block ends.
            row = mis.DS.Tables("MISUPL").Rows(0)
        End Using

        vendorName = row("name")

        ' The existence check truncates the name itself, so it matches the truncated name that is
        ' added below.
        If CheckVendorExists(vendorName) = False Then
            currencyName = Nothing
            ' A supplier with a null currency is added without a CurrencyRef even when
            ' multicurrency is on.
            If Me.UsingMulticurrency And IsDBNull(row("cur")) = False Then
                currencyName = Me.GetCurrencyNameForCode(row("cur"))
                If currencyName Is Nothing Then
                    MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & "Needed currency code " & row("cur") & " not present in QuickBooks!", 0, "", "", False)
                    Exit Sub
                End If
            End If

            ' The full, untruncated name is still sent as CompanyName below; only the vendor list
            ' name is cut to 41 characters.
            vendorName = Truncate(vendorName, 41)
            'build vendor add message set request
            msgSetRq.ClearRequests()
            msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

            vendorAddRq = msgSetRq.AppendVendorAddRq
            vendorAddRq.Name.SetValue(vendorName)

            If CType(row("name"), String).Trim.Length > 0 Then
                vendorAddRq.CompanyName.SetValue(row.Item("name"))
            End If

            ' Each field is set only when it is neither null nor empty and is cut to its own length:
            ' 40 for address lines and contact, 30 for city and country, 20 for state, phone and fax,
            ' and 13 for the postal code. Email is sent uncut.
            If Not IsDBNull(row("adr1")) AndAlso row("adr1").length > 0 Then
                vendorAddRq.VendorAddress.Addr1.SetValue(Truncate(row("adr1"), 40))
            End If

            If Not IsDBNull(row("adr2")) AndAlso row("adr2").length > 0 Then
                vendorAddRq.VendorAddress.Addr2.SetValue(Truncate(row("adr2"), 40))
            End If

            If Not IsDBNull(row("adr3")) AndAlso row("adr3").length > 0 Then
                vendorAddRq.VendorAddress.Addr3.SetValue(Truncate(row("adr3"), 40))
            End If

            If Not IsDBNull(row("adr4")) AndAlso row("adr4").length > 0 Then
                vendorAddRq.VendorAddress.Addr4.SetValue(Truncate(row("adr4"), 40))
            End If

            If Not IsDBNull(row("city")) AndAlso row("city").length > 0 Then
                vendorAddRq.VendorAddress.City.SetValue(Truncate(row("city"), 30))
            End If

            If Not IsDBNull(row("state")) AndAlso row("state").length > 0 Then
                vendorAddRq.VendorAddress.State.SetValue(Truncate(row("state"), 20))
            End If

            If Not IsDBNull(row("zip")) AndAlso row("zip").length > 0 Then
                vendorAddRq.VendorAddress.PostalCode.SetValue(Truncate(row("zip"), 13))
            End If

            If Not IsDBNull(row("country")) AndAlso row("country").length > 0 Then
                vendorAddRq.VendorAddress.Country.SetValue(Truncate(row("country"), 30))
            End If

            If Not IsDBNull(row("phone")) AndAlso row("phone").length > 0 Then
                vendorAddRq.Phone.SetValue(Truncate(row("phone"), 20))
            End If

            If Not IsDBNull(row("fax")) AndAlso row("fax").length > 0 Then
                vendorAddRq.Fax.SetValue(Truncate(row("fax"), 20))
            End If

            If Not IsDBNull(row("contact")) AndAlso row("contact").length > 0 Then
                vendorAddRq.Contact.SetValue(Truncate(row("contact"), 40))
            End If

            If Not IsDBNull(row("email1")) AndAlso row("email1").length > 0 Then
                vendorAddRq.Email.SetValue(row("email1"))
            End If

            If currencyName Is Nothing = False Then
                vendorAddRq.CurrencyRef.FullName.SetValue(currencyName)
            End If

            'make the request, return success or failure
            Dim response As Interop.QBFC12.IResponse = RequestResponse(True)
            ' A missing response and a nonzero status are both logged as one error row naming the
            ' truncated vendor.
            If response Is Nothing OrElse response.StatusCode <> 0 Then '0 = Success
                MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("qbErrPrefix") & "Unable to create vendor " & vendorName & " in QuickBooks!", 0, "", "", False)
            End If

            'reset
            msgSetRq.ClearRequests()

            'Set the IMsgSetRq.Attributes.OnError property to continue in case of error
            msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

        End If
    End Sub

    ''' <summary>
    ''' Looks up an account by its full name only; accountNum is not used in the query.
    ''' </summary>
    Friend Overrides Function CheckAccountExists(ByVal accountNum As String, ByVal accountName As String) As Boolean

        msgSetRq.ClearRequests()

        'Set the IMsgSetRq.Attributes.OnError property to continue in case of error
        msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

        'adds an Account query, searching by name
        Dim accountQueryRq As Interop.QBFC12.IAccountQuery = msgSetRq.AppendAccountQueryRq()
        accountQueryRq.ORAccountListQuery.FullNameList.Add(accountName)

        Dim retList As Interop.QBFC12.IAccountRetList
        Dim response As Interop.QBFC12.IResponse = RequestResponse(False)

        ' With no response at all, the account is reported as missing.
        If response Is Nothing Then Return False

        retList = CType(response.Detail, Interop.QBFC12.IAccountRetList)
        If response.StatusCode = 1 Then
            Return False
        ElseIf Not retList Is Nothing AndAlso retList.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Finds an item by full name across item types, in this order: inventory, then inventory
    ''' assembly, then non-inventory. It returns the first matching record as Object, or Nothing.
    ''' </summary>
    Friend Overrides Function GetSalesItem(ByVal itemName As String) As Object
        msgSetRq.ClearRequests()

        'Set the IMsgSetRq.Attributes.OnError property to continue in case of error
        msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

        'adds an inventory item query, searching by name
        Dim itemQueryRq As Interop.QBFC12.IItemInventoryQuery
        itemQueryRq = msgSetRq.AppendItemInventoryQueryRq()
        ' Each lookup clears and rebuilds the shared request set, so the fallbacks below run as
        ' separate round trips.
        itemQueryRq.ORListQueryWithOwnerIDAndClass.FullNameList.Add(itemName)

        Dim retList As Interop.QBFC12.IItemInventoryRetList
        Dim response As Interop.QBFC12.IResponse = RequestResponse(False)

        If response Is Nothing Then Return Nothing

        retList = CType(response.Detail, Interop.QBFC12.IItemInventoryRetList)
        ' A "no match" status, like an empty result, moves on to the other item types.
        If response.StatusCode <> 1 AndAlso Not retList Is Nothing AndAlso retList.Count > 0 Then
            Return retList.GetAt(0)
        Else
            Dim oo As Object = GetItemAssembly(itemName)
            If Not oo Is Nothing Then Return oo
            ' If the non-inventory lookup also finds nothing, GetNonInventoryItem queries
            ' assemblies once more before returning Nothing.
            oo = GetNonInventoryItem(itemName)
            Return oo
        End If
    End Function

    ''' <summary>
    ''' Looks up a non-inventory item by full name, and falls back to an assembly lookup when the
    ''' query succeeds but returns no match.
    ''' </summary>
    Friend Overrides Function GetNonInventoryItem(ByVal itemName As String) As Object
        msgSetRq.ClearRequests()

        'Set the IMsgSetRq.Attributes.OnError property to continue in case of error
        msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

        'adds a non-inventory item query, searching by name
        Dim itemQueryRq As Interop.QBFC12.IItemNonInventoryQuery
        itemQueryRq = msgSetRq.AppendItemNonInventoryQueryRq
        itemQueryRq.ORListQueryWithOwnerIDAndClass.FullNameList.Add(itemName)

        Dim retList As Interop.QBFC12.IItemNonInventoryRetList
        Dim response As Interop.QBFC12.IResponse = RequestResponse(False)

        If response Is Nothing Then Return Nothing

        retList = CType(response.Detail, Interop.QBFC12.IItemNonInventoryRetList)
        If response.StatusCode = 1 Then
            Return Nothing
        ElseIf Not retList Is Nothing AndAlso retList.Count > 0 Then
            Return retList.GetAt(0)
        Else
            Return GetItemAssembly(itemName)
        End If
    End Function

    ''' <summary>
    ''' Looks up an inventory assembly item by full name. It is the last step of the fallback chain,
    ''' so it returns Nothing instead of calling anything else.
    ''' </summary>
    Friend Overrides Function GetItemAssembly(ByVal itemName As String) As Object
        msgSetRq.ClearRequests()

        'Set the IMsgSetRq.Attributes.OnError property to continue in case of error
        msgSetRq.Attributes.OnError = Interop.QBFC12.ENRqOnError.roeContinue

        'adds an inventory assembly item query, searching by name
        Dim itemQueryRq As Interop.QBFC12.IItemInventoryAssemblyQuery
        itemQueryRq = msgSetRq.AppendItemInventoryAssemblyQueryRq
        itemQueryRq.ORListQueryWithOwnerIDAndClass.FullNameList.Add(itemName)

        Dim retList As Interop.QBFC12.IItemInventoryAssemblyRetList
        Dim response As Interop.QBFC12.IResponse = RequestResponse(False)

        If response Is Nothing Then Return Nothing

        retList = CType(response.Detail, Interop.QBFC12.IItemInventoryAssemblyRetList)
        If response.StatusCode = 1 Then
            Return Nothing
        ElseIf Not retList Is Nothing AndAlso retList.Count > 0 Then
            Return retList.GetAt(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Checks that qbItem resolves to some item type in QuickBooks, logging on only for the
    ''' duration of the lookup. On a miss it logs a message that names both the QuickBooks item and
    ''' the sbmItem it maps from.
    ''' </summary>
    Friend Overrides Function CheckItemExists(ByVal sbmItem As String, ByVal qbItem As String) As Boolean
        Dim logOnHere As Boolean = False

        If Not IsLoggedOn Then 'if not logged in, do so temporarily
            ' A failed temporary logon returns False with no error row of its own.
            If LogOn(False, False) = False Then
                Return False
            Else
                logOnHere = True
            End If
        Else
            'in case there was an error last time
            ClearRequests()
        End If

        Dim ao As Object = GetSalesItem(qbItem)

        ' Errors collected during the lookup are reported through CheckForErrors and make the
        ' result False. The temporary session is closed on both paths before the result is
        ' examined.
        If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "") Then
            If logOnHere Then LogOff(False)
            Return False
        Else
            If logOnHere Then LogOff(False)
        End If

        If ao Is Nothing Then
            ' The message template is filled from this array in order: the QuickBooks name first,
            ' then sbmItem.
            Dim msgName(1) As String
            msgName(0) = qbItem
            msgName(1) = sbmItem
            Dim msgtext As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "qbItemNotFound", msgName)

            MIAccountingInterface.InsertErrRow(errTable, 3, "", msgtext, 0, "", "", False)
            ' Reports the newly added "not found" row right away instead of leaving it for the
            ' caller.
            IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False, "")

            Return False
        Else 'we already have the item
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reports whether a customer with this full name exists, logging on only for the duration of
    ''' the call. Only a zero status counts as found, so "no match" and every error give False.
    ''' </summary>
    Public Overrides Function CheckCustomerExists(ByVal customerName As String) As Boolean
        Dim logOnHere As Boolean = False

        If Not IsLoggedOn Then 'if not logged in, do so temporarily
            If LogOn(False, False) = False Then
                Return False
            Else
                logOnHere = True
            End If
        Else
            'in case there was an error last time
            ClearRequests()
        End If

        ' Clears earlier errors before the query so they do not mix with this one's.
        ClearErrors()

        ClearRequests()
        Dim qbCustomer As Interop.QBFC12.ICustomerQuery = msgSetRq.AppendCustomerQueryRq()
        qbCustomer.ORCustomerListQuery.FullNameList.Add(customerName)

        Dim response As Interop.QBFC12.IResponse = RequestResponse(True)
        Dim cusExists As Boolean = False
        If Not response Is Nothing Then
            If response.StatusCode = 0 Then
                cusExists = True
            End If
        End If

        ' The session is closed here only if this method opened it, so a session the caller
        ' already held stays open.
        If logOnHere Then LogOff(False)

        Return cusExists
    End Function


End Class
