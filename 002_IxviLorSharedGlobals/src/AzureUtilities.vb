Imports System.IO
Imports System.Xml
Imports Azure.Storage
Imports Azure.Storage.Files.Shares
Imports Azure.Storage.Files.Shares.Models
Imports IxviLor.Globals

''' <summary>
''' What the server needs of Azure: the edition settings of an Azure SQL database, a company's
''' Azure file storage account (from its options XML), and the files of that account's share,
''' where the database backups (.bacpac) are kept. The share is reached through the Azure Storage
''' File Shares client library.
''' </summary>
Public Class AzureUtilities

    ''' <summary>
    ''' A company's Azure file storage account, as its options XML holds it.
    ''' </summary>
    Public Class AzureSettings
        Public Property UseAzureFileStorageAccount As Boolean
        Public Property AzureFileStorageAccountName As String
        Public Property AzureFileStorageAccountKey As String
        Public Property AzureFileStorageAccountShareName As String
    End Class

    ''' <summary>
    ''' A file of the share.
    ''' </summary>
    Public Class AzureCloudFile
        Public Property Name As String
        Public Property Size As Long
        Public Property LastWriteTime As Date
    End Class

    ''' <summary>
    ''' The edition (Basic, Standard, Premium ...), service objective (Basic, S0, P1 ..., or
    ''' ElasticPool for a database in the pool ElasticPoolName) and maximum size of an Azure SQL
    ''' database. Two settings are equal when the three names match, case aside.
    ''' </summary>
    Public Class AzureDatabaseEditionSettings
        Public Property Edition As String = ""
        Public Property ServiceObjective As String = ""
        Public Property MaxSizeInBytes As Long
        Public Property ElasticPoolName As String = ""

        Public ReadOnly Property MaxSizeInWholeGB As Long
            Get
                Return MaxSizeInBytes \ (1024L * 1024L * 1024L)
            End Get
        End Property

        Public ReadOnly Property ServiceObjectiveIsElasticPool As Boolean
            Get
                Return String.Equals(ServiceObjective, "ElasticPool", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, AzureDatabaseEditionSettings)
            Return other IsNot Nothing AndAlso
                String.Equals(Edition, other.Edition, StringComparison.OrdinalIgnoreCase) AndAlso
                String.Equals(ServiceObjective, other.ServiceObjective, StringComparison.OrdinalIgnoreCase) AndAlso
                String.Equals(If(ElasticPoolName, ""), If(other.ElasticPoolName, ""), StringComparison.OrdinalIgnoreCase)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return StringComparer.OrdinalIgnoreCase.GetHashCode(If(Edition, "")) Xor StringComparer.OrdinalIgnoreCase.GetHashCode(If(ServiceObjective, ""))
        End Function
    End Class

    ''' <summary>
    ''' The editions a new database may be created with; Basic when none is named.
    ''' </summary>
    Public NotInheritable Class AzureDefaultDatabaseEditionSettings
        Private Const GB As Long = 1024L * 1024L * 1024L

        Public Shared ReadOnly Basic As New AzureDatabaseEditionSettings With {.Edition = "Basic", .ServiceObjective = "Basic", .MaxSizeInBytes = 2 * GB}
        Public Shared ReadOnly Standard As New AzureDatabaseEditionSettings With {.Edition = "Standard", .ServiceObjective = "S0", .MaxSizeInBytes = 250 * GB}
        Public Shared ReadOnly Premium As New AzureDatabaseEditionSettings With {.Edition = "Premium", .ServiceObjective = "P1", .MaxSizeInBytes = 500 * GB}

        Public Shared ReadOnly Property List As New List(Of AzureDatabaseEditionSettings) From {Basic, Standard, Premium}

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Reads "Edition" or "Edition:ServiceObjective" (e.g. "Standard" or "Standard:S0"); without a
    ''' service objective, the one of that edition in AzureDefaultDatabaseEditionSettings.List.
    ''' </summary>
    Public Shared Function Parse(ByVal text As String) As AzureDatabaseEditionSettings
        Dim parts() As String = If(text, "").Split(":"c)
        Dim edition As String = parts(0).Trim
        Dim objective As String = If(parts.Length > 1, parts(1).Trim,
            If(AzureDefaultDatabaseEditionSettings.List.FirstOrDefault(Function(s) String.Equals(s.Edition, edition, StringComparison.OrdinalIgnoreCase))?.ServiceObjective, ""))
        Return New AzureDatabaseEditionSettings With {.Edition = edition, .ServiceObjective = objective}
    End Function

    ''' <summary>
    ''' The Azure file storage account of a company's options XML (MIOPTN.optXml): the elements
    ''' useAzureFileStorage, azureFileStorageAccountName, azureFileStorageAccountShareName and
    ''' azureFileStorageAccountKey (stored encrypted) under its root. No XML, or XML that does not
    ''' read, gives settings that do not use Azure.
    ''' </summary>
    Public Shared Function GetSettings(ByVal optXml As String) As AzureSettings
        Dim settings As New AzureSettings
        If String.IsNullOrWhiteSpace(optXml) Then Return settings
        Dim doc As New XmlDocument
        Try
            doc.LoadXml(optXml)
        Catch ex As XmlException
            Return settings
        End Try
        Dim root As XmlElement = doc.DocumentElement
        Dim use As Boolean
        settings.UseAzureFileStorageAccount = Boolean.TryParse(root.Item("useAzureFileStorage")?.InnerText, use) AndAlso use
        settings.AzureFileStorageAccountName = root.Item("azureFileStorageAccountName")?.InnerText
        settings.AzureFileStorageAccountShareName = root.Item("azureFileStorageAccountShareName")?.InnerText
        Dim key As String = root.Item("azureFileStorageAccountKey")?.InnerText
        If Not String.IsNullOrEmpty(key) Then settings.AzureFileStorageAccountKey = EncDec.PWDecrypt(key, Nothing)
        Return settings
    End Function

    Private Shared Function GetShareDirectory(ByVal accountName As String, ByVal accountKey As String, ByVal shareName As String) As ShareDirectoryClient
        Dim uri As New Uri(String.Format("https://{0}.file.core.windows.net/{1}", accountName, shareName))
        Return New ShareClient(uri, New StorageSharedKeyCredential(accountName, accountKey)).GetRootDirectoryClient()
    End Function

    ''' <summary>
    ''' The files at the root of the share.
    ''' </summary>
    Public Shared Function GetAzureStorageFiles(ByVal accountName As String, ByVal accountKey As String, ByVal shareName As String) As List(Of AzureCloudFile)
        Dim directory As ShareDirectoryClient = GetShareDirectory(accountName, accountKey, shareName)
        Dim files As New List(Of AzureCloudFile)
        For Each item As ShareFileItem In directory.GetFilesAndDirectories()
            If item.IsDirectory Then Continue For
            Dim properties As ShareFileProperties = directory.GetFileClient(item.Name).GetProperties().Value
            files.Add(New AzureCloudFile With {.Name = item.Name, .Size = properties.ContentLength, .LastWriteTime = properties.LastModified.LocalDateTime})
        Next
        Return files
    End Function

    ''' <summary>
    ''' Copies the share's file fileName to localPath.
    ''' </summary>
    Public Shared Sub DownloadFileFromAzureStorage(ByVal fileName As String, ByVal localPath As String, ByVal accountName As String, ByVal accountKey As String, ByVal shareName As String)
        Dim download As ShareFileDownloadInfo = GetShareDirectory(accountName, accountKey, shareName).GetFileClient(fileName).Download().Value
        Using target As FileStream = File.Create(localPath)
            download.Content.CopyTo(target)
        End Using
    End Sub

    ''' <summary>
    ''' Copies the file at localPath to the root of the share under its own name, replacing a file
    ''' of that name; deleteLocalFile deletes the local file once it is copied.
    ''' </summary>
    Public Shared Sub UploadFileToAzureStorage(ByVal localPath As String, ByVal accountName As String, ByVal accountKey As String, ByVal shareName As String, ByVal deleteLocalFile As Boolean)
        Dim file As ShareFileClient = GetShareDirectory(accountName, accountKey, shareName).GetFileClient(Path.GetFileName(localPath))
        Using source As FileStream = IO.File.OpenRead(localPath)
            file.Create(source.Length)
            file.Upload(source)
        End Using
        If deleteLocalFile Then IO.File.Delete(localPath)
    End Sub

End Class
