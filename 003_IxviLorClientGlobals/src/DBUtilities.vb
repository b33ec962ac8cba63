Imports System.Data
Imports System.Data.SqlClient
Imports Newtonsoft
Public Module DBUtilities
    Public Function GetConnectionInfo(ByVal databaseName As String) As String
        Try
            ' Appends the database name to the connection string MIGlobalUtils returns for setting
            ' Value1, e.g. "server=S;" becomes "server=S;database=Org1;". Any exception here
            ' is passed on to the caller.
            Dim connectionString As String = MIGlobalUtils.GetDecryptedConnectionString(MISettings.GetValue(MISettings.SettingName.Value1, Nothing))
            connectionString += $"database={databaseName};"
            Return connectionString
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The same argument serves as both the database name and the orgId, so an organization's
    ''' options row is looked up in the database named after it.
    ''' </summary>
    Public Function GetoptXml(ByVal databaseName As String) As String
        Dim optxml As String = Nothing
        Dim conString As String = GetConnectionInfo(databaseName)
        Using conn As New SqlClient.SqlConnection(conString)
            conn.Open()
            Try
                ' execute some SQL
                Dim sql = "SELECT * FROM MIOPTN where orgId = @orgId"
                Dim myDataTable As New DataTable
                Using cmd As New SqlClient.SqlCommand(sql, conn)
                    cmd.Parameters.Add("@orgId", SqlDbType.NVarChar)
                    cmd.Parameters("@orgId").Value = databaseName
                    Using adapter = New SqlClient.SqlDataAdapter(cmd)
                        adapter.Fill(myDataTable)
                    End Using
                End Using
                If myDataTable.Rows.Count > 0 Then
                    ' Only the first matching row is read, and optxml stays Nothing when no row
                    ' matches. CStr throws if optXml holds DBNull.
                    optxml = CStr(myDataTable.Rows(0)("optXml"))
                End If
            Finally
            ' ClearPool discards the pooled connections for this connection string, so the next
            ' call opens a new physical connection.
            SqlClient.SqlConnection.ClearPool(conn)
            End Try
        End Using
        Return optxml
    End Function
    Public Sub SaveoptXml(ByVal databaseName As String, ByVal optXml As String)
        Dim conString As String = GetConnectionInfo(databaseName)
        Using conn As New SqlClient.SqlConnection(conString)
            conn.Open()
            Try
                ' When no row has this orgId, nothing is updated and nothing is inserted, and the
                ' affected-row count from ExecuteNonQuery is ignored.
                Using cmd As New System.Data.SqlClient.SqlCommand("UPDATE MIOPTN SET optXml = @optXml where orgId = @orgId", conn)
                    Dim paramOptXml As New System.Data.SqlClient.SqlParameter("@optXml", optXml)
                    ' Add the parameter to the command’s Parameters collection.
                    cmd.Parameters.Add(paramOptXml)
                    ' Parameter types are inferred from the values passed in.
                    Dim paramOrgId As New System.Data.SqlClient.SqlParameter("@orgId", databaseName)
                    cmd.Parameters.Add(paramOrgId)
                    ' execute
                    cmd.ExecuteNonQuery()
                End Using
            Finally
                SqlClient.SqlConnection.ClearPool(conn)
            End Try
        End Using
        Return
    End Sub

End Module
