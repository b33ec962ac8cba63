''' <summary>
''' Version numbers of the program and its databases.
''' </summary>
Public Class VERSIONS

    ''' <summary>
    ''' Brings a version to its four-part level, an undefined build or revision counting as 0, so
    ''' that versions written with two, three or four parts compare as equal when they name the same
    ''' release: "6.4.5" and "6.4.5.0" both level to 6.4.5.0. Used by the updater's
    ''' doNotDeployIfNewerThan rule and by the database migration and downgrade steps.
    ''' </summary>
    Public Shared Function LevelVersion(version As Version) As Version
        Return New Version(version.Major, version.Minor, Math.Max(version.Build, 0), Math.Max(version.Revision, 0))
    End Function

    Public Shared Function LevelVersion(version As String) As Version
        Return LevelVersion(New Version(version))
    End Function

End Class
