' Handles the admin operations that reach outside the databases: alerts from the licence server,
' New York Fed exchange rates written into a company's MICCD, the query-licence serial numbers
' kept in the system database's MISFQLICENSES, the state of the MIPushAlertService Windows
' service, and the stored hardware key. Each method returning a DataSet merges mErr.errTable into
' it, so errors logged along the way travel with the results. CheckForceExpire and ResetTimestamp
' share the system database's spDate in MIOPTN, and DeleteAllLicenses empties the licence table of
' each database MIOPTN lists. SimpleEncrypt prepares the text sent to the licence server, whose
' address WebPageExists checks before any call.
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports IxviLor.Globals
Imports IxviLor.Packaging
Imports System.Net
Imports System.Web.Services
Imports System.ServiceProcess
Imports System.Security.Cryptography
Imports ZenveNor.Client
Imports IxviLor.Globals.Miso
Imports IxviLor.Global.GlobalUtilities
Imports IxviLor.Utilities
Imports ns = IxviLor.Globals.NumberFormatHelper   ' helper to apply ToString using Numeric mask. ex: lTmp = ns.ToString(100*nTotalCost, "F2")


Namespace IxviLor.Server
Partial Public Class MISrcDbManager

#Region "Declare"

#End Region

#Region "Get IxviLor Alerts"

  ''' <summary>
  ''' Sends the system's base licence and the session's org, joined by a pipe and encrypted, to the
  ''' licence server's CheckForAlerts and returns the DataSet it answers with.
  ''' </summary>
  Private Function GetIxviLorAlert() As DataSet
    Dim rtnTable As New DataSet

    ' An unreachable registration URL ends the call with a logged error before any database read.
    If WebPageExists(SBMRegServiceUrl) = False Then
      Me.mErr.InsertErrRow(1, "MISrcDbManager", "GetIxviLorAlert", String.Format("db: {0}", "MISBMM64"), "IxviLor License Server not found!", 0, Nothing)
      rtnTable.Merge(mErr.errTable)
      Return rtnTable
    End If

    ' Need version to check against license server to get alerts
    Dim strs As String = "SELECT baseLicense FROM MISYSTEM"
    Dim baseLicense As Object = Me.db("MISBMM64", Nothing, "").ExecuteQuery(IxviLor.Globals.GReturnType.Scalar, strs, CommandType.Text, "MISYSTEM", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing)
    ' A missing base licence is logged under the RawTableRead label as MISYSTEM not found.
    If baseLicense Is Nothing Then
      Me.mErr.InsertErrRow(1, "MISrcDbManager", "RawTableRead", String.Format("db: {0}", "MISBMM64"), String.Format("Table {0} not found!", "MISYSTEM"), 0, Nothing)
      rtnTable.Merge(mErr.errTable)
      Return rtnTable
    End If

    Dim baseLicenseStr As String = baseLicense.ToString()
    Dim orgId As String = DirectCast(IxviLor.Globals.MISession.getCurrentSession, IxviLor.Globals.MISession).sOrgId.Trim
    Dim secret As String = String.Concat(baseLicenseStr, "|", orgId)
    ' SimpleEncrypt already URL-encodes its output, so the text is URL-encoded a second time here.
    Dim licenseInfo As String = HttpUtility.UrlEncode(Me.SimpleEncrypt(secret))

    Dim sbmMUService As New localhost.SBMRegistration()
    sbmMUService.Url = SBMRegServiceUrl
    sbmMUService.Timeout = 5000 ' 5 second timeout

    Try
      ' On success the server's DataSet replaces the empty one, and the errors are merged into it
      ' below.
      rtnTable = sbmMUService.CheckForAlerts(licenseInfo)

    Catch ex As Exception
      Me.mErr.InsertErrRow(1, "MISrcDbManager", "GetIxviLorAlert", String.Concat("db: ", Me.mDbConn.mConfig.dbName), "", 0, ex.Message)
      rtnTable.Merge(mErr.errTable)
      Return rtnTable
    End Try

    rtnTable.Merge(mErr.errTable)
    Return rtnTable
  End Function

