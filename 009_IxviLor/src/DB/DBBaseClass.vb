Imports IxviLor.Server

Imports System.Data.SqlClient
Imports System.Security
Imports System.Security.Permissions
Imports System.Xml
Namespace DB
Public Class DBBaseClass

	''' <summary>
	''' Replaced whenever RefreshDbConnection runs, which ExecuteQuery triggers before every retry
	''' and whenever the current connection reports it is not ready.
	''' </summary>
	Dim mDbConn As IxviLorDBConn
	''' <summary>
	''' Captured once at construction; its SysAccess value switches the row-update handlers between
	''' error logging and key-string logging, and its sLangDll names the resource assembly used for
	''' table names.
	''' </summary>
	Dim mSession As IxviLor.Globals.MISession
	''' <summary>
	''' Key description of the row being saved, written by sqlAdp_RowUpdating and read by
	''' OnRowUpdated for the same row, since the adapter raises RowUpdating before RowUpdated.
	''' </summary>
	Dim mKeyStr As String
	''' <summary>
	''' Copied from the connection object on each refresh that returns one; left unchanged when
	''' getDbConn returns Nothing.
	''' </summary>
	Public mConfig As IxviLorDBConfig
	''' <summary>
	''' Declared WithEvents so that assigning a new adapter in UpdateAdapter attaches OnRowUpdated
	''' and sqlAdp_RowUpdating to it and detaches them from the previous adapter.
	''' </summary>
	Public WithEvents sqlAdp As SqlDataAdapter

	Public Sub New(Optional ByVal dbName As String = Nothing, Optional ByVal enablePoolingForNewConnections As Boolean = True, Optional ByVal alternateConnectionString As String = Nothing, Optional ByVal processName As String = "")
		mSession = IxviLor.Globals.MISession.getCurrentSession
		RefreshDbConnection(dbName, enablePoolingForNewConnections, alternateConnectionString, processName)
	End Sub

	Private Sub RefreshDbConnection(ByVal dbName As String, ByVal enablePoolingForNewConnections As Boolean, ByVal alternateConnectionString As String, ByVal processName As String)
		' All four settings are forwarded unchanged; the no-argument overload later replays them
		' from the connection's config to obtain a fresh connection object.
		mDbConn = IxviLorDBConn.getDbConn(dbName, enablePoolingForNewConnections, alternateConnectionString, processName)
		If mDbConn IsNot Nothing Then
			mConfig = mDbConn.mConfig
		End If
	End Sub

	Private Sub RefreshDbConnection()
		' With no connection or no config there is nothing to replay, so the existing object is
		' kept and the next attempt runs on it.
		If mDbConn Is Nothing OrElse mDbConn.mConfig Is Nothing Then
			Exit Sub
		End If

		RefreshDbConnection(mDbConn.mConfig.dbName, mDbConn.mConfig.pooling, mDbConn.mConfig.AlternateConnectionString, mDbConn.mConfig.ProcessName)
	End Sub

#Region " Connection Control "
	Public ReadOnly Property ConnectionIsReady() As Boolean
		Get
			' Reports True when no connection object exists at all, so False comes only from an
			' existing connection that says it is not ready.
			Return (Me.mDbConn Is Nothing OrElse Me.mDbConn.ConnectionIsReady)
		End Get
	End Property

	Public Sub CloseConnection()
		If mDbConn IsNot Nothing Then
			' Nothing happens when no connection was obtained; otherwise the shared connection is
			' closed, which leaves any reader from ExecuteQuery that still depends on it unusable.
			mDbConn.closeCn()
		End If
	End Sub
#End Region

#Region " Get Data Through DataSets and DataReaders "

	''' <summary>
	''' Overload of ExecuteQuery that takes an SqlCommand object which contains the query string and parameters that can be run.
	''' </summary>
	''' <param name="command">A <see cref="SqlCommand">SqlCommand</see> object containing a query and any required parameters.</param>
	''' <param name="resultType">A value from <see cref="IxviLor.Globals.gReturnType">gReturnType</see> which indicates what type of results are expected from the query.  Valid values are: adod (<see cref="System.Data.DataSet">DataSet</see>), adodt (<see cref="DataTable">DataTable</see>), adodr (<see cref="SqlDataReader">SqlDataReader</see>), adoxml (<see cref="XmlDataDocument">XmlDataDocument</see>), scalar, nonquery</param>
	''' <param name="tableName">Renames result from DataSet or DataTable</param>
	''' <returns>DataSet, SqlDataReader, or XmlDataDocument</returns>
	Public Function ExecuteQuery(ByVal command As SqlCommand, ByVal resultType As IxviLor.Globals.gReturnType, ByVal tableName As String, Optional ByVal useCache As Boolean = False, Optional ByVal cacheSlidingExpirationSeconds As Double = 5) As Object
		' A missing command yields Nothing without logging or touching the cache.
		If command Is Nothing Then
			Return Nothing
		End If

		Using command 'Ensure the connection object gets disposed of properly.
			' Parameters are cloned because an SqlParameter can belong to only one
			' SqlParameterCollection at a time; the command's own CommandTimeout is not forwarded,
			' so the other overload's 360-second default applies.
			Return ExecuteQuery(resultType, command.CommandText, command.CommandType, tableName, command.Parameters.Cast(Of ICloneable).Select(Function(p) DirectCast(p.Clone, SqlParameter)).ToArray, useCache:=useCache, cacheSlidingExpirationSeconds:=cacheSlidingExpirationSeconds)
		End Using
	End Function

	''' <summary>
	''' Executes a DataReader and returns the result.  Can be quite verbose when there are database errors.
	''' </summary>
	''' <param name="ResultType"></param>
	''' <returns></returns>
	''' <remarks>
	''' This method would be a bad candidate for adding a using block around the dbReader or adapter,
	''' BECAUSE we need to keep those objects open after the end of this method (CommandType.ExecuteReader).
	''' </remarks>
	Public Function ExecuteQuery(ByVal ResultType As IxviLor.Globals.gReturnType, ByVal CommandText As String, _
	  ByVal CommandType As System.Data.CommandType, ByVal tableName As String, _
	  Optional ByVal CommandParms() As System.Data.IDbDataParameter = Nothing, _
	  Optional ByVal useCache As Boolean = False, Optional ByVal cacheSlidingExpirationSeconds As Double = 5, _
	  Optional ByVal timeout As Integer = 360, _
	  Optional ByVal currentDatabase As String = Nothing, Optional ByVal currentUserId As String = Nothing, _
	  Optional ByVal updateCacheFilter As String = Nothing) _
	  As Object
		Dim mError As IxviLor.Server.MIError = MIError.getmError

		' The key is computed even when useCache is False, because a successful result other than
		' a reader is stored under it further down whatever useCache says.
		Dim cacheKey As String = New IxviLor.SharedGlobals.MIMemoryCacheKey("ExecuteQuery", CommandText, CommandType, tableName, CommandParms, currentDatabase, currentUserId, Nothing).Value
		If useCache Then
			Dim cachedValue As Object = IxviLor.SharedGlobals.MIMemoryCache.GetObject(Of Object)(cacheKey)
			' A cached value is returned as is, with no check of the server or connection state; a
			' cached Nothing counts as a miss.
			If cachedValue IsNot Nothing Then
				'Return cached value.
				Return cachedValue
			End If
		End If

		' Without a server in the connection string the query is not attempted, and Nothing is
		' returned with no error log entry, the same result a failed query gives.
		If Not IxviLorDBConfig.ConnectionStringContainsServer(mDbConn.mConfig.connStr) Then
			Return Nothing
		End If

#Region "Attempt query"
		Dim queryOutput As Object = Nothing
		Dim ErrFound As Boolean = False
		Dim retry As Boolean = False
		Dim StartTime As DateTime = DateTime.Now
		' The retry window closes 70 seconds after the first attempt starts; StopTime keeps that
		' moment as a full date and time, and StartTime is then reused as the current time at the
		' bottom of the loop.
		StartTime = StartTime.AddSeconds(70)
		Dim StopTime As DateTime = StartTime
		' Counts only retryable failures; the loop ends after the fifth one, so at most five
		' attempts run, e.g. failures on attempts 1 to 4 repeat the query and a fifth failure ends
		' it.
		Dim retryAttempts As Byte = 0
		Dim ErrDescription As String = String.Empty
		Do

			' A retry always fetches a new connection object first, so the next command is built
			' on it rather than on the one that just failed.
			If retry OrElse Not mDbConn.ConnectionIsReady Then
				' Renew the database connection
				RefreshDbConnection()
			End If

			Using cmd As IDbCommand = mDbConn.GetCommandObj(CommandText, CommandType, CommandParms, timeout)
				' Lazy so that an adapter is built only for the DataSet, DataTable and XML result
				' types; reader and scalar queries never create one.
				Dim adapter As New Lazy(Of IDbDataAdapter)(Function() mDbConn.GetDataAdapter(cmd), True)
				Try
					' Opened explicitly because ExecuteReader and ExecuteScalar need an open
					' connection.
					mDbConn.openCn()

					Select Case ResultType
						Case IxviLor.Globals.gReturnType.adodr
							' CloseConnection ties the connection's life to the returned reader:
							' when the caller closes the reader, the connection closes with it.
							queryOutput = cmd.ExecuteReader(CommandBehavior.CloseConnection)
						Case IxviLor.Globals.gReturnType.scalar
							' ExecuteScalar gives Nothing when the query returns no rows, so an
							' empty result looks the same to the caller as a failure.
							queryOutput = cmd.ExecuteScalar
						Case IxviLor.Globals.gReturnType.adod
							Dim ds As New DataSet
							adapter.Value.Fill(ds)
							' Only the first result set is renamed; a statement that returns no
							' result set makes Tables(0) throw, which the general handler logs
							' without a retry.
							ds.Tables(0).TableName = tableName
							queryOutput = ds
						Case IxviLor.Globals.gReturnType.adodt
							Dim ds As New DataSet
							adapter.Value.Fill(ds)
							Dim dt As DataTable = ds.Tables(0)
							dt.TableName = tableName
							queryOutput = dt
						Case IxviLor.Globals.gReturnType.adoxml
							Dim ds As New DataSet
							adapter.Value.Fill(ds)
							ds.Tables(0).TableName = tableName
							' The XmlDataDocument stays synchronised with the DataSet, so edits
							' made through either view show in the other.
							queryOutput = New XmlDataDocument(ds)
					End Select

					' Clearing these after success matters on a retry: the previous failure's
					' flags would otherwise end the loop as failed and log it.
					ErrDescription = String.Empty
					retry = False
					ErrFound = False
				Catch ex As InvalidOperationException
					'Temporary network issue opening connection.  Retry connecting.
					ErrFound = True
					retry = True
					retryAttempts += 1
					ErrDescription = ex.Message
				Catch ex As SqlException When ex.Number = -2 OrElse ex.Number = 1205
					'Timeout or deadlock issue.  Retry connecting.
					ErrFound = True
					retry = True
					retryAttempts += 1
					ErrDescription = ex.Message
				Catch ex As Exception
					ErrFound = True
					retry = False
					ErrDescription = ex.Message
				Finally
					If ResultType <> IxviLor.Globals.gReturnType.adodr OrElse ErrFound Then
						' We don't want to close the connection here if we are receiving a reader because otherwise the reader closes as well.
						mDbConn.closeCn()
					End If
				End Try

				' Detaching the parameters frees them, so the same CommandParms objects can be
				' attached to the next attempt's command or to a later call.
				cmd.Parameters.Clear()
			End Using

			' Leaves the loop on success, on a non-retryable error, or once five retryable
			' failures have happened; otherwise the time check below decides whether another
			' attempt runs.
			If Not (ErrFound AndAlso retry AndAlso retryAttempts < 5) Then
				Exit Do
			End If
			StartTime = DateTime.Now
		Loop While (StartTime < StopTime)

		' Only the last error message is logged, together with the command text; earlier retried
		' failures leave no log entry.
		If ErrFound Then
			mError.InsertErrRow(1, tableName, "", "DBBaseClass: ExecuteQuery", "err.sqlerror", Nothing, 0, String.Format("{0} {1}", ErrDescription, CommandText))
			Return Nothing
		Else
			' The sliding expiration is converted to whole seconds with Visual Basic rounding,
			' e.g. 2.5 becomes 2 and 2.7 becomes 3.
			If ResultType <> IxviLor.Globals.gReturnType.adodr Then
				IxviLor.SharedGlobals.MIMemoryCache.SetObject(Of Object)(cacheKey, queryOutput, mDbConn.mConfig.IsAzureServer, CType(cacheSlidingExpirationSeconds, Integer), updateCacheFilter)
			End If
			Return queryOutput
		End If
#End Region
	End Function

#End Region

	''' <summary>
	''' Executes an insert, update, or delete action on the database with the given commands using transaction information.
	''' </summary>
	''' <param name="commands">A list of commands that should all be run.  Each individual command would do an insert, update, or delete action.  Usually only one command will exist in the list, but when known to be necessary, transactions can be used to rollback all commands in a given list if a command fails.</param>
	''' <param name="useEXEC">If true, each command will be run using EXEC ('{0}');.  This enables longer commands to exist in the list than would otherwise be possible.  However, SQL commands with EXEC () cannot use parameterized queries and are therefore more vulnerable to SQL injection attacks.</param>
	''' <returns>Status of 0 for success and -1 for failure</returns>
	''' <remarks>If multiple commands are in the list, they should end without a delimiter and the delimiter will be added by the procedure.</remarks>
	Public Function ExecuteNonQuery(ByVal commands As List(Of String), Optional ByVal useEXEC As Boolean = False, Optional ByVal commandParms() As System.Data.IDbDataParameter = Nothing, Optional ByVal timeout As Integer = 360, Optional ByVal logError As Boolean = True, Optional ByVal closeConnectionAfterwards As Boolean = True, Optional ByVal includeCommandTextInError As Boolean = True) As Integer    'returns 0 on success and -1 on failure
		' A Nothing list is a failure (-1) with no log entry, while an empty list returns 0
		' because no text is built.
		If commands Is Nothing Then Return -1

		Dim CommandText As New System.Text.StringBuilder
		For Each command As String In commands
			Dim tCommand As String = command.Trim
			' Each command is trimmed and ends in one semicolon plus a space, e.g. " DELETE FROM t
			' " becomes "DELETE FROM t; ", and a command already ending in ";" keeps it as is.
			command = If(tCommand.EndsWith(";"), tCommand, tCommand & ";") & " "
			' In EXEC mode single quotes are doubled so the statement survives inside the string
			' literal, e.g. UPDATE t SET a='x' runs as EXEC ('UPDATE t SET a=''x''; ');
			If useEXEC Then
				'This is pure nuts and should probably be handled by an update to the models that shifts everything into functions or sprocs so we can utilize paramterized queries.
				CommandText.AppendLine(String.Format("EXEC ('{0}'); ", command.Replace("'", "''")))
			Else
				CommandText.AppendLine(command)
			End If
		Next
		' All commands go to the server as one batch in a single call, so they share commandParms
		' and one return value.
		If CommandText.Length > 0 Then
			'CommandText would be empty if a user does something like call Patient.Consult.Note (which has no SQL) and the code returns.
			Return ExecuteNonQuery(CommandText.ToString, CommandType.Text, commandParms, timeout, logError, closeConnectionAfterwards, includeCommandTextInError)
		End If
		Return 0
	End Function

	''' <summary>
	''' OverLoad of ExecuteNonQuery that takes a command object
	''' </summary>
	''' <param name="command">a keyed collection wrapped into the header of the command. i use this to present all relevant db stuff in a single object</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ExecuteNonQuery(ByVal command As SqlCommand, Optional ByVal logError As Boolean = True, Optional ByVal closeConnectionAfterwards As Boolean = True, Optional ByVal includeCommandTextInError As Boolean = True) As Integer    'returns 0 on success and -1 on failure
		' A missing command is a failure and is not logged.
		If command Is Nothing Then Return -1

		Using command 'Ensure the connection object gets disposed of properly.
			' Unlike the ExecuteQuery overload, the command's CommandTimeout is forwarded here;
			' parameters are cloned for the same one-collection reason.
			Return ExecuteNonQuery(command.CommandText, command.CommandType, command.Parameters.Cast(Of ICloneable).Select(Function(p) DirectCast(p.Clone, SqlParameter)).ToArray, command.CommandTimeout, logError, closeConnectionAfterwards, includeCommandTextInError)
		End Using
	End Function


	' //////////////////////////////////////////////////////////////////////////////////////
