Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.Client.MISourceComponent.MISourceComponent
Imports IxviLor.Client.MISourceComponent.MyStructureClass
Imports CalmeRia.MIAccountingInterface
Imports System.ServiceModel
Imports System.Resources

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface


    ''' <summary>
    ''' Fills the single MIXPLS parameter row and submits it with ProcessTable, then blocks on the
    ''' ProcessState dialog while the job runs. It copies the component's errors into errTable
    ''' before disposal, shows them through CheckForErrors and returns them; if an exception stops
    ''' this first, errTable is returned as it stands.
    ''' </summary>
    Public Function MigrateIxviLorSAEDatabase(ByVal bDoLog As Boolean, ByVal earliestLogDate As Date,
                                            ByVal sblank As Object, Optional ByVal bContinue As Boolean = False) As DataTable

        Try
            Using MIS As New IxviLor.Client.MISourceComponent.MISourceComponent
                Dim plsStruct As New IxviLor.Client.MISourceComponent.MyStructureClass
                With plsStruct
                    .TableName = "MIXPLS"
                    .IsReadOnly = False
                    .PageSize = 0 ' disable paging
                    .ImplicitList = ""
                    MIS.ListCollection.Add(plsStruct)
                End With
                MIS.CreateDataSet(False, False)

                ' Relies on CreateDataSet producing at least one MIXPLS row; if none exists,
                ' Rows(0) throws and the Catch reports it.
                Dim dr As DataRow = MIS.DS.Tables("MIXPLS").Rows(0)
                ' Builds the login as file@USER:PASSWORD with user and password upper-cased, e.g.
                ' file C1, user ab, password xy gives C1@AB:XY.
                dr.Item("dosPath") = String.Format("{0}@{1}:{2}", Me.companyFileName, InterfaceUserName.ToUpper, InterfacePassword.ToUpper)
                dr.Item("type") = 2
                dr.Item("revId") = sblank
                dr.Item("bLog") = bDoLog
                dr.Item("logDt") = earliestLogDate
                ' bResume is passed from bContinue so the job can resume instead of starting over.
                dr.Item("bResume") = bContinue
                ' Submits the row only after every parameter field above has been set; later
                ' assignments would not be sent.
                MIS.ProcessTable("MIXPLS", 0, False, False, Nothing)

                ' ShowDialog is modal, so the error table is copied only after the progress dialog
                ' closes.
                Using cf As New ProcessState(MIS, 1, True, "", True, 100)
                    cf.Text = rmLocal.GetString("SAEMigrationTitle")
                    cf.statusPrefix = rmLocal.GetString("status.processing")
                    cf.ShowDialog()
                End Using
                ' Copy is taken so the errors survive disposal of MIS at End Using.
                errTable = MIS.ErrorTable.Copy
            End Using

        Catch ex As Exception
            ReportSAEError(ex)
        End Try

        ' Runs after the Try block whether or not an exception was reported, so errors are always
        ' shown.
        IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "IxviLor SAE Migration", True, False, "")

        Return errTable

    End Function

    ''' <summary>
    ''' For each cvtCtrl, loads the target table into a fresh component and opens the source view.
    ''' It reads every source row, maps its columns through CvtFieldData, and finds or adds the
    ''' target row by key. It saves every IMPORT_MAXROWS new rows and again at the end. Returns
    ''' False when a save fails or an exception occurs, which also stops the remaining tables.
    ''' </summary>
    Private Function ImportSAETables(ByVal xctl() As cvtCtrl,
                                     Optional ByVal bContinue As Boolean = False) As Boolean
        Dim bReturnStatus As Boolean
        Dim dx As cvtCtrl
        Dim icv As MIConnectStatus = Nothing

        bReturnStatus = True
        ' When silent, icv stays Nothing, so every status update below is guarded by the same
        ' test.
        If Not silent Then
            icv = New MIConnectStatus(InterfaceDisplayName)
            icv.Show()
        End If
        Try
            For Each dx In xctl
                Dim cx() As colCtrl

                Using MIS As New IxviLor.Client.MISourceComponent.MISourceComponent
                    Dim msgArgs() As String = {dx.sbmTableName, ""}
                    If Not silent Then icv.UpdateStatus(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SAEMigrationStatus", msgArgs), 0)
                    Dim tblStruct As New IxviLor.Client.MISourceComponent.MyStructureClass
                    With tblStruct
                        .TableName = dx.sbmTableName
                        .IsReadOnly = False
                        .PageSize = 0 ' disable paging
                        .ImplicitList = ""
                        MIS.ListCollection.Add(tblStruct)
                    End With
                    Dim sqlView As Object
                    Dim dt As DataTable
                    Dim prevKeys() As Object
                    Dim rowct As Integer
                    Dim cnt As Integer
                    ' Up to two related tables are added to the same component before
                    ' CreateDataSet so they load into the one data set with the target table.
                    If dx.fkTblNam1 IsNot Nothing Then
                        Dim fkStruct1 As New IxviLor.Client.MISourceComponent.MyStructureClass
                        With fkStruct1
                            .TableName = dx.fkTblNam1
                            .IsReadOnly = False
                            .PageSize = 0 ' disable paging
                            .ImplicitList = ""
                            MIS.ListCollection.Add(fkStruct1)
                        End With
                    End If
                    If dx.fkTblNam2 IsNot Nothing Then
                        Dim fkStruct2 As New IxviLor.Client.MISourceComponent.MyStructureClass
                        With fkStruct2
                            .TableName = dx.fkTblNam2
                            .IsReadOnly = False
                            .PageSize = 0 ' disable paging
                            .ImplicitList = ""
                            MIS.ListCollection.Add(fkStruct2)
                        End With
                    End If
                    MIS.CreateDataSet(False, False)

                    sqlView = Nothing
                    dt = MIS.DS.Tables(dx.sbmTableName)
                    prevKeys = Nothing
                    rowct = 0
                    ' OpenView fills sqlView by reference; a Nothing result leaves the loop and
                    ' stops the remaining tables without changing the return status.
                    OpenView(sqlView, dx.rotoId, dx.bCmpLnk)

                    If sqlView Is Nothing Then Exit For

                    Try

                    ' Counts all source rows with an empty filter for the resume check below.
                    cnt = CInt(sqlView.FilterCount("", 0))
                    ' In resume mode, a table whose target row count already equals the source
                    ' count is treated as complete and skipped; without bContinue every table is
                    ' imported.
                    If Not bContinue OrElse (bContinue AndAlso cnt <> MIS.GetRowCount(dx.sbmTableName, Nothing)) Then
                        mCvtLineNo = 0
                        cx = dx.colMap
                        Dim filter As String = If(dx.filter Is Nothing, "", dx.filter)
                        If bContinue Then
                            ' GetLast loads the last target row so its first key value can bound
                            ' the source browse.
                            MIS.GetLast(dx.sbmTableName, 0, Nothing)
                            If MIS.DS.Tables(dx.sbmTableName).Rows.Count > 0 Then
                                If filter.Trim.Length > 0 Then filter &= " AND "
                                ' The field type decides the quoting: nvarchar values go in double
                                ' quotes, datetime values become their date part as yyyyMMdd in
                                ' quotes, and other types are appended bare. For example, last key
                                ' AB on column K with filter F gives F AND K >= "AB".
                                Dim fd As DataRow = IxviLor.TblDefManager.MITblDefManager.GetFieldDef(dx.sbmTableName, cx(0).sbmColumnName, True)
                                If cx(0).bKeyFlag AndAlso fd IsNot Nothing Then
                                    ' Using >= fetches the last saved row again; Rows.Find then
                                    ' updates it instead of adding a duplicate.
                                    filter &= cx(0).saeColumnName & " >= "
                                    Select Case fd.Item("TYPE_NAME")
                                        Case "nvarchar"
                                            filter &= """" & MIS.DS.Tables(dx.sbmTableName).Rows(MIS.DS.Tables(dx.sbmTableName).Rows.Count - 1).Item(cx(0).sbmColumnName) & """"
                                        Case "datetime"
                                            filter &= """" & CDate(MIS.DS.Tables(dx.sbmTableName).Rows(MIS.DS.Tables(dx.sbmTableName).Rows.Count - 1).Item(cx(0).sbmColumnName)).Date.ToString("yyyyMMdd") & """"
                                        Case Else
                                            filter &= MIS.DS.Tables(dx.sbmTableName).Rows(MIS.DS.Tables(dx.sbmTableName).Rows.Count - 1).Item(cx(0).sbmColumnName)
                                    End Select
                                End If
                            End If
                        End If
                        sqlView.Init()
                        sqlView.Browse(filter, True)
                        Do While sqlView.Fetch(False)
                            Dim dr As DataRow = Nothing
                            Dim nums() As Object = Nothing
                            Dim str() As String = Nothing
                            Dim ival As Object
                            Dim num As Integer
                            Dim errStr As String
                            Dim idx As Integer
                            Dim bSameKey As Boolean

                            ' Columns are handled in colMap order. Key columns must come before
                            ' the first non-key column, because that column triggers the row
                            ' lookup with the keys collected so far.
                            For Each dz As colCtrl In cx
                                If dz.sVersion.Trim.Length = 0 _
                                OrElse dz.sVersion <= MIVersion Then
                                    If dz.saeColumnName.Trim.Length > 0 Then
                                        ival = sqlView.Fields.FieldByName(dz.saeColumnName).Value
                                    ElseIf dz.spcFuncKey = "CALC_LINENUM" Then
                                        ival = mCvtLineNo
                                        mCvtLineNo += 1
                                    Else
                                        ival = ""
                                    End If

                                    ' Every value passes through CvtFieldData; an unknown key is
                                    ' logged there and its value is returned unchanged.
                                    ival = CvtFieldData(dz.spcFuncKey, ival)

                                    If dr Is Nothing Then
                                        If dz.bKeyFlag Then
                                            '00/01/0000 values cannot be reliably converted to dates. These
                                            'should not be uploaded to IxviLor.
                                            If dt.Columns(dz.sbmColumnName).DataType.Name = "DateTime" AndAlso ival <= mMinDate Then
                                                Exit For
                                            Else
                                                ' nums and str are parallel arrays that grow by one
                                                ' slot per key column: the key values and their
                                                ' target column names.
                                                If nums Is Nothing Then
                                                    num = 0
                                                Else
                                                    num = nums.Length
                                                End If
                                                ReDim Preserve nums(num), str(num)
                                                nums(num) = ival
                                                str(num) = dz.sbmColumnName
                                            End If
                                        Else
                                            ' Joins the key values with | for the status and error
                                            ' text, e.g. keys A and 5 give A|5. For DateTime keys,
                                            ' colons become spaces so time separators do not trip
                                            ' the check below.
                                            msgArgs(0) = dx.sbmTableName
                                            msgArgs(1) = ""
                                            For num = 0 To nums.Length - 1
                                                If msgArgs(1).Length > 0 Then msgArgs(1) &= "|"
                                                msgArgs(1) &= nums(num).ToString
                                                If dt.Columns(str(num)).DataType.Name = "DateTime" Then
                                                    msgArgs(1) = msgArgs(1).Replace(":", " ")
                                                End If
                                            Next
                                            If Not silent Then icv.UpdateStatus(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SAEMigrationStatus", msgArgs), 0)
                                            ' Keys containing any of these characters are logged
                                            ' as priority-1 errors and the row is skipped.
                                            If msgArgs(1).IndexOfAny("['%?:".ToCharArray) >= 0 Then
                                                errStr = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "err.InvalidPrimaryKey", msgArgs)
                                                InsertErrRow(errTable, 1, "", errStr, 0, "", "", False)
                                                Exit For
                                            End If
                                            ' Compares every key except the last. When the leading
                                            ' keys change, line numbering restarts, so a non-key
                                            ' CALC_LINENUM column gives 1, 2, 3 within a group and
                                            ' 1 again for the next group.
                                            If prevKeys IsNot Nothing Then
                                                bSameKey = True
                                                For idx = 0 To nums.Length - 2
                                                    If Not MICompareEqual(nums(idx), prevKeys(idx)) Then
                                                        bSameKey = False
                                                        Exit For
                                                    End If
                                                Next
                                                If Not bSameKey Then mCvtLineNo = 1
                                            End If
                                            prevKeys = nums
                                            ' Find needs the table's primary key columns in the
                                            ' same order as nums. An existing row is reused, so
                                            ' repeated source keys update one target row, and
                                            ' rowct counts only new rows.
                                            dr = dt.Rows.Find(nums)
                                            If dr Is Nothing Then
                                                dr = dt.NewRow
                                                For num = 0 To nums.Length - 1
                                                    'Assign the key values to the first record.
                                                    dr(str(num)) = nums(num)
                                                Next
                                                dt.Rows.Add(dr)
                                                rowct += 1
                                            End If
                                            ' For a non-key CALC_LINENUM column, takes the counter
                                            ' after any reset above. The first row of a group
                                            ' therefore gets 1, not the value read before the
                                            ' reset.
                                            If dz.sbmColumnName.Trim.Length > 0 Then
                                                If dz.saeColumnName.Trim.Length = 0 _
                                                AndAlso dz.spcFuncKey = "CALC_LINENUM" Then
                                                    ival = mCvtLineNo
                                                End If
                                                ' CVT_OPTFLDS values are converted but never written
                                                ' to the target row.
                                                If dz.spcFuncKey <> "CVT_OPTFLDS" Then
                                                    dr(dz.sbmColumnName) = ival
                                                    ' FlushDT runs right after the assignment for
                                                    ' columns flagged with bFlushEtcFlag.
                                                    If dz.bFlushEtcFlag Then
                                                        MIS.FlushDT(dx.sbmTableName, dz.sbmColumnName, dr)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    ElseIf dz.spcFuncKey <> "CVT_OPTFLDS" Then
                                        dr(dz.sbmColumnName) = ival
                                        If dz.bFlushEtcFlag Then
                                            MIS.FlushDT(dx.sbmTableName, dz.sbmColumnName, dr)
                                        End If
                                    End If
                                End If
                            Next
                            ' Component errors are merged and then cleared after each batch, so
                            ' the merge after the loop adds only newer errors.
                            If rowct >= IMPORT_MAXROWS Then
                                If Not MyUpdate(dt, MIS) Then
                                    bReturnStatus = False
                                End If
                                If MIS.ErrorTable.Rows.Count > 0 Then
                                    errTable.Merge(MIS.ErrorTable)
                                    MIS.ErrorTable.Clear()
                                End If
                                rowct = 0
                                If Not bReturnStatus Then
                                    ' Jumps straight to the return, skipping the final save and
                                    ' any remaining tables; the Finally block still runs.
                                    GoTo EndImportSAETables
                                End If
                            End If
                        Loop

                        'Make sure all records in the DataTable are updated to IxviLor.
                        If Not MyUpdate(dt, MIS) Then
                            bReturnStatus = False
                        End If
                    End If
                    ' Runs also for tables skipped in resume mode, since their view was opened
                    ' above.
                    Finally
                        CloseView(sqlView)
                    End Try
                    If MIS.ErrorTable.Rows.Count > 0 Then
                        errTable.Merge(MIS.ErrorTable)
                    End If
                End Using
                ' A failed save in this table stops the remaining tables.
                If Not bReturnStatus Then Exit For
            Next
        Catch ex As Exception
            ReportSAEError(ex)
            bReturnStatus = False
        Finally
            If icv IsNot Nothing Then icv.Dispose()
        End Try

EndImportSAETables:

        Return bReturnStatus

    End Function

    ''' <summary>
    ''' Refuses to save once errTable holds any row with PRIORITY below 3, so after one serious
    ''' error every later batch from any table is left unsaved.
    ''' </summary>
    Private Function MyUpdate(ByRef dt As DataTable, ByRef msUp As IxviLor.Client.MISourceComponent.MISourceComponent) As Boolean
        Dim bOK As Boolean = True
        ' Count of rows whose PRIORITY is below 3 before the save, compared afterwards with the
        ' same count.
        Dim ect As Integer = msUp.ErrorTable.Select("PRIORITY < " & 3).Length

        If Me.errTable.Select("PRIORITY < " & 3).Length > 0 Then
            bOK = False
        ElseIf dt.GetChanges Is Nothing Then
            'Nothing to do.
        Else
            ' Skipped when the table has no pending changes.
            msUp.UpdateImport()
            ' AcceptChanges clears the pending changes so the next call does not save the same
            ' rows again.
            msUp.DS.AcceptChanges()
            ' For example, with no errors before and one priority-1 error after the save, 0 < 1
            ' makes the result False.
            If ect < msUp.ErrorTable.Select("PRIORITY < " & 3).Length Then bOK = False
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Returns ival unchanged unless kx names a conversion below; a blank kx passes the value
    ''' straight through.
    ''' </summary>
    Private Function CvtFieldData(ByVal kx As String, ByVal ival As Object) As Object
        'This function will convert values for certain fields in specific cases.

        CvtFieldData = ival
        If kx.Trim.Length > 0 Then
            Select Case kx
                Case "CVT_TIME"
                    If ival Is Nothing OrElse CDate(ival).ToString("HHmmss") = "000000" Then
                        'Set the default time to 8am
                        CvtFieldData = New Date(1900, 1, 1, 8, 0, 0)
                    End If
                Case "CVT_FK"
                    ' A blank foreign key is stored as DBNull rather than as an empty string.
                    If CStr(ival).Trim.Length = 0 Then
                        CvtFieldData = DBNull.Value
                    End If
                Case "CVT_DATE"
                    ' Empty dates become DBNull, dates below mMinDate become mMinDate, and the
                    ' rest keep their value. CVT_DATE and CVT_DATE_NO_NULL return ISO date
                    ' strings, while the DATETIME variants return Date values.
                    If ival Is Nothing OrElse CDate(ival).Date.ToString("yyyyMMdd") = "00000000" Then
                        CvtFieldData = DBNull.Value
                    ElseIf CvtFieldData < mMinDate OrElse CvtFieldData > Date.MaxValue Then
                        CvtFieldData = IxviLor.Globals.MIGlobalUtils.ConvertToISODateString(mMinDate, True)
                    Else
                        CvtFieldData = IxviLor.Globals.MIGlobalUtils.ConvertToISODateString(CDate(ival), True)
                    End If
                Case "CVT_DATE_NO_NULL"
                    ' Same as CVT_DATE, except an empty date becomes mMinDate instead of DBNull.
                    If ival Is Nothing OrElse CDate(ival).Date.ToString("yyyyMMdd") = "00000000" Then
                        CvtFieldData = IxviLor.Globals.MIGlobalUtils.ConvertToISODateString(mMinDate, True)
                    ElseIf CvtFieldData < mMinDate OrElse CvtFieldData > Date.MaxValue Then
                        CvtFieldData = IxviLor.Globals.MIGlobalUtils.ConvertToISODateString(mMinDate, True)
                    Else
                        CvtFieldData = IxviLor.Globals.MIGlobalUtils.ConvertToISODateString(CDate(ival), True)
                    End If
                Case "CVT_DATETIME"
                    If ival Is Nothing OrElse CDate(ival).Date.ToString("yyyyMMdd") = "00000000" Then
                        CvtFieldData = DBNull.Value
                    ElseIf CvtFieldData < mMinDate OrElse CvtFieldData > Date.MaxValue Then
                        CvtFieldData = mMinDate
                    End If
                Case "CVT_DATETIME_NO_NULL"
                    If ival Is Nothing OrElse CDate(ival).Date.ToString("yyyyMMdd") = "00000000" Then
                        CvtFieldData = mMinDate
                    ElseIf CvtFieldData < mMinDate OrElse CvtFieldData > Date.MaxValue Then
                        CvtFieldData = mMinDate
                    End If

                ' Maps source tax types to target codes, e.g. 10 gives 0, 20 gives 1 and 0 gives
                ' 8; a value not listed, such as 50, passes through unchanged.
                Case "MITXAUTH_TAXTYPE"
                    'Convert to IxviLor taxauth.
                    Select Case ival
                        Case 0
                            CvtFieldData = 8
                        Case 10
                            CvtFieldData = 0
                        Case 20
                            CvtFieldData = 1
                        Case 30
                            CvtFieldData = 2
                        Case 40
                            CvtFieldData = 3
                        Case 60
                            CvtFieldData = 4
                        Case 70
                            CvtFieldData = 5
                        Case 80
                            CvtFieldData = 6
                        Case 90
                            CvtFieldData = 7
                    End Select

                ' Listed so line-number columns pass through without reaching Case Else.
                Case "CALC_LINENUM"

                Case "DUMMY"
                    'A dummy call that allows us to pass through values for some fields.
                    '(The calling program gives us the value to be returned.)
                    CvtFieldData = ival

                ' The priority-1 error logged here makes the next MyUpdate refuse to save, which
                ' ends the import.
                Case Else
                    Dim args(0) As String
                    'A field conversion function was passed that cannot be resolved here.
                    args(0) = kx
                    Dim errStr As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "err.UnresolvedFieldKey", args)
                    InsertErrRow(Me.errTable, 1, "", errStr, 0, "", "", False)
            End Select
        End If

    End Function

End Class
