#Region "Imports"

Imports System
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.Collections
Imports System.Data
Imports System.Data.OleDb
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.Misc
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.Client.MIUIBase
Imports IxviLor.Shared.Accounting
Imports IxviLor.Shared
Imports IxviLor.Shared.MISQLCommand
Imports IxviLor.Shared.TblDef

#End Region

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

#Region "Variables"

#Region "Accpac Version Variables"

#End Region  'Accpac Version Variables

#End Region  'Variables

#Region "Support routines"

    ''' <summary>
    ''' Resolves a location code to its description, first from the "AccpacSites" list cached in
    ''' TempSettings, else by browsing the Accpac location view. Returns the code unchanged when no
    ''' active location matches, and Nothing when logon fails or Accpac raises an error.
    ''' </summary>
    Public Overrides Function DisplayableSalesLoc(ByVal salesLocRef As String) As String
        ' A missing TempSettings is created here, and the cache lookup is skipped because it
        ' cannot yet hold any sites.
        If IxviLor.ClientGlobals.ContextManager.TempSettings Is Nothing Then
            IxviLor.ClientGlobals.ContextManager.TempSettings = New Hashtable
        ElseIf IxviLor.ClientGlobals.ContextManager.TempSettings.ContainsKey("AccpacSites") Then
            ' Matches on the item's DataValue text; a hit returns the cached DisplayText without
            ' contacting Accpac.
            Dim itm As Infragistics.Win.ValueListItem = CType(IxviLor.ClientGlobals.ContextManager.TempSettings("AccpacSites"), ArrayList) _
                .OfType(Of Infragistics.Win.ValueListItem)() _
                .SingleOrDefault(Function(vli) vli.DataValue.ToString = salesLocRef)
            If Not itm Is Nothing Then
                Return itm.DisplayText
            End If
        End If
        ' Disconnect records whether this call made the connection, so only then does it log off.
        Dim Disconnect As Boolean, locCode As String
        Disconnect = False

        'Open/Initialize accpac iclocation view
        If Me.IsLoggedOn = False Then
            If LogOn(False, False) = False Then Return Nothing
            Disconnect = True
        End If
        ' Default result is the raw code, returned as-is when the browse finds no active location.
        locCode = salesLocRef
        Try
            ' Init resets the view, whether it was just opened or came from the cache, before the
            ' new browse.
            OpenView(mICLOC, "IC0370", True)
            mICLOC.Init()
            'Find requested location
            '10/31/07  Add Inactive condition
            mICLOC.Browse(String.Format("INACTIVE = 0 AND LOCATION = ""{0}""", salesLocRef), True)
            ' Only the first matching record is read.
            If CBool(mICLOC.Fetch(False)) Then
                'Store location description to return
                locCode = CStr(mICLOC.Fields.FieldByName("DESC").Value)
            End If
        Catch e As Exception
            ' Errors go to the error table and the caller gets Nothing rather than the code.
            ReportSAEError(e)
            If Disconnect Then LogOff(False)
            Return Nothing
        End Try

        'Disconnect if we connected in this procedure
        If Disconnect Then LogOff(False)

        Return locCode
    End Function

    Public Overrides Function CanSynchCurrency() As Boolean
        Return True
    End Function

    Public Overrides Function AutoSynchCurrency() As Boolean
        ' Automatic currency sync is on only when the SAECurrencyRateSource option equals "1".
        Return IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("SAECurrencyRateSource") = "1"
    End Function

    Public Overrides Sub SynchCurrency()
        ' With automatic sync off, this call does nothing.
        If AutoSynchCurrency() Then GetSAECurrencyInfo()
    End Sub

    Public Overrides Function CanSynchTaxes() As Boolean
        Return True
    End Function

    Public Overrides Function AutoSynchTaxes() As Boolean
        Return True
    End Function

    Public Overrides Function CanSyncCurrencyRates() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Imports tax tables through taxCtrl, logging on first if needed and logging off only when
    ''' this call did the logon.
    ''' </summary>
    Public Overrides Sub SynchTaxes()
        Dim Disconnect As Boolean
        Disconnect = False

        'Connect to company
        If Me.IsLoggedOn = False Then
            If LogOn(False, False) = False Then Exit Sub
            Disconnect = True
        End If
        Try
            'Get the tax code info and update our table if we have to
            ImportSAETables(taxCtrl, False)
        Catch e As Exception
            ' Import errors are written to the error table, not raised, so the logoff below still
            ' runs.
            ReportSAEError(e)
        End Try

        'Disconnect from company if we connected in this procedure
        If Disconnect Then LogOff(False)

    End Sub

    ''' <summary>
    ''' Finds ACCPAC.Advantage.dll through the registry and loads it together with its Types
    ''' assembly.
    ''' </summary>
    Private Sub SetAccpacAssemblies()
        Dim rk As RegistryKey, fullpath As String, mipath As String     '10/31/07
        ' Fallback directory, used when the registry key or its ServerHostPath value is absent.
        sAccpacPath = "C:\Program Files\Common Files\Sage\Sage Accpac\"
        rk = Registry.LocalMachine
        rk = rk.OpenSubKey("SOFTWARE\ACCPAC International, Inc.\ACCPAC\Configuration")
        If Not rk Is Nothing Then
            ' ServerHostPath names a4wnetsvhost.exe; cutting at that name keeps the directory with
            ' its trailing backslash, e.g. "D:\Acc\a4wnetsvhost.exe" gives "D:\Acc\".
            fullpath = CStr(rk.GetValue("ServerHostPath"))
            If Not fullpath Is Nothing Then
                'Get path with trailing backslash
                sAccpacPath = fullpath.Substring(0, fullpath.LastIndexOf("a4wnetsvhost.exe"))
            End If
            rk.Close()
        End If
        sAccpacPath += "ACCPAC.Advantage.dll"    '10/31/07
        ' Missing DLL raises the localized not-installed message before LoadFrom is tried.
        If Not System.IO.File.Exists(sAccpacPath) Then _
            Throw New Exception(rmLocal.GetString("SAENotInstalled"))
        asmAdvantage = System.Reflection.Assembly.LoadFrom(sAccpacPath)
        ' "...\ACCPAC.Advantage.dll" becomes "...\ACCPAC.Advantage.Types.dll".
        mipath = sAccpacPath.Replace("Advantage", "Advantage.Types")
        asmAdvantageTypes = System.Reflection.Assembly.LoadFrom(mipath)
    End Sub

    ''' <summary>
    ''' Creates an Advantage object from its full type name, loading the assemblies on first use;
    ''' GetType with True throws when the name is unknown.
    ''' </summary>
    Private Function FetchAccpacClass(ByVal clsnam As String, Optional ByVal ctorArgs As Object() = Nothing) As Object
        If asmAdvantage Is Nothing Then SetAccpacAssemblies()
        Return Activator.CreateInstance(asmAdvantage.GetType(clsnam, True), ctorArgs)
    End Function

    ''' <summary>
    ''' Builds an array of View typed by the loaded assembly; it does not load the assembly itself,
    ''' so SetAccpacAssemblies must already have run.
    ''' </summary>
    Friend Function CreateAccpacCmpList(ByVal sz As Integer) As Array
        Return Array.CreateInstance(asmAdvantage.GetType("ACCPAC.Advantage.View", True), sz)
    End Function

    ''' <summary>
    ''' Hands back a view through tblvw: from the cache if present, else opened on the company or
    ''' system link as cmpLnkFlg selects, then cached. Failures are reported, not raised, and
    ''' nothing is cached.
    ''' </summary>
    Friend Sub OpenView(ByRef tblvw As Object, ByVal viewId As String, _
                        Optional ByVal cmpLnkFlg As Boolean = True)

        '10/31/07  Accpac Version QCP
        '   Check for open view id in hash list containing open views
        '------------------------------------------------------------------
        If mTblViewCol.Contains(viewId) Then
            ' The key is the view ID alone, so a cached view is returned whatever cmpLnkFlg is.
            tblvw = mTblViewCol.Item(viewId)
        Else
            Try
                If cmpLnkFlg Then
                    tblvw = dbCmpLnk.OpenView(viewId)
                Else
                    'Connect to "system" db level if we haven't already
                    If dbSysLnk Is Nothing Then _
                        dbSysLnk = accpacSession.OpenDBLink(DBLinkType.System, DBLinkFlags.ReadWrite)
                    'Open the table view
                    tblvw = dbSysLnk.OpenView(viewId)
                End If

                '10/31/07  Accpac Version QCP
                '   Update hash list containing open views
                '----------------------------------------------------------------
                mTblViewCol.Add(tblvw, viewId)
            Catch e As Exception
                ReportSAEError(e)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Drops the view from the cache under its viewID, disposes it and clears the caller's
    ''' reference; Nothing is ignored.
    ''' </summary>
    Friend Sub CloseView(ByRef tblvw As Object)
        If Not tblvw Is Nothing Then
            '10/31/07  Accpac Version QCP
            '   Update Hash list
            '----------------------------------------------------------------
            If mTblViewCol.Contains(tblvw.viewID) Then _
                mTblViewCol.Remove(tblvw.viewID)
            ' Removal comes first, so the cache never holds a disposed view.
            tblvw.Dispose()
            tblvw = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Gets the home currency block. The version test joins major and minor as text and compares
    ''' strings, so 5 and 6 give "56", which passes "55". Passing versions try the company link,
    ''' then the session after clearing its errors; older ones ask the session directly.
    ''' </summary>
    Private Function GetAccpacCurrencyBlock() As Object
        If accpacSession.ACCPACVersionMajor & accpacSession.ACCPACVersionMinor >= "55" Then
            Try
                Return dbCmpLnk.GetCurrency(IxviLor.ClientGlobals.MIConfigManager.Options("homeCur"))
            Catch e As Exception
                ' With no session error collection, the first exception is reported and the
                ' session fallback is not tried.
                If Not (accpacSession.Errors Is Nothing) Then
                    accpacSession.Errors.Clear()
                    Try
                        Return accpacSession.GetCurrency(IxviLor.ClientGlobals.MIConfigManager.Options("homeCur"))
                    Catch i As Exception
                        'Accpac Version check failed; attempt to report error and return Nothing
                        ReportSAEError(i)
                        ' After the session errors are reported, an extra row names the library
                        ' version problem.
                        InsertErrRow(errTable, 1, "", rmLocal.GetString("err.SAELibVersion"), 0, "", "", False)
                    End Try
                Else
                    ReportSAEError(e)
                End If

                ' Callers get Nothing whenever both currency lookups fail.
                Return Nothing
            End Try
        Else
            Return accpacSession.GetCurrency(IxviLor.ClientGlobals.MIConfigManager.Options("homeCur"))
        End If
    End Function

    ''' <summary>
    ''' Scans the company's active applications for a matching AppId; returns an empty string when
    ''' none matches.
    ''' </summary>
    Friend Function GetApplicationVersion(ByVal appPrefix As String) As String
        Dim appCollection As Object, appObj As Object, versNum As String = ""
        appCollection = dbCmpLnk.ActiveApplications
        For Each appObj In appCollection
            If appObj.AppId = appPrefix Then
                versNum = appObj.AppVersion
                Exit For
            End If
        Next
        Return versNum
    End Function

    ''' <summary>
    ''' Writes every non-blank Accpac session error to errTable, then clears the collection; the
    ''' exception's own message is used only when no session error was written.
    ''' </summary>
    Friend Sub ReportSAEError(ByRef e As Exception)
        '9/23/07  Display multiple Accpac errors when there are more than 10 errors
        '   in the accpacSession errors collection
        '-----------------------------------------------------------------------
        Dim errFound As Integer
        errFound = 0
        'Loop through all SAE errors and display
        If Not accpacSession Is Nothing Then
            Dim aeErrors As Object

            aeErrors = accpacSession.Errors
            If Not aeErrors Is Nothing Then
                Dim idx As Integer
                For idx = 0 To aeErrors.Count - 1
                    Dim oExc As Object
                    oExc = aeErrors.Item(idx)
                    If Len(oExc.Message.Trim) > 0 Then
                        InsertErrRow(errTable, 0, "", rmLocal.GetString("SAEErrPrefix") & oExc.Message, 0, "", "", False)
                        errFound = errFound + 1
                    End If
                Next
                ' Clearing stops a later call from reporting the same errors again.
                aeErrors.Clear()
            End If
        End If

        'If SAE error collection doesn't contain any item, use exception argument
        If errFound = 0 Then
            If Len(e.Message.Trim) > 0 Then
                InsertErrRow(errTable, 0, "", rmLocal.GetString("SAEErrPrefix") & e.Message, 0, "", "", False)
            Else
                ' A blank message makes the inner exception be wrapped in a DBLinkException, and
                ' that wrapper's inner message is reported.
                If asmAdvantageTypes Is Nothing Then SetAccpacAssemblies()
                Dim dbLinkEx As Object = _
                    System.Activator.CreateInstance(asmAdvantageTypes.GetType("ACCPAC.Advantage.DBLinkException", True), _
                    New Object() {e.InnerException})
                InsertErrRow(errTable, 0, "", rmLocal.GetString("SAEErrPrefix") & dbLinkEx.InnerException.Message, 0, "", "", False)
            End If
        End If
    End Sub

    'Compare two Variants:  return compares as -1 less than, 0 equal, or 1 greater than
    Friend Function MICompare(ByVal o1 As Object, ByVal o2 As Object) As Integer
        ' DBNull sorts below any value and two DBNulls are equal, so DBNull against 0 gives -1;
        ' other values use late-bound < and =, following their runtime types.
        If IsDBNull(o1) And IsDBNull(o2) Then
            MICompare = 0
        ElseIf IsDBNull(o1) Then
            MICompare = -1
        ElseIf IsDBNull(o2) Then
            MICompare = 1
        ElseIf o1 < o2 Then
            MICompare = -1
        ElseIf o1 = o2 Then
            MICompare = 0
        Else
            MICompare = 1
        End If
    End Function

    ''' <summary>
    ''' True when MICompare gives 0, so two DBNulls count as equal.
    ''' </summary>
    Friend Function MICompareEqual(ByVal s1 As Object, ByVal s2 As Object) As Boolean
        Return MICompare(s1, s2) = 0
    End Function

    ''' <summary>
    ''' Copies one field, named by srcfld, into drx(desfld) from the Accpac view if given, else from
    ''' the grid row; with neither, nothing is written.
    ''' </summary>
    Friend Sub CopyField(ByRef tblview As Object, ByRef grdrw As UltraGridRow, _
                         ByRef drx As DataRow, ByVal srcfld As String, ByVal desfld As String, _
                         Optional ByVal bCheckIfChanged As Boolean = False, _
                         Optional ByVal bCheckIfEmptyString As Boolean = False)
        Dim dtv As Object
        If Not tblview Is Nothing Then
            dtv = tblview.Fields.FieldByName(srcfld).Value
        ElseIf Not grdrw Is Nothing Then
            dtv = grdrw.Cells(srcfld).Value
        Else : Exit Sub
        End If

        ' Equal values are left alone, so the row is not marked modified and never shows up in
        ' GetChanges.
        If bCheckIfChanged Then
            If MICompareEqual(dtv, drx(desfld)) Then
                Exit Sub
            End If
        End If
        ' Blank or whitespace-only text is stored as DBNull when bCheckIfEmptyString is set.
        If bCheckIfEmptyString AndAlso Not IsDBNull(dtv) AndAlso CStr(dtv).Trim.Length = 0 Then dtv = DBNull.Value
        drx(desfld) = dtv
    End Sub

    ''' <summary>
    ''' Same as the name overload, but srcfld is an Accpac field ID or a grid cell index.
    ''' </summary>
    Friend Sub CopyField(ByRef tblview As Object, ByRef grdrw As UltraGridRow, _
                         ByRef drx As DataRow, ByVal srcfld As Integer, ByVal desfld As String, _
                         Optional ByVal bCheckIfChanged As Boolean = False, _
                         Optional ByVal bCheckIfEmptyString As Boolean = False)
        Dim dtv As Object
        If Not tblview Is Nothing Then
            dtv = tblview.Fields.FieldByID(srcfld).Value
        ElseIf Not grdrw Is Nothing Then
            dtv = grdrw.Cells(srcfld).Value
        Else : Exit Sub
        End If

        If bCheckIfChanged Then
            If MICompareEqual(dtv, drx(desfld)) Then
                Exit Sub
            End If
        End If
        If bCheckIfEmptyString AndAlso Not IsDBNull(dtv) AndAlso CStr(dtv).Trim.Length = 0 Then dtv = DBNull.Value
        drx(desfld) = dtv
    End Sub

#End Region  'Support routines

    ''' <summary>
    ''' Runs currency sync when multi-currency and SAEAutoSync are on, and tax sync when poTaxSw is
    ''' on, each only if its stored date is before today; then refreshes item sales numbers once
    ''' when CheckItemSalesNumber is "1".
    ''' </summary>
    Private Sub SynchData()
        Dim strExchDate As String, nExchDate As Date
        If CBool(IxviLor.ClientGlobals.MIConfigManager.Options("multiCurSw")) _
                AndAlso IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("SAEAutoSync") = "1" Then
            strExchDate = CStr(IxviLor.ClientGlobals.MIConfigManager.AppSettings.GetAppSetting("SAELastCurrencySynch", Nothing))
            nExchDate = mMinDate
            ' An unparseable stored date is ignored, leaving the fallback date, so the sync runs.
            Try
                If Not strExchDate Is Nothing Then _
                        nExchDate = Date.Parse(strExchDate)
            Catch ex As Exception
            End Try

            ' A date stored earlier today is not before today, so repeat calls that day skip the
            ' sync.
            If nExchDate < Date.Today Then
                SynchCurrency()
                'Update setting in ini file
                IxviLor.ClientGlobals.MIConfigManager.AppSettings.SetAppsetting("SAELastCurrencySynch", Date.Today.ToString("yyyy-MM-dd"))
            End If
        End If

        If CBool(IxviLor.ClientGlobals.MIConfigManager.Options("poTaxSw")) Then
            strExchDate = CStr(IxviLor.ClientGlobals.MIConfigManager.AppSettings.GetAppSetting("SAELastTaxSynch", Nothing))
            nExchDate = mMinDate
            Try
                If Not strExchDate Is Nothing Then _
                        nExchDate = Date.Parse(strExchDate)
            Catch ex As Exception
            End Try

            If nExchDate < Date.Today Then
                ' SynchTaxes catches its own errors, so today's date is recorded even when logon
                ' or import failed.
                SynchTaxes()
                'Update setting in ini file
                IxviLor.ClientGlobals.MIConfigManager.AppSettings.SetAppsetting("SAELastTaxSynch", Date.Today.ToString("yyyy-MM-dd"))
            End If
        End If

        'Update saleitem fields if required
        If IxviLor.ClientGlobals.MIConfigManager.AppSettings.GetAppSetting("CheckItemSalesNumber", Nothing) = "1" Then
            Using misc As IxviLor.Client.MISourceComponent.MISourceComponent = New IxviLor.Client.MISourceComponent.MISourceComponent
                Dim dbStruct As IxviLor.Client.MISourceComponent.MyStructureClass
                dbStruct = New IxviLor.Client.MISourceComponent.MyStructureClass

                'Fetch all items with sales defaults
                dbStruct.TableName = "MIITEM"
                dbStruct.IsReadOnly = True
                dbStruct.PageSize = -1
                dbStruct.ImplicitList = ""
                ' Selects items with a non-blank sales reference that contains no pipe character.
                dbStruct.TableFilter = "(sales > ' ') AND (sales NOT LIKE '%|%')"
                misc.ListCollection.Add(dbStruct)
                misc.CreateDataSet(False, False)
                Dim dtx As DataTable = misc.DS.Tables("MIITEM")
                If dtx.Rows.Count > 0 Then
                    'Connect to Accpac company and get sales item fields
                    Dim Disconnect As Boolean, itmFrn As Object
                    Disconnect = False
                    If Me.IsLoggedOn = False Then
                        ' Exit Sub here skips resetting CheckItemSalesNumber, so the refresh is
                        ' tried again on the next call.
                        If LogOn(False, False) = False Then Exit Sub
                        Disconnect = True
                    End If
                    Try
                        For Each drx As DataRow In dtx.Rows
                            ' Each item is looked up by the first part of its sales reference;
                            ' items not found keep their value.
                            itmFrn = GetSalesItem(SplitItemRef(CStr(drx("sales")), 0))
                            If Not itmFrn Is Nothing Then
                                'Append fmt item code
                                drx("sales") = JoinItemRef(CStr(drx("sales")), CStr(itmFrn.FieldByName("FMTITEMNO").Value))
                            End If
                        Next
                        'Update the DB
                        If dtx.GetChanges Is Nothing = False Then
                            ' Writes back only when at least one row changed.
                            misc.Update()
                        End If
                    Catch ex As Exception
                        ' An error ends the loop before Update, so no rows are saved; the flag
                        ' below is still reset.
                        InsertErrRow(errTable, 0, "", rmLocal.GetString("SAEErrPrefix") & ex.Message, 0, "", "", False)
                    End Try

                    'Disconnect from Accpac company if we connected in this procedure
                    If Disconnect Then LogOff(False)

                End If
            End Using

            ' Reset to "0" so the refresh runs only once until the setting is set to "1" again.
            IxviLor.ClientGlobals.MIConfigManager.AppSettings.SetAppsetting("CheckItemSalesNumber", "0")
        End If

    End Sub

End Class
