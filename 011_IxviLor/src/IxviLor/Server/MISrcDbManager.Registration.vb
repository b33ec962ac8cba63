Imports IxviLor.Globals
Imports System.Web.HttpServerUtility
Imports System.ComponentModel
Imports IxviLor.PK.Cabinet
Imports IxviLor.common
Imports System.Security.Cryptography
Imports System.Linq
Imports System.Collections
Imports System.Runtime.CompilerServices
Imports System.Data.DataTableExtensions

Namespace IxviLor.Server
    Partial Public Class MISrcDbManager

        ''' <summary>
        ''' Renews licenses in this order: read the base license, probe the service, fetch the
        ''' organisation and serial-number license sets, rewrite the system license tables, cap user
        ''' seats, then copy each company's license rows into its own database. Failures before the
        ''' rewrite return at once. Insert and update failures after it are logged and the method
        ''' continues. An empty param or any value other than "1" leaves renewPars at 0.
        ''' </summary>
        Private Function RenewLicenses(ByVal param As String) As DataSet
            Dim errDs As New DataSet
            Dim baseLicense As String
            Dim renewPars As Integer = 0
            Dim strSql As String
            Dim dr As DataRow
            Dim result As Object
            Dim licensesAvailable As Boolean

            ' renewPars stays 0 unless param is exactly "1". At 0 it adds the "server not found"
            ' and hardware-key messages, and it is the first value sent to GetLicenses.
            If param = "1" Then
                renewPars = 1
            End If

            strSql = "SELECT baseLicense FROM MISYSTEM"
            ' A Nothing scalar means MISYSTEM returned no value, so nothing later can run without
            ' the base license.
            result = Me("MISBMM64", Nothing, "").ExecuteQuery(gReturnType.Scalar, strSql, CommandType.Text, "MISYSTEM", Nothing, True, 5, 360, Nothing, Nothing, Nothing)

            'Get base license code 
            If result Is Nothing Then
                mErr.InsertErrRow(1, "MISrcDbManager", "RawTableRead",
                    String.Format("db: {0}", "MISBMM64"),
                    String.Format("Table {0} Not found!", "MISYSTEM"), 0, Nothing)
                errDs.Merge(mErr.errTable)
                Return errDs
            Else
                baseLicense = result.ToString()
            End If

            'check if licenses are available
            licensesAvailable = WebPageExists(SBMRegServiceUrl)

            'check expire action
            Dim aboutToExpire As CheckForceExpireResult = CheckForceExpire()

            ' When the service is unreachable, licenses are deleted only if CheckForceExpire
            ' reports expired. For example, param "1" with aboutToExpire yields only the seven-day
            ' warning row, and no row at all when not expiring.
            If Not licensesAvailable Then
                'remove all licenses
                'IXVILOR-2300: only delete all licenses if we really expired. If not, keep some margin until we renew challenge key
                If aboutToExpire = CheckForceExpireResult.expired Then
                    DeleteAllLicenses()
                End If

                If renewPars = 0 Then
                    mErr.InsertErrRow(2, "MISrcDbManager", "RenewLicenses",
                        "IxviLor License Server",
                        "IxviLor License Server Not Found!", 0, Nothing)
                End If

                If aboutToExpire = CheckForceExpireResult.aboutToExpire Then
                    mErr.InsertErrRow(2, "MISrcDbManager", "RenewLicenses",
                        "IxviLor License Server",
                        "Licenses will expire in less than 7 days! Please contact IxviLor Customer Service for assistance.", 0, Nothing)
                End If

                errDs.Merge(mErr.errTable)
                Return errDs
            End If

            ' The proxy is given a 5000 ms timeout. A slow or failing call raises an exception
            ' that the Try below turns into an error row.
            Dim sbmReg As New localhost.SBMRegistration
            sbmReg.Url = SBMRegServiceUrl
            sbmReg.Timeout = 5000

            ' A Nothing key stops the run before any request, because the key is part of the
            ' encrypted record sent to the server.
            Dim hwkey As String = GetHardwareKey(False, baseLicense)
            If hwkey Is Nothing Then
                'inform the error but display a general message
                If renewPars = 0 Then
                    mErr.InsertErrRow(2, "MISrcDbManager", "RenewLicenses",
                        "IxviLor License Server",
                        "Cannot determine hardware key for SBM Server PC!", 0, Nothing)
                End If
                errDs.Merge(mErr.errTable)
                Return errDs
            End If

            ' The record is the base license and hardware key joined by "|", passed through
            ' SimpleEncrypt and URL-encoded. It is reused for both GetLicenses calls.
            Dim encBaseLicense As String = System.Web.HttpUtility.UrlEncode(SimpleEncrypt(baseLicense & "|" & hwkey))
            Dim orgsLicenseDs As DataSet 'recordId;sbmName;key;expireDate;isBase; count
            Dim fqLicenseDs As DataSet 'recordId;[orgId;userId;sfqserialNum]
            Try
                'if licenses have expired, set renewpars = 0 to force a new auth key!
                If aboutToExpire = CheckForceExpireResult.expired Then renewPars = 0
                ' The first call returns the per-organisation license rows. Its MIErrors table is
                ' checked before anything local changes.
                orgsLicenseDs = sbmReg.GetLicenses(encBaseLicense, renewPars, "6.4.7.5")
                ' Server-side error handling: expired licenses are wiped, and otherwise error code
                ' 3 resets the timestamp. Only the first server message is copied into mErr before
                ' returning.
                If orgsLicenseDs.Tables("MIErrors").Rows.Count > 0 Then
                    If aboutToExpire = CheckForceExpireResult.expired Then
                        DeleteAllLicenses()
                    ElseIf orgsLicenseDs.Tables("MIErrors").Rows.Item(0).Item("error") = 3 Then
                        ResetTimestamp()
                    End If
                    mErr.InsertErrRow(2, "MISrcDbManager", "RenewLicenses",
                        "IxviLor License Server",
                        orgsLicenseDs.Tables("MIErrors").Rows(0).Item("message"), 0, Nothing)
                    errDs.Merge(mErr.errTable)
                    Return errDs
                End If

                ' A second call, with 2 in place of renewPars, returns the serial-number licenses
                ' stored in MISFQLICENSES.
                fqLicenseDs = sbmReg.GetLicenses(encBaseLicense, 2, "6.4.7.5")
                If fqLicenseDs.Tables("MIErrors").Rows.Count > 0 Then
                    mErr.InsertErrRow(2, "MISrcDbManager", "RenewLicenses",
                        "IxviLor License Server",
                        fqLicenseDs.Tables("MIErrors").Rows(0).Item("message"), 0, Nothing)
                    errDs.Merge(mErr.errTable)
                    Return errDs
                End If

            Catch ex As Exception
                'IXVILOR-2300: only delete all licenses if we really expired. If not, keep some margin until we renew challenge key
                If aboutToExpire = CheckForceExpireResult.expired Then
                    DeleteAllLicenses()
                End If

                mErr.InsertErrRow(1, "MISrcDbManager", "RenewLicenses",
                    "db: " & mDbConn.mConfig.dbName,
                    "", 0, ex.Message)
                errDs.Merge(mErr.errTable)
                Return errDs
            End Try

            'record to license table
            ResetTimestamp()

            ' orgVsSeats snapshots per-organisation seat counts from the old MILICENSE. It must be
            ' read before the delete below, because the new rows are inserted without a count.
            ' Only assignable licensed-user rows count, and only the first row seen for an orgId
            ' is kept.
            Dim orgVsSeats As Hashtable = New Hashtable
            strSql = "SELECT * FROM MILICENSE"
            Dim licenseTb As DataTable = Me("MISBMM64", Nothing, "").ExecuteQuery(gReturnType.DataTable, strSql, CommandType.Text, "MILICENSE", Nothing, False, 5, 360, Nothing, Nothing, Nothing)
            If Not licenseTb Is Nothing Then
                For Each dr In licenseTb.Rows
                    If CType(dr("assignable"), Boolean) AndAlso dr("type") = gLicenseTypes.giLicensedUser AndAlso Not orgVsSeats.Contains(dr("orgId")) Then
                        orgVsSeats.Add(dr("orgId"), dr("count"))
                    End If
                Next
            Else
                mErr.InsertErrRow(1, "MISrcDbManager", "RenewLicenses",
                String.Format("db: {0}", "MISBMM64"),
                "Error while retrieving system licenses!", 0, Nothing)
                errDs.Merge(mErr.errTable)
                Return errDs
            End If

            strSql = "SELECT * FROM MISFQLICENSES"
            ' The old serial-number rows are read before the delete so their user assignments can
            ' be carried into the new rows.
            Dim fqLicenseTb As DataTable = Me("MISBMM64", Nothing, "").ExecuteQuery(gReturnType.DataTable, strSql, CommandType.Text, "MISFQLICENSES", Nothing, False, 5, 360, Nothing, Nothing, Nothing)

            Try
                ' Both tables are cleared in one batch. If it throws, the method returns before
                ' any insert.
                strSql = "DELETE MILICENSE; 
                         DELETE MISFQLICENSES;"
                Me("MISBMM64", Nothing, "").ExecuteNonQuery(strSql, CommandType.Text, Nothing, 360, True, True, True)
            Catch ex As Exception
                mErr.InsertErrRow(1, "MISrcDbManager", "SetLicenses",
                    String.Format("db: {0}", "MISBMM64"),
                    "", 0, ex.Message)
                errDs.Merge(mErr.errTable)
                Return errDs
            End Try

            Dim recs As New List(Of String)
            If orgsLicenseDs.Tables("MILICENSE").Rows.Count > 0 Then
                Dim entryNum As Integer = 1
                For Each dr In orgsLicenseDs.Tables("MILICENSE").Rows
                    Dim key As String = dr("key")

                    ' Entries are numbered from 1 in the order the server sent them. Each row
                    ' stores only the SQL-encoded key, with expireDate set to yesterday formatted
                    ' as yyyyMMdd.
                    recs.Add(String.Format("INSERT MILICENSE (entry, [key], expireDate) VALUES ({0}, {1}, '{2}'); ", entryNum, MIGlobalUtils.SQLEncode(key, Nothing), DateTime.Today.AddDays(-1).ToString("yyyyMMdd")))
                    entryNum += 1
                Next

                Try
                    ' An insert failure is logged but not returned early, so the remaining steps
                    ' still run.
                    Me("MISBMM64", Nothing, "").ExecuteNonQuery(recs, False, Nothing, 360, True, True, True)
                Catch ex As Exception
                    mErr.InsertErrRow(1, "MISrcDbManager", "SetLicenses",
                    String.Format("db: {0}", "MISBMM64"),
                    "", 0, ex.Message)
                End Try
            End If

            If fqLicenseDs.Tables("MISFQLICENSES").Rows.Count > 0 Then
                recs.Clear()
                For Each dr In fqLicenseDs.Tables("MISFQLICENSES").Rows
                    Dim fqSerial As String = dr.Item("SFQSerialNum")
                    Dim fqOrgId As String = dr.Item("orgId")

                    ' Setting SFQSerialNum as the primary key lets Rows.Find look up the previous
                    ' row by serial. It is reassigned on every pass with the same column.
                    Dim primaryKeys(0) As DataColumn
                    primaryKeys(0) = fqLicenseTb.Columns("SFQSerialNum")
                    fqLicenseTb.PrimaryKey = primaryKeys
                    Dim fqRow As DataRow = fqLicenseTb.Rows.Find(fqSerial)
                    ' The earlier userId is kept only when the serial exists before, belongs to
                    ' the same orgId, and has a non-blank userId. Otherwise the server's userId is
                    ' written.
                    If Not fqRow Is Nothing AndAlso fqOrgId = fqRow.Item("orgId") Then
                        If Not IsDBNull(fqRow.Item("userId")) AndAlso fqRow.Item("userId").Trim.Length > 0 Then
                            dr.Item("userId") = fqRow.Item("userId")
                        End If
                    End If

                    recs.Add(String.Format("INSERT MISFQLICENSES (SFQSerialNum, orgId, userId) VALUES ({0}, {1}, {2}); ", MIGlobalUtils.SQLEncode(fqSerial, Nothing), MIGlobalUtils.SQLEncode(fqOrgId, Nothing), MIGlobalUtils.SQLEncode(dr.Item("userId"), Nothing)))
                Next

                Try
                    Me("MISBMM64", Nothing, "").ExecuteNonQuery(recs, False, Nothing, 360, True, True, True)
                Catch ex As Exception
                    mErr.InsertErrRow(1, "MISrcDbManager", "SetSFQLicenses",
                    String.Format("db: {0}", "MISBMM64"),
                    "", 0, ex.Message)
                End Try
            End If

            Dim dbName As String
            ' The session's sOrgId is switched to the system database while LocalUserValidate is
            ' constructed, then restored. Its exceptions are swallowed, so the restore always
            ' runs.
            dbName = CType(MISession.getCurrentSession(), MISession).sOrgId
            CType(MISession.getCurrentSession(), MISession).sOrgId = "MISBMM64"
            Try
                Dim localValidate As IxviLor.Security.LocalUserValidate = New IxviLor.Security.LocalUserValidate
            Catch ex As Exception

            End Try

            CType(MISession.getCurrentSession(), MISession).sOrgId = dbName
            'If there are SBM users, check if currently maximum number of SBM users isn't exceeded
            If orgVsSeats.Count > 0 Then
                ' The seat limit is the count of the system database's own type 1 row. If that
                ' query returns Nothing, the limit is 0 and every organisation with seats is cut
                ' to 0.
                strSql = String.Format("SELECT count FROM MILICENSE WHERE orgId = '{0}' AND type = 1", "MISBMM64")
                Dim result1 As Object = Me("MISBMM64", Nothing, "").ExecuteQuery(gReturnType.Scalar, strSql, CommandType.Text, "MISYSTEM", Nothing, False, 5, 360, Nothing, Nothing, Nothing)

                Dim sbmUsers As Integer = 0
                If Not result1 Is Nothing Then
                    sbmUsers = CType(result1, Integer)
                End If

                'loop through SBM orgs and reduce number of users if needed
                Dim usedSpots As Integer = 0
                Dim orgUserAmounts As New Hashtable
                For Each orgId As String In orgVsSeats.Keys
                    ' Organisations with zero or negative seats take the else branch unchanged.
                    ' Every reduction adds a type 3 error row naming the new limit.
                    If orgVsSeats.Item(orgId) > 0 AndAlso (orgVsSeats.Item(orgId) + usedSpots) > sbmUsers Then
                        orgUserAmounts.Add(orgId, (sbmUsers - usedSpots))
                        usedSpots = sbmUsers
                        mErr.InsertErrRow(3, "MISrcDbManager", "SetLicenses",
                            "db: " & orgId,
                            "", 0,
                             "System users licenses reduced! Users for " & orgId & " limited to " & orgUserAmounts.Item(orgId).ToString)
                    Else
                        orgUserAmounts.Add(orgId, orgVsSeats.Item(orgId))
                        usedSpots += orgVsSeats.Item(orgId)
                    End If
                Next

                If orgUserAmounts.Count > 0 Then
                    recs.Clear()
                    For Each orgId As String In orgUserAmounts.Keys
                        ' Each organisation's capped amount is written back to its type 1 row in
                        ' the system MILICENSE.
                        recs.Add(String.Format("UPDATE MILICENSE SET count = {0} WHERE orgId = {1} AND type = 1; ",
                            orgUserAmounts.Item(orgId), MIGlobalUtils.SQLEncode(orgId, Nothing)))
                    Next
                    Try
                        Me("MISBMM64", Nothing, "").ExecuteNonQuery(recs, False, Nothing, 360, True, True, True)
                    Catch ex As Exception
                        mErr.InsertErrRow(1, "MISrcDbManager", "SetLicenses",
                        String.Format("db: {0}", "MISBMM64"),
                        "", 0, ex.Message)
                    End Try
                End If
                ' The session is again pointed at the system database while AssignUserLicenses is
                ' constructed. Errors are ignored and the previous sOrgId is restored.
                CType(MISession.getCurrentSession(), MISession).sOrgId = "MISBMM64"
                Try
                    Dim userAlloc As IxviLor.Security.AssignUserLicenses = New IxviLor.Security.AssignUserLicenses
                Catch ex As Exception

                End Try
                CType(MISession.getCurrentSession(), MISession).sOrgId = dbName
            End If

            strSql = "SELECT * FROM MILICENSE"
            ' MILICENSE is re-read after capping, so the company copies below carry the reduced
            ' counts.
            Dim tempLicenseTb As DataTable = Me("MISBMM64", Nothing, "").ExecuteQuery(gReturnType.DataTable, strSql, CommandType.Text, "MISYSTEM", Nothing, False, 5, 360, Nothing, Nothing, Nothing)
            strSql = "SELECT orgId FROM MIOPTN"
            Dim companiesTb As DataTable = Me("MISBMM64", Nothing, "").ExecuteQuery(gReturnType.DataTable, strSql, CommandType.Text, "MIOPTN", Nothing, False, 5, 360, Nothing, Nothing, Nothing)
            If companiesTb Is Nothing Then
                mErr.InsertErrRow(1, "MISrcDbManager", "RawTableRead",
                    String.Format("db: {0}", "MISBMM64"),
                    "Table MIOPTN not found!", 0, Nothing)
                errDs.Merge(mErr.errTable)
                Return errDs
            End If

            ' Every company in MIOPTN except the system database itself is processed, and only if
            ' DBExists confirms its database.
            For Each orgId As String In From row As DataRow In companiesTb Select rowOrgId = row("orgId").ToString() Where rowOrgId <> "MISBMM64" AndAlso DBExists(rowOrgId, Nothing)
                recs.Clear()
                ' The batch always starts with DELETE. A company with no matching license rows
                ' ends up with an empty MILICENSE.
                recs.Add("DELETE MILICENSE; ")
                Dim orgLicense As String = ""
                Dim orgCount As Integer
                Dim entryNum As Integer = 1
                For Each licRow As DataRow In From row As DataRow In tempLicenseTb Where row("orgId") = orgId
                    orgLicense = licRow("key")
                    orgCount = licRow("count")
                    ' The company copy keeps the key and count of each matching system row.
                    ' Entries are renumbered from 1 and expireDate is again set to yesterday.
                    recs.Add(String.Format("INSERT MILICENSE (entry, [key], [count], expireDate) VALUES ({0}, {1}, {2}, '{3}'); ", entryNum, MIGlobalUtils.SQLEncode(orgLicense, Nothing), orgCount, DateTime.Today.AddDays(-1).ToString("yyyyMMdd")))
                    entryNum += 1
                Next

                Try
                    ' A failure for one company is logged and the loop moves on to the next.
                    Me(orgId, Nothing, "").ExecuteNonQuery(recs, False, Nothing, 360, True, True, True)
                Catch ex As Exception
                    mErr.InsertErrRow(1, "MISrcDbManager", "SetLicenses",
                    String.Format("db: {0}", orgId),
                    "", 0, ex.Message)
                End Try
            Next

            errDs.Merge(mErr.errTable)
            Return errDs
        End Function

        ''' <summary>
        ''' Activates this server with the registration service. It returns a DataSet whose Results
        ''' table holds the service's reply, along with any error rows.
        ''' </summary>
        Private Function ActivateServer() As DataSet
            Dim errDs As New DataSet
            Dim resultsDt As DataTable = New DataTable("Results")
            Dim dc As DataColumn
            Dim result As String = ""
            ' The empty string only supplies the String type for the single result column.
            dc = New DataColumn("result", result.GetType)
            resultsDt.Columns.Add(dc)
            errDs.Tables.Add(resultsDt)

            ' Unlike the asynchronous company update, an unreachable server here is reported as an
            ' error.
            If Not WebPageExists(SBMRegServiceUrl) Then
                mErr.InsertErrRow(1, "MISrcDbManager", "ActivateServer",
                    String.Format("db: {0}", "MISBMM64"), "IxviLor License Server not found!", 0, Nothing)
                errDs.Merge(mErr.errTable)
                Return errDs
            End If

            Dim strSql As String
            Dim baseLicense As String
            strSql = "SELECT baseLicense FROM MISYSTEM"
            Dim result1 As Object = Me("MISBMM64", Nothing, "").ExecuteQuery(gReturnType.Scalar, strSql, CommandType.Text, "MISYSTEM", Nothing, False, 5, 360, Nothing, Nothing, Nothing)
            If result1 Is Nothing Then
                mErr.InsertErrRow(1, "MISrcDbManager", "RawTableRead",
                    String.Format("db: {0}", "MISBMM64"),
                    String.Format("Table {0} not found!", "MISYSTEM"), 0, Nothing)
                errDs.Merge(mErr.errTable)
                Return errDs
            Else
                baseLicense = result1.ToString()
            End If

            Dim params(0) As String
            ' Here the hardware key is requested with True, while renewal and the company update
            ' pass False.
            Dim hwkey As String = GetHardwareKey(True, baseLicense)

            If hwkey Is Nothing Then
                'inform the error but display a general message
                mErr.InsertErrRow(2, "MISrcDbManager", "ActivateServer",
                    "IxviLor License Server",
                    "Cannot determine hardware key for SBM Server PC!", 0, Nothing)
                errDs.Merge(mErr.errTable)
                Return errDs
            End If
            ' The same encrypted base-license-and-key record as in renewal is sent, but as a
            ' "recordId=" name-value pair in a one-element array.
            Dim strParams As String = "recordId=" & System.Web.HttpUtility.UrlEncode(SimpleEncrypt(baseLicense & "|" & hwkey))
            params(0) = strParams

            Dim sbmReg As New localhost.SBMRegistration
            sbmReg.Url = SBMRegServiceUrl
            sbmReg.Timeout = 5000

            Dim res() As String
            Try
                res = sbmReg.ActivateSBM(params)
            Catch ex As Exception
                mErr.InsertErrRow(1, "MISrcDbManager", "ActivateServer",
                    "db: " & mDbConn.mConfig.dbName,
                    "", 0, ex.Message)
                errDs.Merge(mErr.errTable)
                Return errDs
            End Try

            ' A first element of "0" means success, and the remaining elements each become a
            ' result row. For example, {"0","x","y"} gives rows "x" and "y". Any other first
            ' element, such as {"5"}, becomes the only row. A Nothing reply leaves Results empty.
            If Not res Is Nothing Then
                If res(0) = "0" Then 'success
                    For i As Integer = 1 To (res.Length - 1)
                        Dim dr As DataRow = errDs.Tables("Results").NewRow()
                        dr("result") = res(i)
                        errDs.Tables("Results").Rows.Add(dr)
                    Next
                Else
                    Dim dr As DataRow = errDs.Tables("Results").NewRow()
                    dr("result") = res(0)
                    errDs.Tables("Results").Rows.Add(dr)
                End If
            End If
            errDs.Merge(mErr.errTable)
            Return errDs
        End Function

        ''' <summary>
        ''' Sends one company's MIOPTN details to the registration service. params is the orgId,
        ''' optionally followed by "|" and a userId, and the integer reply is returned as one result
        ''' row.
        ''' </summary>
        Private Function UpdateCompanyInfo(ByVal params As String) As DataSet
            Dim errDs As New DataSet

            ' With no "|" in params, args has one element: orgId is the whole string and userId is
            ' Nothing.
            Dim args() As String = params.Split("|"c)
            Dim orgId As String = args(0)
            Dim resultsDt As DataTable = New DataTable("Results")
            Dim dc As DataColumn
            Dim result As String = ""
            dc = New DataColumn("result", result.GetType)
            resultsDt.Columns.Add(dc)
            errDs.Tables.Add(resultsDt)

            If Not WebPageExists(SBMRegServiceUrl) Then
                'since is asynch, do not insert an error message
                Return errDs
            End If

            Dim strSql As String
            Dim baseLicense As String
            strSql = "SELECT baseLicense FROM MISYSTEM"
            Dim result1 As Object = Me("MISBMM64", Nothing, "").ExecuteQuery(gReturnType.Scalar, strSql, CommandType.Text, "MISYSTEM", Nothing, False, 5, 360, Nothing, Nothing, Nothing)
            If result1 Is Nothing Then
                mErr.InsertErrRow(1, "MISrcDbManager", "RawTableRead",
                    String.Format("db: {0}", "MISBMM64"),
                    String.Format("Table {0} not found!", "MISYSTEM"), 0, Nothing)
                errDs.Merge(mErr.errTable)
                Return errDs
            Else
                baseLicense = result1.ToString()
            End If

            Dim userId As String = If(args.Length > 1, args(1), Nothing)

            strSql = "SELECT * FROM MIOPTN WHERE orgId = " & MIGlobalUtils.SQLEncode(orgId, Nothing)
            ' The company record is read through the company's own orgId and userId rather than
            ' the system database. A missing table and an empty result are reported the same way.
            Dim compInfoTb As DataTable = Me(orgId, userId, "").ExecuteQuery(gReturnType.DataTable, strSql, CommandType.Text, "MIOPTN", Nothing, False, 5, 360, Nothing, Nothing, Nothing)
            If compInfoTb Is Nothing OrElse compInfoTb.Rows.Count = 0 Then
                mErr.InsertErrRow(1, "MISrcDbManager", "RawTableRead",
                    "db: " & orgId,
                    "Table MIOPTN not found!", 0, Nothing)
                errDs.Merge(mErr.errTable)
                Return errDs
            End If

            Dim cols As String() = New String() {"name", "adr1", "adr2", "adr3", "adr4", "city", "state", "zip",
                                                "country", "phone", "fax", "email", "contactName", "contactEmail", "companyUrl"}
            ' The VB upper bound makes this array one longer than cols: slot 0 holds the encrypted
            ' record and slots 1 to 15 hold one column each.
            Dim svcParams(cols.Length) As String

            Dim sbmReg As New localhost.SBMRegistration
            sbmReg.Url = SBMRegServiceUrl
            sbmReg.Timeout = 5000

            Dim hwkey As String = GetHardwareKey(False, baseLicense)
            If hwkey Is Nothing Then
                'inform the error but display a general message
                mErr.InsertErrRow(2, "MISrcDbManager", "ActivateServer",
                    "IxviLor License Server",
                    "Cannot determine hardware key for SBM Server PC!", 0, Nothing)
                errDs.Merge(mErr.errTable)
                Return errDs
            End If
            ' Unlike activation, the orgId is appended to the encrypted record so the service can
            ' tell which company the details belong to.
            Dim strParams As String = baseLicense & "|" & hwkey & "|" & orgId
            svcParams(0) = "recordId=" & System.Web.HttpUtility.UrlEncode(SimpleEncrypt(strParams))
            Dim i As Integer = 1
            For Each col As String In cols
                ' The service field "name" is filled from the coName column. Every other field is
                ' read from the column of the same name, and values are concatenated as they are,
                ' without encoding.
                If col = "name" Then
                    svcParams(i) = col & "=" & compInfoTb.Rows.Item(0).Item("coName")
                Else
                    svcParams(i) = col & "=" & compInfoTb.Rows.Item(0).Item(col)
                End If
                i += 1
            Next

            Dim res As Integer
            Try
                ' Any exception from the service is reported. The error rows here are labelled
                ' ActivateServer.
                res = sbmReg.UpdateCompanyInfo(svcParams)
            Catch ex As Exception
                mErr.InsertErrRow(1, "MISrcDbManager", "ActivateServer",
                    "db: " & orgId,
                    "", 0, ex.Message)
                errDs.Merge(mErr.errTable)
                Return errDs
            End Try

            Dim dr As DataRow = errDs.Tables("Results").NewRow()
            dr("result") = res.ToString()
            errDs.Tables("Results").Rows.Add(dr)
            errDs.Merge(mErr.errTable)
            Return errDs
        End Function

        ''' <summary>
        ''' Returns the system database's base license and version as a one-row MISYSTEM table with
        ''' two string columns.
        ''' </summary>
        Private Function GetSysInfo() As DataSet
            Dim errDs As New DataSet

            Dim systemTb As DataTable = New DataTable("MISYSTEM")
            Dim dc As DataColumn
            Dim result As String = ""

            dc = New DataColumn("baseLicense", result.GetType)
            systemTb.Columns.Add(dc)
            dc = New DataColumn("sbmVersion", result.GetType)
            systemTb.Columns.Add(dc)
            errDs.Tables.Add(systemTb)

            Try
                Dim strSql As String = "SELECT * FROM MISYSTEM"
                ' A Nothing table or a missing first row raises inside the Try. The failure is
                ' logged and the returned MISYSTEM table stays empty.
                Dim rawTb As DataTable = Me("MISBMM64", Nothing, "").ExecuteQuery(gReturnType.DataTable, strSql, CommandType.Text, "MISYSTEM", Nothing, False, 5, 360, Nothing, Nothing, Nothing)
                Dim dr As DataRow = errDs.Tables("MISYSTEM").NewRow()
                dr("baseLicense") = rawTb.Rows(0).Item("baseLicense")
                dr("sbmVersion") = rawTb.Rows(0).Item("sbmVersion")
                errDs.Tables("MISYSTEM").Rows.Add(dr)
            Catch ex As Exception
                mErr.InsertErrRow(1, "MISrcDbManager", "GetSysInfo",
                    String.Format("db: {0}", "MISBMM64"),
                    "", 0, ex.Message)
            End Try

            errDs.Merge(mErr.errTable)
            Return errDs
        End Function

    End Class
End Namespace
