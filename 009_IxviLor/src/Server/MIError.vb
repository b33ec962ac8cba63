Namespace Server

    ''' <summary>
    ''' The server's error table: DBBaseClass and the server classes add a row per error, and the
    ''' table goes back to the client as "Errors" beside the data (same columns as the client
    ''' component's ErrorTable). One object per thread, like MISession.
    ''' </summary>
    Public Class MIError

        <ThreadStatic> Private Shared mError As MIError
        ''' <summary>The messages of MIError.resx, by key.</summary>
        Private Shared ReadOnly mMessages As New Resources.ResourceManager(GetType(MIError))

        Public errTable As New DataTable("Errors")

        Public Sub New()
            errTable.Columns.Add("PRIORITY", GetType(Integer))
            errTable.Columns.Add("TABLE", GetType(String))
            errTable.Columns.Add("ERRMSG", GetType(String))
            errTable.Columns.Add("ERRCODE", GetType(Integer))
            errTable.Columns.Add("EXCEPTION_MSG", GetType(String))
            errTable.Columns.Add("FRIENDLY_NAME", GetType(String))
            errTable.Columns.Add("FRIENDLY_KEY", GetType(String))
        End Sub

        ''' <summary>
        ''' The error object of the current thread, made on first use.
        ''' </summary>
        Public Shared Function getmError() As MIError
            If mError Is Nothing Then mError = New MIError
            Return mError
        End Function

        Public Sub ClearErrTable()
            errTable.Clear()
        End Sub

        ''' <summary>
        ''' Makes err the error object of the current thread (011's Source and MISrcDbManager start
        ''' each call with a fresh one).
        ''' </summary>
        Public Shared Sub setmError(ByVal err As MIError)
            mError = err
        End Sub

        ''' <summary>The number of error rows (011 MISrcDbManager.ReadNames).</summary>
        Public ReadOnly Property errCount As Integer
            Get
                Return errTable.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Adds one row: priority (0 most severe), the table or class, its friendly name, the key
        ''' of the row or the source, the message, the error code and the exception text.
        ''' </summary>
        Public Sub InsertErrRow(ByVal priority As Integer, ByVal table As String, ByVal friendlyName As String, ByVal friendlyKey As String, ByVal errMsg As String, Optional ByVal errCode As Integer = 0, Optional ByVal exceptionMsg As String = Nothing)
            errTable.Rows.Add(priority, table, errMsg, errCode, exceptionMsg, friendlyName, friendlyKey)
        End Sub

        ''' <summary>
        ''' As above, with the message given as a key and its arguments (see BuildErrMsg).
        ''' </summary>
        Public Sub InsertErrRow(ByVal priority As Integer, ByVal table As String, ByVal friendlyName As String, ByVal friendlyKey As String, ByVal msgKey As String, ByVal args() As String, Optional ByVal errCode As Integer = 0, Optional ByVal exceptionMsg As String = Nothing)
            InsertErrRow(priority, table, friendlyName, friendlyKey, BuildErrMsg(msgKey, args, False), errCode, exceptionMsg)
        End Sub

        ''' <summary>
        ''' The message for a key such as "err.delete" from this class's resources, its {0}.. places
        ''' filled with args; a key without a message is returned as given. With addRow (011 Source
        ''' calls it so) the message is also added as an error row of priority 0.
        ''' </summary>
        Public Function BuildErrMsg(ByVal msgKey As String, ByVal args() As String, Optional ByVal addRow As Boolean = True) As String
            Dim msg As String = If(mMessages.GetString(If(msgKey, "")), msgKey)
            If args IsNot Nothing AndAlso msg IsNot Nothing Then msg = String.Format(msg, args)
            If addRow Then InsertErrRow(0, "", "", "", msg)
            Return msg
        End Function

    End Class

End Namespace