#Region "SBMPushAlerts"

  ''' <summary>
  ''' Reports the service's state as one row in a table named after the service: Running, Not
  ''' Running, or Not Installed when reading the controller throws, as it does when no such service
  ''' exists.
  ''' </summary>
  Private Function PushAlertServiceStatus() As DataSet
    'SC00003391 - create MIPushAlertService

    Dim serviceName As String = "MIPushAlertService"
    Dim ds As New DataSet()
    Dim dt As New DataTable(serviceName)
    Dim col As DataColumn
    col = New DataColumn("status", "".GetType)
    dt.Columns.Add(col)
    ds.Tables.Add(dt)
    Dim status As String
    Try
      Dim sc As New ServiceController(serviceName)
      If sc Is Nothing Then
        status = "Not Installed"
      Else
        If sc.Status = ServiceControllerStatus.Running Then
          status = "Running"
        Else
          status = "Not Running"
        End If

      End If
    Catch ex As Exception
      status = "Not Installed"
    End Try
    Dim row As DataRow = dt.NewRow
    row("status") = status
    dt.Rows.Add(row)
    ds.Merge(Me.mErr.errTable)
    Return ds

  End Function

#End Region

#End Region

#Region "Get Update of Fed Rates"

  ''' <summary>
  ''' param is the orgId alone, which updates every currency in that org's MICCD, or orgId|ids with
  ''' comma-separated currency ids, such as "ORG1|EUR,BRL". The UpdatedCCD table returned lists each
  ''' id with its rate, 0 when none was found.
  ''' </summary>
  Private Function GetFedCurrencyRates(ByVal param As String) As DataSet

    ' Fed API:  https://www.newyorkfed.org/markets/domestic-market-operations/monetary-policy-implementation/foreign-exchange/fxwebservice
    '   Monthly Volume in Foreign Exchange Markets: http://www.bis.org/statistics/qfxturncurren.htm

    Dim rtnTable As New DataSet
    Dim paramStrings As String() = param.Split("|")
    Dim orgId As String = paramStrings(0)
    Dim curIds() As String

    If paramStrings.Length = 1 Then
      ' Does not have currencies to update, so get all the currencies from the MICCD table:
      Dim sqlString As String = "SELECT curId FROM MICCD"
      Dim dtCurrencies As DataTable
      dtCurrencies = CType(Me.db(orgId, Nothing, "").ExecuteQuery(IxviLor.Globals.GReturnType.Table, sqlString, CommandType.Text, "MICCD", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing), DataTable)
      ' ReDim to Count - 1 gives an empty array when MICCD has no rows, so no rate is fetched.
      ReDim curIds(dtCurrencies.Rows.Count - 1)
      For idx As Int32 = 0 To dtCurrencies.Rows.Count - 1
        Dim row As DataRow = dtCurrencies.Rows(idx)
        curIds(idx) = CStr(row("curId"))
      Next idx
    Else
      ' Get specified curIds:
      curIds = paramStrings(1).Split(",")
    End If

    Dim rstTable As New DataTable("UpdatedCCD")
    Dim stringValue As String = ""
    Dim doubleValue As Double = 0.0
    rstTable.Columns.Add(New DataColumn("curId", stringValue.GetType))
    rstTable.Columns.Add(New DataColumn("rate", doubleValue.GetType))

    Dim nyfedService As org.newyorkfed.www1.FXWSService = New org.newyorkfed.www1.FXWSService()
    nyfedService.Timeout = 5000 ' 5 second timeout
    Dim stmts As New List(Of String)

    ' Updates are only queued inside the loop and run as one batch after it; an exception
    ' anywhere, a failed fetch or parse included, skips the batch so no rate is written, while
    ' rows already added to UpdatedCCD are still returned.
    Try
      For Each curId As String In curIds
        ' Request the latest noon rate as some currencies may not have been published many rates:
        Dim ratesAsXml As String = nyfedService.getLatestNoonRate(curId)
        Dim rate As Double = 0

        Dim document As New System.Xml.XmlDocument
        document.LoadXml(ratesAsXml)

        ' Get the DataSet node:
        Dim node As System.Xml.XmlNode = document.DocumentElement.ChildNodes(1)
        If node.Name = "frbny:DataSet" Then
          node = node.ChildNodes(0)     ' There is only one series
          ' Get "Series" node, or return blank rate:
          If node.Name = "frbny:Series" Then
            For Each child As System.Xml.XmlNode In node.ChildNodes
              If child.Name = "frbny:Obs" Then
                For Each obsValueNode As System.Xml.XmlNode In child.ChildNodes
                  If obsValueNode.Name = "frbny:OBS_VALUE" Then
                    ' Rates given with the from CURID as the base.  So BRL has a rate of 5.xx meaning 1 BRL is worth 5.xx MISBMM USD.
                    ' From the CCD, the rate is USD per CURID (without specifying how or where to convert stuff)
                    ' So we need to reverse the rate for most currencies, with the 4 exceptions AUD, EUR, NZD and GBP since those have USD as the base.
                    If (curId = "AUD" OrElse curId = "EUR" OrElse curId = "NZD" OrElse curId = "GBP") Then
                      ' Parsed with the invariant culture so a dot decimal is read the same on any
                      ' server locale. Example: 1.1 for EUR is stored as 1.1, while 5.0 for BRL is
                      ' stored as 1/5.0 = 0.2.
                      rate = Double.Parse(obsValueNode.InnerText, System.Globalization.CultureInfo.InvariantCulture)
                    Else
                      rate = 1 / Double.Parse(obsValueNode.InnerText, System.Globalization.CultureInfo.InvariantCulture)
                    End If

                  End If
                Next
              End If
            Next
          End If
        End If

        ' Only a positive rate is written, formatted with the invariant culture so the SQL literal
        ' has a dot decimal point.
        If rate > 0 Then
          stmts.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture, "UPDATE MICCD SET rate = {0} WHERE curId = '{1}'; ", rate, curId.Replace("'", "''")))
        End If

        Dim row As DataRow = rstTable.NewRow
        row("curId") = curId
        row("rate") = rate
        rstTable.Rows.Add(row)
      Next
      db(orgId, Nothing, "").ExecuteNonQuery(stmts, False, Nothing, 360, True, True, True)
    Catch ex As Exception
      Me.mErr.InsertErrRow(1, "MISrcDbManager", "GetFedCurrencyRates", String.Format("db: {0}", orgId), "", 0, ex.Message)
    End Try

    rtnTable.Merge(rstTable)
    rtnTable.Merge(mErr.errTable)

    Return rtnTable
  End Function

