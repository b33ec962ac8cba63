Imports System.Configuration
Imports System.IO
Imports System.Web
Imports System.Web.Configuration
Imports System.Xml.Linq

''' <summary>
''' Rewrites the assembly binding redirects in the runtime section of a site's web.config and in the
''' .config files beside two binaries in its bin folder.
''' </summary>
Public Class SharedConfigEdits

 ''' <summary>
 ''' rootFolder is the folder that holds web.config. A target is skipped without error when its
 ''' file, or the .config beside a binary, does not exist.
 ''' </summary>
 Public Shared Sub DoConfigFileUpdates(ByVal rootFolder As String)

  DoConfigUpdates(Path.Combine(rootFolder, "web.config"))
  DoConfigUpdates(Path.Combine(rootFolder, "bin", "AlneDex.dll"))
  DoConfigUpdates(Path.Combine(rootFolder, "bin", "MMWebAppConnector.exe"))

 End Sub


 Private Shared Sub DoConfigUpdates(filepath As String, _
                                    Optional addNewtonsoftJsonBinding As Boolean = True, _
                                    Optional addOwinBinding As Boolean = True, _
                                    Optional addISharpBinding As Boolean = True, _
                                    Optional addBouncyBinding As Boolean = True)

  Dim configFilePath As String = filepath
  ' Binaries get .config appended, so bin\AlneDex.dll becomes bin\AlneDex.dll.config.
  ' web.config already ends in .config and stays unchanged.
  If Path.GetExtension(filepath).ToLower <> ".config" Then configFilePath &= ".config"

  ' For web.config both paths are equal, so one existence check is enough. For a binary, both the
  ' binary and its .config must exist.
  If File.Exists(filepath) = False Then
   Exit Sub
  ElseIf filepath <> configFilePath AndAlso File.Exists(configFilePath) = False Then
   Exit Sub
  End If

  Dim appConfig As System.Configuration.Configuration
  ' web.config is opened by mapping its folder as the virtual root "/", so the web configuration
  ' API can load it from its folder alone. Binaries go through OpenExeConfiguration, which takes
  ' the executable path, not the .config path.
  If Path.GetFileName(filepath).ToLower = "web.config" Then
   Dim fi As New FileInfo(filepath)
   Dim vdm As New VirtualDirectoryMapping(fi.DirectoryName, True, fi.Name)
   Dim wcfm As New WebConfigurationFileMap()
   wcfm.VirtualDirectories.Add("/", vdm)

   appConfig = WebConfigurationManager.OpenMappedWebConfiguration(wcfm, "/")
   ' Outside a web host Mono's web configuration opens machine.config: the named file is then
   ' opened on its own.
   If appConfig.FilePath <> fi.FullName Then appConfig = ConfigurationManager.OpenMappedExeConfiguration(New ExeConfigurationFileMap With {.ExeConfigFilename = fi.FullName}, ConfigurationUserLevel.None)
  Else
   appConfig = ConfigurationManager.OpenExeConfiguration(filepath)
  End If


  If addNewtonsoftJsonBinding Then _
   AddAssemblyBinding(appConfig, "Newtonsoft.Json", "30ad4fe6b2a6aeed", True, "0.0.0.0-13.0.0.0", "13.0.0.0")

  If addOwinBinding Then
   AddAssemblyBinding(appConfig, "Microsoft.Owin", "31bf3856ad364e35", True, "0.0.0.0-4.2.2.0", "4.2.2.0")
   AddAssemblyBinding(appConfig, "Microsoft.Owin.Security", "31bf3856ad364e35", True, "0.0.0.0-4.2.2.0", "4.2.2.0")
   AddAssemblyBinding(appConfig, "Microsoft.Owin.Security.OAuth", "31bf3856ad364e35", True, "0.0.0.0-4.2.2.0", "4.2.2.0")
   AddAssemblyBinding(appConfig, "Microsoft.Owin.Security.Cookies", "31bf3856ad364e35", True, "0.0.0.0-4.2.2.0", "4.2.2.0")
  End If

  If addISharpBinding Then AddAssemblyBinding(appConfig, _
                                              "ICSharpCode.SharpZipLib", _
                                              "1b03e6acf1164f73", _
                                              True, _
                                              "0.0.0.0-1.3.3.11", _
                                              "1.3.3.11")

  If addBouncyBinding Then AddAssemblyBinding(appConfig, _
                                              "BouncyCastle.Crypto", _
                                              "0e99375e54769942", _
                                              True, _
                                              "0.0.0.0-1.9.0.0", _
                                              "1.9.0.0")

 End Sub


 ''' <summary>
 ''' Reads the runtime section's raw XML, edits it with LINQ to XML, writes it back and saves, so
 ''' each call in DoConfigUpdates saves the file in turn.
 ''' </summary>
 Private Shared Sub AddAssemblyBinding(appConfig As System.Configuration.Configuration, _
                                       assemblyName As String, _
                                       publicKeyToken As String, _
                                       setCultureNeutral As Boolean, _
                                       oldVersion As String, _
                                       newVersion As String)


  Dim runtimeSection As ConfigurationSection = appConfig.Sections("runtime")

  ' Mono keeps no raw XML for the runtime section: the config file's own runtime element is then
  ' edited and saved.
  Dim configDocument As XDocument = If(runtimeSection.SectionInformation.GetRawXml() Is Nothing, XDocument.Load(appConfig.FilePath), Nothing)
  Dim runtimeElement As XElement = If(configDocument?.Root.Element("runtime"), XElement.Parse(runtimeSection.SectionInformation.GetRawXml()))

  For Each element In runtimeElement.Elements()

   If element.Name.LocalName = "assemblyBinding" Then

    For Each bindingElement In element.Elements()

     Dim removeDepAssemblyRef As Boolean = False

     If bindingElement.Name.LocalName = "dependentAssembly" Then

      For Each dependentAssemblyElement As XElement In bindingElement.Elements()

       If dependentAssemblyElement.Name.LocalName = "assemblyIdentity" Then
        ' Matches on the name alone, so an existing entry for the assembly is replaced whatever
        ' its token or versions.
        If dependentAssemblyElement.Attribute("name")?.Value = assemblyName Then removeDepAssemblyRef = True
       End If

      Next

     End If

     ' Remove the old assembly binding
     If removeDepAssemblyRef Then bindingElement.Remove()

    Next

    ' The new elements take the enclosing assemblyBinding element's namespace, so they sit in the
    ' same namespace as the entries they replace.
    Dim ns As String = element.Name.NamespaceName

    ' Add the new assembly binding
    Dim bindingRedirect = New XElement(XName.Get("dependentAssembly", ns), _
                                       New XElement(XName.Get("assemblyIdentity", ns), _
                                                    New XAttribute("name", assemblyName), _
                                                    New XAttribute("publicKeyToken", publicKeyToken), _
                                                    If(setCultureNeutral, New XAttribute("culture", "neutral"), Nothing)), _
                                       New XElement(XName.Get("bindingRedirect", ns), _
                                                    New XAttribute("oldVersion", oldVersion), _
                                                    New XAttribute("newVersion", newVersion)))
    ' XElement ignores a Nothing content item, so the culture attribute is left out when
    ' setCultureNeutral is False. A runtime section with no assemblyBinding element gets no new
    ' entry.
    element.Add(bindingRedirect)

   End If

  Next

  If configDocument IsNot Nothing Then
   configDocument.Save(appConfig.FilePath)
   Return
  End If

  ' The rebuilt XML replaces the whole section before Save writes the file.
  runtimeSection.SectionInformation.SetRawXml(runtimeElement.ToString())

  appConfig.Save()

 End Sub

End Class
