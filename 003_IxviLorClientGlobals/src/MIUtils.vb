Imports System.Reflection
Imports System.Globalization
Imports System.Resources
Imports System.IO
Imports Microsoft.Win32
Imports System.Net
Imports System.Text.RegularExpressions
Imports Infragistics.Win.UltraWinMaskedEdit
Imports System.Configuration
Imports System.Collections.Specialized
Imports System.Text
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports ZenveNor.Client
Imports System.Drawing.Imaging
Imports IxviLor.DB
Imports IxviLor.TblDefManager
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class MIUtils

    Private Shared _apiHeartbeatTimer As System.Windows.Forms.Timer
    Private Shared _accountingIntegrationInactivityTimer As System.Windows.Forms.Timer

    Public Enum CheckForUpdateResult
        serverNotFound
        noUpdateNeeded
        updateAvailable
        updateCancel
    End Enum

    Public Shared Function GetSafeTempFileName(Optional ByRef attempt As Integer = 0) As String
        attempt += 1
        ' Create a random file name
        Dim myFileName As String = Path.GetRandomFileName()

        ' Combine current user's temp folder with random file name
        myFileName = Path.Combine(path1:=Path.GetTempPath(), path2:=myFileName)

        Try
            ' Try actually creating the file
            Using outStream As FileStream = New FileStream(myFileName, FileMode.CreateNew)
                ' OK fine, do nothing here
            End Using

            ' Succeeded
            Return myFileName
        Catch exx As Exception
            ' Failed
            If attempt < 10 Then
                Return GetSafeTempFileName(attempt)
            Else
                Throw New System.IO.IOException("Failed to create a temporary file!")
            End If
        End Try
    End Function

    <ThreadStatic()> _
    Public Shared memInfo As New ArrayList
    <ThreadStatic()> _
    Public Shared memMarker As Integer = 0
    <ThreadStatic()> _
    Public Shared ghMarker As Integer = 0
    <ThreadStatic()> _
    Public Shared lastMarkerName As String = Nothing
    <ThreadStatic()> _
    Public Shared markerCount As Integer = 0

    Public Shared Sub MemCheck(ByVal markerName As String, Optional ByVal forceGCBefore As Boolean = False)

        If MIGlobalUtils.RunningInDebugConfiguration AndAlso MISettings.GetValue(MISettings.SettingName.MemCheck, Nothing) = "1" Then
            '' Are we really looking to track memory?
            If forceGCBefore Then
                '' Force garbage collection to get the "real" memory requirements
                GC.Collect()
                '' Get the current memory off the heap
                Dim currentMemory As Integer = GC.GetTotalMemory(True)
                '' Get the current number of GDI handles
                Dim currentGHCount As Integer = Process.GetCurrentProcess.HandleCount

                '' Create a marker string
                Dim markerMsg As String = String.Format("{0}: {1}", markerName, currentMemory.ToString("N0"))
                If memMarker > 0 Then
                    '' Report the change from the last call
                    Dim memoryChange As Integer = currentMemory - memMarker
                    Dim ghChange As Integer = currentGHCount - ghMarker
                    markerMsg &= String.Format(" ({0}), {1} ({2})", memoryChange.ToString("N0"), _
                                               currentGHCount.ToString("N0"), ghChange.ToString("N0"))
                End If
                '' Save the current Memory
                memMarker = currentMemory
                '' Save the current GH count
                ghMarker = currentGHCount
                '' Add the string to our collection
                memInfo.Add(markerMsg)

                If lastMarkerName Is Nothing OrElse lastMarkerName <> markerName Then
                    lastMarkerName = markerName
                    markerCount = 0
                Else
                    '' Are we doing the same part of the code over and over?
                    If lastMarkerName IsNot Nothing AndAlso lastMarkerName = markerName Then
                        markerCount += 1
                        If markerCount >= 3 Then
                            '' Report what is going on
                            markerCount = 0
                            markerMsg = ""
                            For ix As Integer = 3 To 0 Step -1
                                markerMsg &= memInfo(memInfo.Count - 1 - ix) & vbCrLf
                            Next
                            MessageBox.Show(markerMsg)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Public Shared Function GetInstalledACEVersion() As String
        Dim officeVersion As String = Nothing

        ' Check if ACE 16 is installed
        Dim ACE16 As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\Microsoft.ACE.OLEDB.16.0")
        If ACE16 IsNot Nothing Then
            officeVersion = "16.0"
            ACE16.Dispose()
        Else
            Dim ACE12 As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\Microsoft.ACE.OLEDB.12.0")
            If ACE12 IsNot Nothing Then
                officeVersion = "12.0"
                ACE12.Dispose()
            Else
                officeVersion = Nothing
            End If
        End If

        Return officeVersion
    End Function

    Private Shared _timeoutTimerIsBeingReset As Boolean = False

    Public Shared Sub ResetTimeoutTimer(Optional ByVal session As MISession = Nothing)

        If Not _timeoutTimerIsBeingReset Then
            _timeoutTimerIsBeingReset = True
            Try

                '' Create a Timeout Timer if one does not exist
                If TimeoutTimer Is Nothing Then
                    SetupTimeoutTimer(session)
                End If

                TimeoutTimer.Stop()
                TimeoutTimer.Start()
            Finally
                _timeoutTimerIsBeingReset = False
            End Try
        End If

    End Sub

    ''' <summary>
    ''' This,timer reliably lets us know how much time is left until a timeout should be
    ''' triggered.  
    ''' </summary>
    ''' <remarks></remarks>
    <ThreadStatic()> _
    Public Shared TimeoutTimer As System.Windows.Forms.Timer = Nothing
    ''' <summary>
    ''' This method expects a session, to automate it's detection please review other 
    ''' functions that use getCurrentSession and attempt to adopt. 
    ''' </summary>
    ''' <param name="session"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetupTimeoutTimer(Optional ByVal session As MISession = Nothing)
        If (TimeoutTimer IsNot Nothing) Then
            TimeoutTimer.Stop()
            TimeoutTimer.Dispose()
        End If
        TimeoutTimer = New System.Windows.Forms.Timer
        Dim actualSession As MISession = session
        If (actualSession Is Nothing) Then
            actualSession = MISession.getCurrentSession
        End If
        Dim sessTo As Integer = Math.Min(actualSession.SessionTimeout, 35000)
        TimeoutTimer.Interval = sessTo * 60 * 1000 ' Convert Minutes into Milliseconds
        AddHandler TimeoutTimer.Tick, AddressOf TimeoutHandler
    End Sub

    Public Shared Sub StartTimeoutTimer()
        If TimeoutTimer IsNot Nothing Then
            TimeoutTimer.Start()
        End If
    End Sub

    Private Shared Sub TimeoutHandler(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        TimeoutTimer.Stop()
        TimeoutTimer.Dispose()
        TimeoutTimer = Nothing
        Toolkit.EventPublisher.Publisher.RaiseAppTimeout()
    End Sub

    Public Shared Sub SetupAPIHeartbeatTimer(Optional intervalSeconds As Double = 45)
        If (_apiHeartbeatTimer IsNot Nothing) Then
            _apiHeartbeatTimer.Stop()
            _apiHeartbeatTimer.Dispose()
        End If

        _apiHeartbeatTimer = New System.Windows.Forms.Timer With {
            .Interval = TimeSpan.FromSeconds(intervalSeconds).TotalMilliseconds
        }

        AddHandler _apiHeartbeatTimer.Tick, AddressOf APIHeartbeatHandler
    End Sub

    Public Shared Sub StartAPIHeartbeatTimer()
        If _apiHeartbeatTimer IsNot Nothing Then
            _apiHeartbeatTimer.Start()
        End If
    End Sub

    Public Shared Sub StopAPIHeartbeatTimer()
        If _apiHeartbeatTimer IsNot Nothing Then
            _apiHeartbeatTimer.Stop()
        End If
    End Sub

    Private Shared Sub APIHeartbeatHandler(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        CallAPI("/Heartbeat", timeoutSeconds:=1, checkEXTLicense:=True)
    End Sub

    Public Shared Sub SetupAccountingIntegrationInactivityTimer(Optional intervalSeconds As Double = 30)
        If (_accountingIntegrationInactivityTimer IsNot Nothing) Then
            _accountingIntegrationInactivityTimer.Stop()
            _accountingIntegrationInactivityTimer.Dispose()
            RemoveHandler _accountingIntegrationInactivityTimer.Tick, AddressOf AccountingIntegrationInactivityHandler
        End If

        _accountingIntegrationInactivityTimer = New System.Windows.Forms.Timer With {
            .Interval = TimeSpan.FromSeconds(intervalSeconds).TotalMilliseconds
        }

        AddHandler _accountingIntegrationInactivityTimer.Tick, AddressOf AccountingIntegrationInactivityHandler
    End Sub

    Public Shared Sub StartAccountingIntegrationInactivityTimer()

        '' If there is a timer attached, then start it.
        If Not (_accountingIntegrationInactivityTimer Is Nothing) Then
            _accountingIntegrationInactivityTimer.Start()
        End If

    End Sub

    Public Shared Sub StopAccountingIntegrationInactivityTimer()

        '' If there is a timer attached, then stop it.
        If Not (_accountingIntegrationInactivityTimer Is Nothing) Then
            _accountingIntegrationInactivityTimer.Stop()
        End If

    End Sub

    Public Shared Sub ResetAccountingIntegrationInactivityTimer()
        StopAccountingIntegrationInactivityTimer()
        StartAccountingIntegrationInactivityTimer()
    End Sub

    Private Shared Sub AccountingIntegrationInactivityHandler(ByVal myObject As Object, ByVal myEventArgs As EventArgs)

        ' Stop the timer to avoid another event. Just to make sure.
        StopAccountingIntegrationInactivityTimer()

        ' Raise event to do something when inactivity is detected.
        Toolkit.EventPublisher.Publisher.RaiseAccountingIntegrationTimeout()
    End Sub

    Public Shared Function CallAPI(ByVal apiExtension As String, Optional ByVal payload As Object = Nothing, _
                                   Optional timeoutSeconds As Integer = 60, Optional identifyAsWebApp As Boolean = False, _
                                   Optional checkEXTLicense As Boolean = True) As WebResponseMessage

        If checkEXTLicense Then
            If Not MIPermissions.CheckLicense(MIPermissions.Permissions.EXTLicense) Then
                Return Nothing
            End If
        End If

        If Not MIPermissions.CheckLicense(MIPermissions.Permissions.WebServiceCalls) Then
            Return Nothing
        End If

        Dim session As MISession = MISession.getCurrentSession
        Dim headers As New NameValueCollection
        headers.Add("Authorization", GetSessionToken(String.Format("{0}-{1}-{2}", session.sOrgId, session.sUserId, session.ClientMAC)))
        If identifyAsWebApp Then
            headers.Add("MM-EXT-APP", Boolean.TrueString)
        End If

        Dim content As String = Nothing
        Dim contentType As String = Nothing

        If payload IsNot Nothing Then
            content = JsonConvert.SerializeObject(payload)
            contentType = "application/json"
        End If

        Return PostHTTPRequest(GetEXTBaseUrl("api") + apiExtension, headers, content, contentType, timeoutSeconds)

    End Function

    Public Shared Function PostHTTPRequest(ByVal url As String, Optional ByVal headers As NameValueCollection = Nothing, _
                                   Optional ByVal content As String = Nothing, Optional ByVal contentType As String = Nothing, _
                                   Optional requestTimeoutSeconds As Integer = 60) As WebResponseMessage

        Dim errorResponseContent As String

        Try

            If Not IsValidUrl(url) Then
                Return Nothing
            End If

            '' Ensure TLS 1.2 connection
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim request As HttpWebRequest = WebRequest.Create(url)
            request.Method = "POST"

            If headers IsNot Nothing Then
                request.Headers.Add(headers)
            End If

            request.ContentType = contentType
            request.Timeout = TimeSpan.FromSeconds(requestTimeoutSeconds).TotalMilliseconds ' 60 Sec is the default

            If content IsNot Nothing Then
                Dim bytes = New UTF8Encoding(False).GetBytes(content)
                request.ContentLength = bytes.Length
                request.AllowAutoRedirect = True

                Using stream = request.GetRequestStream()
                    stream.Write(bytes, 0, bytes.Length)
                End Using
            Else
                request.ContentLength = 0
            End If

            Using response = request.GetResponse()
                Using reader As StreamReader = New StreamReader(response.GetResponseStream())
                    errorResponseContent = reader.ReadToEnd()
                End Using
            End Using

        Catch we As WebException When we.Response IsNot Nothing
            Using errorResponse As HttpWebResponse = we.Response
                If errorResponse.StatusCode = HttpStatusCode.Unauthorized Then
                    Return New WebResponseMessage() With {.Status = errorResponse.StatusCode.ToString(), .Message = we.Message}
                Else
                    Using data As Stream = errorResponse.GetResponseStream()
                        Using reader = New StreamReader(data)
                            errorResponseContent = reader.ReadToEnd()
                            If Not TryParseJson(errorResponseContent) Then
                                If errorResponse.StatusCode = HttpStatusCode.NotFound Then
                                    Return New WebResponseMessage() With {.Status = errorResponse.StatusCode.ToString(), .Message = we.Message}
                                Else
                                    Return New WebResponseMessage() With {.Status = "Failure", .Message = we.Message}
                                End If
                            End If
                        End Using
                    End Using
                End If
            End Using
        Catch wex As WebException
            Return New WebResponseMessage() With {.Status = wex.Status, .Message = wex.Message}
        Catch ex As Exception
            Return New WebResponseMessage() With {.Status = "Failure", .Message = ex.Message}
        End Try

        Return JsonConvert.DeserializeObject(Of WebResponseMessage)(errorResponseContent)
    End Function

    Public Shared Function TryParseJson(ByVal json As String, Optional ByRef jObject As JObject = Nothing) As Boolean
        Try
            jObject = Newtonsoft.Json.Linq.JObject.Parse(json)
            Return True
        Catch ex As Exception
            jObject = Nothing
            Return False
        End Try
    End Function

    Public Shared Function GetServerBasePath() As String
        Dim sBaseURL As String = MISession.getCurrentSession.serverURL
        If sBaseURL = "[LOCAL]" Then
            Return Application.StartupPath & "\"
        Else
            Return sBaseURL.Substring(0, sBaseURL.LastIndexOf("/") + 1)
        End If
    End Function

    ''' <summary>
    ''' Return the EXT base URL
    ''' </summary>
    ''' <param name="extension"> extension </param>
    ''' <returns> EXT Base URL. </returns>
    Public Shared Function GetEXTBaseUrl(Optional ByVal extension As String = "index.html") As String

        ' EXT path
        Dim extPrefix As String = String.Concat("/IxviLorManufacturingEXT/", extension)

        ' Try for config included URL first
        Try
            Dim readAppSettings As New AppSettingsReader()
            Dim customUrl As String = CType(readAppSettings.GetValue("EXTBaseUrl", GetType(String)), String)

            ' If we got something, then use it.
            If Not String.IsNullOrWhiteSpace(customUrl) Then
                Return customUrl & extPrefix
            End If
        Catch ex As Exception
        End Try

        Dim serverBaseUrl As String
        Dim session As IxviLor.Globals.MISession = IxviLor.Globals.MISession.getCurrentSession

        If session.serverURL = "[LOCAL]" OrElse session.IsAzureServer Then

            ' When debugging, assume ports
            serverBaseUrl = "http://localhost" & extPrefix

        Else

            Dim serverUri As Uri = New Uri(session.serverURL)
            serverBaseUrl = serverUri.GetLeftPart(UriPartial.Authority) & extPrefix

        End If

        Return serverBaseUrl
    End Function

    Public Shared Function GetEXTChartURL(ByVal dashboardAlertID As String) As String
        Dim session As IxviLor.Globals.MISession = IxviLor.Globals.MISession.getCurrentSession

        Return String.Format("{0}?dashboardAlertID={1}&company={2}&userID={3}", GetEXTBaseUrl("index.html"),
                             dashboardAlertID, session.sOrgId, session.sUserId)
    End Function

    ''' <summary>
    ''' Returns True if url has configured EXT strings.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function IsAnEXTURL(ByVal url As String) As Boolean
        If (url Is Nothing) Then
            Return False
        Else
            Return New List(Of String) From {"/IxviLorManufacturingEXT/index.html",
                                             "/localhost:8100"
            }.Any(Function(extPartialUrl) (url.IndexOf(extPartialUrl, StringComparison.CurrentCultureIgnoreCase) >= 0))
        End If

    End Function

    Public Shared Function IsImageFile(filePath As String) As Boolean
        Dim ImageCodecs() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders
        Dim fileExtension As String = "*" & Path.GetExtension(filePath)

        Return ImageCodecs.Any(Function(codec)
                                   Return codec.FilenameExtension.Split(New Char() {";"c}).Contains(fileExtension, StringComparer.InvariantCultureIgnoreCase)
                               End Function)
    End Function

    Public Shared Function IsOfficeFile(filePath As String) As Boolean
        Dim officeExts As New List(Of String)
        officeExts.Add(".pdf")
        officeExts.Add(".doc")
        officeExts.Add(".docx")
        officeExts.Add(".xls")
        officeExts.Add(".xlsx")
        officeExts.Add(".ppt")
        officeExts.Add(".pptx")

        Dim fileExtension As String = Path.GetExtension(filePath)
        Return officeExts.Contains(fileExtension, StringComparer.InvariantCultureIgnoreCase)
    End Function

    Public Shared Function FileTypeCanBeDisplayedInWebBrowser(filePath As String) As Boolean
        Dim reqList As New List(Of String)
        reqList.Add(".jpg")
        reqList.Add(".jpeg")
        reqList.Add(".png")
        reqList.Add(".gif")
        reqList.Add(".tif")
        reqList.Add(".htm")
        reqList.Add(".html")
        reqList.Add(".txt")

        Dim fileExtension As String = Path.GetExtension(filePath)
        Return reqList.Contains(fileExtension, StringComparer.InvariantCultureIgnoreCase)
    End Function

    Public Shared Sub OpenUrl(url As String)
        Try
            url = url?.Trim()
            If String.IsNullOrWhiteSpace(url) Then
                Throw New ArgumentNullException(Nothing, "Please provide a value.")
            Else
                Dim mailToRegExp As New Regex("mailto:([^\?]*)")

                If Not mailToRegExp.IsMatch(url?.ToLower()) Then
                    IsValidUrl(url)
                ElseIf url.Equals("mailto:", StringComparison.OrdinalIgnoreCase) Then
                    Throw New ArgumentNullException(Nothing, "Please provide email address.")
                End If
            End If

            Using p As New Process
                p.StartInfo.FileName = "explorer"
                p.StartInfo.Arguments = url
                Process.Start(url)
            End Using

        Catch ex As Exception
            Dim msg As String = String.Format("Unable to open. {0} {1} {2}", url, Environment.NewLine, ex.Message)
            MsgBox(msg, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Shared Sub OpenUrl(url As String, Optional isHandled As Boolean = True)
        Try
            url = url?.Trim()
            If String.IsNullOrWhiteSpace(url) Then
                Throw New ArgumentNullException(Nothing, "Please provide a value.")
            Else
                Dim mailToRegExp As New Regex("mailto:([^\?]*)")

                If Not mailToRegExp.IsMatch(url?.ToLower()) Then
                    IsValidUrl(url)
                ElseIf url.Equals("mailto:", StringComparison.OrdinalIgnoreCase) Then
                    Throw New ArgumentNullException(Nothing, "Please provide email address.")
                End If
            End If

            Using p As New Process
                p.StartInfo.FileName = "explorer"
                p.StartInfo.Arguments = url
                Process.Start(url)
            End Using

        Catch ex As Exception
            If isHandled Then
                Dim msg As String = String.Format("Unable to open. {0} {1} {2}", url, Environment.NewLine, ex.Message)
                MsgBox(msg, MsgBoxStyle.Exclamation)
            Else
                Throw
            End If
        End Try
    End Sub

    Public Shared Function IsValidUrl(ByRef url As String) As Boolean
        If String.IsNullOrWhiteSpace(url) Then
            Throw New ArgumentNullException(Nothing, "Please provide a URL.")

        Else
            Dim startUrlRegExp As New Regex("^https?://")
            Dim parsedUri As Uri = Nothing

            If System.Uri.TryCreate(url, UriKind.RelativeOrAbsolute, parsedUri) Then
                If parsedUri.IsAbsoluteUri Then
                    If String.IsNullOrWhiteSpace(parsedUri.Scheme) Then
                        url = "http://" & url
                    ElseIf Not startUrlRegExp.IsMatch(url?.ToLower()) Then
                        Throw New System.UriFormatException("Please provide a valid URL.")
                    End If
                ElseIf Not startUrlRegExp.IsMatch(url?.ToLower()) Then
                    url = "http://" & url
                End If
            End If

            If Not Uri.IsWellFormedUriString(url, UriKind.Absolute) Then
                Throw New UriFormatException("Please provide a valid URL.")

            Else
                Dim urlRegExp As String = "[(http(s)?):\/\/(www\.)?a-zA-Z0-9@:%._\+~#=]{2,256}\.?[a-z]{2,6}\b([-a-zA-Z0-9@:%_\+.~#?&//=]*)"

                If Not Regex.IsMatch(url?.ToLower(), urlRegExp) Then
                    Throw New UriFormatException("Please provide a valid URL.")
                Else
                    Return True
                End If
            End If
        End If
    End Function

    Public Shared Function OpenFile(filePath As String) As Process
        Return OpenFile(filePath, Nothing, Nothing, True)
    End Function

    Public Shared Function OpenFile(filePath As String, Optional args As String = Nothing,
            Optional extToValidate As String = Nothing, Optional isHandleEx As Boolean = True) As Process

        Return OpenFile(filePath, args, extToValidate, isHandleEx, True, Nothing)
    End Function

    Public Shared Function OpenFile(psInfo As ProcessStartInfo, Optional isHandleEx As Boolean = True,
            Optional isDispose As Boolean = True) As Process

        Return OpenFile(Nothing, Nothing, Nothing, isHandleEx, isDispose, psInfo)
    End Function

    Private Shared Function OpenFile(Optional filePath As String = Nothing, Optional args As String = Nothing,
            Optional extToValidate As String = Nothing, Optional isHandleEx As Boolean = True,
            Optional isDispose As Boolean = True, Optional psInfo As ProcessStartInfo = Nothing) As Process

        Dim isProcessInfoOnly As Boolean = (String.IsNullOrWhiteSpace(filePath) And (psInfo IsNot Nothing))
        Dim p As New Process
        Try
            If isProcessInfoOnly Then
                p.StartInfo = psInfo
            ElseIf IsValidFile(filePath, extToValidate) Then
                p.StartInfo.FileName = filePath
                p.StartInfo.Arguments = args
            End If

            p.Start()
        Catch ex As Exception
            If isHandleEx Then
                Dim msg As String = String.Format("Unable to open file. {0} {1} {2}", filePath, Environment.NewLine, ex.Message)
                MsgBox(msg, MsgBoxStyle.Exclamation)
            Else
                Throw
            End If

            Return p

        Finally
            If isDispose Then
                p?.Close()
                p?.Dispose()
            End If
        End Try

        Return p
    End Function

    Public Shared Sub OpenDir(filePath As String, Optional isHandleEx As Boolean = True)
        Dim p As New Process
        Try
            If (IsValidDir(filePath)) Then
                p.StartInfo.FileName = filePath
            End If

            p.Start()
        Catch ex As Exception
            If isHandleEx Then
                Dim msg As String = String.Format("Unable to open directory. {0} {1} {2}", filePath, Environment.NewLine, ex.Message)
                MsgBox(msg, MsgBoxStyle.Exclamation)
            Else
                Throw
            End If

        Finally
            p?.Close()
            p?.Dispose()
        End Try
    End Sub

    Public Shared Function OpenDoc(filePath As String)
        Dim isSuccess As Boolean = False

        Try
            OpenFile(filePath, Nothing, Nothing, False)
            isSuccess = True
        Catch ex As Exception
        End Try

        If Not isSuccess Then
            Try
                OpenDir(filePath, False)
                isSuccess = True
            Catch ex As Exception
            End Try
        End If

        If Not isSuccess Then
            Try
                OpenUrl(filePath, False)
                isSuccess = True
            Catch ex As Exception
            End Try
        End If

        If Not isSuccess Then
            Dim msg As String = String.Format("Unable to open : {0} {1}", filePath, Environment.NewLine)
            MsgBox(msg, MsgBoxStyle.Exclamation)
        End If

        Return isSuccess
    End Function

    Public Shared Function IsValidFile(filePath As String, Optional ext As String = Nothing, Optional checkFileExist As Boolean = True) As Boolean
        filePath = filePath?.Replace("""", "")  ' remove any quotes around path

        If String.IsNullOrWhiteSpace(filePath) Then
            Throw New ArgumentNullException(Nothing, "Please provide a valid file path.")

        ElseIf Not String.IsNullOrWhiteSpace(ext) Then
            ext = ext.Replace(".", "").Trim
            If Not Regex.IsMatch(filePath, "([\\.]{1,2})([^/:\*\?<>\|]+\.\w{2,6})|([A-Za-z]:\\[^/:\*\?<>\|]+\.\w{2,6})|(\\{2}[^/:\*\?<>\|]+\.\w{2,6})") AndAlso Not (Path.DirectorySeparatorChar = "/"c AndAlso Path.IsPathRooted(filePath)) OrElse
               Not Regex.IsMatch(filePath, "\.(?:" + ext + ")$", RegexOptions.IgnoreCase) Then
                Throw New FormatException()
            End If

        ElseIf Not Regex.IsMatch(filePath, "([\\.]{1,2})([^/:\*\?<>\|]+\.\w{2,6})|([A-Za-z]:\\[^/:\*\?<>\|]+\.\w{2,6})|(\\{2}[^/:\*\?<>\|]+\.\w{2,6})") AndAlso Not (Path.DirectorySeparatorChar = "/"c AndAlso Path.IsPathRooted(filePath)) Then
            Throw New FormatException()
        End If

        If checkFileExist Then
            If Not File.Exists(filePath) Then
                Throw New FileNotFoundException()
            End If
        End If

        Return True
    End Function

    Public Shared Function IsValidDir(dirPath As String, Optional checkDirExist As Boolean = True) As Boolean
        If String.IsNullOrWhiteSpace(dirPath) Then
            Throw New ArgumentNullException(Nothing, "Please provide a valid directory path.")

        ElseIf Not Regex.IsMatch(dirPath, "([A-Za-z]:\\[^/:\*;\/\:\?<>\|]+)|(\\{2}[^/:\*;\/\:\?<>\|]+)") Then
            Throw New FormatException()

        Else
            If checkDirExist Then
                If Not Directory.Exists(dirPath) Then
                    Throw New DirectoryNotFoundException()
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Return a Single user friendly error message.
    ''' </summary>
    ''' <param name="drError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFriendlyErrorText(ByVal drError As DataRow) As String
        Dim sMsg As String
        '' Pick up the correct Culture info
        Dim sCultureSuffix As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Dim rm As New ResourceManager("IxviLor.ClientGlobals.Res" & sCultureSuffix, Assembly.GetExecutingAssembly)
        sMsg = ""
        Dim sText As String
        Select Case drError.Item("ERRCODE")
            Case gSrcCompErrors.unauthorizedUser
                sMsg = rm.GetString("IxviLorLogin.UnAuthUser")
            Case gSrcCompErrors.blankUsername
                sMsg = rm.GetString("IxviLorLogin.blankUser")
            Case gSrcCompErrors.passwordError
                sMsg = rm.GetString("IxviLorLogin.PasswordErr")
            Case gSrcCompErrors.noConnection
                sMsg = String.Concat(Date.Now.ToShortTimeString, " ", rm.GetString("IxviLorLogin.NoConnect"))
            Case gSrcCompErrors.dbError
                sMsg = rm.GetString("IxviLorLogin.dbError")
            Case gSrcCompErrors.noHardKey
                sMsg = rm.GetString("IxviLorLogin.noHardwareKey")
            Case gSrcCompErrors.userLoggedIn, gSrcCompErrors.userLoggedInOtherPc
                sMsg = rm.GetString("IxviLorLogin.UserAlreadyLoggedIn")
            Case gSrcCompErrors.inactiveUser
                sMsg = rm.GetString("IxviLorLogin.InactiveUser")
            Case gSrcCompErrors.otherUserLogged
                sMsg = rm.GetString("IxviLorLogin.otherUserLoggedIn")
            Case gSrcCompErrors.timeOut
                sMsg = Date.Now.ToShortTimeString & " " & rm.GetString("loginReset")
            Case gSrcCompErrors.noDatabase
                sMsg = rm.GetString("IxviLorLogin.NoDatabase")
                '' See if we are able to extract a database name from the error message
                If Not IsDBNull(drError("ERRMSG")) Then
                    Dim beginStr As String = "MISYSer753: "
                    Dim endStr As String = " :MISYSer753"
                    sText = CType(drError("ERRMSG"), String)
                    Dim dbNameOffs As Integer = sText.IndexOf(beginStr)
                    If dbNameOffs >= 0 Then sText = sText.Substring(dbNameOffs + beginStr.Length)
                    Dim endOffs As Integer = sText.IndexOf(endStr)
                    If endOffs > 0 Then sText = sText.Substring(0, endOffs)
                    If sText.Length > 0 Then
                        sMsg &= vbCrLf & sText
                    End If
                End If
            Case gSrcCompErrors.webServiceException
                sMsg = rm.GetString("IxviLorLogin.webServiceException")
                If Not IsDBNull(drError("EXCEPTION_MSG")) Then
                    sText = CType(drError("EXCEPTION_MSG"), String)
                    If sText.Length > 0 Then
                        sMsg &= vbCrLf & sText
                    End If
                End If
            Case gSrcCompErrors.wrongDBVersion
                ''   <data name="IxviLorLogin.BadVersion" xml:space="preserve">
                ''        <value>Error: Database version (%1) is wrong. The program is expecting database version (%2).</value>
                ''    </data>
                Dim asErrHold(1) As String
                If Not IsDBNull(drError("EXCEPTION_MSG")) Then
                    asErrHold(0) = VERSIONS.LevelVersion(drError("EXCEPTION_MSG")).ToString
                Else
                    asErrHold(0) = "?"
                End If
                asErrHold(1) = VERSIONS.GetCurrentMigrationDBVersion.ToString
                sMsg = MessageReplace(rm, "IxviLorLogin.BadVersion", asErrHold)
            Case gSrcCompErrors.invalidDB
                sMsg = rm.GetString("MIShowErrors.invalidDB")
            Case gSrcCompErrors.invalidLicense
                sText = CType(drError.Item("ERRMSG"), String)
                If sText.Length > 0 Then
                    sMsg = MIPermissions.GetLicenseError(sText)
                Else
                    sMsg = rm.GetString("IxviLorLogin.InvalidProdLicense")
                End If
            Case Else
                If Not IsDBNull(drError("EXCEPTION_MSG")) Then
                    sText = CType(drError("EXCEPTION_MSG"), String)
                    If sText.Length > 0 Then
                        If Not IsDBNull(drError("ERRMSG")) AndAlso CType(drError("ERRMSG"), String).Length > 0 Then sMsg &= rm.GetString("MIShowErrors.exception") & vbCrLf
                        sMsg &= sText
                    End If
                End If
                If Not IsDBNull(drError("ERRMSG")) AndAlso CType(drError("ERRMSG"), String).Length > 0 Then
                    If sMsg.Length > 0 Then sMsg &= vbCrLf & vbCrLf & rm.GetString("MIShowErrors.message") & vbCrLf
                    If Not IsDBNull(drError("FRIENDLY_KEY")) AndAlso
                       CType(drError("FRIENDLY_KEY"), String).Length > 0 Then
                        sMsg &= CType(drError("FRIENDLY_KEY"), String) & ": "
                    ElseIf Not IsDBNull(drError("FRIENDLY_NAME")) AndAlso
                       CType(drError("FRIENDLY_NAME"), String).Length > 0 Then
                        sMsg &= CType(drError("FRIENDLY_NAME"), String) & ": "
                    End If
                    sMsg &= CType(drError("ERRMSG"), String)
                End If
        End Select

        Return sMsg
    End Function
    ''' <summary>
    '''   Format a single item in the decimal precision option variable
    ''' </summary>
    ''' <param name="decimalPrecision">
    ''' The option value for the decimal field whose length is being determined.
    ''' </param>
    ''' <param name="formatStr">
    ''' The .net numeric format string is placed here. This variable can be passed
    ''' directly to VB.net Format and String.Format functions.
    ''' </param>
    ''' <param name="maskStr">
    ''' An Input masking string is returned here.
    ''' </param>
    ''' <param name="moneyField">
    ''' This should be treated like a money field
    ''' </param>
    ''' <param name="culture">
    ''' The format codes and placement are derived from this culture.
    ''' Defaults to the application default (usually the current culture).
    ''' </param>
    ''' <param name="decimals">
    ''' If it is appropriate to know the number of decimal places, 
    ''' this number is returned here.
    ''' </param>
    ''' <remarks>
    ''' This creates the format string, mask string, decimal places and magnitude
    ''' for the decimal field. Other functions are provided to make usage simpler.
    '''  Format String: This can be used by string.Format and (string) Format functions.
    '''    Example: Format(lNumericalValue, gDecimalFieldFormat(fldValue))
    '''  Input Mask:  This is used to setup the input mask in an Infragistics
    '''               Ultra Masked Edit control.
    '''    Example: CType(txtCheckAmt.Editors(EDITFLD.FORMATTED), 
    '''                   Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit).InputMask =
    '''                  MIDBBaseClass.MIUtils.FieldDispFormat(sFld, 1) 
    ''' </remarks>
    Public Shared Sub GetNumericFormats(ByVal decimalPrecision As String,
                                        ByRef formatStr As String,
                                        ByRef maskStr As String,
                                        ByRef moneyField As Boolean,
                                        Optional ByRef culture As CultureInfo = Nothing,
                                        Optional ByRef decimals As Integer = 0)

        Dim noHideMoney As Boolean = False
        Dim moneyPrefix As String = "-"

        '' First look for the dollar sign
        If decimalPrecision.Length > 0 AndAlso decimalPrecision(0) = gMoney Then
            decimalPrecision = decimalPrecision.Substring(1)
            noHideMoney = True
        End If

        '' Look for the + sign
        If decimalPrecision.Length > 0 AndAlso decimalPrecision(0) = "+" Then
            decimalPrecision = decimalPrecision.Substring(1)
            moneyPrefix = ""
        End If
        If Not moneyField Then moneyField = decimalPrecision = "mdec" Or decimalPrecision = "tdec"
        Dim canSeeCosts As Boolean = False

        If noHideMoney Then
            canSeeCosts = True
        Else
            '' Remember to check the permissions
            Dim sess As MISession = MISession.getCurrentSession
            If Not sess Is Nothing AndAlso Not sess.PermList Is Nothing Then
                canSeeCosts = sess.PermList(MIPermissions.Permissions.AccessCosts)
            End If
        End If

        '' When needed set the placeholder value for zero to a dash
        Dim zeroStr As String = "0"
        Dim digitStr As String = "#"

        If decimalPrecision.Length = 0 Then
            decimals = 0
        ElseIf Char.IsDigit(decimalPrecision(0)) Then
            decimals = Integer.Parse(decimalPrecision)
        Else
            decimals = MIConfigManager.Options(decimalPrecision)
        End If

        '' Money has a special handling
        Dim DollarSign As String = "$"
        Dim ThousandsSeparator As String = ","
        Dim DecimalSeparator As String = "."

        If culture Is Nothing Then
            If moneyField AndAlso MIConfigManager.HomeCCD IsNot Nothing Then
                ' Money has a special handling for currency
                DollarSign = MIConfigManager.HomeCCD("symbol")
            ElseIf moneyField Then
                DollarSign = My.Application.Culture.NumberFormat.CurrencySymbol
            End If
        Else
            DollarSign = culture.NumberFormat.CurrencySymbol
            If moneyField Then
                decimals = culture.NumberFormat.CurrencyDecimalDigits
            End If
        End If

        If moneyField AndAlso Not canSeeCosts Then
            ' Remove all formatting (make it work like HideTotals would work
            zeroStr = "*"
            digitStr = "*"
            ThousandsSeparator = ""
            DecimalSeparator = ""
        End If

        '' The number of digits (not including decimal places)
        Dim Digits As Integer = 10
        Dim ctrSep As Integer = 1
        formatStr = zeroStr
        Dim ix As Integer
        maskStr = moneyPrefix & "n"
        For ix = 1 To Digits
            '' Add the Digit Holder
            ctrSep += 1
            formatStr = digitStr & formatStr
            maskStr = maskStr & "n"

            If (ctrSep = 3) And (ix < Digits) Then
                ctrSep = 0
                formatStr = ThousandsSeparator & formatStr
            End If
        Next

        '' Put the decimal separator in
        If decimals > 0 Then
            formatStr = formatStr & DecimalSeparator
            maskStr = maskStr & DecimalSeparator

            For ix = 1 To decimals
                formatStr = formatStr & zeroStr
                maskStr = maskStr & "n"
            Next
        End If

        Dim moneyPosn As Integer = 1
        '' Put the money fields in there
        If moneyField Then
            If moneyPosn = 0 Then
                'now add a space to the left of the $
                formatStr = DollarSign & " " & formatStr
                maskStr = gLangStartMarker & gMoney & " " & maskStr
            ElseIf moneyPosn = 1 Then
                ' Money Goes on the left
                formatStr = DollarSign & formatStr
                maskStr = gLangStartMarker & gMoney & maskStr
            ElseIf moneyPosn = 2 Then
                ' A Space and then the dollar sign goes on the right
                formatStr &= " " & DollarSign
                maskStr &= " " & gLangStartMarker & gMoney
            ElseIf moneyPosn = 3 Then
                ' The Dollar Sign goes on the right with no space
                formatStr &= DollarSign
                maskStr &= gLangStartMarker & gMoney

            End If
        End If
    End Sub

    Public Shared Function FormatValue(ByVal decimalPrecision As String, ByVal value As Object) As String
        Dim formatStr As String
        Dim maskStr As String
        Dim moneyField As Boolean = False
        GetNumericFormats(decimalPrecision, formatStr, maskStr, moneyField)
        Return Format(value, formatStr)
    End Function

    Public Shared Function FormatString(ByVal mask As String, ByVal inputStr As String) As String
        Dim tUME As New UltraMaskedEdit
        tUME.DisplayMode = MaskMode.IncludeLiterals
        tUME.InputMask = mask
        tUME.Value = inputStr
        FormatString = tUME.Text
        tUME.Dispose()
    End Function

    ''' <summary>
    ''' From common code
    ''' Return the correct message with %n replaced with the strings provided.
    ''' </summary>
    ''' <param name="rm">Messages are looked up in this resource.</param>
    ''' <param name="sMsg">Message to be looked up and field substitution made (e.g. Message.1')</param>
    ''' <param name="sFldArr">Strings replace %1 .. %n</param>
    ''' <returns>Expanded string</returns>
    ''' <remarks></remarks>
    Public Shared Function MessageReplace(ByVal rm As System.Resources.ResourceManager, ByVal sMsg As String, ByVal sFldArr() As String) As String
        MessageReplace = rm.GetString(sMsg) ' get the main part of it
        Dim fld As String
        Dim fldNum As Integer = 1
        For Each fld In sFldArr
            MessageReplace = Replace(MessageReplace, "%" & fldNum, fld)
            fldNum += 1
        Next

    End Function
    ''' <summary>
    ''' The same, with the strings for %1 .. %n given one by one (as 006 calls it).
    ''' </summary>
    Public Shared Function MessageReplace(ByVal rm As System.Resources.ResourceManager, ByVal sMsg As String, ByVal sFld1 As String, ByVal ParamArray sFldRest() As String) As String
        Return MessageReplace(rm, sMsg, New String() {sFld1}.Concat(sFldRest).ToArray())
    End Function
    ''' <summary>
    ''' Running Designer Mode within visual studio can cause some Enterprise Library
    '''  functions to fail (e.g. Configuration Manager). For this reason it is useful
    ''' to know when the client is running inside an IDE.
    ''' </summary>
    ''' <returns>True when running in Design mode</returns>
    ''' <remarks>Using this will extend startup time a bit.</remarks>
    Public Shared Function RunningInDesignMode() As Boolean
        RunningInDesignMode = Application.ExecutablePath.ToLower.Contains("devenv.exe")
    End Function

    Public Shared Function GetTruncatedVersion(version As String, parts As Integer) As String
        If version IsNot Nothing AndAlso version.Contains(".") Then
            Dim _v As String() = version.Split(New Char() {"."c}, System.StringSplitOptions.RemoveEmptyEntries)
            If _v.Length >= parts Then
                Return String.Join(".", _v.Take(parts))
            Else
                Return version
            End If
        End If

        Return Nothing
    End Function

    Public Shared Function GetNETFrameworkVersion() As Version
        Const subkey As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"

        Using ndpKey As RegistryKey = Registry.LocalMachine.OpenSubKey(subkey)
            If Not IsNothing(ndpKey) Then
                Dim build As Integer = CInt(ndpKey.GetValue("Release", 0))
                If (build >= 528040) Then
                    Return New Version(4, 8, 0)
                ElseIf (build >= 461808) Then
                    Return New Version(4, 7, 2)
                ElseIf (build >= 461308) Then
                    Return New Version(4, 7, 1)
                ElseIf (build >= 460798) Then
                    Return New Version(4, 7, 0)
                ElseIf (build >= 394802) Then
                    Return New Version(4, 6, 2)
                ElseIf (build >= 394254) Then
                    Return New Version(4, 6, 1)
                ElseIf (build >= 393295) Then
                    Return New Version(4, 6, 0)
                ElseIf (build >= 379893) Then
                    Return New Version(4, 5, 2)
                ElseIf (build >= 378675) Then
                    Return New Version(4, 5, 1)
                ElseIf (build >= 378389) Then
                    Return New Version(4, 5, 0)
                Else
                    ' This code should never execute. A non-null ndpKey should 
                    ' imply that the .NET Framework is at least 1.0.
                    Return New Version(1, 0, 0)
                End If
            Else
                Return New Version(1, 0, 0)
            End If
        End Using
    End Function

    ''' <summary>
    ''' Request Help from IxviLor using the Space support ticket system
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub RequestIxviLorHelp()
        MIUtils.OpenUrl("http://www.vendor.example/helpdesk/index.php?a=add&" _
                         & ConstructStandardURLQueryParams())
    End Sub
    ''' <summary>
    ''' Create and format the standard parameters for certain URLs
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' This assumes that the URL has a prefix then a question mark.
    ''' The first parameter is formatted as the appropriate id + Equals sign.
    ''' No addition parameters can end in a number 20 or higher. This could be a problem
    ''' year in the future when the program version number goes to 6.x
    ''' </remarks>
    Private Shared Function ConstructStandardURLQueryParams() As String
        '' Prepopulate the form with user information if the program option is set
        Dim oDRCoInfo As System.Data.DataRow = MIConfigManager.Options
        Dim sProdLevel As String = ""
        If MIPermissions.CheckLicense(MIPermissions.Permissions.PriorityHelp) Then
            '' This is premium User
            sProdLevel = "Priority"
        ElseIf MIPermissions.CheckLicense(MIPermissions.Permissions.StandardHelp) Then
            sProdLevel = "Standard"
        ElseIf MIPermissions.CheckLicense(MIPermissions.Permissions.PeerHelp) Then
            sProdLevel = "Peer"
        End If
        Dim sParams As String = ""
        '' Construct the support ticket to IxviLor if a cancel did not occur.
        ''   f0=RTS (Request Technical Support)
        ''   f1 = Licence Number
        ''   f2 = Company ID
        ''   f3 = Company Name
        ''   f4 = Address 1
        ''   f5 = Address 2
        ''   f6 = Address 3
        ''   f7 = Address 4
        ''   f8 = City
        ''   f9 = State
        ''   f10= Zip
        ''   f11= Country
        ''   f12= Phone
        ''   f13= Fax
        ''   f14= WWW
        ''   f15= InfoCenter URL 
        ''   f16= Email address
        ''   f17= Contact Name
        ''   f18= Contact email address
        ''   f19= Home Currency
        ''   f20= IxviLor Program Version
        ''   f21= Support Level

        sParams &= "F0=RTS"
        If oDRCoInfo Is Nothing Then
            '' These parameters are used to be able to get information to be populated
            '' in the support ticket (may not go public)

            sParams &= "&F1=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_LicenseCode, Nothing))
            sParams &= "&F2=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_OrgID, Nothing))
            sParams &= "&F3=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_Company, Nothing))
            sParams &= "&F4=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_Address1, Nothing))
            sParams &= "&F5=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_Address2, Nothing))
            sParams &= "&F6=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_Address3, Nothing))
            sParams &= "&F7=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_Address4, Nothing))
            sParams &= "&F8=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_City, Nothing))
            sParams &= "&F9=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_State, Nothing))
            sParams &= "&F10=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_Zip, Nothing))
            sParams &= "&F11=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_Country, Nothing))
            sParams &= "&F12=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_Phone, Nothing))
            sParams &= "&F13=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_Fax, Nothing))
            sParams &= "&F14=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_CompanyURL, Nothing))
            sParams &= "&F15=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_InfoCenterURL, Nothing))
            sParams &= "&F16=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_CompanyEmail, Nothing))
            sParams &= "&F17=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_Contact, Nothing))
            sParams &= "&F18=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_ContactEmail, Nothing))
            sParams &= "&F19=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_HomeCur, Nothing))
            sParams &= "&F20=" & System.Web.HttpUtility.UrlEncode("6.4.7.5")
            sParams &= "&F21=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_supportType, Nothing))
        Else
            sParams &= "&F1=" & System.Web.HttpUtility.UrlEncode(MISettings.GetValue(MISettings.SettingName.CompanyInfo_LicenseCode, Nothing))
            sParams &= "&F2=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("orgId"))
            sParams &= "&F3=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("coName"))
            sParams &= "&F4=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("adr1"))
            sParams &= "&F5=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("adr2"))
            sParams &= "&F6=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("adr3"))
            sParams &= "&F7=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("adr4"))
            sParams &= "&F8=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("city"))
            sParams &= "&F9=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("state"))
            sParams &= "&F10=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("zip"))
            sParams &= "&F11=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("country"))
            sParams &= "&F12=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("phone"))
            sParams &= "&F13=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("fax"))
            sParams &= "&F14=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("companyURL"))
            sParams &= "&F15=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("infoCenterURL"))
            sParams &= "&F16=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("email"))
            sParams &= "&F17=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("contactName"))
            sParams &= "&F18=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("contactEmail"))
            sParams &= "&F19=" & System.Web.HttpUtility.UrlEncode(oDRCoInfo.Item("homeCur"))
            sParams &= "&F20=" & System.Web.HttpUtility.UrlEncode("6.4.7.5")
            sParams &= "&F21=" & sProdLevel
        End If
        Return sParams
    End Function
    ''' <summary>
    ''' Update MISettings with respect to the client information
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub UpdateRegDBInfo()
        Dim sProdLevel As String = ""
        If MIPermissions.CheckLicense(MIPermissions.Permissions.PriorityHelp) Then
            '' This is premium User
            sProdLevel = "Priority"
        ElseIf MIPermissions.CheckLicense(MIPermissions.Permissions.StandardHelp) Then
            sProdLevel = "Standard"
        ElseIf MIPermissions.CheckLicense(MIPermissions.Permissions.PeerHelp) Then
            sProdLevel = "Peer"
        End If
        Dim oDRCoInfo As DataRow = MIConfigManager.Options
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_OrgID, CStr(oDRCoInfo.Item("orgId")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_Company, CStr(oDRCoInfo.Item("coName")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_Address1, CStr(oDRCoInfo.Item("adr1")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_Address2, CStr(oDRCoInfo.Item("adr2")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_Address3, CStr(oDRCoInfo.Item("adr3")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_Address4, CStr(oDRCoInfo.Item("adr4")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_City, CStr(oDRCoInfo.Item("city")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_State, CStr(oDRCoInfo.Item("state")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_Zip, CStr(oDRCoInfo.Item("zip")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_Country, CStr(oDRCoInfo.Item("country")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_Phone, CStr(oDRCoInfo.Item("phone")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_Fax, CStr(oDRCoInfo.Item("fax")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_Contact, CStr(oDRCoInfo.Item("contactName")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_ContactEmail, CStr(oDRCoInfo.Item("contactEmail")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_CompanyURL, CStr(oDRCoInfo.Item("companyURL")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_InfoCenterURL, CStr(oDRCoInfo.Item("infoCenterURL")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_CompanyEmail, CStr(oDRCoInfo.Item("email")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_HomeCur, CStr(oDRCoInfo.Item("homeCur")))
        MISettings.SetValue(MISettings.SettingName.CompanyInfo_supportType, sProdLevel)
    End Sub

    ''' <summary>
    ''' Check for the existence of a Web Page
    ''' </summary>
    ''' <param name="url"></param>
    ''' <returns><c>true</c> if the url exists <c>false</c> if it does not or some other error occurs</returns>
    ''' <remarks></remarks>
    Public Shared Function WebPageExists(ByVal url As String) As Boolean
        Try
            Using webClient As New WebClient()
                Using stream As Stream = webClient.OpenRead(url)
                    Using reader As StreamReader = New StreamReader(stream)
                        Dim data As String = reader.ReadToEnd()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Shared Function GetIPv4Address(ByVal hostNameOrAddress As String) As String
        ' look up the specified host name or address
        Dim addresses As IPAddress() = Dns.GetHostAddresses(hostNameOrAddress)
        Dim address As IPAddress = addresses.FirstOrDefault(Function(ip) ip.AddressFamily = Sockets.AddressFamily.InterNetwork)

        If address Is Nothing Then
            Return Nothing
        End If

        Return address.ToString()
    End Function

    Public Shared Function GetDefaultWebServiceURL() As String
        Dim ServiceNamePrefix As String = If(MIGlobalUtils.RunningInDebugConfiguration,
                                 "mi",
                                 "sbm")

        Return String.Format("http://localhost/{0}{1}/miwebservice.asmx", ServiceNamePrefix, "webservice64")
    End Function

    ''' <summary>
    ''' Check for an IxviLor SBM update. If confirmUpdate and updateCancel are not used
    ''' the confirmUpdate is done.
    ''' </summary>
    ''' <param name="showNoUpdates">
    ''' <c>true</c> then any problems are reported to the user.
    ''' <c>false</c> reports are suppressed unless a new update is detected.
    ''' </param>
    Public Shared Function CheckSBMHostForUpdates(showNoUpdates As Boolean, Optional statusLine As Label = Nothing, Optional confirmUpdate As Boolean = False) As CheckForUpdateResult
        Dim thisAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim sCultureSuffix As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Dim rm As New ResourceManager("IxviLor.ClientGlobals.Res" & sCultureSuffix, thisAssembly)
        '' Tell the user
        Dim oldStatus As String = Nothing
        If statusLine IsNot Nothing Then oldStatus = statusLine.Text

        Dim url As String = UpdaterUtility.GetSBMHostRootVersionXMLUrl()
        If Not WebPageExists(url) Then
            If showNoUpdates Then MessageBox.Show(rm.GetString("MIUtils.updatePageNotFound"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return CheckForUpdateResult.serverNotFound
        End If
        If statusLine IsNot Nothing Then statusLine.Text = rm.GetString("MIUtils.statusCheckingSBMUpdates")

        Application.DoEvents()

        ' Retrieve this 
        Dim serverVersion As String = UpdaterUtility.GetVersion(url)

        If serverVersion Is Nothing Then
            Return CheckForUpdateResult.serverNotFound
        End If
        Dim serverCompareVersion As String = serverVersion
        Dim newMajorVersion As String = Nothing
        Dim currentVersion As String = "6.4.7.5"
        Dim sVersParts() As String = serverCompareVersion.Split(New String() {"."}, StringSplitOptions.None)
        Dim cVersParts() As String = currentVersion.Split(New String() {"."}, StringSplitOptions.None)
        Dim newVersion As String = Nothing

        If sVersParts.Length >= 3 AndAlso cVersParts.Length >= 3 Then
            Try
                serverCompareVersion = Format(CInt(sVersParts(0)), "00") & "." & Format(CInt(sVersParts(1)), "00")
                currentVersion = Format(CInt(cVersParts(0)), "00") & "." & Format(CInt(cVersParts(1)), "00")
            Catch exx As Exception

            End Try
        End If

        If serverCompareVersion > currentVersion Then
            newMajorVersion = serverVersion
        ElseIf serverCompareVersion < currentVersion Then
            If showNoUpdates Then
                MessageBox.Show(rm.GetString("MIUtils.SBMUpToDate"), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            If statusLine IsNot Nothing Then statusLine.Text = oldStatus
            Return CheckForUpdateResult.noUpdateNeeded
        End If

        If statusLine IsNot Nothing Then statusLine.Text = oldStatus
        Application.DoEvents()
        If Not newMajorVersion Is Nothing Then
            Dim sMsgArr(1) As String
            sMsgArr(0) = newMajorVersion
            sMsgArr(1) = "<a href=""http://www.vendor.example/support/documents/upgrade.php"">" &
                                                            "IxviLor Manufacturing Upgrade Information" & "</a>"
            Dim sMsg As String = MessageReplace(rm, "MIUtils.newMajorVersionAvailable", sMsgArr)
            Using oDlg As New MessageBoxWithLink("", sMsg)
                oDlg.ShowDialog()
            End Using
            Return CheckForUpdateResult.noUpdateNeeded
        End If
        '-------------------------------------------------------------------------------
        '---------- Reset for next check
        '-------------------------------------------------------------------------------
        url = UpdaterUtility.GetSBMHostPatchVersionXMLUrl()
        If Not WebPageExists(url) Then
            If showNoUpdates Then MessageBox.Show(rm.GetString("MIUtils.updatePageNotFound"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return CheckForUpdateResult.serverNotFound
        End If
        If statusLine IsNot Nothing Then statusLine.Text = rm.GetString("MIUtils.statusCheckingSBMUpdates")

        Application.DoEvents()

        newVersion = Nothing
        currentVersion = "6.4.7.5"
        ' Retrieve this 
        serverVersion = UpdaterUtility.GetVersion(url)

        If serverVersion Is Nothing Then
            Return CheckForUpdateResult.serverNotFound
        End If

        '------------------------------------------------------------
        '------- Added the Service Pack version handling
        '------------------------------------------------------------
        serverCompareVersion = serverVersion
        sVersParts = serverCompareVersion.Split(New String() {"."}, StringSplitOptions.None)
        cVersParts = currentVersion.Split(New String() {"."}, StringSplitOptions.None)

        If sVersParts.Length >= 4 AndAlso cVersParts.Length >= 4 Then
            Try
                serverCompareVersion = Format(CInt(sVersParts(0)), "00") & "." & Format(CInt(sVersParts(1)), "00") & "." &
                    Format(CInt(sVersParts(2)), "00") & "." & Format(CInt(sVersParts(3)), "00")
                currentVersion = Format(CInt(cVersParts(0)), "00") & "." & Format(CInt(cVersParts(1)), "00") & "." &
                    Format(CInt(cVersParts(2)), "00") & "." & Format(CInt(cVersParts(3)), "00")

            Catch exx As Exception

            End Try
        End If

        '------------------------------------------------------------
        '------- Revised the Comparison and version handling
        '------------------------------------------------------------
        If serverCompareVersion > currentVersion Then
            newVersion = serverVersion
        End If

        If statusLine IsNot Nothing Then statusLine.Text = oldStatus
        Application.DoEvents()

        If Not newVersion Is Nothing Then
            Dim sArrMsg(0) As String
            sArrMsg(0) = newVersion
            If confirmUpdate Then
                If MessageBox.Show(MessageReplace(rm, "MIUtils.confirmUpdate", sArrMsg), "IxviLor Update", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return CheckForUpdateResult.updateCancel
                End If
            Else
                MessageBox.Show(MessageReplace(rm, "MIUtils.newVersionAvailable", sArrMsg), "IxviLor Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Return CheckForUpdateResult.updateAvailable
        Else
            If newMajorVersion IsNot Nothing Then Return CheckForUpdateResult.noUpdateNeeded
            If showNoUpdates Then MessageBox.Show(rm.GetString("MIUtils.SBMUpToDate"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return CheckForUpdateResult.noUpdateNeeded
        End If

    End Function
    ''' <summary>
    ''' Strip spaces and other control character from a primary key. Also, impose the UPPER case on the key
    ''' Original Member in MIDBBaseClass IxviLor
    ''' </summary>
    ''' <param name="pkString"></param>
    ''' <param name="useSubstitute"></param>
    ''' <param name="allowColons"></param>
    ''' <param name="makeUpper"><c>true</c> implies primary key cleaning. False is require for description cleaning</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CleanPKString(ByVal pkString As String, Optional ByVal useSubstitute As Boolean = False,
                                         Optional ByVal allowColons As Boolean = False, Optional ByVal makeUpper As Boolean = True) As String
        Dim sTemp As String = pkString ' for convenience
        Dim sSubst As String = ""
        Dim chkStr As String
        If useSubstitute Then sSubst = "~"
        chkStr = "['%?:"
        '          IXVILORLit182 -- create options link [ ' % ? : ] 
        For Each chkChar As Char In chkStr
            '' Allow the colon in a password (should REALLY mean ANY control character)
            If Not (chkChar = ":" And allowColons) Then sTemp = sTemp.Trim.Replace(chkChar, sSubst)
        Next
        If makeUpper Then sTemp = sTemp.ToUpper
        Return sTemp
    End Function
    ''' <summary>
    ''' Removes spaces from a string
    ''' Original Member in MIDBBaseClass IxviLor
    ''' </summary>
    ''' <param name="inString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function StripSpaces(inString As String) As String
        ' spaces can exist anywhere in the inString
        Dim fSpacesExist As Boolean = True
        Dim iSp As Integer
        Do While fSpacesExist
            iSp = inString.IndexOf(" ")
            fSpacesExist = iSp >= 0
            If fSpacesExist Then
                If iSp = 0 Then
                    inString = inString.Substring((iSp + 1))
                ElseIf iSp = (inString.Length - 1) Then
                    inString = inString.Substring(0, iSp)
                Else
                    inString = inString.Substring(0, iSp) +
                    inString.Substring((iSp + 1))
                End If
            End If
        Loop
        Return inString
    End Function


    Public Shared Sub OpenVideoTraining()
        '*************************************************************************
        '***** Used to estimate the number of calls we receive
        '***** Total number of times we send people to this support request process
        '*************************************************************************
        Dim sRand As String = "0"
        If MIPermissions.CheckLicense(MIPermissions.Permissions.VideoTraining) Then
            '' Licensed for video training
            Dim iHold As Integer
            iHold = CInt(Date.Today.DayOfWeek)
            iHold = iHold + Date.Today.Day
            iHold = iHold * iHold
            '' Hash this with the DayOfWeek and sqare it
            sRand = iHold.ToString
        End If

        '' Open the training request form
        MIUtils.OpenUrl("http://www.vendor.example/training/request.php?" _
                        & ConstructStandardURLQueryParams() _
                        & "&F22=" & sRand _
                        )

    End Sub

    ''' <summary>
    ''' Add an offset to a date based on the Units (Days, Weeks, Months or Years)
    ''' </summary>
    ''' <param name="baseDate">
    '''   The base date to add to may be very early in it's life.
    ''' </param>
    ''' <param name="offset">
    '''   Value to add to the base date
    ''' </param>
    ''' <param name="units"> Days, Weeks, Months or Years 
    '''   Invalid values add 0
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function OffsetDate(ByVal baseDate As Date, ByVal offset As Integer, ByVal units As String) As Date
        Dim newDate As Date = baseDate
        If offset = 0 Then Return baseDate
        Select Case units
            Case "Days"
                newDate = newDate.AddDays(offset)

            Case "Weeks"
                newDate = newDate.AddDays(offset * 7)

            Case "Months"
                newDate = newDate.AddMonths(offset)

            Case "Years"
                newDate = newDate.AddYears(offset)

        End Select
        Return newDate
    End Function
    ''' <summary>
    ''' Returns the elapsed time this century
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetElapsedTimeThisCentury() As TimeSpan
        Dim startDate As Date = #1/1/2001#
        Dim currentDate As Date = Date.Now
        Dim elapsedTicks As Int64 = currentDate.Ticks - startDate.Ticks
        Return New TimeSpan(elapsedTicks)
    End Function
    ''' <summary>
    ''' Translate the ColorName (ColorValue) property of the Color Structure.
    ''' Typical colors look like Color [A=255, R=100, G=111, B=222] or 
    ''' Color [IndianRed] or Color [A=HEX].
    ''' </summary>
    ''' <param name="colorName">From the UltraCombo control colorName = ColorName (Color [IndianRed])</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ColorFromName(ByVal colorName As String) As Color
        Try
            If colorName.ToLower.StartsWith("color [") Then
                colorName = colorName.Substring(7, colorName.Length - 8)
            End If
            If colorName.ToUpper.StartsWith("A=") Then
                Dim xaColorParts As String() = colorName.Split(New String() {","}, StringSplitOptions.None)

                Dim aVal As Integer = CInt(xaColorParts(0).Split(New String() {"="}, StringSplitOptions.None)(1))
                Dim rVal As Integer = CInt(xaColorParts(1).Split(New String() {"="}, StringSplitOptions.None)(1))
                Dim gVal As Integer = CInt(xaColorParts(2).Split(New String() {"="}, StringSplitOptions.None)(1))
                Dim bVal As Integer = CInt(xaColorParts(3).Split(New String() {"="}, StringSplitOptions.None)(1))
                Return Color.FromArgb(aVal, rVal, gVal, bVal)

            ElseIf (colorName.ToUpper.StartsWith("FF")) Then
                Return Color.FromArgb(Convert.ToInt32(colorName.ToUpper, 16))

            Else
                ' Without alpha ...
                Dim xaColorParts As String()

                If colorName.Split(New String() {","}, StringSplitOptions.None).Length > 1 Then
                    xaColorParts = colorName.Split(New String() {","}, StringSplitOptions.None)
                    Dim aVal As Integer
                    Dim rVal As Integer
                    Dim gVal As Integer
                    Dim bVal As Integer
                    If xaColorParts.Length = 4 Then
                        ' Using alpha (e.g. 255, 25, 16, 66)
                        aVal = CInt(xaColorParts(0))
                        rVal = CInt(xaColorParts(1))
                        gVal = CInt(xaColorParts(2))
                        bVal = CInt(xaColorParts(3))
                    Else
                        aVal = 255
                        rVal = CInt(xaColorParts(0))
                        gVal = CInt(xaColorParts(1))
                        bVal = CInt(xaColorParts(2))
                    End If

                    Return Color.FromArgb(aVal, rVal, gVal, bVal)
                Else
                    'compose into a ColorName structure
                    Dim tColor As Color = Color.FromName(colorName)
                    Return Color.FromArgb(CInt(tColor.A), CInt(tColor.R), CInt(tColor.G), CInt(tColor.B))

                End If
            End If

        Catch ex As Exception
            Return Color.White

        End Try
    End Function
    ''' <summary>
    ''' Using the "Brightness" Property of the Color structure, this function determines what is
    ''' the best color text color to use with a given background color.
    ''' </summary>
    ''' <param name="bgColor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ComplimentaryTextColor(ByVal bgColor As Color) As Color
        If bgColor.GetBrightness >= 0.5F Then
            Return Color.Black
        Else
            Return Color.White
        End If

    End Function
    ''' <summary>
    ''' Similar to above except
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ComplimentaryTextColor(ByVal backColorName As String) As Color
        Return ComplimentaryTextColor(ColorFromName(backColorName))
    End Function
    ''' <summary>
    ''' Get the most commonly Displayed Fields for the named table.
    ''' </summary>
    ''' <param name="tableName">The name of all IxviLor tables to be used in Finders.</param>
    ''' <param name="type">
    ''' This is required for a few tables where the type of the "parent"
    ''' indicates a different set of finder display fields.
    ''' </param>
    ''' <returns>An array of Strings identifying the display fields</returns>
    ''' <remarks>
    ''' When Data fields may have the say name but different types, an @ prefix can be used
    ''' to specify the table name the identify a specific external field. Here are two examples
    ''' for customers:
    '''  1. arCust@ARCUST>coName 
    '''           Indicates that the external table is ARCUST and the field is coName
    '''  2. custID@ARCUST>coName
    '''           Similar to above except that it names the "hidden" fields are 
    '''           also dealt with by prepending the colName with the parent field name.
    ''' </remarks>
    Public Shared Function FinderDispFields(ByVal tableName As String, Optional ByVal type As Integer = FinderTypes.NONE) As String()
        Select Case tableName
            Case "MIBOMH"
                '' If Revision Control is active, then Show Assembly and Revision Fields
                If MIConfigManager.Options?("bomRevSw") Then
                    '' 0=MIBOMs (Components and Accessories)
                    '' 1=MIBOMH (Parent List)/PROGCOD
                    If type = FinderTypes.MIBOMH_COMPONENT Then
                        Return New String() {"bomItem", "bomRev", "bomItem@MIITEM>descr",
                                             "descr", "author", "ecoNum",
                                             "revDt", "revCmnt", "effStartDt", "effEndDt"}
                    ElseIf type = 2 Then
                        Return New String() {"bomRev", "descr"}
                    Else
                        Return New String() {"bomRev", "descr", "author", "ecoNum",
                                             "revDt", "revCmnt", "effStartDt", "effEndDt"}
                    End If
                Else
                    Return New String() {"bomItem", "bomItem@MIITEM>descr", "descr", "author", "ecoNum"}
                End If


            Case "MIITEM"
                '' Lot Tracking (optionally)
                If MIConfigManager.Options?("lotTrackSw") AndAlso MIPermissions.CheckLicense(MIPermissions.Permissions.LotTracking) Then
                    Return New String() {"itemId", "descr", "type", "track", "totQStk", "totQOrd", "sales", "ref", "pick", "status"}
                Else
                    Return New String() {"itemId", "descr", "type", "totQStk", "totQOrd", "sales", "ref", "pick", "status"}
                End If

            Case "MIDLOC"
                Return New String() {"locId", "locName", "status", "adr1", "adr2", "adr3", "adr4", "city", "state", "zip", "country"}

            Case "MIBINQ"
                Return New String() {"locId", "binId", "descr", "status", "itemId", "qStk", "lstUseDt"}

            Case "MISUPL"
                Return New String() {"suplId", "name", "supStatus", "adr1", "adr2", "adr3", "adr4", "city", "state", "zip", "country"}

            Case "MIJOBH"
                Return New String() {"jobId", "jobName", "status"}

            Case "MIPOH"
                ' with the introduction of supplier table changes, Changing the jobId of for MIPOH from pohId to name
                Return New String() {"pohId", "name", "poStatus", "ordDt", "suplId", "poUser"}

            Case "MIPOD"
                Return New String() {"pohId", "lineNbr", "dType", "itemId", "descr", "dStatus", "locId", "ordered", "received"}

            Case "MIWOH"
                If ContextManager.DesktopContext?.AccountingXfcCanDo(gAcctXfcCapability.readSalesOrders) Then
                    Return New String() {"wohId", "descr", "status", "creator", "releaser", "releaseDt", "oeOrdNo"}
                Else
                    Return New String() {"wohId", "descr", "status", "creator", "releaser", "releaseDt"}
                End If

            Case "MIWOD"
                Return New String() {"wohId", "lineNbr", "partId", "bomRev", "locId", "customer", "jobId", "mohId"}

            Case "MIMOH"
                If ContextManager.DesktopContext?.AccountingXfcCanDo(gAcctXfcCapability.readSalesOrders) Then
                    Return New String() {"mohId", "descr", "moStat", "buildItem", "buildNonItem", "customer", "creator", "ordDt", "oeOrdNo"}
                Else
                    Return New String() {"mohId", "descr", "moStat", "buildItem", "buildNonItem", "customer", "creator", "ordDt"}
                End If

            Case "MIACCT"
                Return New String() {"setId", "setName"}

            Case "MIGLACCT"
                Return New String() {"acctId", "name", "type", "status"}

            Case "MISCHID"
                Return New String() {"schId", "userId", "descr"}

            Case "MIACST"
                Return New String() {"addCostId", "descr", "amt", "inactive", "suplCode", "prorMeth", "glAcct"}

            Case "MICCD"
                Return New String() {"curId", "curName", "symbol"}

            Case "MINBTH"
                Return New String() {"batchId", "descr", "createDt", "status"}

            Case "MICRT"
                Return New String() {"rateType", "rateDesc"}

            Case "MIMTBH"
                Return New String() {"userId", "batchId", "descr"}

            Case "MIQSUP"
                If type = 1 Then
                    Return New String() {"itemId", "suplId", "suplProdCode"}
                Else
                    Return New String() {"suplId", "suplProdCode"}
                End If

            Case "MIGROUP"
                Return New String() {"groupId", "groupDesc"}

            Case "MITXGRP"
                Return New String() {"groupId", "descr", "transType"}

            Case "MIQMFG"
                If type = 1 Then
                    Return New String() {"itemId", "mfgId", "mfgName", "mfgProdCode"}
                Else
                    Return New String() {"mfgId", "mfgName", "mfgProdCode"}
                End If

            Case "MIUSER"
                Return New String() {"userId", "userName"}

            Case "MITXAUTH"
                Return New String() {"auth", "descr"}

            Case "MITXCLS"
                Return New String() {"auth", "descr", "transType", "classType", "class", "exempt"}

            Case "MISLNH"
                If type = FinderTypes.MISLND Then
                    Return New String() {"itemId", "lotId", "descr", "status", "totQStk", "createDt", "expireDt", "lstUseDt"}
                Else
                    Return New String() {"lotId", "descr", "status", "totQStk", "createDt", "expireDt", "lstUseDt"}
                End If

            Case "MIMOWC"
                Return New String() {"wcId", "descr", "status", "locId", "classId", "shiftId", "efficiency"}

            Case "MIMOWCC"
                Return New String() {"classId", "descr"}

            Case "MITOOL"
                Return New String() {"toolId", "descr", "status", "itemId", "cycleUsed", "lstUseDt", "recupDateDt"}

            Case "MIBORD", "MIMORD"
                Return New String() {"lineNbr", "opCode", "wcId", "toolId"}

            Case "MIWCSH"
                Return New String() {"shiftId", "descr", "capacity"}

            Case "MISHOPH"
                Return New String() {"batchId", "descr", "createdDt", "status", "totEntries"}

            Case "MIILOCQT"
                Return New String() {"date"}

            Case Else
                Return Nothing

        End Select


    End Function

    Public Shared Function FieldDispFormat(ByVal table As String, ByVal field As String) As String

        Select Case table
            Case "MIBINQ"
                Select Case field
                    Case "qStk"
                        Return "qdec"
                    Case "lstUseDt"
                        Return "date"
                End Select

            Case "MIBOMH"
                Select Case field
                    Case "revDt", "effStartDt", "effEndDt"
                        Return "date"
                    Case "totQWip", "yield", "totQRes", "qPerLead"
                        Return "qdec"
                    Case "mult"
                        Return "6"
                    Case "assyLead", "maxLead"
                        Return ""
                End Select

            Case "MIBORD"
                Select Case field
                    Case "batchSize"
                        Return "qdec"
                    Case "setupTime", "preopTime", "cycleTime", "postTime"
                        Return "4"
                End Select

            Case "MICCD"
                Select Case field
                    Case "rate"
                        Return "5"
                End Select

            Case "MIICST"
                Select Case field
                    Case "cost", "cLand"
                        Return "mdec"
                    Case "extCost"
                        Return "tdec"
                    Case "qRecd", "qUsed", "qWip"
                        Return "qdec"
                End Select

            Case "MIILOC"
                Select Case field
                    Case "minLvl", "maxLvl", "ordLvl", "ordQty", "qOrd", "variance", "qRes", "qWIP"
                        Return "qdec"
                End Select

            Case "MIILOCQT"
                Select Case field
                    Case "date"
                        Return "date"
                End Select

            Case "MIITEM"
                Select Case field
                    Case "totQStk", "totQOrd", "variance", "lotSz", "maxLvl", "minLvl", "a0Vol", "a1Vol", "a2Vol", "ordLvl", "ordQty", "totQRes", "totQWip"
                        Return "qdec"

                    Case "cLast", "cAvg", "cLand", "cStd", "itemCost"
                        Return "mdec"

                    Case "unitWgt", "uConvFact"
                        Return "6"
                End Select

            Case "MIJOBD"
                Select Case field
                    Case "cOrd", "cRecd", "cRes", "cStk", "cUsed", "cWip"
                        Return "tdec"

                    Case "qWip", "qOrd", "qRecd", "qRes", "qStk", "qUsed"
                        Return "qdec"
                End Select

            Case "MIJOBH"
                Select Case field
                    Case "totCOrd", "totCRecd", "totCRes", "totCStk", "totCUsed", "totCWip"
                        Return "tdec"
                End Select

            Case "MILOGH"
                Select Case field
                    Case "xvarFinalVal", "xvarInitVal"
                        Return "qdec"
                End Select

            Case "MIMOH"
                Select Case field
                    Case "ordDt"
                        Return "date"
                    Case "actLabCost", "actMatCost", "actOhdCost", "cumCost", "relLabCost", "releaseCost", "relOvrhdCost", _
                         "totMatCost", "totScrapCost", "stdLabCost", "stdMatCost", "stdOhdCost"
                        Return "tdec"
                    Case "markup"
                        Return "6"
                    Case "wipQty", "relOrdQty", "resQty", "icTransQty", "endQty", "ordQty"
                        Return "qdec"
                End Select

            Case "MIMOMD"
                Select Case field
                    Case "matCost", "scrapCost", "nonItemCost"
                        Return "mdec"
                    Case "scrapQty", "qty", "relQty", "podQty", "wipQty", "resQty", "endQty"
                        Return "qdec"
                End Select

            Case "MIMORD"
                Select Case field
                    Case "actLabCost", "actMatCost", "actOvrhdCost", "cumCost", "stdLabCost", "stdMatCost", "stdOvrhdCost"
                        Return "tdec"
                    Case "batchSize"
                        Return "qdec"
                    Case "setupTime", "preopTime", "cycleTime", "postTime", "runTime"
                        Return "4"
                End Select

            Case "MIMOWC"
                Select Case field
                    Case "capacity", "efficiency"
                        Return "2"
                    Case "monHrs", "tueHrs", "wedHrs", "thuHrs", "friHrs", "satHrs", "sunHrs", "monOptHrs", _
                         "tueOptHrs", "wedOptHrs", "thuOptHrs", "friOptHrs", "satOptHrs", "sunOptHrs", _
                         "setupTime", "preopTime", "cycleTime", "postOpTime"
                        Return "4"
                End Select

            Case "MINBTH"
                Select Case field
                    Case "createDt"
                        Return "date"
                End Select

            Case "MINEEDD"
                Select Case field
                    Case "wopQty", "mopQty", "posQty", "wosQty", "mosQty", "totShortage", "popQty"
                        Return "qdec"
                End Select

            Case "MINEEDH"
                Select Case field
                    Case "wopQty", "mopQty", "popQty"
                        Return "qdec"
                End Select

            Case "MIPOC"
                Select Case field
                    Case "amtProRate", "taxAmt1", "taxAmt2", "taxAmt3", "taxAmt4", "taxAmt5", "taxBase1", "taxBase2", "taxBase3", "taxBase4", "taxBase5"
                        Return "tdec"
                    Case "rate", "taxRate1", "taxRate2", "taxRate3", "taxRate4", "taxRate5"
                        Return "5"
                End Select

            Case "MIPOD"
                Select Case field
                    Case "rate", "taxRate1", "taxRate2", "taxRate3", "taxRate4", "taxRate5"
                        Return "5"
                    Case "adCost", "addCost", "taxAmt1", "taxAmt2", "taxAmt3", "taxAmt4", "taxAmt5", "taxBase1", "taxBase2", "taxBase3", "taxBase4", "taxBase5"
                        Return "tdec"
                    Case "cost", "price"
                        Return "mdec"
                    Case "qInvoiced"
                        Return "qdec"
                    Case "poXStk", "unitWgt"
                        Return "6"
                End Select

            Case "MIPOH"
                Select Case field
                    Case "ordDt"
                        Return "date"
                    Case "totInvoiced", "taxAmt", "taxAmt1", "taxAmt2", "taxAmt3", "taxAmt4", "taxAmt5", "taxBase1", "taxBase2", "taxBase3", "taxBase4", "taxBase5", "totAddTax", "totAddCost", "totOrdered", "totTaxAmt", "totReceived"
                        Return "tdec"
                    Case "rate"
                        Return "5"
                End Select

            Case "MIQSUP"
                Select Case field
                    Case "recCostSrc"
                        Return "mdec"
                End Select

            Case "MISCHITEM"
                Select Case field
                    Case "maxQty"
                        Return "qdec"
                End Select

            Case "MISCHQTY"
                Select Case field
                    Case "reqQty", "shortQty"
                        Return "qdec"
                End Select

            Case "MISCKD"
                Select Case field
                    Case "iqStk", "iqWip", "iqRes", "iqOrd", "fqStk", "fqWip", "fqRes", "fqOrd"
                        Return "qdec"
                End Select

            Case "MISHOPDP"
                Select Case field
                    Case "availTime", "endTime", "openTime", "optTime"
                        Return "2"
                End Select

            Case "MISLNH"
                Select Case field
                    Case "createDt", "expireDt", "lstUseDt"
                        Return "date"
                    Case "totQStk", "totQWip", "totQUsed", "totQRcvd", "totQScrp", "totQBuilt"
                        Return "qdec"
                End Select

            Case "MISUPL"
                Select Case field
                    Case "daysLate"
                        Return ""
                    Case "volume"
                        Return "2"
                End Select

            Case "MITOOL"
                Select Case field
                    Case "lstUseDt", "recupDateDt"
                        Return "date"
                End Select

            Case "MIWCSH"
                Select Case field
                    Case "capacity"
                        Return "2"
                    Case "monHrs", "tueHrs", "wedHrs", "thuHrs", "friHrs", "satHrs", "sunHrs", "monOptHrs", _
                         "tueOptHrs", "wedOptHrs", "thuOptHrs", "friOptHrs", "satOptHrs", "sunOptHrs"
                        Return "4"
                End Select

            Case "MIWOD"
                Select Case field
                    Case "resQty", "icTransQty"
                        Return "qdec"
                End Select

            Case "MIWOH"
                Select Case field
                    Case "releaseDt"
                        Return "date"
                End Select

        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Structure the address collection.
    ''' Check for ; or "," to separate multiple addresses
    ''' </summary>
    ''' <param name="addrCol"></param>
    ''' <param name="addresses"></param>
    ''' <remarks></remarks>
    Public Shared Sub ComposeEmailAddrCollection(ByRef addrCol As MailAddressCollection, ByVal addresses As String)
        Dim addrList() As String = addresses.Split(New Char() {","c})
        If addrList.Length = 1 Then addrList = addresses.Split(New Char() {";"c})
        For Each addr As String In addrList
            addr = addr.Trim
            If addr.Length > 0 Then
                addrCol.Add(addr)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Send the email via SmtpClient
    ''' </summary>
    ''' <param name="mailFrom"></param>
    ''' <param name="mailTo"></param>
    ''' <param name="mailCC"></param>
    ''' <param name="mailSubject"></param>
    ''' <param name="mailMessage"></param>
    ''' <param name="attachPath">Absolute path for the attachments</param>
    ''' <param name="mailBCC">BCC list</param>
    ''' <param name="allowUserEdit">allow user edit or not</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SendSMTPMail(ByVal mailFrom As String, ByVal mailTo As String, ByVal mailCC As String, ByVal mailSubject As String,
                                        ByVal mailMessage As String, ByVal attachPath As String, ByVal mailBCC As String, ByVal allowUserEdit As Boolean) As Boolean
        Dim sSmtpServer As String = MIConfigManager.GetOptionXML("SMTPServer")
        Dim nSmtpPort As Integer = MIConfigManager.GetOptionXML("SMTPPort")
        Dim bSmtpSSL As Boolean = MIConfigManager.GetOptionXML("SMTPUseSSL") = "1"
        Dim bEmailReadReceipt As Boolean = MIConfigManager.GetOptionXML("POEmailReadReceipt") = "1"

        Dim sSmtpFrom As String = MIConfigManager.GetOptionXML("SMTPFrom")
        If mailFrom Is Nothing Then mailFrom = sSmtpFrom
        If mailTo Is Nothing Then
            mailTo = sSmtpFrom
        End If

        If (sSmtpServer.Trim.Length = 0) Then
            Dim thisAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim sCultureSuffix As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
            Dim rm As New ResourceManager("IxviLor.ClientGlobals.Res" & sCultureSuffix, thisAssembly)
            Throw New Exception(rm.GetString("noSmtpServer"))
        Else
            Dim attachmentList As New ArrayList

            If Not attachPath Is Nothing AndAlso attachPath.Trim.Length > 0 Then
                attachmentList.Add(attachPath)
            End If

            If allowUserEdit Then
                Using myForm As New MIEmailForm(mailTo, mailCC, mailBCC, mailSubject, mailMessage, attachmentList, bEmailReadReceipt)
                    If (myForm.ShowDialog = Windows.Forms.DialogResult.OK) Then
                        mailTo = myForm.emailTo
                        mailCC = myForm.emailCC
                        mailBCC = myForm.emailBCC
                        mailSubject = myForm.emailSubject
                        mailMessage = myForm.emailBody
                        attachmentList = myForm.attachments
                        bEmailReadReceipt = myForm.emailReadReceipt
                    Else
                        Return False
                    End If
                End Using
            End If
            Using mySmtpClient As New SmtpClient(sSmtpServer)
                mySmtpClient.Port = nSmtpPort
                mySmtpClient.EnableSsl = bSmtpSSL

                '' Ensure TLS 1.2 connection if SSL is enabled
                If bSmtpSSL Then
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                End If

                Dim myCredential As NetworkCredential
                Dim needAuth As Boolean = MIConfigManager.GetOptionXML("SMTPNeedsAuth") = "1"
                If needAuth Then
                    myCredential = New NetworkCredential(MIConfigManager.GetOptionXML("SMTPUserId"), MIConfigManager.GetOptionXML("SMTPPwd"))
                    mySmtpClient.UseDefaultCredentials = False
                    mySmtpClient.Credentials = myCredential
                Else
                    mySmtpClient.UseDefaultCredentials = True
                End If

                Using MyMailMessage As New MailMessage()
                    Dim addrCollection As MailAddressCollection = MyMailMessage.To
                    ComposeEmailAddrCollection(addrCollection, mailTo)

                    '' Send the mail from the current user of the system
                    '' Don't do this because many servers don't allow it (thus the From = sSmtpFrom above
                    MyMailMessage.From = New MailAddress(If(String.IsNullOrWhiteSpace(sSmtpFrom), mailFrom, sSmtpFrom))

                    ' Provide reply-to email if different from default from email
                    If (Not (mailFrom = sSmtpFrom)) Then
                        MyMailMessage.ReplyToList.Add(mailFrom)
                    End If

                    '' to send an attachment
                    For Each myStr As String In attachmentList
                        Dim attachment As System.Net.Mail.Attachment
                        attachment = New System.Net.Mail.Attachment(myStr)
                        MyMailMessage.Attachments.Add(attachment)

                    Next

                    MyMailMessage.Subject = mailSubject
                    MyMailMessage.Body = mailMessage
                    MyMailMessage.IsBodyHtml = True

                    If Not mailCC Is Nothing AndAlso mailCC.Trim.Length > 0 Then
                        addrCollection = MyMailMessage.CC
                        ComposeEmailAddrCollection(addrCollection, mailCC)
                    End If

                    If Not mailBCC Is Nothing AndAlso mailBCC.Trim.Length > 0 Then
                        addrCollection = MyMailMessage.Bcc
                        ComposeEmailAddrCollection(addrCollection, mailBCC)
                    End If

                    If bEmailReadReceipt Then
                        MyMailMessage.Headers.Add("Disposition-Notification-To", "<" & mailFrom & ">")
                    End If

                    mySmtpClient.Send(MyMailMessage)

                End Using
            End Using

        End If
        Return True
    End Function

    ''' <summary>
    ''' General comparison taking care of Nulls (DBNulls, too).
    ''' DBNull and NULL are treated the same and show up as lower than everything.
    ''' If numerics use compare numerics.
    ''' If String compare as string (non numeric)
    ''' If date compare that way. Dates can not be compared to string, stuff or numeric/string item.
    ''' DBNull matches DBNull.
    ''' </summary>
    ''' <param name="o1">First value for compare </param>
    ''' <param name="o2">Second value</param>
    ''' <returns>-1,0, 1 less than missing than or greater than</returns>
    ''' <remarks></remarks>
    Public Shared Function MICompare(ByVal o1 As Object, ByVal o2 As Object) As Integer
        If IsDBNull(o1) And IsDBNull(o2) Then Return 0
        '' DBNull is less than everything
        If IsDBNull(o1) Then Return -1
        If IsDBNull(o2) Then Return +1
        If o1 < o2 Then Return -1
        If o1 = o2 Then Return 0
        Return +1
    End Function
    ''' <summary>
    ''' Return comparison between two values (but allow for DBNull)
    ''' </summary>
    ''' <param name="s1">First value</param>
    ''' <param name="s2">Second value</param>
    ''' <returns>True if equal</returns>
    ''' <remarks></remarks>
    Public Shared Function MICompareEqual(ByVal s1 As Object, ByVal s2 As Object) As Boolean
        Return (MICompare(s1, s2) = 0)
    End Function
    ''' <summary>
    ''' Format a string independent of radix and thousands separator. Rounding occurs to prevent
    ''' binary decimal conversions from creating "machine epsilon errors".
    ''' </summary>
    ''' <param name="d1"></param>
    ''' <param name="d2"></param>
    ''' <param name="prec">Stop rounding error at this position after the decimal point. (Prec can be negative if it needs to stop in the "significant" digits.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function VeryClose(ByVal d1 As Decimal, ByVal d2 As Decimal, ByVal prec As Short) As Boolean
        Dim temp As Decimal = d1 - d2
        Dim d5 As New Decimal(0.5 * (10 ^ (-prec)))
        Return Math.Abs(temp) < d5
    End Function
    ''' <summary>
    ''' Return string or zero length string when DBNull
    ''' </summary>
    ''' <param name="s1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function HandleDBNull(ByVal s1 As Object, Optional ByVal nullIsBlank As Boolean = True) As String
        If IsDBNull(s1) Then
            If nullIsBlank Then
                Return ""
            Else
                Return Nothing
            End If
        End If
        Return CStr(s1)
    End Function

    ''' <summary>
    ''' Encrypts plain text using AES-256-CBC algorithm with a given key
    ''' </summary>
    ''' <param name="plaintext">Plain text to be encrypted</param>
    ''' <param name="key">AES Master Key/Secret(Account Id/User Id as password/passphrase for derivation)</param>
    ''' <returns>Encrypted string of format (Salt + IV + Cypher text) Base64 encoded OR Nothing if plaintext is Nothing</returns>
    Public Shared Function EncryptDataAES(ByVal plaintext As String, ByVal key As String) As String
        If (plaintext Is Nothing) Then
            Return Nothing
        End If

        Dim saltStringBytes As Byte()
        Dim ivStringBytes As Byte()
        Dim plainTextBytes As Byte()
        Dim cypherTextBytes As Byte()
        Dim passwordBytes As Byte()

        Using aesAlg As Aes = Aes.Create()
            Dim rng = New RNGCryptoServiceProvider()

            ' Generates a cryptographically secure random salt
            saltStringBytes = New Byte(15) {}
            rng.GetBytes(saltStringBytes)

            ' Generates a cryptographically secure random IV
            ivStringBytes = New Byte(15) {}
            rng.GetBytes(ivStringBytes)

            ' Convert string to byte array
            plainTextBytes = System.Text.Encoding.UTF8.GetBytes(plaintext)
            passwordBytes = System.Text.Encoding.UTF8.GetBytes(key)

            ' Gets a valid cryptographic AES secret key by using the recomended PBKDF2
            ' Key Derivation Function to derive a 256 bit (32 byte) key based on the 
            ' provided password/passphrase
            Dim pbkdf = New Rfc2898DeriveBytes(passwordBytes, saltStringBytes, 100)

            aesAlg.Key = pbkdf.GetBytes(32)
            aesAlg.Padding = PaddingMode.PKCS7
            aesAlg.Mode = CipherMode.CBC
            aesAlg.IV = ivStringBytes

            Using memoryStream = New MemoryStream()
                Using cryptoStream = New CryptoStream(memoryStream, aesAlg.CreateEncryptor(), CryptoStreamMode.Write)
                    cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
                    cryptoStream.Close()
                End Using

                ' Convert to byte array
                cypherTextBytes = memoryStream.ToArray()

                ' Convert the 3 byte array segments to single array, convert to Base64 string and return
                Return Convert.ToBase64String(saltStringBytes.Concat(ivStringBytes).Concat(cypherTextBytes).ToArray())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Decrypts AES-256-CBC encrypted string with a given key
    ''' </summary>
    ''' <param name="encryptedData">String encrypted with EncryptDataAES</param>
    ''' <param name="key">AES Master Key/Secret (Account Id/User Id as password/passphrase for derivation)</param>
    ''' <returns>Plain text string OR Nothing if encryptedData is Nothing</returns>
    Public Shared Function DecryptDataAES(ByVal encryptedData As String, ByVal key As String) As String
        If (encryptedData Is Nothing) Then
            Return Nothing
        End If

        Dim cypherTextBytesWithSaltAndIv As Byte()

        Using aesAlg As Aes = Aes.Create()
            cypherTextBytesWithSaltAndIv = Convert.FromBase64String(encryptedData)

            ' Get the 16 byte salt from the beginning of the encrypted string
            Dim saltStringBytes = cypherTextBytesWithSaltAndIv.Take(16).ToArray()

            ' Get the 16 byte IV from after the salt in the encrypted string
            Dim ivStringBytes = cypherTextBytesWithSaltAndIv.Skip(16).Take(16).ToArray()

            ' Get the remainder of the encrypted string which is the cypher text
            Dim cypherTextBytes = cypherTextBytesWithSaltAndIv.Skip(16 + 16).ToArray()

            Dim passwordBytes = System.Text.Encoding.UTF8.GetBytes(key)

            ' Gets a valid cryptographic AES secret key by using the recomended PBKDF2
            ' Key Derivation Function to derive a 256 bit (32 byte) key based on the 
            ' provided password/passphrase
            Dim pbkdf = New Rfc2898DeriveBytes(passwordBytes, saltStringBytes, 100)

            aesAlg.Key = pbkdf.GetBytes(32)
            aesAlg.Padding = PaddingMode.PKCS7
            aesAlg.Mode = CipherMode.CBC
            aesAlg.IV = ivStringBytes

            Using memoryStream = New MemoryStream(cypherTextBytes)
                Using cryptoStream = New CryptoStream(memoryStream, aesAlg.CreateDecryptor(), CryptoStreamMode.Read)
                    Using reader = New StreamReader(cryptoStream, System.Text.Encoding.UTF8)
                        Return reader.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Get the AES-encrypted QBO tokens for Access Token, Refresh Token and Client ID
    ''' </summary>
    ''' <param name="qboTokenName">Type of the token i.e. QBORefreshUserToken, QBOAccessUserToken</param>
    ''' <param name="qboSecurityKey"></param>
    ''' <returns>AES encrypted QBO tokens</returns>
    Public Shared Function GetQBOToken(ByVal qboTokenName As String, ByVal qboSecurityKey As String) As String
        If String.IsNullOrWhiteSpace(qboTokenName) Or String.IsNullOrWhiteSpace(qboSecurityKey) Then
            Throw New ArgumentNullException()
        End If

        Dim qboToken As String = MIConfigManager.GetOptionXML(qboTokenName)
        Dim tokenText As String = String.Empty

        ' Tokens already encrypted with AES are returned directly
        Try
            Return DecryptDataAES(qboToken, qboSecurityKey)
        Catch ex As Exception

        End Try

        ' Otherwise check if tokens are encrypted using legacy DES/3DES method and decrypt it
        ' It will throw exception if tokens are encrypted using AES method. We'll hide it.
        Try
            tokenText = DecryptData(qboToken, qboSecurityKey)
        Catch ex As Exception

        End Try


        If Not String.IsNullOrWhiteSpace(tokenText) Then
            ' qbo token is legacy encrypted token. This segment of code,
            ' in this case, will execute only once i.e. when a site is first time upgraded. 
            ' So, it will automatically convert legacy encrypted tokens to aes encrypted token.
            ' Tokens itself may get refreshed often as expiration
            ' time seems to be too short.
            qboToken = EncryptDataAES(tokenText, qboSecurityKey)
            MIConfigManager.SetOptionXml(qboTokenName, qboToken)
        End If

        tokenText = DecryptDataAES(qboToken, qboSecurityKey)

        Return tokenText
    End Function

    ''' <summary>
    ''' Decrypts data using the TripleDES alogorithm
    ''' </summary>
    ''' <param name="encryptedText">Base64 encoded String containing the cypher text</param>
    ''' <param name="key">plaintext key</param>
    ''' <returns></returns>
    <Obsolete("This method is obsolete, use DecryptDataAES instead after converting encryption to AES. See example in GetQBOToken")>
    Public Shared Function DecryptData(ByVal encryptedText As String, ByVal key As String) As String
        If (encryptedText Is Nothing) Then
            Return Nothing
        End If
        ' Create a new TripleDESCryptoServiceProvider object to execute the three DES encodings
        Dim tdes As New TripleDESCryptoServiceProvider
        tdes.Key = TruncateHash(key, tdes.KeySize / 8)
        tdes.IV = TruncateHash("", tdes.BlockSize / 8)

        ' Convert the encrypted data to a byte array.
        Dim toEncrypt() As Byte = Convert.FromBase64String(encryptedText)

        Using ms As New IO.MemoryStream()

            Using cryptoStream As New CryptoStream(ms, tdes.CreateDecryptor, CryptoStreamMode.Write)

                ' Decrypt the data and convert it to string
                cryptoStream.Write(toEncrypt, 0, toEncrypt.Length)
                cryptoStream.FlushFinalBlock()

                Return System.Text.Encoding.Unicode.GetString(ms.ToArray)

            End Using
        End Using
    End Function

    ''' <summary>
    ''' Calculates a hash to check for the int password
    ''' </summary>
    ''' <param name="key">The initial key</param>
    ''' <param name="length">The length to truncate to</param>
    ''' <returns>the truncated hash</returns>
    ''' <remarks></remarks>
    <Obsolete("This method is deprecated, use XXXX instead.")>
    Private Shared Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()

        Dim hashAlg As New SHA1CryptoServiceProvider
        ' Convert the secret to a byte array.
        Dim keyBytes() As Byte =
            System.Text.Encoding.Unicode.GetBytes(key)
        ' Length values are in bytes.
        Dim hash() As Byte = hashAlg.ComputeHash(keyBytes)

        ' Resize to the requested length.
        Array.Resize(Of Byte)(hash, length)
        Return hash

    End Function

    Public Shared Function GetSessionToken(input As String) As String
        Using sha As SHA256 = SHA256.Create()
            Dim combined As Byte() = sha.ComputeHash(UTF8Encoding.UTF8.GetBytes(input))

            Dim builder As New StringBuilder()
            For i As Integer = 0 To combined.Length - 1
                builder.Append(combined(i).ToString("x2"))
            Next
            Return builder.ToString()
        End Using
    End Function

    Public Shared Sub LogDebugMessage(message As String)
        Dim logMessage = $"{Date.Now:MM/dd/yyyy h:mm:ss tt}: {message}"

        If Not Debugger.IsAttached AndAlso Environment.CommandLine.Contains("-enableDebugLogging") Then
            Dim logPath As String = Path.Combine(My.Application.Info.DirectoryPath, "IxviLor.SBM.exe.debug.log")
            Dim lastLine As String = Nothing

            If File.Exists(logPath) Then
                lastLine = File.ReadLines(logPath).Last()
            End If


            If lastLine?.Substring(lastLine.IndexOf(": ") + 2) <> message Then
                Using w = New StreamWriter(logPath, True)
                    w.WriteLine(logMessage)
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks to see if the user is connected to an Azure server
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function SessionIsConnectedToAzure() As Boolean
        Dim session As MISession = IxviLor.Globals.MISession.getCurrentSession
        If Not session Is Nothing Then
            If session.IsAzureServer Then
                Return True
            Else
                Return IxviLor.DB.IxviLorDBConn.getDbConn(session.sOrgId).mConfig.IsAzureServer
            End If
        Else
            Return False
        End If
    End Function

End Class
