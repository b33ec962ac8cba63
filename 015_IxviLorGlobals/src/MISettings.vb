Imports System.IO
Imports System.Globalization
Imports System.Xml
Imports System.Xml.Linq
Imports System.Security.AccessControl
Imports Microsoft.Win32

''' <summary>
''' New xml based setting mgr; replaces MIXLayer Settings table
''' </summary>
''' <remarks>specific to SBM
''' Config file stores key/value pairs with a 'name' and 'value' element.
''' Config file will be stored in ProgramDataApplicationData folder under 'MIConfig' folder
''' Save settings file always in C:\ProgramData\Application Data\MIConfig\MIConfig_6.4.xml format
''' </remarks>
Public Class MISettings

    ''' <summary>
    ''' Path of the settings file that GetElement, SetValue and RemoveSetting read and save;
    ''' InitXmlDoc sets it only after a successful load and MoveConfigInAzure repoints it after a
    ''' move, so it stays Nothing if no file was ever loaded.
    ''' </summary>
    Private Shared _configPath As String
    ''' <summary>
    ''' In-memory copy of the settings file; GetElement reloads it from disk before each lookup so
    ''' values written by other processes are seen, and every change rewrites the whole document to
    ''' _configPath.
    ''' </summary>
    Private Shared _xmlDoc As XDocument

    ''' <summary>
    ''' Runs once before the first use of any shared member; because InitXmlDoc swallows all errors,
    ''' the class stays usable when loading failed, and lookups then return Nothing.
    ''' </summary>
    Shared Sub New()
        ' load settings file
        InitXmlDoc()

    End Sub

    ''' <summary>
    ''' Makes sure the versioned file exists, loads it into the shared fields and syncs it. Only
    ''' version "6.4" is created, given permissions and checked against the registry; any other
    ''' version is only loaded if its file is already there. The order matters: the file must exist
    ''' before the Azure move and the load, and the registry import needs the loaded document
    ''' because it writes through SetValue.
    ''' </summary>
    Private Shared Sub InitXmlDoc(Optional version As String = "6.4")

        Try
            Dim configDir As String = GetConfigDir()
            If Not Directory.Exists(configDir) Then
                Directory.CreateDirectory(configDir)
            End If

            ' GetConfigDir always ends with a separator, so the name can be appended directly,
            ' e.g. C:\ProgramData\MIConfig\MIConfig_6.4.xml.
            Dim configPath As String = String.Format("{0}MIConfig_{1}.xml", configDir, version)
            Dim newFile As Boolean = False

            ' create config file if it does not exist
            If Not File.Exists(configPath) And version = "6.4" Then
                ' With the declaration omitted, the seed file is just a Settings root holding one
                ' Setting that has name, value and created children but no lastUpdated.
                Dim xmlSettings = New XmlWriterSettings With {.Indent = True, .IndentChars = "    ", .CloseOutput = True, .OmitXmlDeclaration = True}
                Using writer As XmlWriter = XmlWriter.Create(configPath, xmlSettings)
                    writer.WriteStartDocument()
                    writer.WriteStartElement("Settings")
                    writer.WriteStartElement("Setting")
                    writer.WriteElementString("name", "Author")
                    writer.WriteElementString("value", "IxviLor Inc.")
                    ' Same long-time-then-long-date format, in the current culture, that SetValue
                    ' writes for created and lastUpdated.
                    writer.WriteElementString("created", String.Format("{0} {1}", DateTime.Now.ToLongTimeString(), DateTime.Now.ToLongDateString()))
                    writer.WriteEndElement()
                    writer.WriteEndElement()
                    writer.WriteEndDocument()
                    writer.Flush()
                End Using

                ' add rights 
                ' Set FullControl permissions to the Users Group
                If Not String.IsNullOrWhiteSpace(configPath) AndAlso File.Exists(configPath) Then
                    ' Adds an allow rule giving the local Users group FullControl so that accounts
                    ' other than the one that created the file can rewrite it.
                    ' Where the platform has no file ACLs (Mono) the rule is skipped and the file still loads.
                    Try
                        Dim IxviLorFileSecurity As FileSecurity = File.GetAccessControl(configPath)
                        IxviLorFileSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule("Users", FileSystemRights.FullControl, AccessControlType.Allow))
                        File.SetAccessControl(configPath, IxviLorFileSecurity)
                    Catch ex As PlatformNotSupportedException
                    End Try
                Else
                    ' Reached only if the file just written cannot be found; the method then ends
                    ' without loading anything.
                    Return
                End If

                newFile = True
            End If

            ' For Azure servers move the config file from wwwroot to the config directory
            MoveConfigInAzure()

            ' if we have config file then load it
            If File.Exists(configPath) Then
                _xmlDoc = XDocument.Load(configPath)
                _configPath = configPath

                ' Registry values are imported only into a freshly created file, so on later
                ' launches values already in the XML are not overwritten.
                If newFile Then
                    '  copy settings from the reistry
                    CopyFromRegistry()
                End If

                ' CheckInstallDir - do this on every launch of SBM
                ' ensure that config file install dir and client install registry entry match
                If (version = "6.4") Then
                    ' Runs on every initialisation of version 6.4, which includes the reload at
                    ' the end of a versioned GetValue call.
                    CheckInstallDir()
                End If
            End If

        Catch ex As Exception
            ' to debug xml if necessary 
        End Try

    End Sub


    ''' <summary>
    ''' Builds the shared application-data folder plus MIConfig. The trailing separator is trimmed
    ''' first so it is not doubled, and the result always ends with a separator. When
    ''' MIGlobalUtils.IsAzureServer reports true, a fixed folder under C:\home is used instead.
    ''' </summary>
    Private Shared Function GetConfigDir() As String
        Dim configDir As String = String.Format("{0}{1}MIConfig{2}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)?.TrimEnd(Path.DirectorySeparatorChar), Path.DirectorySeparatorChar, Path.DirectorySeparatorChar)
        If MIGlobalUtils.IsAzureServer(Nothing) Then
            configDir = "C:\home\MIConfig\"
        End If

        Return configDir

    End Function

    ''' <summary>
    ''' Moves MIConfig_6.4.xml from wwwroot\MIConfig into the GetConfigDir folder, but only when the
    ''' source file holds a non-blank Value1 setting and the target does not. A target that already
    ''' has Value1 is kept, and the source file stays where it is. Does nothing unless
    ''' MIGlobalUtils.IsAzureServer is true.
    ''' </summary>
    Public Shared Sub MoveConfigInAzure()
        Try
            If MIGlobalUtils.IsAzureServer(Nothing) Then
                Dim configDir As String = "C:\home\site\wwwroot\MIConfig"
                Dim configPath As String = System.IO.Path.Combine(configDir, String.Format("MIConfig_{0}.xml", "6.4"))
                If System.IO.File.Exists(configPath) Then
                    Dim xDoc As XDocument = XDocument.Load(configPath)
                    ' Takes the first Setting whose name is Value1; the null-conditional chain
                    ' yields Nothing when the document, the element or its value is missing.
                    Dim settingElement As XElement = xDoc?.Descendants("Settings")?.Descendants("Setting")?.FirstOrDefault(Function(p) p.Element("name")?.Value = SettingName.Value1.ToString)
                    If String.IsNullOrWhiteSpace(settingElement?.Element("value")?.Value) Then
                        Return
                    End If

                    'If the file exists in the other location without a value, delete it so this one can be moved
                    Dim configDir2 As String = GetConfigDir()
                    Dim configPath2 As String = System.IO.Path.Combine(configDir2, String.Format("MIConfig_{0}.xml", "6.4"))
                    If System.IO.File.Exists(configPath2) Then
                        xDoc = XDocument.Load(configPath2)
                        settingElement = xDoc?.Descendants("Settings")?.Descendants("Setting")?.FirstOrDefault(Function(p) p.Element("name")?.Value = SettingName.Value1.ToString)
                        If String.IsNullOrWhiteSpace(settingElement?.Element("value")?.Value) Then
                            System.IO.File.Delete(configPath2)
                        End If
                    End If

                    ' We want to save the file in the config directory, unless it already exists there from a prior version.
                    If Not System.IO.File.Exists(configPath2) Then
                        System.IO.File.Move(configPath, configPath2)
                        ' After the move the shared path and document point at the moved file, so
                        ' later reads and saves go there.
                        _configPath = configPath2

                        _xmlDoc = XDocument.Load(_configPath)
                    End If

                    ' The wwwroot folder is removed only once its file has moved; Directory.Delete
                    ' without the recursive flag throws when other files remain, and the outer
                    ' Catch absorbs that.
                    Dim configFolder As String = Path.GetDirectoryName(configPath)

                    '  Delete the unused directory and folder in the wwwroot directory if empty
                    If (Not System.IO.File.Exists(configPath)) AndAlso (System.IO.Directory.Exists(configFolder)) Then
                        System.IO.Directory.Delete(configFolder)
                    End If
                End If
            End If

        Catch ex As Exception
            ' to debug xml if necessary 
        End Try

    End Sub

    ''' <summary>
    ''' Keeps ClientInstallDir in the XML in step with the registry value of the same name, which
    ''' wins whenever the two differ ignoring case; the key is looked up under SOFTWARE first and
    ''' then under WOW6432NODE.
    ''' </summary>
    Private Shared Sub CheckInstallDir()
        Try
            Dim xmlConfigInstallDir As String = GetValue(SettingName.ClientInstallDir.ToString)
            Dim regPath As String = ("SOFTWARE\\IXVILOR\\SBM\\6.4")
            Dim registryEntry = Registry.LocalMachine.OpenSubKey(regPath)
            If registryEntry Is Nothing Then
                'Handle 32 v 64 bit.
                Dim regPath32Wow As String = ("SOFTWARE\\WOW6432NODE" + regPath.Substring(8))
                ' "SOFTWARE" is eight characters, so Substring(8) keeps everything after it and
                ' the fallback path becomes SOFTWARE\\WOW6432NODE\\IXVILOR\\SBM\\6.4.
                registryEntry = Registry.LocalMachine.OpenSubKey(regPath32Wow)
            End If

            If registryEntry IsNot Nothing Then
                Dim regInstallDir As String = registryEntry.GetValue(SettingName.ClientInstallDir.ToString)
                registryEntry.Close()
                ' The update runs when the XML has no value or one that differs ignoring case.
                If (Not String.IsNullOrWhiteSpace(regInstallDir)) Then
                    ' check if directory has changed
                    If Not String.Equals(xmlConfigInstallDir, regInstallDir, StringComparison.OrdinalIgnoreCase) Then
                        ' update config xml install dir 
                        SetValue(SettingName.ClientInstallDir, regInstallDir)

                    End If
                End If
            End If

        Catch ex As Exception
            'Do not stop program if this fails.
        End Try

    End Sub

    ''' <summary>
    ''' Looks a setting up by its enum name; passing version reads MIConfig_&lt;version&gt;.xml
    ''' instead of the current file for this one call.
    ''' </summary>
    Public Shared Function GetValue(name As SettingName, Optional version As String = Nothing) As String
        Return GetValue(name.ToString(), version)
    End Function

    ''' <summary>
    ''' With a version, it swaps the shared document to that file through InitXmlDoc, reads the
    ''' value, then calls InitXmlDoc again to restore 6.4. If that version's file does not exist,
    ''' _configPath is left unchanged and the value comes from the current file. Returns Nothing for
    ''' a missing setting or any error.
    ''' </summary>
    Private Shared Function GetValue(name As String, Optional version As String = Nothing) As String
        Dim val As String = Nothing

        Try
            If Not String.IsNullOrWhiteSpace(version) Then
                InitXmlDoc(version)
                Dim element As XElement = GetElement(name)
                val = element?.Element("value")?.Value

                '  reload orig doc
                InitXmlDoc()
                Return val
            End If

            Dim elem As XElement = GetElement(name)
            val = elem?.Element("value")?.Value

        Catch ex As Exception
            ' to debug xml if necessary 
        End Try

        Return val

    End Function

    ''' <summary>
    ''' Reloads the document from _configPath when the file exists, otherwise keeps the last loaded
    ''' copy. It then returns the first Setting whose name child equals name, so later duplicates
    ''' are never seen. Returns Nothing when none matches or no document is loaded.
    ''' </summary>
    Private Shared Function GetElement(name As String) As XElement
        Dim element As XElement = Nothing

        Try
            ' refresh doc incase it changed (added settings)
            If File.Exists(_configPath) Then
                _xmlDoc = XDocument.Load(_configPath)
            End If

            element = _xmlDoc.Descendants("Settings").Descendants("Setting").FirstOrDefault(Function(p) p.Element("name")?.Value = name)
        Catch ex As Exception
            ' to debug xml if necessary; or log error
        End Try

        Return element

    End Function

    Public Shared Sub SetValue(name As SettingName, value As String)
        SetValue(name.ToString, value)
    End Sub

    ''' <summary>
    ''' Updates the first matching Setting or appends a new one to the root, then saves the whole
    ''' document. A new entry gets identical created and lastUpdated stamps. An update keeps only
    ''' the latest previous value in lastUpdated: changing C:\A to C:\B leaves "&lt;time&gt;
    ''' &lt;date&gt; previous value: C:\A".
    ''' </summary>
    Private Shared Sub SetValue(name As String, value As String)
        Try
            Dim element As XElement = GetElement(name)

            Dim newSetting As Boolean = element Is Nothing
            Dim nowStr As String = String.Format("{0} {1}", DateTime.Now.ToLongTimeString, DateTime.Now.ToLongDateString)

            If newSetting Then
                ' create and add
                element = New XElement("Setting",
                                  New XElement("name", name),
                                  New XElement("value", value),
                                  New XElement("created", nowStr),
                                  New XElement("lastUpdated", nowStr)
                              )

                ' When the document has no root the new element is dropped, but the save below
                ' still runs.
                _xmlDoc.Root?.Add(element)

            Else
                ' update existing
                Dim val As String = String.Format("previous value: {0}", element.Element("value").Value)
                element.Element("value").Value = value
                element.Element("lastUpdated").Value = String.Format("{0} {1}", nowStr, val)
            End If

            ' save
            _xmlDoc.Save(_configPath)

        Catch ex As Exception
            ' to debug xml if necessary 
        End Try

    End Sub

    ''' <summary>
    ''' Deletes only the file on disk; the shared document and path are untouched. If the deleted
    ''' file is the one at _configPath, the next SetValue or RemoveSetting writes the in-memory
    ''' settings back to it. A blank version, or a missing folder or file, does nothing.
    ''' </summary>
    Public Shared Sub DeleteSettingsFile(version As String)
        ''Delete settings file
        Try
            If Not String.IsNullOrWhiteSpace(version) Then
                Dim configDir As String = GetConfigDir()
                If Directory.Exists(configDir) Then
                    Dim configPath As String = String.Format("{0}MIConfig_{1}.xml", configDir, version)
                    ' delete file if it exists
                    If File.Exists(configPath) Then
                        File.Delete(configPath)
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    Public Shared Sub RemoveSetting(name As SettingName)
        RemoveSetting(name.ToString)
    End Sub

    ''' <summary>
    ''' Removes only the first Setting with this name and saves; an absent name leaves the file
    ''' unwritten.
    ''' </summary>
    Private Shared Sub RemoveSetting(name As String)
        Try
            Dim element As XElement = GetElement(name)
            If element Is Nothing Then
                Return
            End If

            element.Remove()
            _xmlDoc.Save(_configPath)

        Catch ex As Exception
            ' to debug xml if necessary 
        End Try
    End Sub

    ''' <summary>
    ''' Copying back to the registry to allow the 32 bit launched from IxviLorLauncher to work
    ''' </summary>
    ''' <param name="version"></param>
    ''' <remarks></remarks>
    Public Shared Sub CopyToRegistry(version As System.Version)
        Try

            ' Runs only for 6.4 builds below 7: version 6.4.6 copies, while 6.4.7 or 6.5.0 returns
            ' without touching the registry.
            If version.Major = 6 AndAlso version.Minor = 4 AndAlso version.Build < 7 Then
                Dim regPath As String = ("SOFTWARE\\IXVILOR\\SBM\\6.4")
                Dim registryEntry = Registry.LocalMachine.OpenSubKey(regPath, True)
                If registryEntry Is Nothing Then
                    'Under a 64 bit machine, you will be here.
                    Dim regPath32 As String = ("SOFTWARE\\WOW6432NODE" + regPath.Substring(8))
                    registryEntry = Registry.LocalMachine.OpenSubKey(regPath32, True)
                End If

                If (registryEntry Is Nothing) Then
                    Return
                End If

                ' The RegInfo and CompanyInfo subkeys are created when missing so every prefixed
                ' setting has somewhere to go.
                Dim RegInfoEntry = registryEntry.OpenSubKey("RegInfo", True)

                If (RegInfoEntry Is Nothing) Then
                    RegInfoEntry = registryEntry.CreateSubKey("RegInfo")
                End If

                Dim CompanyInfoEntry = registryEntry.OpenSubKey("CompanyInfo", True)

                If (CompanyInfoEntry Is Nothing) Then
                    CompanyInfoEntry = registryEntry.CreateSubKey("CompanyInfo")
                End If

                ' get all settings
                Dim assys As List(Of XElement) = _xmlDoc.Descendants("Settings").Descendants("Setting").ToList()
                ' Prefixes come from the enum names split at the underscore, e.g.
                ' RegInfo_SBMVersion gives RegInfo, so they follow any rename of those members.
                Dim RegInfoPrefix As String = SettingName.RegInfo_SBMVersion.ToString.Split("_")(0) 'RegInfo
                Dim CompanyInfoPrefix As String = SettingName.CompanyInfo_Company.ToString.Split("_")(0) 'CompanyInfo
                Dim val, name, cleanname As String
                ' Each setting with a non-blank name and value goes to RegInfo or CompanyInfo with
                ' the prefix and underscore stripped, e.g. CompanyInfo_City becomes value City
                ' under CompanyInfo. Any other name is written under its full name on the version
                ' key.
                For Each elem As XElement In assys
                    name = elem?.Element("name")?.Value
                    val = elem?.Element("value")?.Value
                    If Not (String.IsNullOrWhiteSpace(name) OrElse String.IsNullOrWhiteSpace(val)) Then
                        If name.StartsWith(RegInfoPrefix) AndAlso RegInfoEntry IsNot Nothing Then
                            cleanname = name?.Replace(String.Format("{0}_", RegInfoPrefix), String.Empty)
                            RegInfoEntry.SetValue(cleanname, val)
                        Else
                            If name.StartsWith(CompanyInfoPrefix) AndAlso CompanyInfoEntry IsNot Nothing Then
                                cleanname = name?.Replace(String.Format("{0}_", CompanyInfoPrefix), String.Empty)
                                CompanyInfoEntry.SetValue(cleanname, val)
                            Else
                                registryEntry.SetValue(name, val)
                            End If
                        End If
                    End If
                Next
                RegInfoEntry?.Close()
                CompanyInfoEntry?.Close()
                registryEntry.Close()
            End If

        Catch ex As Exception
            'Do not stop program if this fails.
        End Try

    End Sub

    ''' <summary>
    ''' Works in the opposite direction to CopyToRegistry for a newly created file. It walks every
    ''' SettingName, reads the matching registry value from the highest numbered version subkey, and
    ''' stores each non-blank one with SetValue, which saves the file once per value.
    ''' </summary>
    Private Shared Sub CopyFromRegistry()
        Try
            Dim regPath As String = "SOFTWARE" + "\\IXVILOR\\SBM\\"
            Dim registryEntry = Registry.LocalMachine.OpenSubKey(regPath)
            If (registryEntry Is Nothing) Then
                Dim regPath32 As String = ("SOFTWARE\\WOW6432NODE" + "\\IXVILOR\\SBM\\")
                registryEntry = Registry.LocalMachine.OpenSubKey(regPath32)
            End If

            If (registryEntry Is Nothing) Then
                Return
            End If

            Dim names() = registryEntry.GetSubKeyNames()

            If (names Is Nothing OrElse names.Length < 1) Then
                registryEntry.Close()
                Return
            End If

            ' Get the highest number for case in which multiple SBM versions have been ran on the same machine
            Dim number As Decimal
            ' Subkey names that parse as Decimal are kept and the rest dropped, e.g. 6.3, 6.4 and
            ' Tools give 6.3 and 6.4, so 6.4 is chosen; with no numeric subkey nothing is
            ' imported.
            Dim values As Decimal() = Array.ConvertAll(names, Function(str As String) New With {.IsInt = Decimal.TryParse(str, NumberStyles.Number, CultureInfo.InvariantCulture, number), .Value = number}).Where(Function(result) result.IsInt).Select(Function(result) result.Value).ToArray()

            If (values Is Nothing OrElse values.Length < 1) Then
                registryEntry.Close()
                Return
            End If

            Dim max As Decimal = values.Max()

            ' The chosen key is reopened from max.ToString(), e.g. 6.4 gives "6.4", and read-only
            ' because values are only read here.
            Dim versionEntry = registryEntry.OpenSubKey(max.ToString(CultureInfo.InvariantCulture))
            registryEntry.Close()
            registryEntry = versionEntry

            Dim RegInfoEntry = registryEntry.OpenSubKey("RegInfo")
            Dim CompanyInfoEntry = registryEntry.OpenSubKey("CompanyInfo")
            Dim RegInfoPrefix As String = SettingName.RegInfo_SBMVersion.ToString.Split("_")(0)
            Dim CompanyInfoPrefix As String = SettingName.CompanyInfo_Company.ToString.Split("_")(0)
            Dim name, cleanname, val As String
            ' Only names declared in SettingName are imported. Prefixed names use the RegInfo or
            ' CompanyInfo subkey with the prefix stripped; when that subkey is absent, they are
            ' looked up on the version key under their full name.
            For Each name In [Enum].GetNames(GetType(SettingName))
                If (name.StartsWith(RegInfoPrefix) AndAlso RegInfoEntry IsNot Nothing) Then
                    cleanname = name?.Replace(String.Format("{0}_", RegInfoPrefix), String.Empty)
                    val = RegInfoEntry?.GetValue(cleanname)
                ElseIf (name.StartsWith(CompanyInfoPrefix) AndAlso CompanyInfoEntry IsNot Nothing) Then
                    cleanname = name?.Replace(String.Format("{0}_", CompanyInfoPrefix), String.Empty)
                    val = CompanyInfoEntry.GetValue(cleanname)
                Else
                    val = registryEntry?.GetValue(name)
                End If
                If Not String.IsNullOrWhiteSpace(val) Then
                    SetValue(name, val)
                End If
            Next
            RegInfoEntry?.Close()
            CompanyInfoEntry?.Close()
            registryEntry?.Close()
        Catch ex As Exception
            'Do not stop program if this fails.
        End Try
    End Sub
    ''' <summary>
    ''' Member names are the keys in the XML and the registry, read through ToString and
    ''' Enum.GetNames, so renaming a member orphans its stored values. The CompanyInfo_ and RegInfo_
    ''' prefixes route members to registry subkeys and must keep the underscore. Numeric values are
    ''' never used.
    ''' </summary>
    Public Enum SettingName
        Value0
        ''' <summary>
        ''' MoveConfigInAzure treats a file as populated only when this setting has a non-blank
        ''' value.
        ''' </summary>
        Value1
        Value2
        Value98
        Value99
        ServerBackupDir
        LoginTimeout
        ''' <summary>
        ''' CheckInstallDir overwrites this from the registry at each 6.4 initialisation when the
        ''' two differ.
        ''' </summary>
        ClientInstallDir
        ValidateReportsXML
        UseTempRPTFile
        CompanyInfo_LicenseCode
        CompanyInfo_OrgID
        ''' <summary>
        ''' Used, together with RegInfo_SBMVersion, to derive the two prefixes, so its name must
        ''' keep the CompanyInfo_ form.
        ''' </summary>
        CompanyInfo_Company
        CompanyInfo_Address1
        CompanyInfo_Address2
        CompanyInfo_Address3
        CompanyInfo_Address4
        CompanyInfo_City
        CompanyInfo_State
        CompanyInfo_Zip
        CompanyInfo_Country
        CompanyInfo_Phone
        CompanyInfo_Fax
        CompanyInfo_CompanyURL
        CompanyInfo_InfoCenterURL
        CompanyInfo_CompanyEmail
        CompanyInfo_Contact
        CompanyInfo_ContactEmail
        CompanyInfo_HomeCur
        CompanyInfo_supportType
        RegInfo_SBMVersion
        RegInfo_LicenseCode
        IntegrityErrLimit
        DevCredP
        MemCheck
        CollectAppViews
        DevReports
        gProviderIndex ' 009 IxviLorDBConfig: database provider (0 = SQL Server)
        gAutoConnectString ' 009 IxviLorDBConfig: server login, plain or encrypted
        BPDllPath ' 009 IxviLorDBConfig.dllPath
        BackupDir ' 009 IxviLorDBConfig.backupDir, 011 RestoreBackup
        DBLoginTimeout ' 009 IxviLorDBConfig.loginTimeout
        ConstSecretKey ' 009 MIServerLicenseProvider: the MAC address a licence is bound to
        sbmhostwsroot ' 003 UpdaterUtility: root URL of the host that serves updates
        DataDir ' 011 MISrcDbManager.GetDBInstanceDir: data folder beside which an Azure server's backups go
        mi_hwkey ' 011 MISrcDbManager.GetHardwareKey: the hardware key the server was activated with
    End Enum
End Class
