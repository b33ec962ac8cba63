Imports Microsoft.SqlServer.Dac

Namespace IxviLor.Server.Shared

    ''' <summary>
    ''' Exports a database to a BACPAC file and imports one into a database, through the Data-tier
    ''' Application Framework (DacFx); the connection string names the server.
    ''' </summary>
    Public NotInheritable Class DacUtilities

        Private Sub New()
        End Sub

        Public Shared Sub ExportBacpac(masterConnectionString As String, fileName As String, databaseName As String)
            Dim services As New DacServices(masterConnectionString)
            services.ExportBacpac(fileName, databaseName)
        End Sub

        ''' <summary>
        ''' Imports into databaseName, which must be absent or empty.
        ''' </summary>
        Public Shared Sub ImportBacpac(masterConnectionString As String, fileName As String, databaseName As String)
            Dim services As New DacServices(masterConnectionString)
            Using package As BacPackage = BacPackage.Load(fileName)
                services.ImportBacpac(package, databaseName)
            End Using
        End Sub

    End Class

End Namespace
