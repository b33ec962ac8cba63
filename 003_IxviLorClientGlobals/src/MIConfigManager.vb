#Region "Imports statements"

Imports System.Data.SqlClient

Imports System.Xml
Imports IxviLor.ClientGlobals.gSageCompShipViasID
Imports IxviLor.ClientGlobals.gSageCompProductLines
Imports IxviLor.ClientGlobals.gSageCompFreightTerms
Imports IxviLor.Client.Data
Imports System.Runtime.CompilerServices

#End Region


''' <summary>
''' Holds per-user and company-wide settings for the current thread: user preferences live in an
''' XML document rooted at userConfig, and company options live as XML text in the optXml column
''' of an options row. Loading and saving of the user document happen only in handlers
''' subscribed to the two shared events.
''' </summary>
Public Class MIConfigManager

    ''' <summary>
    ''' Each thread has its own copy of these fields, so settings loaded on one thread are not
    ''' visible on another.
    ''' </summary>
    <ThreadStatic()> Private Shared _appSettings As MIAppSettings

    Public Shared Property AppSettings() As MIAppSettings
        Get
            If _appSettings Is Nothing Then _appSettings = New MIAppSettings
            Return _appSettings
        End Get
        Set(ByVal value As MIAppSettings)
            _appSettings = value
        End Set
    End Property

    ''' <summary>
    ''' This is the per-user document, with one child element per setting under the userConfig
    ''' root. Every helper reaches settings through UserConfig("userConfig"), so the root must
    ''' carry that exact name.
    ''' </summary>
    <ThreadStatic()> Public Shared UserConfig As XmlDocument
    ''' <summary>
    ''' This is the company options row. Its optXml column holds the options XML that the
    ''' setting-name-only overloads of GetOptionXML and SetOptionXml read and write.
    ''' </summary>
    <ThreadStatic()> Public Shared Options As DataRow
    <ThreadStatic()> Public Shared HomeCCD As DataRow
    ''' <summary>
    ''' This is created on the first InitXml call if it is not already set, and later calls keep
    ''' it.
    ''' </summary>
    <ThreadStatic()> Public Shared LayoutInfo As UILayoutInfo

    ''' <summary>
    ''' Subscribers fill or refresh UserConfig. With no subscriber, RaiseEvent does nothing and
    ''' the in-memory document stays as it is.
    ''' </summary>
    Public Shared Event LoadUserConfigTrigger(ByVal useCache As Boolean)
    ''' <summary>
    ''' Subscribers persist UserConfig. Every method here that changes the document raises this
    ''' event at once, so each single change is saved on its own.
    ''' </summary>
    Public Shared Event SaveUserConfigTrigger()

#Region "User Config Manager"

    ''' <summary>
    ''' Replaces UserConfig with a new document built from configText, or with an empty
    ''' userConfig root when the text is blank. Malformed text makes LoadXml throw, and the
    ''' fresh document stays empty.
    ''' </summary>
    Public Shared Sub InitXml(Optional ByVal configText As String = "")
        UserConfig = New XmlDocument()
        If configText.Trim.Length > 0 Then
            UserConfig.LoadXml(configText)
        End If
        ' This guarantees a root element exists. If the loaded text has a root with a
        ' different name, no userConfig element is added and later lookups by that name return
        ' Nothing.
        If UserConfig.DocumentElement Is Nothing Then
            Dim element As XmlElement = UserConfig.CreateElement("userConfig")
            UserConfig.AppendChild(element)
        End If
        ' The layout object is kept across re-initialisation, so only the XML is reset.
        If LayoutInfo Is Nothing Then LayoutInfo = New UILayoutInfo()
    End Sub

    ''' <summary>
    ''' Writes one preference as the inner text of the child element named key, creating the
    ''' element if needed, and then saves.
    ''' </summary>
    Public Shared Sub SetUserConfigSetting(ByVal key As String, ByVal value As String)
        If UserConfig Is Nothing Then
            InitXml()
        Else
            ' The document is reloaded without cache before writing, so the change is applied
            ' on top of the freshest stored copy rather than a stale one.
            LoadUserConfig(False)
        End If
        Dim node As XmlNode

        node = UserConfig("userConfig")(key)
        If node Is Nothing Then
            node = UserConfig.CreateElement(key)
            UserConfig("userConfig").AppendChild(node)
        End If
        ' Setting InnerText replaces any existing content, so a value written twice under one
        ' key leaves one element holding the latest value.
        node.InnerText = value

        SaveUserConfig()
    End Sub

    ''' <summary>
    ''' Deletes the element for key and saves only when something was actually removed. A
    ''' missing key causes no save.
    ''' </summary>
    Public Shared Sub RemoveUserConfigSetting(ByVal key As String)
        If UserConfig Is Nothing Then
            InitXml()
        Else
            LoadUserConfig(True)
        End If
        Dim node As XmlNode

        node = UserConfig("userConfig")(key)
        ' This check is why SetToolbarKeyboardShortcuts can call this for a toolbar that never
        ' had shortcuts stored.
        If node IsNot Nothing Then
            UserConfig("userConfig").RemoveChild(node)
            SaveUserConfig()
        End If
    End Sub

    Public Shared Sub SaveUserConfig()
        RaiseEvent SaveUserConfigTrigger()
    End Sub

    Public Shared Sub LoadUserConfig(Optional ByVal useCache As Boolean = True)
        RaiseEvent LoadUserConfigTrigger(useCache)
    End Sub


    ''' <summary>
    ''' Returns a preference as text. A built-in default is used when the element is missing or
    ''' empty, for example "25" for pageSize or "False" for overridePOEmailAddress, and any
    ''' other unknown key defaults to "".
    ''' </summary>
    Public Shared Function GetUserConfigSetting(ByVal key As String, Optional ByVal useCache As Boolean = True) As String
        Dim result As String = ""
        Dim node As XmlNode

        ' The defaults are chosen before loading so that the stored value can override them.
        ' For example, a pageSize element holding "50" yields "50", while an absent or empty
        ' one yields "25".
        Select Case key
            Case "transCompReportSw" : result = "0"
            Case "shortcuts" : result = ""
            Case "shopOpsScheduleSort" : result = "0"
            Case "xbuyOrdLvl" : result = "0"
            Case "pageSize" : result = CStr(25)
            Case "userEmail" : result = ""
            Case "overridePOEmailAddress" : result = CStr(False)
            Case "poDefaultDetailLocation" : result = CStr(CByte(gPODefaultDetailLocation.Details))
        End Select
        If UserConfig Is Nothing Then
            InitXml()
        Else
            LoadUserConfig(useCache)
        End If
        node = UserConfig("userConfig")(key)
        ' An empty element counts as unset, so clearing a value by writing "" brings the
        ' default back on the next read.
        If node IsNot Nothing AndAlso node.InnerText <> "" Then
            result = node.InnerText
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the element for key so callers can build nested settings under it. A missing
    ''' element is created empty and saved right away, so the result is never Nothing.
    ''' </summary>
    Public Shared Function GetUserConfigSettingNode(ByVal key As String) As XmlElement
        If UserConfig Is Nothing Then
            InitXml()
        Else
            LoadUserConfig()
        End If
        Dim node As XmlElement

        node = UserConfig("userConfig")(key)
        If node Is Nothing Then
            node = UserConfig.CreateElement(key)
            UserConfig("userConfig").AppendChild(node)
            SaveUserConfig()
        End If
        Return node

    End Function

    ''' <summary>
    ''' Finds a direct child of parent by element name. The element is created with UserConfig,
    ''' so parent must belong to that document or AppendChild throws. With addIfMissing False, a
    ''' missing child returns Nothing.
    ''' </summary>
    Public Shared Function GetUserConfigSubNode(ByVal key As String, ByVal parent As XmlElement, Optional ByVal addIfMissing As Boolean = True) As XmlElement
        Dim node As XmlElement
        node = parent(key)
        If node Is Nothing Then
            If addIfMissing = True Then
                node = UserConfig.CreateElement(key)
                parent.AppendChild(node)
                SaveUserConfig()
            End If
        End If
        Return node
    End Function

    ''' <summary>
    ''' Finds the first child of parent whose element name is key and whose name attribute
    ''' equals name, so several same-named elements can be told apart. When none matches, it can
    ''' append one and save.
    ''' </summary>
    Public Shared Function GetUserConfigNamedSubNode(ByVal name As String, ByVal key As String, ByVal parent As XmlElement, Optional ByVal addIfMissing As Boolean = True) As XmlElement
        ' The loop variable is typed as XmlElement, so parent is expected to hold only element
        ' children. A text or comment child would fail the cast.
        For Each elem As XmlElement In parent.ChildNodes
            If elem.Name = key AndAlso elem.GetAttribute("name") = name Then
                Return elem
            End If
        Next
        If addIfMissing Then
            Dim node As XmlElement

            node = UserConfig.CreateElement(key)
            parent.AppendChild(node)
            node.SetAttribute("name", name)
            SaveUserConfig()
            Return node
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Company option stored in the options XML. Boolean.TryParse accepts "True" or "False" in
    ''' any case, and a missing option reads as "", which fails parsing and gives False.
    ''' </summary>
    Public Shared Property CopyCustomFieldsFromItemsToPODetails() As Boolean
        Get
            Dim copyCustomFields As Boolean
            If Boolean.TryParse(GetOptionXML("copyCustomFieldsFromItemsToPODetails"), copyCustomFields) Then
                Return copyCustomFields
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            SetOptionXml("copyCustomFieldsFromItemsToPODetails", CStr(value))
        End Set
    End Property

    ''' <summary>
    ''' For this option and the two below, an absent or unparsable value means restricting is
    ''' on, so the default is True rather than False.
    ''' </summary>
    Public Shared Property RestrictInactiveItemsOnPOs() As Boolean
        Get
            Dim restrictOnPOs As Boolean
            If Boolean.TryParse(GetOptionXML("restrictInactiveItemsOnPOs"), restrictOnPOs) Then
                Return restrictOnPOs
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            SetOptionXml("restrictInactiveItemsOnPOs", CStr(value))
        End Set
    End Property

    Public Shared Property RestrictInactiveItemsOnMOs() As Boolean
        Get
            Dim restrictOnMOs As Boolean
            If Boolean.TryParse(GetOptionXML("restrictInactiveItemsOnMOs"), restrictOnMOs) Then
                Return restrictOnMOs
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            SetOptionXml("restrictInactiveItemsOnMOs", CStr(value))
        End Set
    End Property

    Public Shared Property RestrictInactiveItemsOnBOMs() As Boolean
        Get
            Dim restrictOnBOMs As Boolean
            If Boolean.TryParse(GetOptionXML("restrictInactiveItemsOnBOMs"), restrictOnBOMs) Then
                Return restrictOnBOMs
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            SetOptionXml("restrictInactiveItemsOnBOMs", CStr(value))
        End Set
    End Property

    ''' <summary>
    ''' With drvMioptn given, the value is read from and written to that row view's optXml.
    ''' Otherwise the shared Options row is used, so a settings screen can edit a row view
    ''' before it is committed.
    ''' </summary>
    Public Shared Property UseAzureFileStorage(Optional ByVal drvMioptn As DataRowView = Nothing) As Boolean
        Get
            Dim useAzureStorage As Boolean
            Dim valueString As String
            If drvMioptn Is Nothing Then
                valueString = GetOptionXML("useAzureFileStorage")
            Else
                valueString = GetOptionXML(drvMioptn, "useAzureFileStorage")
            End If
            If Boolean.TryParse(valueString, useAzureStorage) Then
                Return useAzureStorage
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If drvMioptn Is Nothing Then
                SetOptionXml("useAzureFileStorage", CStr(value))
            Else
                SetOptionXml(drvMioptn, "useAzureFileStorage", CStr(value))
            End If
        End Set
    End Property

    Public Shared Property AzureFileStorageAccountName(Optional ByVal drvMioptn As DataRowView = Nothing) As String
        Get
            If drvMioptn Is Nothing Then
                Return GetOptionXML("azureFileStorageAccountName")
            Else
                Return GetOptionXML(drvMioptn, "azureFileStorageAccountName")
            End If
        End Get
        Set(value As String)
            If drvMioptn Is Nothing Then
                SetOptionXml("azureFileStorageAccountName", value)
            Else
                SetOptionXml(drvMioptn, "azureFileStorageAccountName", value)
            End If
        End Set
    End Property

    Public Shared Property AzureFileStorageAccountShareName(Optional ByVal drvMioptn As DataRowView = Nothing) As String
        Get
            If drvMioptn Is Nothing Then
                Return GetOptionXML("azureFileStorageAccountShareName")
            Else
                Return GetOptionXML(drvMioptn, "azureFileStorageAccountShareName")
            End If
        End Get
        Set(value As String)
            If drvMioptn Is Nothing Then
                SetOptionXml("azureFileStorageAccountShareName", value)
            Else
                SetOptionXml(drvMioptn, "azureFileStorageAccountShareName", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The account key is stored encrypted in the options XML. The getter decrypts it and the
    ''' setter encrypts it, so callers always handle plain text.
    ''' </summary>
    Public Shared Property AzureFileStorageAccountKey(Optional ByVal drvMioptn As DataRowView = Nothing) As String
        Get
            Dim encryptedValue As String
            If drvMioptn Is Nothing Then
                encryptedValue = GetOptionXML("azureFileStorageAccountKey")
            Else
                encryptedValue = GetOptionXML(drvMioptn, "azureFileStorageAccountKey")
            End If
            ' An empty stored value skips decryption and reads back as String.Empty.
            If String.IsNullOrEmpty(encryptedValue) = False Then
                Return EncDec.PWDecrypt(encryptedValue, Nothing)
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            Dim valueToSave As String
            ' An empty key is stored as an empty string without encryption, which pairs with
            ' the getter's empty check.
            If String.IsNullOrEmpty(value) = False Then
                valueToSave = EncDec.PWEncrypt(value, Nothing)
            Else
                valueToSave = String.Empty
            End If
            If drvMioptn Is Nothing Then
                SetOptionXml("azureFileStorageAccountKey", valueToSave)
            Else
                SetOptionXml(drvMioptn, "azureFileStorageAccountKey", valueToSave)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a per-user preference, unlike the company options above. A missing or unparsable
    ''' value means inactive items are hidden.
    ''' </summary>
    Public Shared Property AlwaysHideInactiveItems() As Boolean
        Get
            Dim hideInactive As Boolean
            If Boolean.TryParse(GetUserConfigSetting("alwaysHideInactiveItems"), hideInactive) = True Then
                Return hideInactive
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            SetUserConfigSetting("alwaysHideInactiveItems", CStr(value))
        End Set

    End Property

    ''' <summary>
    ''' The stored text is converted with CInt. With nothing stored, the default "25" gives 25.
    ''' </summary>
    Public Shared Function GetPageSize(Optional ByVal useCache As Boolean = True) As Integer
        Return CInt(GetUserConfigSetting("pageSize", useCache))
    End Function

    Public Shared Sub SetPageSize(ByVal pagesize As Integer)
        SetUserConfigSetting("pageSize", CStr(pagesize))
    End Sub

    ''' <summary>
    ''' Returns the dashboards element, or Nothing when the user has none. This does not call
    ''' InitXml, so UserConfig must already exist.
    ''' </summary>
    Public Shared Function GetDashboardNode() As XmlNode
        LoadUserConfig()
        Return UserConfig.DocumentElement.Item("dashboards")
    End Function

    ''' <summary>
    ''' Appends the given node under the root and saves. A Nothing argument is ignored, which
    ''' lets Clear pass on a missing dashboards node.
    ''' </summary>
    Public Shared Sub SetDashboardNode(ByVal dashboardsNode As XmlNode)
        If dashboardsNode IsNot Nothing Then
            UserConfig.DocumentElement.AppendChild(dashboardsNode)
            SaveUserConfig()
        End If
    End Sub

    Public Shared Function GetUserEmail() As String
        Return GetUserConfigSetting("userEmail")
    End Function

    Public Shared Sub SetUserEmail(ByVal emailAddress As String)
        SetUserConfigSetting("userEmail", emailAddress)
    End Sub

    ''' <summary>
    ''' Reads the stored text, which defaults to "False" when unset, and converts it with
    ''' Convert.ToBoolean.
    ''' </summary>
    Public Shared Function GetOverridePOEmailAddress() As Boolean
        Dim override As String
        override = GetUserConfigSetting("overridePOEmailAddress")
        Return Convert.ToBoolean(override)
    End Function

    Public Shared Sub SetOverridePOEmailAddress(ByVal emailOverride As Boolean)
        SetUserConfigSetting("overridePOEmailAddress", CStr(emailOverride))
    End Sub

    ''' <summary>
    ''' Returns the stored shortcut text. The first time it is called with no shortcuts element,
    ''' it creates one seeded from the MyShortcuts application setting and saves it, so later
    ''' calls return that seeded value.
    ''' </summary>
    Public Shared Function GetShortcuts() As String
        LoadUserConfig()
        If UserConfig Is Nothing Then
            Return ""
        ElseIf UserConfig("userConfig")("shortcuts") Is Nothing Then
            Dim node As XmlElement
            node = UserConfig.CreateElement("shortcuts")
            node.InnerText = CStr(AppSettings.GetAppSetting("MyShortcuts", Nothing))
            UserConfig("userConfig").AppendChild(node)
            SaveUserConfig()
            Return node.InnerText
        End If
        Return UserConfig("userConfig")("shortcuts").InnerText
    End Function

    Public Shared Sub SetShortcuts(ByVal shortcuts As String)
        SetUserConfigSetting("shortcuts", shortcuts)
    End Sub

    ''' <summary>
    ''' Get keyboard shortcuts for toolbars with unique IDs
    ''' </summary>
    ''' <param name="idKey">UI unique ID</param>
    ''' <param name="toolBarKey">Toolbar key</param>
    ''' <returns>Dictionary (Tool_Key, Shortcut_Key)</returns>
    ''' <remarks>Default delimiters are used for serialization</remarks>
    Public Shared Function GetToolbarKeyboardShortcuts(ByVal idKey As String, ByVal toolBarKey As String) As Dictionary(Of String, Integer)
        ' The setting key is built from both ids. For example, idKey "PO" with toolBarKey
        ' "Main" reads "PO_Main_KeyboardShortcuts".
        Dim kbstr As String = GetUserConfigSetting(String.Format("{0}_{1}_KeyboardShortcuts", idKey, toolBarKey))
        If String.IsNullOrWhiteSpace(kbstr) = False Then
            Dim kbArr As String() = kbstr.Split(";"c)
            ' Stored text has the form "Save:131155;Print:131152", which maps to Save→131155
            ' and Print→131152. Each entry must be a key and an integer joined by a colon,
            ' with every tool key appearing once, or the split index or ToDictionary throws.
            Return (From s As String In kbArr
                    Select s.Split(":"c)).ToDictionary(Function(s) s(0), Function(s) CInt(s(1)))
        End If
        Return New Dictionary(Of String, Integer)
    End Function

    ''' <summary>
    ''' Sets keyboard shortcuts
    ''' </summary>
    ''' <param name="idKey">UI unique ID</param>
    ''' <param name="toolBarKey">Toolbar key</param>
    ''' <param name="toolKeyboardShortcuts">Dictionary (Tool_Key, Shortcut_Key)</param>
    ''' <remarks>Default delimiters are used for serialization</remarks>
    Public Shared Sub SetToolbarKeyboardShortcuts(ByVal idKey As String, ByVal toolBarKey As String, ByVal toolKeyboardShortcuts As Dictionary(Of String, Integer))
        ' Serialises the dictionary into the same "key:value;key:value" form that
        ' GetToolbarKeyboardShortcuts parses.
        Dim kbstr As String = String.Join(";", (From kv As KeyValuePair(Of String, Integer) In toolKeyboardShortcuts Select String.Format("{0}:{1}", kv.Key, kv.Value)))
        Dim idStr As String = String.Format("{0}_{1}_KeyboardShortcuts", idKey, toolBarKey)
        ' An empty dictionary removes the setting instead of storing "", so no empty element
        ' is left behind.
        If kbstr.Length > 0 Then SetUserConfigSetting(idStr, kbstr) Else RemoveUserConfigSetting(idStr)
    End Sub

    ''' <summary>
    ''' The enum is stored as its byte value in text form. The default comes from the Details
    ''' member when nothing is stored.
    ''' </summary>
    Public Shared Function GetPODefaultDetailLocation() As gPODefaultDetailLocation
        Return CByte(GetUserConfigSetting("poDefaultDetailLocation"))
    End Function

    Public Shared Sub SetPODefaultDetailLocation(ByVal poDefaultDetailLocation As gPODefaultDetailLocation)
        SetUserConfigSetting("poDefaultDetailLocation", CStr(CByte(poDefaultDetailLocation)))
    End Sub

    ''' <summary>
    ''' Wipes every user preference except e-mail, PO e-mail override, shortcuts, PO detail
    ''' location and dashboards. These values are read first, the root is emptied and saved, and
    ''' then each is written back.
    ''' </summary>
    Public Shared Sub Clear()
        Dim userEmail As String
        Dim overridePOEmailAddress As String
        Dim shortcuts As String
        Dim poDefaultDetailLocation As gPODefaultDetailLocation
        Dim dashboardNode As XmlNode

        userEmail = GetUserEmail()
        overridePOEmailAddress = CStr(GetOverridePOEmailAddress())
        shortcuts = GetShortcuts()
        poDefaultDetailLocation = GetPODefaultDetailLocation()

        ' The dashboards node is kept as an object reference. RemoveAll detaches it but does
        ' not destroy it, so it can be appended again intact.
        dashboardNode = GetDashboardNode()
        ' RemoveAll also drops the root's attributes, not just its child elements.
        UserConfig.DocumentElement.RemoveAll()
        SaveUserConfig()

        ' Each restore step below saves separately through SetUserConfigSetting, so the stored
        ' document is written several times during one Clear.
        SetDashboardNode(dashboardNode)

        SetUserEmail(userEmail)
        SetOverridePOEmailAddress(CBool(overridePOEmailAddress))
        SetShortcuts(shortcuts)
        SetPODefaultDetailLocation(poDefaultDetailLocation)
    End Sub

    ''' <summary>
    ''' Company option read from the shared Options row. It is False when absent or unparsable.
    ''' </summary>
    Public Shared Function GetDisplayEXTInInfoCenter() As Boolean
        Dim displayEXTInInfoCenter As Boolean
        If Boolean.TryParse(GetOptionXML("displayEXTInInfoCenter"), displayEXTInInfoCenter) Then
            Return displayEXTInInfoCenter
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes into the caller's optXml string rather than the shared Options row, so the caller
    ''' decides where the changed XML is stored. On an invalid name or unloadable XML the string
    ''' is left unchanged.
    ''' </summary>
    Public Shared Sub SetDisplayEXTInInfoCenter(ByVal value As Boolean, ByRef optXml As String)
        SetOptionXml("displayEXTInInfoCenter", CStr(value), optXml)
    End Sub

    ''' <summary>
    ''' The setter stores the enum as a number, and Enum.TryParse accepts numeric text as well
    ''' as member names. An empty or unparsable value falls back to Dashboard.
    ''' </summary>
    Public Shared Function GetDefaultInfoCenterEXTPage() As gDefaultInfoCenterEXTPage
        Dim enumVal As gDefaultInfoCenterEXTPage
        Dim defaultInfoCenterEXTPageStr As String
        defaultInfoCenterEXTPageStr = GetOptionXML("defaultInfoCenterEXTPage")
        If [Enum].TryParse(defaultInfoCenterEXTPageStr, enumVal) Then
            Return enumVal
        Else
            Return gDefaultInfoCenterEXTPage.Dashboard
        End If
    End Function

    Public Shared Sub SetDefaultInfoCenterEXTPage(ByVal value As gDefaultInfoCenterEXTPage, ByRef optXml As String)
        SetOptionXml("defaultInfoCenterEXTPage", CStr(CByte(value)), optXml)
    End Sub

#End Region

#Region "Option Xml Mgr"

    ''' <summary>
    ''' Accepts only names from a fixed list. Array.IndexOf uses case-sensitive matching, so
    ''' "smtpport" is rejected while "SMTPPort" is accepted.
    ''' </summary>
    Private Shared Function CheckValidOptionXmlSetting(ByVal setting As String) As Boolean
        Dim validSettings As String() = {"SMTPServer", "SMTPFrom", "SMTPCC", "SMTPUserId",
                                         "SMTPPwd", "SMTPNeedsAuth", "sltSOSw",
                                         "poInvoiceBillRefType", "SMTPBCC", "SAESalesTransfer",
                                         "SAEPostAPInvoice", "SAECurrencyRateSource",
                                         "SAECurrencyRateType", "customReportsDir",
                                         "checkPastSession", "QBClassesFromJobs",
                                         "LaborTrackerDataDir", "SPTVersionNumber",
                                         "slAssignAuthSw", "QBAPAccount",
                                         "POEmailBodyText", "POEmailReadReceipt",
                                         "POAttachmentsPath", "slPreassignSw",
                                         "defaultChkValidEndDt", "QBDefaultSite",
                                         "QBAIPrevEnabled", "askCreateSOFromMO",
                                         "glUnitDec", "glTotalDec", "glQtyDec",
                                         "SMTPPort", "SMTPUseSSL", "QBAllowMultiloc",
                                         "versionHist", "SSAVersion", "QBSalesTransfer",
                                         "UpdateItemWarehouseOnSalesTransfer",
                                         "SSATaxExpenseAccount", "SSAJobIdOnly", "SPTJobIdOnly",
                                         "EngModule", "EngPath", "EngBOMTemplatePath", "EngItemDelim",
                                         "EngItemPos", "EngItemDupeDigits", "SAEAutoSync",
                                         "CompBackColor",
                                         "AcctQBOIsConnected", "AcctQBOAccessToken",
                                         "AcctQBORefreshToken", "AcctQBORealmID",
                                         "AcctQBOTokenIssueDate", "QBOAllowMultiloc",
                                         "QBODefaultSite", "QBOClassesFromJobs",
                                         "binReqSw",
                                         "copyCustomFieldsFromItemsToPODetails",
                                         "restrictInactiveItemsOnPOs",
                                         "restrictInactiveItemsOnMOs",
                                         "restrictInactiveItemsOnBOMs",
                                         "displayEXTInInfoCenter", "defaultInfoCenterEXTPage",
                                         "QBOCompanyCountry", "QBODefaultTaxCode",
                                         "useAzureFileStorage", "azureFileStorageAccountName",
                                         "azureFileStorageAccountShareName",
                                         "azureFileStorageAccountKey",
                                         "AllowMrpFromMOToConsiderStock",
                                         "IncludeSubAssembliesWhenCreatingMrpFromMO"
                                        }


        ' A rejected name shows a warning box to the user. Callers then skip the write, or
        ' return "" on a read.
        If Array.IndexOf(validSettings, setting) < 0 Then
            MessageBox.Show("Invalid Option Setting " & setting & "!", "",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Updates one option inside the optXml column of the given row view. BeginEdit and EndEdit
    ''' commit the change through the view into its row.
    ''' </summary>
    Public Shared Sub SetOptionXml(ByRef drv As DataRowView, ByVal setting As String, ByVal value As String)

        If CheckValidOptionXmlSetting(setting) = True Then
            Dim optionsXml As String
            optionsXml = CStr(drv.Item("optXml"))
            Dim optDom As New XmlDocument
            Try

                ' A blank column starts a fresh options root, so the first setting ever
                ' written creates the document.
                If optionsXml.Trim.Length = 0 Then
                    optDom.LoadXml("<options></options>")
                Else
                    optDom.LoadXml(optionsXml)
                End If

                Dim rootElem As XmlElement = optDom.DocumentElement

                Dim node As XmlElement = rootElem.Item(setting)
                If node Is Nothing Then
                    node = optDom.CreateElement(setting)
                    rootElem.AppendChild(node)
                End If
                node.InnerText = value
                ' The row is only touched after the XML was rebuilt without error.
                drv.BeginEdit()
                drv.Item("optXml") = rootElem.OuterXml
                drv.EndEdit()

            Catch ex As Exception
                ' If the stored text cannot be loaded as XML, the column is reset to empty,
                ' which drops every option it held.
                drv.BeginEdit()
                drv.Item("optXml") = ""
                drv.EndEdit()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Works on a copy of the shared row's optXml and writes it back only when the update
    ''' succeeded. An invalid name or unloadable XML leaves Options unchanged.
    ''' </summary>
    Public Shared Sub SetOptionXml(ByVal setting As String, ByVal value As String)
        Dim optXml As String = CStr(Options("optXml"))
        If SetOptionXml(setting, value, optXml) = True Then
            Options("optXml") = optXml
        End If
    End Sub

    ''' <summary>
    ''' Updates one option inside optionsXml and returns True. On an invalid name or unloadable
    ''' XML it returns False and leaves optionsXml as it was.
    ''' </summary>
    Public Shared Function SetOptionXml(ByVal setting As String, ByVal value As String, ByRef optionsXml As String) As Boolean

        If CheckValidOptionXmlSetting(setting) = False Then
            Return False
        End If
        Dim optDom As New XmlDocument
        Try
            ' For example, blank text with SMTPPort set to "587" produces
            ' "<options><SMTPPort>587</SMTPPort></options>".
            If optionsXml.Trim.Length = 0 Then
                optDom.LoadXml("<options></options>")
            Else
                optDom.LoadXml(optionsXml)
            End If

            Dim rootElem As XmlElement = optDom.DocumentElement

            Dim node As XmlElement = rootElem.Item(setting)
            If node Is Nothing Then
                node = optDom.CreateElement(setting)
                rootElem.AppendChild(node)
            End If
            node.InnerText = value
            ' The result is the root's OuterXml, so any XML declaration in the input text is
            ' not carried into the stored string.
            optionsXml = rootElem.OuterXml
            Return True

        Catch ex As Exception

        End Try
        Return False

    End Function

    ''' <summary>
    ''' The source text is chosen in order: an explicit optionsXml argument first, then drv's
    ''' optXml column, then the shared Options row. Missing or whitespace-only options fall back
    ''' to defaults: "Accounts Payable" for QBAPAccount, "25" for SMTPPort, and "" otherwise.
    ''' </summary>
    Public Shared Function GetOptionXML(ByRef drv As DataRowView, ByVal setting As String, Optional ByVal optionsXml As String = Nothing) As String
        If CheckValidOptionXmlSetting(setting) = False Then
            Return ""
        End If
        ' Passing optionsXml lets a caller read from text that has not been stored in any row
        ' yet.
        If optionsXml Is Nothing Then
            If drv Is Nothing Then
                optionsXml = CStr(Options("optXml"))
            Else
                optionsXml = CStr(drv.Item("optXml"))
            End If

        End If

        Dim optDom As New XmlDocument
        Dim node As XmlElement
        ' Blank options text gives the same defaults as a missing node, without trying to
        ' parse anything.
        If optionsXml.Trim.Length = 0 Then

            'Set default values for option settings with empty options xml
            Select Case setting
                Case "QBAPAccount"
                    Return "Accounts Payable"
                Case "SMTPPort"
                    Return "25"
                Case Else
                    Return ""
            End Select
        Else
            Try
                optDom.LoadXml(optionsXml)
                node = optDom.DocumentElement.Item(setting)
                ' A node holding only whitespace counts as unset, but a non-blank value is
                ' returned with its spacing untouched.
                If node Is Nothing OrElse node.InnerText.Trim.Length = 0 Then

                    'Set default values for not set option settings
                    Select Case setting
                        Case "QBAPAccount"
                            Return "Accounts Payable"
                        Case "SMTPPort"
                            Return "25"
                        Case Else
                            Return ""
                    End Select
                Else
                    Return node.InnerText
                End If
            Catch ex As Exception
                Return ""
            End Try
        End If
    End Function

    ''' <summary>
    ''' Shortcut that reads from the shared Options row.
    ''' </summary>
    Public Shared Function GetOptionXML(ByVal setting As String) As String
        Return GetOptionXML(Nothing, setting, Nothing)
    End Function
#End Region

End Class
