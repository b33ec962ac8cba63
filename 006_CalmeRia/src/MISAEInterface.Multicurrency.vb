#If MIACCTDLL Then
Imports IxviLor.Client
Imports CorbuInterface
Imports CorbuInterface.ClientLink

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    ' These seven fields repeat the ones in MISAEInterface.vb, which are the ones built.
#If False Then
    ''' <summary>
    ''' Cached multicurrency flag; it is only meaningful once checkedMulticurrency is True.
    ''' </summary>
    Private isUsingMulticurrency As Boolean
    ''' <summary>
    ''' Set only after a successful read from the company record, so a failed read is retried on the
    ''' next call to UsingMulticurrency.
    ''' </summary>
    Private checkedMulticurrency As Boolean
    ''' <summary>
    ''' Nothing means the home currency has not been read yet; it stays Nothing after a failed read,
    ''' so the next call tries again.
    ''' </summary>
    Private homeCurrency As String
    Private dbCmpLnk As Object
    Private SMVersion As String

    ''' <summary>
    ''' Passed to ImportSAETables when SMVersion sorts below "56A"; curCtrl56 is used otherwise.
    ''' </summary>
    Private curCtrl() As cvtCtrl
    Private curCtrl56() As cvtCtrl
#End If

    ''' <summary>
    ''' Runs in order: log on if needed, import tables, build a dataset of MICCD and MICRT, open the
    ''' rate view, settle the rate type, look up a rate for each MICCD row, save any changed rows,
    ''' then log off if this call logged on.
    ''' </summary>
    Private Sub GetSAECurrencyInfo()
        ' True only when this method opened the session, so EndSetup closes only a session it
        ' started.
        Dim Earlyconnect As Boolean
        If Not IsLoggedOn() Then
            If Not LogOn(False, False) Then
                ' Leaves before EndSetup, which is correct because no session was opened.
                Exit Sub
            Else
                Earlyconnect = True
            End If
        End If

        Dim rType As String
        Try
            ' This is a string comparison, so versions are ordered as text, not as numbers.
            If SMVersion >= "56A" Then
                If Not ImportSAETables(curCtrl56, False) Then
                    ' Exit Try skips the rest of the work but still reaches EndSetup, so the
                    ' session opened here is closed.
                    Exit Try
                End If
            Else
                If Not ImportSAETables(curCtrl, False) Then
                    Exit Try
                End If
            End If
            Using smci1 As New IxviLor.Client.MISourceComponent.MISourceComponent
                Dim element1 As New IxviLor.Client.MISourceComponent.MyStructureClass
                element1.TableName = "MICCD"
                element1.IsReadOnly = False
                element1.PageSize = 0
                element1.ImplicitList = ""
                smci1.ListCollection.Add(element1)

                Dim element2 As New IxviLor.Client.MISourceComponent.MyStructureClass
                element2.TableName = "MICRT"
                element2.IsReadOnly = False
                element2.PageSize = 0
                element2.ImplicitList = ""
                smci1.ListCollection.Add(element2)

                ' Must come after both tables are added so that DS holds MICCD and MICRT.
                smci1.CreateDataSet(False, False)

                Dim mView As Object = Nothing
                ' Uses the same version test as the table import, so the view matches the imported
                ' control set.
                OpenView(mView, "CS0006", SMVersion >= "56A")
                If mView Is Nothing Then
                    Exit Try
                End If

                Dim currencyTable As DataTable = smci1.DS.Tables("MICCD")

                ' The configured rate type is used only when AutoSynchCurrency is on; otherwise
                ' rType starts empty.
                rType = If(AutoSynchCurrency() _
                    , CStr(IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("SAECurrencyRateType")) _
                    , "")

                ' The company's default rate type is used when the option is off or holds only
                ' blanks.
                If rType.Trim.Length = 0 Then
                    rType = dbCmpLnk.Company.RateType
                End If

                If rType.Trim.Length > 0 Then
                    ' Rows.Find looks the rate type up by MICRT's primary key. An unknown or blank
                    ' rate type reports the same error and jumps to EndSetup, which skips every
                    ' lookup and the save; leaving the Using block this way still disposes smci1.
                    If smci1.DS.Tables("MICRT").Rows.Find(New Object() {rType}) IsNot Nothing Then
                        GoTo RATE_OK
                    Else
                        Dim strError As String
                        strError = rmLocal.GetString("err.NoRateType")
                        InsertErrRow(errTable, 1, "", strError, 0, "", "", False)

                        GoTo EndSetup
                    End If
                Else
                    Dim strError As String
                    strError = rmLocal.GetString("err.NoRateType")
                    InsertErrRow(errTable, 1, "", strError, 0, "", "", False)

                    GoTo EndSetup
                End If

' The status window exists only when not silent; otherwise it stays Nothing, which the Finally
' block checks.
RATE_OK:        Dim displayStatus As MIConnectStatus = Nothing
                If Not silent Then displayStatus = New MIConnectStatus(InterfaceDisplayName)
                Try
                    If Not silent Then displayStatus.Show()
                    ' Each currency gets up to three browses: an exact match on today's date, then
                    ' the record GoBottom reaches among dates on or before today, then the record
                    ' GoTop reaches among dates on or after today. If all three fail, the row
                    ' keeps its existing rate and rateOper.
                    For Each row As DataRow In currencyTable.Rows
                        Dim strFind As String
                        Dim strFilter As String
                        If Not silent Then displayStatus.UpdateStatus(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SAEUpdateCurrencyRateStatus", New String() {CStr(row.Item("curId"))}), 0)
                        ' For example, with home currency "USD", rate type "SP" and currency
                        ' "EUR", the filter is HOMECUR = "USD" AND RATETYPE = "SP" AND SOURCECUR =
                        ' "EUR".
                        strFilter = String.Format("HOMECUR = ""{0}"" AND RATETYPE = ""{1}"" AND SOURCECUR = ""{2}""", IxviLor.ClientGlobals.MIConfigManager.Options.Item("homeCur"), rType, row.Item("curId"))

                        Const FindFields As String = "{0} AND RATEDATE = {1} AND DATEMATCH = 1"
                        strFind = String.Format(FindFields, strFilter, Today.ToString("yyyyMMdd"))
                        ' Init resets the view before each Browse, so criteria from the previous
                        ' currency or step don't carry over.
                        mView.Init()
                        mView.Browse(strFind, True)
                        If mView.Fetch(False) Then
                            row.Item("rate") = mView.Fields.FieldByName("RATE").Value
                            row.Item("rateOper") = mView.Fields.FieldByName("RATEOPER").Value
                        Else
                            Const FindPrev As String = "{0} AND RATEDATE <= {1} AND DATEMATCH = 2"
                            strFind = String.Format(FindPrev, strFilter, Today.ToString("yyyyMMdd"))
                            mView.Init()
                            mView.Browse(strFind, True)
                            If mView.GoBottom Then
                                row.Item("rate") = mView.Fields.FieldByName("RATE").Value
                                row.Item("rateOper") = mView.Fields.FieldByName("RATEOPER").Value
                            Else
                                Const FindLast As String = "{0} AND RATEDATE >= {1} AND DATEMATCH = 3"
                                strFind = String.Format(FindLast, strFilter, Today.ToString("yyyyMMdd"))
                                mView.Init()
                                mView.Browse(strFind, True)
                                If mView.GoTop Then
                                    row.Item("rate") = mView.Fields.FieldByName("RATE").Value
                                    row.Item("rateOper") = mView.Fields.FieldByName("RATEOPER").Value
                                End If
                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' An exception stops the remaining currencies, but rows already updated are
                    ' still saved below.
                    ReportSAEError(ex)
                Finally
                    If displayStatus IsNot Nothing Then
                        displayStatus.Dispose()
                    End If
                End Try

                ' GetChanges returns Nothing when no row changed, so Update is skipped.
                If smci1.DS.Tables("MICCD").GetChanges IsNot Nothing Then
                    smci1.Update()
                    If smci1.ErrorTable.Rows.Count > 0 Then
                        ' Save errors go into errTable; in every case control then reaches
                        ' EndSetup.
                        errTable.Merge(smci1.ErrorTable)
                        Exit Try
                    End If
                End If
            End Using
        Catch ex As Exception
            ReportSAEError(ex)
        End Try


EndSetup:
        If Earlyconnect Then LogOff(False)
    End Sub

    ''' <summary>
    ''' Always True, whether or not the company actually uses multicurrency.
    ''' </summary>
    Public Overrides Function SupportsMulticurrency() As Boolean
        Return True
    End Function

    Public Overrides Function UsingMulticurrency() As Boolean
        'Detect at this point. This determination must not be done when
        'access permission is restricted.
        If Not checkedMulticurrency Then
            Dim Earlyconnect As Boolean
            If Not IsLoggedOn() Then
                If Not LogOn(False, False) Then
                    ' Exit Function returns the default False here, not the cached flag.
                    Exit Function
                Else
                    Earlyconnect = True
                End If
            End If

            Try
                isUsingMulticurrency = dbCmpLnk.Company.Multicurrency
                ' Marking the check done only after a successful read means an exception leaves
                ' the flag unset, so the next call retries.
                checkedMulticurrency = True
            Catch ex As Exception
                ReportSAEError(ex)
            End Try

            If Earlyconnect Then LogOff(False)
        End If
        Return isUsingMulticurrency
    End Function

    Public Overrides Function GetHomeCurrency() As String
        If homeCurrency Is Nothing Then
            Dim Earlyconnect As Boolean
            If Not IsLoggedOn() Then
                If Not LogOn(False, False) Then
                    ' Returns Nothing when logon fails, which leaves homeCurrency unread for a
                    ' later call.
                    Exit Function
                Else
                    Earlyconnect = True
                End If
            End If

            Try
                homeCurrency = dbCmpLnk.Company.HomeCurrency
            Catch ex As Exception
                ReportSAEError(ex)
            End Try

            If Earlyconnect Then LogOff(False)
        End If
        Return homeCurrency
    End Function
End Class
#End If
