Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports IxviLor.Globals

Namespace DB

    ''' <summary>
    ''' One SQL Server connection for a database and session (its IxviLorDBConfig), with its
    ''' transaction and the commands and adapters built on it. The latest connection of each
    ''' ConnectionID is kept, so that while it holds a transaction every DBBaseClass of that session
    ''' and database runs inside it; otherwise each getDbConn gives a fresh connection (ADO.NET
    ''' pooling reuses the link).
    ''' </summary>
    Public Class IxviLorDBConn

        Private Shared ReadOnly mConnections As New ConcurrentDictionary(Of String, IxviLorDBConn)

        Public mConfig As IxviLorDBConfig
        Public cn As SqlConnection
        Public txn As SqlTransaction

        Public Sub New(ByVal config As IxviLorDBConfig)
            mConfig = config
            cn = New SqlConnection(config.connStr)
        End Sub

        ''' <summary>
        ''' The connection for dbName (the session's company when Nothing) on the current session.
        ''' </summary>
        Public Shared Function getDbConn(Optional ByVal dbName As String = Nothing, Optional ByVal enablePooling As Boolean = True, Optional ByVal alternateConnectionString As String = Nothing, Optional ByVal processName As String = "") As IxviLorDBConn
            Dim session As MISession = MISession.getCurrentSession()
            If dbName Is Nothing AndAlso session IsNot Nothing Then dbName = session.sOrgId
            Dim id As String = IxviLorDBConfig.GetConnectionID(dbName, session?.sUserId, session?.ClientMAC, session?.IDWithoutHyphens, processName)
            Dim conn As IxviLorDBConn = Nothing
            If mConnections.TryGetValue(id, conn) AndAlso conn.InTransaction AndAlso conn.ConnectionIsReady Then Return conn

            conn = New IxviLorDBConn(New IxviLorDBConfig(dbName, enablePooling, alternateConnectionString, processName))
            mConnections(id) = conn
            Return conn
        End Function

        ''' <summary>
        ''' A kept connection to companyDBName, or Nothing when there is none.
        ''' </summary>
        Public Shared Function GetFirstDatabaseConnection(ByVal companyDBName As String) As IxviLorDBConn
            Return mConnections.Values.FirstOrDefault(Function(c) String.Equals(c.mConfig.dbName, companyDBName, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Forgets the kept connections to dbName (closing those outside a transaction), so the
        ''' next getDbConn for it connects anew; 011 calls it when it drops or recreates a database.
        ''' </summary>
        Public Shared Sub ClearConnection(ByVal dbName As String)
            For Each kv In mConnections.ToArray()
                If String.Equals(kv.Value.mConfig.dbName, dbName, StringComparison.OrdinalIgnoreCase) Then
                    Dim removed As IxviLorDBConn = Nothing
                    If mConnections.TryRemove(kv.Key, removed) Then removed.closeCn()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Forgets the kept connections of the current session's user, whatever the database
        ''' (closing those outside a transaction); 010 calls it when the user logs out.
        ''' </summary>
        Public Shared Sub ClearUserConnections()
            Dim session As MISession = MISession.getCurrentSession()
            If session Is Nothing Then Return
            Dim userPart As String = IxviLorDBConfig.GetConnectionID("", session.sUserId, session.ClientMAC, session.IDWithoutHyphens)
            For Each kv In mConnections.ToArray()
                If kv.Key.Contains(userPart) Then
                    Dim removed As IxviLorDBConn = Nothing
                    If mConnections.TryRemove(kv.Key, removed) Then removed.closeCn()
                End If
            Next
        End Sub

        Public ReadOnly Property InTransaction As Boolean
            Get
                Return txn IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' True when a new command can run on the connection: it is not broken, and it is closed
        ''' or holds the transaction (an open one outside a transaction still serves a reader).
        ''' </summary>
        Public ReadOnly Property ConnectionIsReady As Boolean
            Get
                Return cn.State <> ConnectionState.Broken AndAlso (cn.State = ConnectionState.Closed OrElse InTransaction)
            End Get
        End Property

        Public Sub openCn()
            If cn.State = ConnectionState.Broken Then cn.Close()
            If cn.State = ConnectionState.Closed Then cn.Open()
        End Sub

        ''' <summary>
        ''' Closes the connection unless a transaction is open on it.
        ''' </summary>
        Public Sub closeCn()
            If Not InTransaction Then cn.Close()
        End Sub

        Public Sub beginTrans()
            openCn()
            txn = cn.BeginTransaction()
        End Sub

        Public Sub commitTrans()
            If txn Is Nothing Then Return
            txn.Commit()
            txn = Nothing
            closeCn()
        End Sub

        ''' <summary>
        ''' Rolls the whole transaction back, or back to a save point when one is named; nothing
        ''' happens without a transaction.
        ''' </summary>
        Public Sub rollbackTrans(Optional ByVal savePointName As String = Nothing)
            If txn Is Nothing Then Return
            If Not String.IsNullOrEmpty(savePointName) Then
                txn.Rollback(savePointName)
                Return
            End If
            txn.Rollback()
            txn = Nothing
            closeCn()
        End Sub

        Public Function GetCommandObj(ByVal commandText As String, ByVal commandType As CommandType, ByVal commandParms() As IDbDataParameter, ByVal timeout As Integer) As IDbCommand
            Dim cmd As New SqlCommand(commandText, cn, txn) With {.CommandType = commandType, .CommandTimeout = timeout}
            If commandParms IsNot Nothing Then
                For Each parm As IDbDataParameter In commandParms
                    cmd.Parameters.Add(parm)
                Next
            End If
            Return cmd
        End Function

        Public Function GetDataAdapter(ByVal cmd As IDbCommand) As IDbDataAdapter
            Return New SqlDataAdapter(CType(cmd, SqlCommand))
        End Function

        ''' <summary>
        ''' An adapter that saves changes with the given commands on this connection and
        ''' transaction, updateBatchSize rows a round trip.
        ''' </summary>
        Public Function CreateSQLAdapter2(ByVal cmds As AdapterCmds, ByVal updateBatchSize As Integer) As SqlDataAdapter
            For Each cmd As SqlCommand In {cmds.InsertCom, cmds.UpdateCom, cmds.DeleteCom}
                If cmd IsNot Nothing Then
                    cmd.Connection = cn
                    cmd.Transaction = txn
                End If
            Next
            Return New SqlDataAdapter With {.InsertCommand = cmds.InsertCom, .UpdateCommand = cmds.UpdateCom, .DeleteCommand = cmds.DeleteCom, .UpdateBatchSize = updateBatchSize}
        End Function

    End Class

End Namespace