#End Region

#Region " SFQ License and HWKey Management "
  ''' <summary>
  ''' Return a list of SFQ users with serial numbers
  ''' 40784 Timekeeper list user data to pass to IxviLor and retrieve serial number
  ''' </summary>
  ''' <param name="param"></param>
  ''' <returns></returns>
  ''' <remarks> 
  '''  MISBMM64 db MISFQLICENSES serial number list
  ''' </remarks>
  Private Function GetSFQLicenses(ByVal param As String) As DataSet
    ' param is filter, or filter|1|orgId to also reconcile that org; the filter is a WHERE clause,
    ' and an empty one returns every row.
    Dim vals() As String = param.Split("|")
    Dim filter As String = vals(0)
    
    Dim rtnTable As New DataSet
    Dim sfqTable As DataTable
    Dim syncOrgs As Boolean = False
    Dim orgId As String = Nothing

    ' Reconciling needs exactly three items with the middle one equal to "1".
    If vals.Length = 3 AndAlso vals(1) = "1" Then
      syncOrgs = True
      'get orgId
      orgId = vals(2)
    End If
    Dim sql As String = "SELECT * FROM MISFQLICENSES"
    If filter.Length > 0 Then sql &= " WHERE " & filter
    sfqTable = CType(Me.db("MISBMM64", Nothing, "").ExecuteQuery(IxviLor.Globals.GReturnType.Table, sql, CommandType.Text, "MISFQLICENSES", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing), DataTable)

    If sfqTable Is Nothing Then
      Dim errLocation As String = String.Format("db: {0}", "MISBMM64")
      Me.mErr.InsertErrRow(1, "MISrcDbManager", "GetSFQLicenses", errLocation, "IxviLor Query Licenses not found!", 0, Nothing)
    Else
      rtnTable.Merge(sfqTable)
    End If


    ' sync orgs from MISFQLICENSES to corresponding MIUSER SFQSerialNum
    If syncOrgs Then
      'get sfq licenses for this org
      Dim sfqOrgTable As DataTable = CType(Me.db("MISBMM64", Nothing, "").ExecuteQuery(IxviLor.Globals.GReturnType.Table,
                                                                        String.Format("SELECT userId, SFQSerialNum FROM MISFQLICENSES WHERE orgId = '{0}'", orgId.Replace("'", "''")),
                                                                        CommandType.Text, "MISFQLICENSES", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing), DataTable)
      ' get SFQ licenses from MIUSER
      Dim sfqUserTable As DataTable = CType(Me.db(orgId, Nothing, "").ExecuteQuery(IxviLor.Globals.GReturnType.Table, "SELECT userId, SFQSerialNum FROM MIUSER WHERE SFQSerialNum IS NOT NULL",
                                                                      CommandType.Text, "MISFQLICENSES", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing), DataTable)
      ' Reconciling runs only when the org has at least one MISFQLICENSES row. Users whose MIUSER
      ' serial appears on no licence row of the org go to orgLicenses; users with a licence row
      ' but no MIUSER serial go to userLicenses.
      If sfqOrgTable.Rows.Count > 0 Then
        Dim syncSFQ As New SfqSerialNumSync() With {.orgId = orgId}
        syncSFQ.orgLicenses = New List(Of String)
        syncSFQ.userLicenses = New List(Of String)
        Dim orgSnHash As New Dictionary(Of String, String)
        Dim userSnHash As New Dictionary(Of String, String)
        'reconcile UserIds with Missing Serial Numbers
        For Each row As DataRow In sfqOrgTable.Rows
          ' Rows with a null userId or serial are skipped; Dictionary.Add throws on a repeated
          ' userId, which ends the call with that exception.
          If Not IsDBNull(row(0)) And Not IsDBNull(row(1)) Then
            orgSnHash.Add(CStr(row(0)), CType(row(1), String))
          End If
        Next
        For Each row As DataRow In sfqUserTable.Rows
          If Not IsDBNull(row(0)) And Not IsDBNull(row(1)) Then
            userSnHash.Add(CStr(row(0)), CType(row(1), String))
          End If
        Next
        'check that the license exists
        For Each pair As KeyValuePair(Of String, String) In userSnHash
          ' Matched by serial value alone, so a serial held under another userId in MISFQLICENSES
          ' still counts as present.
          If Not orgSnHash.ContainsValue(pair.Value) Then
            syncSFQ.orgLicenses.Add(pair.Key)
          End If
        Next

        For Each pair As KeyValuePair(Of String, String) In orgSnHash
          ' Matched by userId only; a different serial for the same user is not picked up here.
          If Not userSnHash.ContainsKey(pair.Key) Then
            syncSFQ.userLicenses.Add(pair.Key)
          End If
        Next

        'generate update statements
        syncSFQ.statements = New List(Of String)
        ' statements is filled by the handler for each userId, executed on the org's database,
        ' then cleared before the user list fills it for the system database.
        syncSFQ.orgLicenses.ForEach(AddressOf syncSFQ.AddOrgStatements)
        Me.db(syncSFQ.orgId, Nothing, "").ExecuteNonQuery(syncSFQ.statements, False, Nothing, 360, True, True, True)
        syncSFQ.statements.Clear()
        syncSFQ.userLicenses.ForEach(AddressOf syncSFQ.AddUserStatements)
        Me.db("MISBMM64", Nothing, "").ExecuteNonQuery(syncSFQ.statements, False, Nothing, 360, True, True, True)

      End If
    End If
    rtnTable.Merge(mErr.errTable)
    Return rtnTable
  End Function

  ''' <summary>
  ''' Add the serial number to the MISFQLICENSES to match the sfq registered user
  ''' After validation.
  ''' </summary>
  ''' <param name="param"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function UpdateSFQLicense(ByVal param As String) As DataSet
    ' param is serial|orgId|userId; the serial is encrypted with PWEncrypt before the match, so
    ' MISFQLICENSES is searched by the encrypted value, and a missing or blank userId stores NULL
    ' as the row's user.
    Dim rtnTable As New DataSet
    Dim vals() As String = param.Split("|")
    If vals.Length < 2 Then
      Return rtnTable
    End If
    Dim sfqSerialNum As String = EncDec.PWEncrypt(vals(0), Nothing)
    Dim orgId As String = vals(1)
    Dim userId As String = Nothing
    If vals.Length > 2 AndAlso vals(2).Trim.Length > 0 Then userId = vals(2)
    Dim sqlUpdate As String = "UPDATE MISFQLICENSES Set userId = @userId WHERE SFQSerialNum = @SFQSerialNum AND orgId = @orgId"
    Dim sqlParams(2) As SqlParameter
    ' Build SqlParameter object
    sqlParams(0) = New SqlParameter("@SFQSerialNum", SqlDbType.NVarChar, 128)
    sqlParams(0).Value = sfqSerialNum
    sqlParams(1) = New SqlParameter("@orgId", SqlDbType.NVarChar, 12)
    sqlParams(1).Value = orgId
    sqlParams(2) = New SqlParameter("@userId", SqlDbType.NVarChar, 8)
    If userId Is Nothing Then
      sqlParams(2).Value = DBNull.Value
    Else
      sqlParams(2).Value = userId
    End If
    ' Not inside a Try, so a failure of the update reaches the caller rather than mErr.
    Me.db("MISBMM64", Nothing, "").ExecuteNonQuery(sqlUpdate, CommandType.Text, sqlParams, 360, True, True, True)
    rtnTable.Merge(mErr.errTable)
    Return rtnTable
  End Function

  '' _________________________________________________________
  Enum CheckForceExpireResult As Integer
    notExpired = 0
    aboutToExpire = 1
    expired = 2
  End Enum

  ''' <summary>
  ''' Reads the system database's spDate. Unset, it is set to today and the result is notExpired;
  ''' more than 30 days old is expired; more than 21 days old is aboutToExpire only when MILICENSE
  ''' holds rows for the system org; a failure inside the Try counts as expired. Example: spDate 25
  ''' days ago with such rows gives aboutToExpire.
  ''' </summary>
  Private Function CheckForceExpire() As CheckForceExpireResult
    Dim strs As String = String.Format("SELECT spDate FROM MIOPTN WHERE orgId = '{0}'", "MISBMM64")
    Dim dt As DataTable = CType(db("MISBMM64", Nothing, "").ExecuteQuery(GReturnType.Table, strs, CommandType.Text, "MIOPTN", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing), DataTable)

    ' Set spDate if not set.
    If IsDBNull(dt.Rows(0)("spDate")) Then
      ResetTimestamp()
      Return CheckForceExpireResult.notExpired
    End If

    Try
      Dim spDate As DateTime = Convert.ToDateTime(dt.Rows(0)("spDate"))

      ' Expire License after 30 days
      If (DateTime.Today.AddDays(-30) > spDate) Then
        Return CheckForceExpireResult.expired
      End If

      If (DateTime.Today.AddDays(-21) > spDate) Then
        strs = String.Format("SELECT 'numRows'=COUNT(*) FROM MILICENSE WHERE orgId = '{0}'", "MISBMM64")
        dt = CType(db("MISBMM64", Nothing, "").ExecuteQuery(GReturnType.Table, strs, CommandType.Text, "MILICENSE", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing), DataTable)
        If dt.Rows(0)("numRows") > 0 Then
          Return CheckForceExpireResult.aboutToExpire
        Else
          Return CheckForceExpireResult.notExpired
        End If
      End If
      Return CheckForceExpireResult.notExpired
    Catch ex As Exception
      Return CheckForceExpireResult.expired
    End Try
  End Function

  ''' <summary>
  ''' Empties MILICENSE in each database whose orgId is listed in the system database's MIOPTN; a
  ''' failure on one database is ignored and the next is tried.
  ''' </summary>
  Private Sub DeleteAllLicenses()
    Dim strs As String = "SELECT orgId FROM MIOPTN"
    Dim dt As DataTable = CType(db("MISBMM64", Nothing, "").ExecuteQuery(GReturnType.Table, strs, CommandType.Text, "MIOPTN", Nothing, False, 5.0, 360, Nothing, Nothing, Nothing), DataTable)
    If dt IsNot Nothing Then
      For Each dr As DataRow In dt.Rows
        Dim cid As String = CType(dr("orgId"), String)
        Try
          Dim sql As String = "DELETE MILICENSE"
          Me.db(cid, Nothing, "").ExecuteNonQuery(sql, CommandType.Text, Nothing, 360, True, True, True)
        Catch ex As Exception
        End Try
      Next
    End If
  End Sub

  ''' <summary>
  ''' spDate is written as yyyyMMdd text on the system org's MIOPTN row, and CheckForceExpire counts
  ''' its days from it.
  ''' </summary>
  Private Sub ResetTimestamp()
    'Set timestamp to today.
    Dim strUpdate As String = String.Format("UPDATE MIOPTN SET spDate = '{0}' WHERE orgId = '{1}'",
                                            DateTime.Today.ToString("yyyyMMdd"), "MISBMM64")
    Me.db("MISBMM64", Nothing, "").ExecuteNonQuery(strUpdate, CommandType.Text, Nothing, 360, True, True, True)
  End Sub
  '' _________________________________________________________________

  ''' <summary>
  ''' Return mac address for existing hardware key or new address if one is not set.
  ''' </summary>
  ''' <returns>Current hardware key</returns>
  Private Function GetHardwareKey(activation As Boolean, Optional serNum As String = Nothing) As String
    ' GetMacAddress receives the stored mi_hwkey and the optional serial number; a Nothing result
    ' makes this method return Nothing.
    Dim hardwareKey As String = IxviLor.Globals.MIGlobalUtils.GetMacAddress(IxviLor.Globals.MISettings.GetValue(IxviLor.Globals.MISettings.SettingName.mi_hwkey, Nothing), serNum)
    ' Activation stores the key found and returns it; otherwise the key is returned only when none
    ' is stored yet or it equals the stored one, so a different key gives Nothing.
    If hardwareKey IsNot Nothing Then
      ' ok to set hardware Key?
      If activation Then
        IxviLor.Globals.MISettings.SetValue(IxviLor.Globals.MISettings.SettingName.mi_hwkey, hardwareKey)
        Return hardwareKey
      ElseIf String.IsNullOrWhiteSpace(IxviLor.Globals.MISettings.GetValue(IxviLor.Globals.MISettings.SettingName.mi_hwkey, Nothing)) OrElse
          hardwareKey = IxviLor.Globals.MISettings.GetValue(IxviLor.Globals.MISettings.SettingName.mi_hwkey, Nothing) Then
        Return hardwareKey
      End If
    End If
    Return Nothing
  End Function
