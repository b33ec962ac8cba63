Imports Toolkit
Public Class SqlServerVersions
    Public Shared ReadOnly UndefinedVersion As New SqlServerVersion With {.Name = "Undefined", .EarliestInternalVersion = 0, .EarliestProductVersion = 0}

    Private Shared ReadOnly _versionsList As New List(Of SqlServerVersion) From
        {UndefinedVersion,
         New SqlServerVersion With {.Name = "SQL Server 2000", .EarliestInternalVersion = 539, .EarliestProductVersion = 8},
         New SqlServerVersion With {.Name = "SQL Server 2005", .EarliestInternalVersion = 611, .EarliestProductVersion = 9},
         New SqlServerVersion With {.Name = "SQL Server 2008", .EarliestInternalVersion = 655, .EarliestProductVersion = 10},
         New SqlServerVersion With {.Name = "SQL Server 2008 R2", .EarliestInternalVersion = 660, .EarliestProductVersion = 10.5},
         New SqlServerVersion With {.Name = "SQL Server 2012", .EarliestInternalVersion = 684, .EarliestProductVersion = 11},
         New SqlServerVersion With {.Name = "SQL Server 2014", .EarliestInternalVersion = 782, .EarliestProductVersion = 12},
         New SqlServerVersion With {.Name = "SQL Server 2016", .EarliestInternalVersion = 852, .EarliestProductVersion = 13},
         New SqlServerVersion With {.Name = "SQL Server 2017", .EarliestInternalVersion = 868, .EarliestProductVersion = 14},
         New SqlServerVersion With {.Name = "SQL Server 2019", .EarliestInternalVersion = 895, .EarliestProductVersion = 15},
         New SqlServerVersion With {.Name = "SQL Server 2022", .EarliestInternalVersion = 950, .EarliestProductVersion = 16}
         }

    Public Shared ReadOnly Property List As List(Of SqlServerVersion)
        Get
            Return _versionsList
        End Get
    End Property

    ''' <summary>
    ''' Retrieves the matching version for the provided internal version number (i.e. sysindexes entry for objid=3, indid=1).
    ''' If a matching version is not found, UndefinedVersion is returned.
    ''' </summary>
    ''' <param name="internalDatabaseVersion">The internal database version to search for.</param>
    ''' <returns>Matching version if found, UndefinedVersion otherwise.</returns>
    Public Shared Function GetVersion(internalDatabaseVersion As Integer) As SqlServerVersion
        For index As Integer = _versionsList.Count - 1 To 0 Step -1
            If internalDatabaseVersion >= _versionsList(index).EarliestInternalVersion Then Return _versionsList(index)
        Next
        Return UndefinedVersion
    End Function

    ''' <summary>
    ''' Attempts to retrieves the corresponding version for the provided SqlClient.ProductVersion.
    ''' If a matching version is not found, UndefinedVersion is returned.
    ''' </summary>
    ''' <param name="productVersion">The product version to search for.</param>
    ''' <returns>Matching version if found, UndefinedVersion otherwise.</returns>
    Public Shared Function GetVersion(productVersion As String) As SqlServerVersion
        'Strips out the build number (i.e. ##0.#.##-##.#.Build# -> ##0.#).
        Dim versionNum As String = productVersion.Truncate(productVersion.IndexOfNth(".", 2))

        'Determines if the extracted version number is valid.
        If Not IsNumeric(versionNum) Then Return UndefinedVersion

        'Attempts to find a matching version.
        For index As Integer = _versionsList.Count - 1 To 0 Step -1
            If versionNum >= _versionsList(index).EarliestProductVersion Then Return _versionsList(index)
        Next
        Return UndefinedVersion
    End Function
End Class
