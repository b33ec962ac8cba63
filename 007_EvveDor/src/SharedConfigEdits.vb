Imports System.Configuration
Imports System.Xml.Linq
Imports System.Web.Configuration
Imports System.IO

''' <summary>
''' The changes are made through System.Configuration and written back with Save.
''' </summary>
Public Class SharedConfigEdits

    ''' <summary>
    ''' Updates the site's web.config and the .config files of two programs in bin; any file that
    ''' does not exist is skipped without error.
    ''' </summary>
    Public Shared Sub DoConfigFileUpdates(ByVal rootFolder As String)
        DoConfigUpdates(Path.Combine(rootFolder, "web.config"))
        ' The binary's path is passed rather than its config, and DoConfigUpdates appends the
        ' extension, so bin\AlneDex.dll is checked for bin\AlneDex.dll.config.
        DoConfigUpdates(Path.Combine(rootFolder, "bin", "AlneDex.dll"))
        DoConfigUpdates(Path.Combine(rootFolder, "bin", "MMWebAppConnector.exe"))
    End Sub

    Private Shared Sub DoConfigUpdates(ByVal filepath As String, Optional ByVal addNewtonsoftJsonBinding As Boolean = True)

        ' For example, web.config is kept as is, while MMWebAppConnector.exe becomes
        ' MMWebAppConnector.exe.config.
        Dim configFilepath As String = filepath
        'Always look for .config files.
        If Not Path.GetExtension(filepath).ToLower = ".config" Then configFilepath = configFilepath & ".config"

        ' The file that was passed in must exist, not only its .config.
        If Not File.Exists(filepath) Then Exit Sub
        ' A path that already ends in .config passes through equality; any other path needs its
        ' companion .config to exist.
        If filepath = configFilepath OrElse File.Exists(configFilepath) Then

            Dim configFile As System.Configuration.Configuration
            'Web.config file is a special case and needs a virtual directory for OpenMappedWebConfiguration.
            If Path.GetFileName(filepath).ToLower = "web.config" Then
                Dim fi As New FileInfo(filepath)
                ' The folder is mapped as the application root with web.config as its config file,
                ' so opening the virtual path "/" reads exactly this file.
                Dim vdm As VirtualDirectoryMapping = New VirtualDirectoryMapping(fi.DirectoryName, True, fi.Name)
                Dim wcm As WebConfigurationFileMap = New WebConfigurationFileMap()
                wcm.VirtualDirectories.Add("/", vdm)
                configFile = WebConfigurationManager.OpenMappedWebConfiguration(wcm, "/")
                ' Outside a web host Mono's web configuration opens machine.config: the named file
                ' is then opened on its own.
                If configFile.FilePath <> fi.FullName Then configFile = ConfigurationManager.OpenMappedExeConfiguration(New ExeConfigurationFileMap With {.ExeConfigFilename = fi.FullName}, ConfigurationUserLevel.None)
            Else
                ' OpenExeConfiguration takes the program's path and opens the .config beside it.
                configFile = ConfigurationManager.OpenExeConfiguration(filepath)
            End If

            'Add assembly bindings...

            If addNewtonsoftJsonBinding Then
                AddAssemblyBinding(configFile, "Newtonsoft.Json", "30ad4fe6b2a6aeed", True, "0.0.0.0-12.0.0.0", "12.0.0.0")
            End If

        End If

    End Sub

    Private Shared Sub AddAssemblyBinding(ByVal appConfig As System.Configuration.Configuration, ByVal assemblyName As String, ByVal publicKeyToken As String, ByVal setCultureNeutral As Boolean, ByVal oldVersion As String, ByVal newVersion As String)
        'Add newtonsoft.json assembly binding add following to <runtime> section...
        '<dependentAssembly>
        '    <assemblyIdentity name="Newtonsoft.Json" publicKeyToken="30ad4fe6b2a6aeed" culture="neutral" />
        '    <bindingRedirect oldVersion="0.0.0.0-12.0.0.0" newVersion="12.0.0.0" />
        '</dependentAssembly>


        Dim rt As ConfigurationSection = appConfig.Sections("runtime")
        ' The section is edited as raw XML because binding redirects are not exposed as typed
        ' configuration properties.
        ' Mono keeps no raw XML for the runtime section: the config file's own runtime element is
        ' then edited and saved.
        Dim configDoc As XDocument = If(rt.SectionInformation.GetRawXml Is Nothing, XDocument.Load(appConfig.FilePath), Nothing)
        Dim doc As XElement = If(configDoc?.Root.Element("runtime"), XElement.Parse(rt.SectionInformation.GetRawXml))
        ' Each top-level assemblyBinding element gets its own new entry; if there is none, nothing
        ' is added, but the section is still saved.
        For Each assemblyBinding As XElement In doc.Elements()

            If assemblyBinding.Name.LocalName = "assemblyBinding" Then

                For Each dependentAssembly As XElement In assemblyBinding.Elements

                    ' This is reset for each dependentAssembly, so only entries whose identity
                    ' names this assembly are removed.
                    Dim foundAssembly As Boolean = False

                    If dependentAssembly.Name.LocalName = "dependentAssembly" Then

                        For Each assemblyIdentity As XElement In dependentAssembly.Elements

                            If assemblyIdentity.Name.LocalName = "assemblyIdentity" Then

                                ' The name match is case-sensitive; an identity without a name
                                ' attribute gives Nothing, which the If treats as not found.
                                If assemblyIdentity.Attribute("name")?.Value = assemblyName Then

                                    foundAssembly = True

                                End If

                            End If

                        Next

                        ' The whole dependentAssembly is dropped, together with any old redirect,
                        ' so the entry appended below replaces it instead of duplicating it.
                        If foundAssembly Then
                            'Replace with new bindingRedirect
                            dependentAssembly.Remove()
                        End If

                    End If

                Next

                ' The parent's namespace is reused so the new elements sit in the same namespace
                ' as their siblings and are read as part of this binding.
                Dim ns As String = assemblyBinding.Name.NamespaceName
                Dim depAss As XElement = New XElement("{" & ns & "}dependentAssembly")

                ' The culture="neutral" attribute is only written when setCultureNeutral is True.
                If setCultureNeutral Then
                    depAss.Add(New XElement("{" & ns & "}assemblyIdentity", _
                                         New XAttribute("name", assemblyName), _
                                         New XAttribute("publicKeyToken", publicKeyToken), New XAttribute("culture", "neutral")))
                Else
                    depAss.Add(New XElement("{" & ns & "}assemblyIdentity", _
                                         New XAttribute("name", assemblyName), _
                                         New XAttribute("publicKeyToken", publicKeyToken)))
                End If

                depAss.Add(New XElement("{" & ns & "}bindingRedirect", _
                                        New XAttribute("oldVersion", oldVersion), _
                                         New XAttribute("newVersion", newVersion)))

                assemblyBinding.Add(depAss)


            End If

        Next

        If configDoc IsNot Nothing Then
            configDoc.Save(appConfig.FilePath)
            Return
        End If
        ' The modified XML replaces the whole runtime section, and Save then writes it to the file
        ' the configuration was opened from.
        rt.SectionInformation.SetRawXml(doc.ToString)
        appConfig.Save()
    End Sub

End Class