#End Region

#Region "Simple Encryption Method"
  ''' <summary>
  ''' Rijndael encryption whose key bytes come from the current UTC date and whose IV bytes come
  ''' from a base64 value fetched through ZenveNorClient; the cipher bytes are URL-encoded. Because
  ''' the key follows the UTC date, the same text encrypts differently on another UTC day.
  ''' </summary>
  Private Function SimpleEncrypt(plainText As String) As String
    ' Modified from http://en.wikipedia.org/wiki/RijndaelManaged
    Dim Key (0 To 31) As Byte
    Dim Vector (0 To 15) As Byte
    Dim key2 As Object = ZenveNorClient.GetValue(ZenveNorClient.ReqKey.EnDe_SBM, Nothing)
    key2 = Text.Encoding.UTF8.GetString(Convert.FromBase64String(CStr(key2)))

    ' Create Key/Vector
    Dim sDaily As String = DateTime.Now.ToUniversalTime.ToString("yyyyMMdd")
    ' The 8-character date written twice gives 16 ASCII bytes, the number the copy loop takes.
    sDaily = sDaily & sDaily
    Dim KeyTemp() As Byte = New Byte(sDaily.Length - 1) {}
    Dim VectorTemp() As Byte = New Byte(key2.Length - 1) {}
    Dim conv As New System.Text.ASCIIEncoding()
    Dim iBegin As Int32 = 0
    conv.GetBytes(sDaily, iBegin, sDaily.Length, KeyTemp, iBegin)
    ' The decoded value must yield at least 16 ASCII bytes, since the copy loop reads 16 from
    ' VectorTemp.
    conv.GetBytes(key2, iBegin, key2.Length, VectorTemp, iBegin)

    For iBegin = 0 To 15
      Key(iBegin) = KeyTemp(iBegin)
      Vector(iBegin) = VectorTemp(iBegin)
    Next iBegin
    Dim inputBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(plainText)
    Using rijndael As New RijndaelManaged()
      Using encryptor As ICryptoTransform = rijndael.CreateEncryptor(Key, Vector)
        Using memStream As New MemoryStream()
          Using crypoStream As New CryptoStream(memStream, encryptor, CryptoStreamMode.Write)
            crypoStream.Write(inputBytes, 0, inputBytes.Length)
            crypoStream.FlushFinalBlock()
          End Using
          Return HttpUtility.UrlEncode(memStream.ToArray())
        End Using
      End Using
    End Using
  End Function

  ''' <summary>
  ''' Downloads the whole page at url; any exception, such as a failed connection or an HTTP error
  ''' status, gives False.
  ''' </summary>
  Private Shared Function WebPageExists(ByVal url As String) As Boolean
    Try
      Using client = New System.Net.WebClient()
        Using stream = client.OpenRead(url)
          Using sr = New StreamReader(stream)
            sr.ReadToEnd()
            client.Dispose()
          End Using
        End Using
        Return True
      End Using
    Catch expr As Exception
      Return False
    End Try
  End Function
#End Region

#Region "MIPUSHALERTSERVICE methods"
  ''' <summary>
  ''' Finds the service by exact name among the installed services and returns Nothing when it is
  ''' absent, so the start and stop methods can treat a missing service as no work.
  ''' </summary>
  Private Function GetPushAlertsService() As ServiceController
    Dim services() As ServiceController = ServiceController.GetServices
    For Each service As ServiceController In services
      If service.ServiceName IsNot Nothing AndAlso service.ServiceName = "MIPushAlertService" Then
        Return service
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' True only when a running service was stopped, after waiting until it reports Stopped; an
  ''' absent or idle service and any exception give False.
  ''' </summary>
  Private Function StopPushAlerts() As Boolean
    Try
      Dim service As ServiceController = GetPushAlertsService()
      If service Is Nothing Then Return False
      If service.Status = ServiceControllerStatus.Running Then
        service.Stop()
        service.WaitForStatus(ServiceControllerStatus.Stopped)
        Return True
      End If
      Return False
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Starts the service only from Stopped and waits until it reports Running; an absent service or
  ''' any exception is ignored.
  ''' </summary>
  Private Sub StartPushAlerts()
    Try
      Dim service As ServiceController = GetPushAlertsService()
      If service Is Nothing Then Return
      If service.Status = ServiceControllerStatus.Stopped Then
        service.Start()
        service.WaitForStatus(ServiceControllerStatus.Running)
      End If
    Catch ex As Exception
    End Try
  End Sub
#End Region


End Class

End Namespace