#Region "Transaction Control"
	Public Sub BeginTrans()
		' The transaction lives in the connection object; UpdateAdapter's bulk copy joins it
		' whenever InTransaction is set.
		mDbConn.beginTrans()
	End Sub

	' //////////////////////////////////////////////////////////////////////////////////////

	''' <summary>
	''' Executes a command against a given database relative to the CommandType (Text | StoredProcedure | TableDirect)
	''' and also using transaction properties of the DbConnection object.
	''' </summary>
	''' <returns>Status of 0 for success and -1 for failure</returns>
	Public Function ExecuteNonQuery(ByVal CommandText As String, ByVal CommandType As System.Data.CommandType, _
	  Optional ByVal CommandParms() As System.Data.IDbDataParameter = Nothing, Optional ByVal timeout As Integer = 360, _
	  Optional ByVal logError As Boolean = True, Optional ByVal closeConnectionAfterwards As Boolean = True, Optional ByVal includeCommandTextInError As Boolean = True) _
	  As Integer	       'returns 0 on success and -1 on failure

		Select Case mConfig.provider
			Case IxviLorDBConfig.IxviLorDBProvider.ADO_MSSQL

				Try
					Using dbCommand As IDbCommand = mDbConn.GetCommandObj(CommandText, CommandType, CommandParms, timeout)
						mDbConn.openCn()
						' On success the affected row count is returned (MIServerLicenseProvider
						' reads it), and 0 for statements that count no rows, so that
						' SqlCommand's -1 for them is not mistaken for a failure.
						Dim retval As Integer = dbCommand.ExecuteNonQuery
						dbCommand.Parameters.Clear()
						Return If(retval < 0, 0, retval)
					End Using
				Catch ex As Exception
					If logError Then
						' includeCommandTextInError lets callers keep the statement text out of
						' the log.
						Dim errMessage As String = If(includeCommandTextInError, ex.Message & " " & CommandText, ex.Message)
						Dim mError As IxviLor.Server.MIError = MIError.getmError
						mError.InsertErrRow(1, "", "", "DBBaseClass: ExecuteNonQuery", "err.sqlerror", Nothing, 0, errMessage)
					End If

					Return -1
				Finally
					' Runs on success and on failure; passing False leaves the connection open for
					' a following call on this instance.
					If closeConnectionAfterwards Then
						mDbConn.closeCn()
					End If
				End Try

			Case IxviLorDBConfig.IxviLorDBProvider.ADO_MYSQL

			Case IxviLorDBConfig.IxviLorDBProvider.ADO_AS400

		End Select

	End Function
	Public Sub RollbackTrans()
		mDbConn.rollbackTrans(Nothing)
	End Sub
	Public Sub CommitTxn()
		mDbConn.commitTrans()
	End Sub
#End Region

	''' <summary>
	''' Updates an adapter utilizing a passed in DataTable consisting of the updated data.
	''' </summary>
	''' <param name="adapterCmds">Set of commands used to build the adapter.</param>
	''' <param name="dtChanges">DataTable consisting of new/updated/deleted data.</param>
	''' <param name="ResultType">Type of result to return.</param>
	''' <param name="updateBatchSize">Recommended batch size when running an update in .NET.</param>
	''' <returns></returns>
	''' <remarks>
	''' Test cases:
	''' - Clinical.Note Schedules save doesn't save block
	''' - Clinical.Prescriptions Reordering unchecks all other prescriptions in list after the save.
	''' - Clinical.PMH.Surgeries Add surgery.  It disappears after the save.
	''' - Recall Run Synchronization, verify resulting messages saved correctly, adjust/dismiss recalls so results don't show up anymore before rerunning, then changing "Skip 1 recall per recall code" to use instead changes recall codes properly
	''' </remarks>
	Public Function UpdateAdapter(adapterCmds As AdapterCmds, dtChanges As DataTable, Optional ResultType As IxviLor.Globals.gReturnType = IxviLor.Globals.gReturnType.adod, Optional updateBatchSize As Integer = 10000) As Object
		' ds is filled only from dtChanges after the save, not read back from the database, so the
		' returned set shows the table's in-memory state.
		Dim ds As New DataSet
		Select Case mConfig.provider
			Case IxviLorDBConfig.IxviLorDBProvider.ADO_MSSQL
				Try
					mDbConn.openCn()
					' Bulk copy is picked only when there are at least four rows, every row is
					' Added, and no insert parameter is Output or lacks a SourceColumn; e.g. three
					' new rows, or ten new rows plus one modified, go through the adapter, while
					' ten new rows with plain parameters are bulk copied.
					If dtChanges.Rows.Count < 4 OrElse dtChanges.AsEnumerable.Any(Function(row) Not row.RowState = DataRowState.Added) OrElse adapterCmds.InsertCom.Parameters.Cast(Of IDataParameter).Any(Function(param) param.Direction = ParameterDirection.Output OrElse String.IsNullOrEmpty(param.SourceColumn)) Then
						'There are few rows, at least 1 row that is not an insert, or an insert parameter that is an output parameter or has no SourceColumn.
						sqlAdp = mDbConn.CreateSQLAdapter2(adapterCmds, updateBatchSize)
						' Failing rows do not throw; OnRowUpdated records them and skips them, and
						' the update carries on with the remaining rows.
						sqlAdp.ContinueUpdateOnError = True
						'Update the sql database
						sqlAdp.Update(dtChanges)
					Else
						'Only inserted rows; copy them in bulk.
						Using bulkCopy As New SqlBulkCopy(CType(mDbConn.cn, SqlConnection), SqlBulkCopyOptions.KeepNulls, If(mDbConn.InTransaction, mDbConn.txn, Nothing))
							' The destination is taken from the DataTable's name, so
							' dtChanges.TableName must match the database table.
							bulkCopy.DestinationTableName = dtChanges.TableName
							For Each column As IDataParameter In adapterCmds.InsertCom.Parameters
								' Each insert parameter's SourceColumn maps to a destination
								' column of the same name; DataTable columns without an insert
								' parameter are not copied.
								bulkCopy.ColumnMappings.Add(column.SourceColumn, column.SourceColumn)
							Next

							bulkCopy.BulkCopyTimeout = 1200 'in seconds | Overriding default connection timeout limit, just in case there is a lot of data to copy.
							bulkCopy.WriteToServer(dtChanges)
							dtChanges.AcceptChanges()
						End Using
					End If
				Finally
					' There is no Catch here, so errors from the bulk copy or the adapter reach
					' the caller after the connection is closed.
					mDbConn.closeCn()
				End Try
		End Select

		' The result is built from dtChanges even for providers other than MSSQL, where nothing
		' was saved; any other ResultType returns Nothing.
		Select Case ResultType
			Case IxviLor.Globals.gReturnType.adod
				' Merge copies the schema and rows into the new DataSet, whereas adodt returns
				' dtChanges itself.
				ds.Merge(dtChanges)
				Return ds
			Case IxviLor.Globals.gReturnType.adodt
				Return dtChanges
			Case IxviLor.Globals.gReturnType.adoxml
				ds.Merge(dtChanges)
				Return New XmlDataDocument(ds)
		End Select

		Return Nothing
	End Function
