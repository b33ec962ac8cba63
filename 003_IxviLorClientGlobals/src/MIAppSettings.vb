Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Imports ZenveNor.Client

''' <summary>
''' Holds every appSettings entry in memory after construction. Reads are served only from that
''' memory, and each write updates memory and then rewrites the file. Some keys hold one value per
''' organization, packed into a single string. The choice between the two packed formats is made by
''' matching the key name, in both GetAppSetting and SetAppsetting.
''' </summary>
Public Class MIAppSettings

    ''' <summary>
    ''' Maps each add element's key attribute to its raw value string, still in packed per-org form.
    ''' The Hashtable indexer returns Nothing for an absent key, which GetAppSetting relies on.
    ''' </summary>
    Private AppSettings As New Hashtable
    ''' <summary>
    ''' Set once by a constructor. Both Init and SetAppsetting reopen the file at this same path.
    ''' </summary>
    Private configFilePath As String

    ''' <summary>
    ''' Initialized the startup path for where settings will be loaded from.
    ''' This file respectively is the {ExecutablePath}.config file or Web.Config file.
    ''' </summary>
    Sub New()
        ' For an executable at C:\App\Shop.exe this gives C:\App\Shop.exe.config.
        configFilePath = Application.ExecutablePath + ".config"
        Init()
    End Sub

    ''' <summary>
    ''' Initialized the startup path to the location the caller is looking at.
    ''' </summary>
    ''' <param name="path">User supplied of where the settings file.</param>
    Sub New(path As String)
        ' The path is used exactly as given. If nothing loadable is there, Init leaves the store
        ' empty instead of failing.
        configFilePath = path
        Init()
    End Sub

    ''' <summary>
    ''' The path of the source owner of the App Settings.
    ''' </summary>
    Public ReadOnly Property ConfigPath As String
        Get
            ConfigPath = configFilePath
        End Get
    End Property

    ''' <summary>
    ''' Gets the configuration file to load the settings into the data structure.
    ''' </summary>
    Private Sub Init()
        ' FileInfo turns a relative path into a full path against the current directory.
        Dim configFile As New FileInfo(configFilePath)
        Dim xmlSettingsFile As New XmlDocument
        ' Any load failure, whether a missing file or malformed XML, ends Init early with an empty
        ' store. Every later GetAppSetting call then returns Nothing.
        Try
            ' Load the machine specific .config file.
            xmlSettingsFile.Load(configFile.FullName)
        Catch e As Exception
            ' Couldn't load it because it didn't exist?
            Exit Sub
        End Try

        ' Look for <configuration>...</configuration> 
        ' within that we need <appSettings>...</appSettings>
        ' and within that are the <add key="name" value="value"/> items 
        ' which are what we want. name="key", value="value"

        Dim xmlLine As Xml.XmlNode

        ' A file without an appSettings section also leaves the store empty.
        If xmlSettingsFile("configuration")("appSettings") IsNot Nothing Then
            For Each xmlLine In xmlSettingsFile("configuration")("appSettings")
                ' Only add elements are loaded. Other children of appSettings, such as comments,
                ' are skipped.
                If xmlLine.Name = "add" Then
                    ' Values are kept verbatim, packed per-org forms included. Decoding happens
                    ' only when a value is read.
                    AppSettings.Add(xmlLine.Attributes.GetNamedItem("key").Value,
                        xmlLine.Attributes.GetNamedItem("value").Value)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' This function pulls the specific setting from the pipe string that has pairs of orgids and their setting value
    ''' This is used to split by the pipes and then find the org that we want specifically as we can have multiple XML settings under the same config key.
    ''' </summary>
    ''' <param name="str">String to investigate into appropriate setting value</param>
    ''' <returns>Returns users setting given the orgid</returns>
    Private Function ParsePipedString(str As String) As String
        ' Decodes the form orgId|value|orgId|value. For "A1|x.qbw|B2|y.qbw", org B2 gets "y.qbw"
        ' and org C3 gets "". A string with no pipe is returned whole, whatever the current org.
        Dim ret As String
        Dim setting As String = str
        If setting.Contains("|") Then
            ' The session org id is read only when the string is actually packed.
            Dim orgId As String = If(IsNothing(MISession.getCurrentSession()), Nothing, DirectCast(MISession.getCurrentSession(), MISession).sOrgId)
            Dim tries = setting.Split("|")
            ' Even indexes are taken as org ids and odd indexes as their values.
            For i = 0 To tries.Length - 1 Step 2
                Dim sID As String = tries(i)
                Dim sVal As String = tries(i + 1)
                ' The comparison is exact and case-sensitive. The first matching pair wins.
                If sID = orgId Then
                    ret = sVal
                    Return ret
                End If
            Next
            ' An org with no pair gets an empty string, never another org's value.
            ret = ""
        Else
            ret = setting
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Property to get a value from the settings block.
    ''' </summary>
    Function GetAppSetting(key As String, Optional type As Type = Nothing) As Object

        ' An absent key returns Nothing. An org with no entry under a packed key returns an empty
        ' string instead, so callers can tell the two cases apart.
        If AppSettings.Keys.Count = 0 OrElse AppSettings(key) Is Nothing Then
            Return Nothing
        End If

        Dim setting As String = AppSettings(key)
        If setting Is Nothing Then
            Return ""
        Else
            ' Try to pull by OrgID...
            Select Case key
                ' These keys are stored in orgId|value pairs. A string is always returned, and the
                ' type argument is ignored for them.
                Case "QBCompanyFile", "MSSBACompanyName", "SAECompanyFile", "SSACompanyFile", "SPTCompanyFile", "IntacctCompanyFile"
                    Return ParsePipedString(setting)
                ' These keys are stored as default;org|value;org|value. The first piece applies to
                ' any org without its own entry.
                Case "RequiredFieldColor", "GanttPOColor", "GanttWOColor", "GanttMOColor", "GanttSOColor",
                     "RoutingSetupPhase", "RoutingQueuePhase", "RoutingRunPhase", "RoutingWaitPhase",
                     "WCLoadAvail", "WCLoadUsed", "WCLoadOTAvail", "WCLoadOTUsed", "WCLoadOverload",
                     "GanttPOBackColor", "GanttSOBackColor", "GanttMPSBackColor", "GanttPOMOCurrentWeekColor", "GanttPOWOCurrentWeekColor",
                     "MainToolbarColor"
                    ' First entry of the piece is the default if no other entries of the nth value is given to us as the ;nth default
                    ' But if we find an entry in the list, we use that instead.
                    Dim m As String = ""
                    ' For "Red;A1|Blue;B2|Green" and org B2, piece 1 gives "" and piece 2 gives
                    ' "Green". Org C3 gets "Red". A plain "Red" splits into one piece, so the loop
                    ' never runs and "Red" comes back.
                    Dim defaults As String() = setting.Split(";")
                    ' Splitting a non-null string always yields at least one element. These keys
                    ' therefore always return here, and the type conversion below never applies to
                    ' them.
                    If defaults.Length > 0 Then
                        Dim d1 As String = defaults(0)
                        ' Each piece holds a single org|value pair, so ParsePipedString returns
                        ' something only when that pair belongs to the current org.
                        For i = 1 To defaults.Length - 1
                            m = ParsePipedString(defaults(i))
                            If m.Length > 0 Then Exit For
                        Next
                        ' An org entry whose value is empty also falls back to the default.
                        If m.Length = 0 Then m = d1
                        Return m
                    End If
            End Select

            ' Otherwise return just the setting
            If type Is Nothing Then
                ' Without a type, the raw stored string is returned unchanged.
                Return CType(AppSettings(key), String)
            End If

            ' For example, "30" with the Integer type becomes 30. Text that cannot be converted
            ' makes Convert.ChangeType throw a FormatException.
            Return Convert.ChangeType(AppSettings(key), type)
        End If
    End Function

    ''' <summary>
    ''' Looks for all entries of org|setting pattern and parses them all out.
    ''' If no org entries are found it sticks the parsed default to the front for future use.
    ''' </summary>
    ''' <param name="setting">What our pre-existing settings is</param>
    ''' <param name="value">What we want to replace it with in it's raw piped form of orgid|settings</param>
    ''' <param name="orgId">The customer orgid</param>
    Private Function SetPipedString(setting As String, value As String, orgId As String) As String
        ' A key with no stored value starts as a single pair, for example "A1|x.qbw".
        If setting Is Nothing Then
            value = orgId + "|" + value
        Else
            ' if there is no piping in the setting, default value is tossed away, we now want to understand the pipes because we already have an entry for a different ORG
            If setting.Contains("|") Then
                ' Rebuilding through a Hashtable collapses repeated org ids, so only the last
                ' value seen for each survives.
                Dim Hash As New Hashtable
                ' first get the existing string parsed in hash
                Dim sTmp As String() = setting.Split("|")
                ' Pairs are read two elements at a time, in the same layout ParsePipedString
                ' decodes.
                For i = 0 To sTmp.Length - 1 Step 2
                    Dim sKey As String = sTmp(i)
                    Dim sVal As String = sTmp(i + 1)
                    If Hash.Contains(sKey) Then
                        Hash.Item(sKey) = sVal
                    Else
                        Hash.Add(sKey, sVal)
                    End If
                Next
                ' now make sure the one that is asked to be set is in hash
                If Hash.Contains(orgId) Then
                    Hash.Item(orgId) = value
                Else
                    Hash.Add(orgId, value)
                End If
                ' Hashtable enumeration order is not defined, so pairs may come back in a
                ' different order. Readers search by org id, so order does not change the result.
                value = ""
                ' now rebuild the string and return
                For Each key As String In Hash.Keys
                    If value.Length > 0 Then value += "|"
                    value += key + "|" + CType(Hash(key), String)
                Next
            Else
                ' setting does not have any pipes, so simply add to the front of the value
                value = orgId + "|" + value
            End If
        End If
        ' The caller stores this packed string both in memory and in the file.
        Return value
    End Function

    ''' <summary>
    ''' Parses and packages appropriately for both the formally recognized config setting values w/orgid as well as the first entry being the default value for that subset of setting
    ''' </summary>
    ''' <param name="setting">Retrieved string parse</param>
    ''' <param name="value">Passed in value to change setting to</param>
    ''' <param name="orgId">The orgid of the setting</param>
    ''' <returns>Returns newly groomed config setting for storage</returns>
    ''' <remarks>defining default by ';' delimiter, it will have an entry in the front of the line terminated by everything else being org|setting pairs.</remarks>
    Private Function SetAppSettingWithDefault(setting As String, value As String, orgId As String) As String
        ' Keeps the first semicolon piece as the shared default, and keeps the org|value pieces
        ' after it as per-org overrides.
        Dim setAppSetting As String
        If setting Is Nothing Then
            ' A brand-new key gets the value as a plain default, with no org override.
            setAppSetting = value
        Else
            ' if there is no piping in the setting, default value is tossed away, we now want to understand the pipes because we already have an entry for a different ORG
            If setting.Contains(";") Then
                Dim tries As String() = setting.Split(";")
                If tries IsNot Nothing Then
                    ' The default piece is carried over unchanged. This method never alters it
                    ' once set.
                    Dim defVal As String = tries(0)
                    Dim Hash As New Hashtable
                    ' first get the existing string parsed in hash
                    For i = 1 To tries.Length - 1
                        ' Each later piece is a single org|value pair.
                        Dim sTmp As String() = tries(i).Split("|")
                        If sTmp.Length > 0 Then Hash.Add(sTmp(0), sTmp(1))
                    Next
                    ' now make sure the one that is asked to be set is in hash
                    If value.Equals(defVal) Then
                        ' remove the reference from orgid|setting asking to change away from default
                        If Hash.Contains(orgId) Then
                            ' Choosing the default value removes the org's override, so reads fall
                            ' back to the default instead of storing a redundant copy.
                            Hash.Remove(orgId)
                        End If
                    Else
                        ' Any other value replaces or adds this org's override.
                        If Hash.Contains(orgId) Then
                            Hash.Item(orgId) = value
                        Else
                            Hash.Add(orgId, value)
                        End If
                    End If
                    ' The rebuilt string starts with the default. Overrides follow in Hashtable
                    ' order.
                    value = defVal
                    ' now rebuild the string and return
                    For Each key As String In Hash.Keys
                        ' For "Red;A1|Blue" with org B2 and "Green", the result holds Red, A1|Blue
                        ' and B2|Green. With org A1 and "Red", it becomes just "Red".
                        If value.Length > 0 Then value += ";"
                        value += key + "|" + CType(Hash(key), String)
                    Next
                End If
            Else
                ' setting does not have any semicolons, so simply add to the back of the main val (even if value="default" doesn't matter, no harm leaving that in the config string.
                If Not setting.Equals(value) Then value = setting + ";" + orgId + "|" + value
            End If
            ' In the no-semicolon branch, a plain "Red" with org A1 and "Blue" becomes
            ' "Red;A1|Blue". Passing "Red" leaves it unchanged.
            setAppSetting = value
        End If
        ' The result is always in the form that GetAppSetting decodes for the same key group.
        Return setAppSetting
    End Function

    ''' <summary>
    ''' Sets an existing value or adds a new one
    ''' </summary>
    ''' <param name="key">Key of the vlaue to modify or add</param>
    ''' <param name="value">Value to prcoess and put into config file.</param>
    Public Sub SetAppsetting(key As String, value As Object)
        ' This is the stored packed string, or Nothing when the key is new. The helpers merge into
        ' it instead of overwriting other orgs' entries.
        Dim setting As String = CType(AppSettings(key), String)
        ' With no current session, no org packing takes place. The value then replaces the whole
        ' stored string, even for per-org keys.
        If Not IsNothing((MISession.getCurrentSession())) Then
            ' Try to set as OrgID|... string
            Dim orgId As String = DirectCast(MISession.getCurrentSession(), MISession).sOrgId
            Select Case key
                Case "QBCompanyFile", "MSSBACompanyName", "SAECompanyFile", "SSACompanyFile", "SPTCompanyFile", "IntacctCompanyFile"
                    ' Example: with stored "A1|x", org B2 and value "y", the value becomes a
                    ' string holding both pairs.
                    value = SetPipedString(setting, CType(value, String), orgId)
                Case "RequiredFieldColor", "GanttPOColor", "GanttWOColor", "GanttMOColor", "GanttSOColor",
                     "RoutingSetupPhase", "RoutingQueuePhase", "RoutingRunPhase", "RoutingWaitPhase",
                     "WCLoadAvail", "WCLoadUsed", "WCLoadOTAvail", "WCLoadOTUsed", "WCLoadOverload",
                     "GanttPOBackColor", "GanttSOBackColor", "GanttMPSBackColor", "GanttPOMOCurrentWeekColor",
                     "GanttPOWOCurrentWeekColor", "MainToolbarColor"
                    ' Example: with stored "Red", org A1 and "Blue", the value becomes
                    ' "Red;A1|Blue".
                    value = SetAppSettingWithDefault(setting, CType(value, String), orgId)
            End Select
        End If

        ' always set the memory copy
        AppSettings(key) = value

        ' The file is reloaded on every call, not reused from Init. Keys saved by others since
        ' startup are kept in the file, but the memory copy does not pick them up. The memory copy
        ' is updated before this load, so a load that throws leaves memory and file out of step.
        Dim configFile As New FileInfo(configFilePath)
        Dim xmlSettingsFile As New XmlDocument

        ' Load the machine specific .config file.
        If configFile.Exists Then
            xmlSettingsFile.Load(configFile.FullName)
        Else
            xmlSettingsFile.AppendChild(xmlSettingsFile.CreateElement("configuration"))
        End If

        ' Look for <configuration>...</configuration> 
        ' within that we need <appSettings>...</appSettings>
        ' and within that are the <add key="name" value="value"/> items 
        ' which are what we want. name="key", value="value"

        Dim bFound As Boolean = False

        If xmlSettingsFile("configuration")("appSettings") Is Nothing Then
            xmlSettingsFile("configuration").AppendChild(xmlSettingsFile.CreateElement("appSettings"))
        End If

        ' Only the first add element whose key matches is changed.
        For Each xmlLine As Xml.XmlNode In xmlSettingsFile("configuration")("appSettings")
            If xmlLine.Name = "add" Then
                If xmlLine.Attributes.GetNamedItem("key").Value = key Then
                    xmlLine.Attributes.GetNamedItem("value").Value = value
                    bFound = True
                    Exit For
                End If
            End If
        Next

        ' Didn't find the "add key..." line so add it.
        If Not bFound Then
            ' A missing key is added as a new add element at the end of appSettings.
            Dim xmlAddKey As XmlNode
            xmlAddKey = xmlSettingsFile.CreateElement("add")
            xmlAddKey.Attributes.Append(xmlSettingsFile.CreateAttribute("key")).Value = key
            xmlAddKey.Attributes.Append(xmlSettingsFile.CreateAttribute("value")).Value = value
            xmlSettingsFile("configuration")("appSettings").AppendChild(xmlAddKey)
        End If

        ' The whole document is written back to the same path.
        xmlSettingsFile.Save(configFile.FullName)

    End Sub

