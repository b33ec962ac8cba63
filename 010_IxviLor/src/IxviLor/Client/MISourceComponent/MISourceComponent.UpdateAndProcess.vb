Option Explicit On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Threading
Imports System.Web
Imports System.Web.Services
Imports IxviLor.DBCollection
Imports System.Windows.Threading
Imports IxviLor.Client.localhost
Imports IxviLor.ClientGlobals
Imports IxviLor.Server
Imports Microsoft.Web.Services3.Design
Imports IxviLor.Globals.WebServices
Imports IxviLor.Globals
Imports System.Net
Imports IxviLor.Globals.Utilities

Namespace IxviLor.Client.MISourceComponent
Partial Public Class MISourceComponent
	Inherits System.ComponentModel.Component
	Implements System.ComponentModel.IListSource
	Implements System.ComponentModel.ISupportInitialize

	''' <summary>
	''' Turns a deleted row and an added row with the same primary key into one modified row, but
	''' only when the table has a rowVer column. Example: key 5 deleted with rowVer 3 and added
	''' again. The deleted row is accepted and leaves the table. The added row is set to the column
	''' defaults with rowVer 3 and accepted, so 3 becomes its original version. Then the added
	''' values are written back, also with rowVer 3, which leaves the row Modified.
	''' </summary>
	Private Sub AddVsDel(ByRef Tdt As DataTable)
		Dim intCtr As Integer
		Dim intVsDCtr As Integer
		Dim intColCtr As Integer
		Dim VsIn As New ArrayList
		Dim DcIn As New ArrayList
		Dim VerIn As New ArrayList
		Dim ColNums As New ArrayList
		For intCtr = 0 To Tdt.Columns.Count - 1
			ColNums.Add(intCtr)
		Next

		' Column defaults are read once and serve as the baseline values that a re-keyed added row
		' is accepted with.
		Dim dcPrm() As DataColumn = Tdt.PrimaryKey
		Dim intDcpCtr As Integer
		Dim KvalsAdd(dcPrm.Length - 1) As Object
		Dim KvalsDel(dcPrm.Length - 1) As Object
		Dim DvalsAdd(Tdt.Columns.Count - 1) As Object
		Dim DefvalsDel(Tdt.Columns.Count - 1) As Object
		For intCtr = 0 To Tdt.Columns.Count - 1
			DefvalsDel(intCtr) = Tdt.Columns.Item(intCtr).DefaultValue
		Next

		Dim dr As DataRow
		Dim dr2 As DataRow
		Dim ddr As DataRow
		Dim intVerCol As Integer
		If Tdt.Columns("rowVer") Is Nothing Then
			'DoNothing
		Else
			' Key columns are removed from ColNums, so the reset and re-apply steps below never
			' touch the key. rowVer stays in the list unless it is part of the key.
			intVerCol = Tdt.Columns("rowVer").Ordinal
			For intDcpCtr = 0 To dcPrm.Length - 1
				ColNums.Remove(dcPrm(intDcpCtr).Ordinal)
			Next
			' Every added row is compared with every deleted row, so the cost grows with added
			' times deleted rows. Deleted rows are read through their Original version because
			' their Current values cannot be read.
			For Each dr In Tdt.Rows
				If dr.RowState = DataRowState.Added Then
					For intDcpCtr = 0 To dcPrm.Length - 1
						KvalsAdd(intDcpCtr) = dr.Item(dcPrm(intDcpCtr).ColumnName)
					Next
					For Each dr2 In Tdt.Rows
						If dr2.RowState = DataRowState.Deleted Then
							For intDcpCtr = 0 To dcPrm.Length - 1
								KvalsDel(intDcpCtr) = dr2.Item(dcPrm(intDcpCtr).ColumnName, DataRowVersion.Original)
							Next
							If CompArrays(KvalsAdd, KvalsDel) = True Then
								VerIn.Add(dr2.Item("rowVer", DataRowVersion.Original))
								DcIn.Add(dr2)
								VsIn.Add(dr)
							End If
						End If
					Next
				End If
			Next
			' Pairing finishes before any AcceptChanges, because accepting a deleted row removes
			' it from Tdt.Rows while the loops above still run through it.
			If VsIn.Count > 0 Then
				For intVsDCtr = 0 To VsIn.Count - 1
					DirectCast(DcIn.Item(intVsDCtr), DataRow).AcceptChanges()
					ddr = VsIn.Item(intVsDCtr)
					' ItemArray is copied before the reset below overwrites the row, so the added
					' values survive to be written back.
					DvalsAdd = ddr.ItemArray
					DvalsAdd(intVerCol) = VerIn.Item(intVsDCtr)
					DefvalsDel(intVerCol) = VerIn.Item(intVsDCtr)
					ddr.BeginEdit()
					For Each intColCtr In ColNums
						ddr(intColCtr) = DefvalsDel(intColCtr)
					Next
					ddr.EndEdit()
					ddr.AcceptChanges()
					ddr.BeginEdit()
					For Each intColCtr In ColNums
						ddr(intColCtr) = DvalsAdd(intColCtr)
					Next
					ddr.EndEdit()
				Next
			End If
		End If
	End Sub

	''' <summary>
	''' Compares key arrays position by position with VB '=', and returns False at the first
	''' mismatch. A zero-length key array returns False, so a table without a primary key never
	''' pairs rows.
	''' </summary>
	Private Function CompArrays(ByRef Kvals() As Object, ByRef Dvals() As Object) As Boolean
		Dim intKeyCtr As Integer
		Dim blnIsTheOne As Boolean
		blnIsTheOne = False
		For intKeyCtr = 0 To Kvals.Length - 1
			If Not IsDBNull(Kvals) And Not IsDBNull(Dvals) Then
				If Kvals(intKeyCtr) = Dvals(intKeyCtr) Then
					blnIsTheOne = True
				Else
					blnIsTheOne = False
					Return blnIsTheOne
				End If
			ElseIf IsDBNull(Kvals) And IsDBNull(Dvals) Then
				blnIsTheOne = True
			Else
				blnIsTheOne = False
				Return blnIsTheOne
			End If
		Next
		Return blnIsTheOne
	End Function

	''' <summary>
	''' In direct mode it runs SrcUpdate with the second argument True on a copy of DS under
	''' privileged SysAccess, then puts the caller's level back. Unlike Update, it never accepts
	''' changes or merges the result into DS. It only collects the returned "Errors" table.
	''' </summary>
	Public Sub UpdateImport()
		' New routine added for the purpose of a synchronous update of DS Tables (without firing of Table.Ondata events).
		UpdateISODateFields(DS)
		If DS.HasChanges Then
			Dim retDs As DataSet

			Try
				MIUtils.ResetTimeoutTimer(Nothing)
				SetRequestDateTime()
				If mUseWS Then
					Dim s() As Byte = SerializeParam(Me.GetArray)
					retDs = SProxy.UpdateDataImport(s, DS)
				Else
					Dim chkMsg As String
					chkMsg = CheckActiveUser()
					If chkMsg <> "" Then
						Exit Sub
					End If
					Dim mySource As New IxviLor.Server.Source(Me.GetArray)
					Dim holdAcc As Integer
					holdAcc = MISession.getCurrentSession().SysAccess
					MISession.getCurrentSession().SysAccess = IxviLor.Globals.gSysAccess.INTEGRITY ' msPrivileged: 101, DBBaseClass's data-import logging
					retDs = mySource.SrcUpdate(DS.Copy, True)
					MISession.getCurrentSession().SysAccess = holdAcc
				End If

				ErrorTable.Clear()
				' The "Errors" table is moved into ErrorTable and removed from the result, so it
				' is not treated as a data table.
				If retDs.Tables.Contains("Errors") Then
					ErrorTable = retDs.Tables("Errors")
					retDs.Tables.Remove("Errors")
				End If

			Catch ex As Exception
				' Server faults are recognised by the code text in the message, for example
				' "MISYSer" & 700 gives "MISYSer700". Known codes get an error row without text.
				' Anything else keeps its message under code 0.
				If InStr(ex.Message, "MISYSer" & 700) <> 0 Then
					'IXVILORErr700 Bad User
					Me.InsertErrRow(0, "", "", 700, "")
					Exit Sub
				ElseIf InStr(ex.Message, "MISYSer" & 751) <> 0 Then
					'IXVILORErr751 update conflict
					Me.InsertErrRow(0, "", "", 751, "")
				ElseIf InStr(ex.Message, "MISYSer" & 752) <> 0 Then
					Me.InsertErrRow(0, "", "", 752, "")
				Else
					Me.InsertErrRow(0, "", ex.Message, 0, "")
				End If
			End Try
		End If
	End Sub

	''' <summary>
	''' Sends DS changes and reconciles the reply. If ErrorTable stays empty, DS.AcceptChanges is
	''' called. Otherwise the local changes stay pending. Either way the returned set is merged into
	''' DS.
	''' </summary>
	Public Sub Update()

		Dim t As DataTable

		Dim x As Integer
		' Row errors left from an earlier attempt are cleared first, so only errors from this
		' round trip stay on the rows afterwards.
		For Each t In DS.Tables
			If t.HasErrors Then
				'Checks for un-rejected RowError created by deletion availability
				Dim RowsInError() As DataRow
				RowsInError = t.GetErrors
				For x = 0 To RowsInError.Length - 1
					RowsInError(x).ClearErrors()
				Next
			End If
		Next

		ErrorTable.Clear()

		UpdateISODateFields(DS)

		If DS.HasChanges Then
			Dim retDs As DataSet
			Try
				MIUtils.ResetTimeoutTimer(Nothing)
				SetRequestDateTime()
				If mUseWS Then
					' The web service gets the serialized GetArray parameters with the live DS.
					' The direct path gets a copy of DS, so the server side never edits the bound
					' set.
					Dim s() As Byte = SerializeParam(Me.GetArray)
					retDs = SProxy.UpdateData(s, DS)
				Else
					Dim chkMsg As String
					chkMsg = CheckActiveUser()
					If chkMsg <> "" Then
						Exit Sub
					End If
					Dim mySource As New IxviLor.Server.Source(Me.GetArray)
					retDs = mySource.SrcUpdate(DS.Copy, False)
				End If
				ErrorTable.Clear()
				If retDs.Tables.Contains("Errors") Then
					ErrorTable = retDs.Tables("Errors")
					retDs.Tables.Remove("Errors")
				End If
				If ErrorTable.Rows.Count = 0 Then
					DS.AcceptChanges()
				Else
					' Deleted rows that come back with errors are rejected, which restores them
					' with their original values, and their errors are cleared. The merge then
					' brings them back instead of dropping them.
					For Each t In retDs.Tables
						If t.HasErrors Then
							Dim drErrs() As DataRow = t.GetErrors
							For Each dr As DataRow In drErrs
								If dr.RowState = DataRowState.Deleted Then
									dr.RejectChanges()
									dr.ClearErrors()
								End If
							Next
						End If
					Next
				End If

				UpdateFromISODateFields(retDs)

				' With preserveChanges False, the returned values overwrite matching rows in DS,
				' including values the server has set.
				DS.Merge(retDs, False)

			Catch ex As System.Net.WebException
				' Network failures are logged as code 703 and keep the transport message.
				InsertErrRow(0, "", ex.Message, 703, "")

			Catch ex As Exception
				If InStr(ex.Message, "MISYSer" & 700) <> 0 Then
					'IXVILORErr700 Bad User
					InsertErrRow(0, "", "", 700, "")
					Exit Sub
				ElseIf InStr(ex.Message, "MISYSer" & 751) <> 0 Then
					'IXVILORErr751 update conflict
					InsertErrRow(0, "", "", 751, "")
				ElseIf InStr(ex.Message, "MISYSer" & 752) <> 0 Then
					InsertErrRow(0, "", "", 752, "")
				Else
					InsertErrRow(0, "", ex.Message, 0, "")
				End If
			End Try
		End If
	End Sub

	''' <summary>
	''' Runs server job op on table Tname. With SynchCall True it waits and calls FinalizeProcess
	''' with the result. Otherwise it starts the job in the background, marks
	''' RemoteProcessIsCompleted False, and records RemoteProcessname for later progress and result
	''' queries.
	''' </summary>
	Public Sub ProcessTable(ByVal Tname As String, Optional ByVal op As Integer = 0, Optional ByVal SynchCall As Boolean = True, Optional ByVal ClearTables As Boolean = False, Optional ByVal drRow As DataRow = Nothing)

		If Not DS Is Nothing Then

			UpdateISODateFields(DS)

			Dim tdsCopy As DataSet = DS.Copy

			Dim remoteKvals() As Object = Nothing

			' Key values of drRow are taken in PrimaryKey order. When they are present, the job is
			' limited to that row through the WithKey calls.
			If Not drRow Is Nothing Then
				Dim dcPrm() As DataColumn = DS.Tables(Tname).PrimaryKey
				Dim intDcpCtr As Integer
				ReDim remoteKvals(dcPrm.Length - 1)
				For intDcpCtr = 0 To dcPrm.Length - 1
					remoteKvals(intDcpCtr) = drRow(dcPrm(intDcpCtr).ColumnName)
				Next
			Else
				remoteKvals = Nothing
			End If


			mClearTables = ClearTables

			' Any earlier ProcDS result is dropped before a new job starts.
			If Not ProcDS Is Nothing Then
				ProcDS = Nothing
			End If

			Dim retDs As DataSet
			Try
				If SynchCall = True Then
					' For a waiting call the flag is set before the request, so it already reads
					' complete even if the call throws.
					RemoteProcessIsCompleted = True
					MIUtils.ResetTimeoutTimer(Nothing)
					SetRequestDateTime()
					If mUseWS Then
						Dim sParams() As Byte = SerializeParam(Me.GetArray)
						If remoteKvals Is Nothing Then
							retDs = SProxy.ProcessTable(sParams, DS, Tname, op)
						Else
							retDs = SProxy.ProcessTableWithKey(sParams, DS, Tname, op, remoteKvals)
						End If
					Else
						Dim chkMsg As String
						chkMsg = CheckActiveUser()
						If chkMsg <> "" Then
							Exit Sub
						End If
						Dim mySource As New IxviLor.Server.Source(Me.GetArray)
						If remoteKvals Is Nothing Then
							retDs = mySource.SrcProcess(tdsCopy, Tname, op, Nothing, Nothing)
						Else
							retDs = mySource.SrcProcess(tdsCopy, Tname, op, remoteKvals, Nothing)
						End If
					End If
					FinalizeProcess(retDs, False) 'synchronous process
				Else
					MIUtils.ResetTimeoutTimer(Nothing)
					SetRequestDateTime()
					If mUseWS Then
						Dim sParams() As Byte = SerializeParam(Me.GetArray)
						RemoteProcessIsCompleted = False
						RemoteProcessname = Tname & op.ToString
						If remoteKvals Is Nothing Then
							' The background web service calls run on a pool thread, and nothing
							' here waits for them or reads their return value. Completion has to
							' be learned from GetPercentStatus and GetProcessResults.
							Task.Run(Sub()
										 SProxy.ProcessTable(sParams, DS, Tname, op)
									 End Sub)
						Else
							Task.Run(Sub()
										 SProxy.ProcessTableWithKey(sParams, DS, Tname, op, remoteKvals)
									 End Sub)
						End If
					Else
						Dim chkMsg As String
						chkMsg = CheckActiveUser()
						If chkMsg <> "" Then
							Exit Sub
						End If
						RemoteProcessIsCompleted = False
						RemoteProcessname = Tname & op.ToString

						Dim mySource As New IxviLor.Server.Source(Me.GetArray)
						' AllowEvents stays False until the local background job ends: FinalizeProcess
						' sets it back, or ReturnProcLocalIMPL's Catch when the job failed.
						AllowEvents = False
						Dim newDelegate As New MISourceComponent.ProcDelegate(AddressOf mySource.SrcLocalProcess)
						' The delegate itself is passed as the async state, so ReturnProcLocalIMPL
						' can get it back and call EndInvoke on the matching instance. The job
						' gets the DS copy, not DS.
						newDelegate.BeginInvoke(tdsCopy, Tname, op, remoteKvals, ConstructUserNameForToken(False, True, Nothing), AddressOf ReturnProcLocal, newDelegate)

						' Yields the rest of the time slice so the queued job can start.
						Thread.Sleep(0)

					End If
				End If

			Catch ex As Net.WebException 'Handles a scenario that could happen in remote testing.
				InsertErrRow(0, "", ex.Message, 703, "")
				RemoteProcessIsCompleted = True
				Exit Sub
			Catch ex As Exception
				If InStr(ex.Message, "MISYSer" & 700) <> 0 Then
					'IXVILORErr700 Bad User
					InsertErrRow(0, "", "", 700, "")
					RemoteProcessIsCompleted = True
					Exit Sub
				ElseIf InStr(ex.Message, "MISYSer" & 751) <> 0 Then
					'IXVILORErr751 Concurrency Access violation
					InsertErrRow(0, "", "", 751, "")
				ElseIf InStr(ex.Message, "MISYSer" & 752) <> 0 Then
					'MISYSerr752 Attachment Lock Concurrency Access violation
					InsertErrRow(0, "", "", 752, "")
				Else
					InsertErrRow(0, "", ex.Message, 0, "")
				End If
				RemoteProcessIsCompleted = True

			End Try
		End If

	End Sub

	Delegate Sub ReturnProcLocalDelegate(ByVal ires As IAsyncResult)
	''' <summary>
	''' Runs on the thread that finished the local job. It hands the result to the dispatcher thread
	''' synchronously, so DS and the bound data change only on that thread. The dispatcher field
	''' must be set before a background local job is started.
	''' </summary>
	Private Sub ReturnProcLocal(ByVal ires As IAsyncResult)
		'Is EXECUTED BY ANOTHER THREAD
		Dim d2 As New ReturnProcLocalDelegate(AddressOf ReturnProcLocalIMPL)
		dispatcher.Invoke(d2, New Object() {ires})

	End Sub

	Private Sub ReturnProcLocalIMPL(ByVal ires As IAsyncResult)
		Try
			Dim d As ProcDelegate = DirectCast(ires.AsyncState, ProcDelegate)
			' EndInvoke rethrows any exception from SrcLocalProcess, so server faults from the job
			' end up in the Catch below.
			Dim resultDs As DataSet = d.EndInvoke(ires)
			FinalizeProcess(resultDs, False)

		Catch ex As Exception
			' FinalizeProcess was skipped, so table events are turned back on here.
			AllowEvents = True
			If InStr(ex.Message, "MISYSer" & 700) <> 0 Then
				'IXVILORErr700 Bad User
				InsertErrRow(0, "", "", 700, "")
				Exit Sub
			ElseIf InStr(ex.Message, "MISYSer" & 751) <> 0 Then
				'IXVILORErr751 Concurrency Access violation
				InsertErrRow(0, "", "", 751, "")
			ElseIf InStr(ex.Message, "MISYSer" & 752) <> 0 Then
				'MISYSerr752 Attachment Lock Concurrency Access violation
				InsertErrRow(0, "", "", 752, "")
			Else
				InsertErrRow(0, "", ex.Message, 0, "")
			End If

		Finally
			' Runs even after the early exit for code 700, so pollers always see the job as
			' finished.
			RemoteProcessIsCompleted = True

		End Try
	End Sub

	''' <summary>
	''' Used for both waiting and background results. It clears row errors in the returned set,
	''' which becomes ProcDS; its "Errors" table becomes ErrorTable and its other tables are merged
	''' into DS (each cleared first when ProcessTable was asked to clear tables). A failure is
	''' logged instead of thrown. Then, whatever happened, it marks the job complete, turns
	''' AllowEvents back on and raises ProcessFinalized. If splitDs is Nothing, the loop fails and
	''' is logged as a code 0 error row, and the event still fires.
	''' </summary>
	Public Sub FinalizeProcess(ByVal splitDs As DataSet, ByVal isRemoteAsync As Boolean)

		HandleRemoteProcessExceptions(
			Sub()
				Dim UpdateOnForm As Boolean = True

				MIUtils.ResetTimeoutTimer(Nothing)


				Dim RowsInError() As DataRow
				ProcDS = splitDs
				ErrorTable.Clear()
				If splitDs.Tables.Contains("Errors") Then
					ErrorTable = splitDs.Tables("Errors")
					splitDs.Tables.Remove("Errors")
				End If
				For Each dt As DataTable In splitDs.Tables
					If dt.HasErrors Then
						RowsInError = dt.GetErrors
						For ctr As Integer = 0 To RowsInError.Length - 1
							RowsInError(ctr).ClearErrors()
						Next
					End If
					If UpdateOnForm AndAlso mClearTables AndAlso DS.Tables.Contains(dt.TableName) Then DS.Tables(dt.TableName).Clear()
				Next
				If UpdateOnForm Then DS.Merge(splitDs)
			End Sub)

		RemoteProcessIsCompleted = True
		AllowEvents = True
		RaiseEvent ProcessFinalized()

	End Sub

#Region "Support function for MISourceComponent"
	''' <summary>
	''' Returns Nothing when the active-user check fails or the call throws. On failure the error is
	''' added to ErrorTable instead of being thrown.
	''' </summary>
	Public Function GetLicenseInfo() As IxviLor.Globals.LicenseInfo()
		Dim retLinfo() As IxviLor.Globals.LicenseInfo = Nothing
		Try
			If mUseWS Then
				Dim retBin() As Byte = SProxy.GetLicenseInfo()
				retLinfo = DeserializeLicenseInfo(retBin)
			Else
				Dim chkMsg As String
				chkMsg = CheckActiveUser()
				If chkMsg <> "" Then
					Return Nothing
				End If
				Dim S As New IxviLor.Server.Source
				Dim TmpArray() As IxviLor.Globals.LicenseInfo
				TmpArray = S.SrcGetServerLics()
				' Server licence records are copied field by field into the client type: count,
				' expired, expireDate and type. An empty server array gives an empty result.
				ReDim retLinfo(TmpArray.Length - 1)
				For intCtr As Integer = 0 To TmpArray.Length - 1
					retLinfo(intCtr) = New IxviLor.Globals.LicenseInfo
					retLinfo(intCtr).count = TmpArray(intCtr).count
					retLinfo(intCtr).expired = TmpArray(intCtr).expired
					retLinfo(intCtr).expireDate = TmpArray(intCtr).expireDate
					retLinfo(intCtr).type = TmpArray(intCtr).type
				Next
			End If
		Catch ex As Exception
			If InStr(ex.Message, "MISYSer" & 751) <> 0 Then
				'IXVILORErr751 update conflict
				InsertErrRow(0, "", "", 751, "")
			ElseIf InStr(ex.Message, "MISYSer" & 752) <> 0 Then
				InsertErrRow(0, "", "", 752, "")
			Else
				InsertErrRow(0, "", ex.Message, 0, "")
			End If
		End Try
		Return retLinfo
	End Function

	''' <summary>
	''' Returns the page size of the first entry whose TableName matches exactly. Return Nothing on
	''' an Integer function gives 0 when no entry matches.
	''' </summary>
	Public Function GetPageSize(ByVal tName As String) As Integer
		Dim i As Integer

		If m_ListCollection Is Nothing = False Then
			For i = 0 To m_ListCollection.Count - 1
				If m_ListCollection.Item(i).TableName = tName Then
					Return m_ListCollection.Item(i).PageSize
				End If
			Next
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Does not stop at the first match, so every entry with that name gets the new size.
	''' </summary>
	Public Sub SetPageSize(ByVal tName As String, ByVal pageSize As Integer)
		Dim i As Integer

		If m_ListCollection Is Nothing = False Then
			For i = 0 To m_ListCollection.Count - 1
				If m_ListCollection.Item(i).TableName = tName Then
					m_ListCollection.Item(i).PageSize = pageSize
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Attaches or detaches the same six handlers on one DS table. Each AddHandler adds another
	''' subscription, so enable and disable calls must be paired, or the handlers run more than once
	''' per event.
	''' </summary>
	Public Sub EnabledEvents(ByVal tableName As String, ByVal enabled As Boolean)
		If enabled Then
			With DS.Tables(tableName)
				AddHandler .ColumnChanged, AddressOf OnColumnChanged
				AddHandler .ColumnChanging, AddressOf OnColumnChanging
				AddHandler .RowChanged, AddressOf OnRowChanged
				AddHandler .RowChanging, AddressOf OnRowChanging
				AddHandler .RowDeleted, AddressOf Row_Deleted
				AddHandler .RowDeleting, AddressOf Row_Deleting
			End With

		Else
			With DS.Tables(tableName)
				RemoveHandler .ColumnChanged, AddressOf OnColumnChanged
				RemoveHandler .ColumnChanging, AddressOf OnColumnChanging
				RemoveHandler .RowChanged, AddressOf OnRowChanged
				RemoveHandler .RowChanging, AddressOf OnRowChanging
				RemoveHandler .RowDeleted, AddressOf Row_Deleted
				RemoveHandler .RowDeleting, AddressOf Row_Deleting
			End With
		End If
	End Sub
#End Region

	''' <summary>
	''' Runs the action and turns any exception into an error row instead of letting it reach the
	''' caller. Code 753 keeps the server message in both text arguments. WebException maps to 703.
	''' </summary>
	Private Sub HandleRemoteProcessExceptions(ByVal actionDelegate As System.Action)

		Try
			actionDelegate.Invoke()

		Catch ex As Net.WebException
			InsertErrRow(0, "", ex.Message, 703, "")

		Catch ex As Exception
			If InStr(ex.Message, "MISYSer" & 700) <> 0 Then
				'IXVILORErr700 Bad User
				InsertErrRow(0, "", "", 700, "")
			ElseIf InStr(ex.Message, "MISYSer" & 751) <> 0 Then
				'IXVILORErr751 update conflict
				InsertErrRow(0, "", "", 751, "")
			ElseIf InStr(ex.Message, "MISYSer" & 752) <> 0 Then
				InsertErrRow(0, "", "", 752, "")
			ElseIf InStr(ex.Message, "MISYSer" & 753) <> 0 Then
				InsertErrRow(0, "", ex.Message, 753, ex.Message)
			Else
				InsertErrRow(0, "", ex.Message, 0, "")
			End If

		End Try
	End Sub

	''' <summary>
	''' Returns Nothing if the call fails. The web service gets only the job name. The direct path
	''' looks the job up under "org|user|name" with each part trimmed, for example org "A1 ", user
	''' "bob", job "Orders2" gives "A1|bob|Orders2".
	''' </summary>
	Public Function GetProcessResults(Optional ByVal strProcName As String = Nothing) As DataSet

		Dim retDS As DataSet = Nothing

		HandleRemoteProcessExceptions(
			Sub()
				If mUseWS Then
					If strProcName Is Nothing Then
						retDS = SProxy.GetProcessResults(RemoteProcessname)
					Else
						retDS = SProxy.GetProcessResults(strProcName)
					End If
				Else
					Dim token As String = MISession.getCurrentSession().sOrgId.Trim & "|" & MISession.getCurrentSession().sUserId.Trim
					Dim remoteProcName As String

					' Comparing a string with Nothing in VB treats it as empty, so an empty
					' strProcName also falls back to RemoteProcessname.
					If Not strProcName = Nothing Then
						remoteProcName = token & "|" & strProcName.Trim
					Else
						remoteProcName = token & "|" & RemoteProcessname.Trim
					End If

					retDS = MIProcessManager.GetProcessResult(remoteProcName)
				End If

			End Sub)

		Return retDS

	End Function

	''' <summary>
	''' Reports progress of the named job, or of the last background job when no name is given. It
	''' uses the same "org|user|name" key as GetProcessResults on the direct path. Failures are
	''' logged and return 0, which looks the same as no progress.
	''' </summary>
	Public Function GetPercentStatus(Optional ByVal strProcName As String = "") As Integer

		Dim retPcents As Integer = 0

		Try
			If mUseWS Then
				If Not strProcName = "" Then
					retPcents = SProxy.GetPercentsDone(strProcName)
				Else
					retPcents = SProxy.GetPercentsDone(RemoteProcessname)
				End If
			Else
				Dim token As String

				token = ((MISession.getCurrentSession().sOrgId.Trim) & "|" & (MISession.getCurrentSession().sUserId.Trim))

				If strProcName = "" Then
					retPcents = MIProcessManager.GetPercents(token & "|" & (RemoteProcessname.Trim))
				Else
					retPcents = MIProcessManager.GetPercents(token & "|" & (strProcName.Trim))
				End If

			End If

		Catch ex As System.Net.WebException
			InsertErrRow(0, "", ex.Message, 703, "")
		Catch ex As Exception
			' Code 752 has no branch here, so it is logged under code 0 with its message.
			If InStr(ex.Message, "MISYSer" & 700) <> 0 Then
				'IXVILORErr700 Bad User
				InsertErrRow(0, "", "", 700, "")
			ElseIf InStr(ex.Message, "MISYSer" & 751) <> 0 Then
				'IXVILORErr751 update conflict
				InsertErrRow(0, "", "", 751, "")
			ElseIf InStr(ex.Message, "MISYSer" & 753) <> 0 Then
				InsertErrRow(0, "", ex.Message, 753, ex.Message)
			Else
				InsertErrRow(0, "", ex.Message, 0, "")
			End If
		End Try
		Return retPcents
	End Function
End Class
End Namespace