#Region "Table Friendly Name Priv - Phased Out 4/30/2014"

	Private Shared Sub domainHandler(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
		Dim error1 As Server.MIError = MIError.getmError
		error1.InsertErrRow(20, "", "IxviLorDBConn", sender.ToString, "Unhandled exception", Nothing, 0)

	End Sub

	''' <summary>
	''' Looks up the assembly named by the session's sLangDll, base name
	''' "&lt;sLangDll&gt;.&lt;tblName&gt;", key in lower case; e.g. table Orders with sLangDll Lang
	''' reads key "orders" from "Lang.Orders".
	''' </summary>
	Private Function GetTableFriendlyNm(ByVal tblName As String) As String
		Dim xAssembly As Reflection.Assembly = System.Reflection.Assembly.Load(mSession.sLangDll)
		Dim xResManager As System.Resources.ResourceManager
		Dim resName As String = String.Concat(mSession.sLangDll, ".", tblName)
		Try
			' A failure to build the resource manager is rethrown as a plain Exception that names
			' only the table.
			xResManager = New System.Resources.ResourceManager(resName, xAssembly)
		Catch
			Throw New Exception("Problem accessing " + tblName)
		End Try

		Return xResManager.GetString(tblName.ToLower)

	End Function
#End Region

	Private Sub OnRowUpdated(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlRowUpdatedEventArgs) Handles sqlAdp.RowUpdated
		Dim error1 As Server.MIError = MIError.getmError
		' A failed row is always skipped so the adapter carries on; an update failure is only
		' marked on the row as a concurrency error and never logged, and insert or delete failures
		' are logged and marked only when SysAccess is not 101.
		If e.Status = UpdateStatus.ErrorsOccurred Then
			Dim sBuf As String
			Dim insertErrEntry As Boolean = True

			Select Case e.StatementType
				'Select Statement not used with updating
				Case StatementType.Delete
					sBuf = "err.delete"
				Case StatementType.Insert
					sBuf = "err.insert"
				Case StatementType.Select
					sBuf = "err.select"
				Case StatementType.Update
					sBuf = "err.concurrency"
					insertErrEntry = False
					e.Row.RowError = sBuf
			End Select

			If insertErrEntry Then
				If (Me.mSession.SysAccess <> 101) Then
					Dim args(0) As String
					args(0) = e.Row.Table.TableName
					' The message template is filled with the table name as its only argument.
					sBuf = error1.BuildErrMsg(sBuf, args, False)

					'insert error code
					error1.InsertErrRow(0, e.Row.Table.TableName, "", _
					  mKeyStr, sBuf, 0, e.Errors.GetBaseException.Message)
					e.Row.RowError = sBuf
				End If
			End If
			e.Status = UpdateStatus.SkipCurrentRow
		Else
			' Under SysAccess 101, each successfully saved row gets one log entry with the
			' statement kind, the table's resource name and the key string from
			' sqlAdp_RowUpdating.
			If (Me.mSession.SysAccess = 101) Then
				Dim sBuf As String = Nothing

				Select Case e.StatementType
					Case StatementType.Delete
						sBuf = "err.diDelete"
					Case StatementType.Insert
						sBuf = "err.diInsert"
					Case StatementType.Update
						sBuf = "err.diUpdate"
				End Select
				Dim s As String

				Dim iBuf As String

				iBuf = error1.BuildErrMsg(sBuf, Nothing, False)
				s = GetTableFriendlyNm(e.Row.Table.TableName)

				error1.InsertErrRow(3, e.Row.Table.TableName, s, _
				  mKeyStr, iBuf, 0, Nothing)
			End If
		End If
	End Sub

	Private Sub sqlAdp_RowUpdating(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlRowUpdatingEventArgs) Handles sqlAdp.RowUpdating
		Dim itr As Integer
		Dim s As String
		Dim Str As String
		' OutputParameters makes the adapter copy only output parameter values back into the row
		' after each statement, ignoring any rows the statement returns; this applies to every
		' insert, update and delete.
		e.Command.UpdatedRowSource = UpdateRowSource.OutputParameters

		' The key string is built only under SysAccess 101, the only case in which OnRowUpdated
		' logs successful rows with it.
		If (Me.mSession.SysAccess = 101) Then
			' build the key string from the original primary key values
			Dim ctr As Integer = e.Row.Table.PrimaryKey.Length
			For itr = 0 To ctr - 1
				s = e.Row.Table.PrimaryKey(itr).ColumnName
				' Original values are used so a changed key or a deleted row still shows the key
				' the database row had; a blank value is shown as '', e.g. keys captioned "Id" and
				' "Code" holding 7 and "" give "Id 7, Code ''".
				Str = CType(e.Row.Item(s, If(e.Row.HasVersion(DataRowVersion.Original), DataRowVersion.Original, DataRowVersion.Current)), String)
				If (Str.Trim = "") Then Str = "''"
				If (itr = 0) Then
					' The first key column restarts the string, so nothing from the previous row
					' carries over.
					Me.mKeyStr = e.Row.Table.PrimaryKey(itr).Caption & " "
				Else
					Me.mKeyStr &= ", " & e.Row.Table.PrimaryKey(itr).Caption & " "
				End If
				Me.mKeyStr &= Str
			Next
		End If
	End Sub
End Class
End Namespace