#Region "QBO Integration Considerations"

    ''' <summary>
    ''' Return the QBO OAuth Client ID
    ''' </summary>
    Public ReadOnly Property QBOClientId(Optional serNum As String = vbNullString) As String
        Get
            ' need to decyrpt the value stored in ZenveNor
            If MIGlobalUtils.RunningInDebugConfiguration() Then
                ' A debug configuration selects the development client id. The serial number is
                ' passed through unchanged to the key manager.
                Return ZenveNorClient.GetValue(ZenveNorClient.ReqKey.Dev_QBOClientId, serNum)
            Else
                Return ZenveNorClient.GetValue(ZenveNorClient.ReqKey.SRN_QBOClientId, serNum)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Return the QBO OAuth Client Secret
    ''' </summary>
    Public ReadOnly Property QBOClientSecret(Optional serNum As String = vbNullString) As String
        Get
            ' need to decyrpt the value stored in ZenveNor
            If MIGlobalUtils.RunningInDebugConfiguration() Then
                ' This uses the same debug or release pairing as QBOClientId, so the id and the
                ' secret always come from the same configuration.
                Return ZenveNorClient.GetValue(ZenveNorClient.ReqKey.Dev_QBOClientSecret, serNum)
            Else
                Return ZenveNorClient.GetValue(ZenveNorClient.ReqKey.SRN_QBOClientSecret, serNum)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Return the QBO Data Base URLs
    ''' </summary>
    Public ReadOnly Property QBODataBaseUrl() As String
        Get
            ' A debug configuration targets the sandbox API host. Both hosts end with a slash so
            ' relative paths can be appended.
            If MIGlobalUtils.RunningInDebugConfiguration() Then
                Return "https://sandbox-quickbooks.api.intuit.com/"
            Else
                Return "https://quickbooks.api.intuit.com/"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Return the key used to protect the encrypted oAuth tokens stored as files on the IxviLor Client Server.
    ''' </summary>
    Public Shared ReadOnly Property QBOSecurityKey(Optional serNum As String = vbNullString) As String
        Get
            ' need to decyrpt the value stored in ZenveNor
            Return ZenveNorClient.GetValue(ZenveNorClient.ReqKey.SRN_QBOSecurityKey, serNum)
        End Get
    End Property

    ''' <summary>
    ''' Return the number of seconds to wait for some specific QBO API Service Requests before timing out
    ''' </summary>
    Public ReadOnly Property QBOSecondsToWaitForServiceResults() As Short
        Get
            ' The value is in seconds.
            Return 60
        End Get
    End Property

    ''' <summary>
    ''' Specifies the maximum string lenght of a label for creating an Account object in QBO.
    ''' </summary>
    Public ReadOnly Property QBOMaximumAccountNameLength() As Byte
        Get
            ' Returned as a Byte, so this limit can never exceed 255.
            Return 100
        End Get
    End Property

    ''' <summary>
    ''' Specifies the maximum string lenght of a label for creating an Account object in QBO.
    ''' </summary>
    Public ReadOnly Property QBOMaximumOtherNameLength() As Byte
        Get
            ' Other names use the same limit as account names.
            Return 100
        End Get
    End Property

    ''' <summary>
    ''' Specifies the URL to QBO online.
    ''' </summary>
    Public ReadOnly Property QBOUIBaseUrl() As String
        Get
            ' The sandbox web UI is used in debug configurations. Both values end with a slash.
            If MIGlobalUtils.RunningInDebugConfiguration() Then
                Return "https://sandbox.qbo.intuit.com/app/"
            Else
                Return "https://qbo.intuit.com/app/"
            End If

        End Get
    End Property

    ''' <summary>
    ''' Specifies the Sales Transaction Extension to view/edit a QBO Sales Transaction from the web.
    ''' </summary>
    Public ReadOnly Property QBOSalesTransactionUrlExtension() As String
        Get
            ' The string ends with "=", so a transaction id is appended directly after it.
            Return "?txnId="
        End Get
    End Property

    ''' <summary>
    ''' Specifies the address to be used in the url to listen for an authorization code from QBO.
    ''' The QBOListener Windows Service will monitor this address for the Authorization Code sent from Intuit.
    ''' </summary>
    Public ReadOnly Property QBOInternalListenerBaseAddress() As String
        Get
            ' used by the QBO Service to listen for Callback Authorization and Summit events
            If MIGlobalUtils.RunningInDebugConfiguration() Then
                ' The host stays local in both builds. Only the scheme changes: http in debug,
                ' https otherwise. The port comes from QBOListenerStartingPort.
                Return "http://localhost"
            Else
                Return "https://localhost"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Specifies the address to be used in the url to listen for an authorization code from QBO.
    ''' The QBOListener Windows Service will monitor this address for the Authorization Code sent from Intuit.
    ''' </summary>
    Public ReadOnly Property QBOExternalListenerBaseAddress() As String
        Get
            ' In debug this matches the internal address. Otherwise it is a public https host.
            If MIGlobalUtils.RunningInDebugConfiguration() Then
                Return "http://localhost"
            Else
                Return "https://qbocallback.vendor.example"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the Port (endpoint) for listening for an authorization code from QBO.
    ''' </summary>
    ''' <returns>(Int) Port Number</returns>
    ''' <remarks>
    ''' The QBOListener Windows Service will monitor this address and port combination for the Authorization Code sent from Intuit.
    ''' </remarks>
    Public ReadOnly Property QBOListenerStartingPort() As Integer
        Get
            If MIGlobalUtils.RunningInDebugConfiguration() Then
                ' Debug and release use different ports. Both fall within the valid TCP range of 0
                ' to 65535.
                Return 65521
            Else
                Return 44301
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the Scopes determining what services requested by a Client App are Authorized by the User.
    ''' </summary>
    ''' <returns>{List of SCOPES as defined by Intuit}</returns>
    Public ReadOnly Property QBOScopes As String
        Get
            ' A single scope string, limited to the accounting service.
            Return "com.intuit.quickbooks.accounting"
        End Get
    End Property

    ''' <summary>
    ''' Returns Intuits URI to perform service discovery
    ''' </summary>
    ''' <returns>(string) the URI used to determine what Intuit makes available.</returns>
    Public ReadOnly Property QBODiscoveryURI As String
        Get
            ' The sandbox discovery document pairs with the sandbox hosts chosen above in debug.
            If MIGlobalUtils.RunningInDebugConfiguration() Then
                Return "https://developer.api.intuit.com/.well-known/openid_sandbox_configuration/"
            Else
                Return "https://developer.api.intuit.com/.well-known/openid_configuration/"
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns the location intended for saving the TokenData for testing....
    ''' </summary>
    ''' <value>File</value>
    ''' <returns>Filespec within the app settings where the file was written for TESTING, otherwise empty string indicating save to IxviLorClient.</returns>
    Public Shared ReadOnly Property QBOTokenDataFilepath As String
        Get
            ' Shared, so it can be read without an instance. Only a debug configuration gets a
            ' fixed local file path.
            If MIGlobalUtils.RunningInDebugConfiguration() Then
                Return "C:\MM\ixvilor-manufacturing-6\FullBuild\QBOAPITests\QBOTokenData.xml"
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Extension added to the base Call-Back URL address to for QBO Authorization and Summit Events.
    ''' </summary>
    ''' <value>Listener Callback Urls</value>
    ''' <returns>Which of the Callback Listener Endpoints is active for the given URL</returns>
    ''' <remarks>Inspects the httpListenerContext request Url extension for the type of Callback Listener Endpoint.</remarks>
    Public ReadOnly Property QBOCallbackExtension As String
        Get
            ' The value is relative, with no leading slash and a trailing slash, so it follows a
            ' base address that ends with a slash.
            Return "api/oauth/"
        End Get
    End Property

#End Region

End Class
