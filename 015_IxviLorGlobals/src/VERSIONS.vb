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

    ''' <summary>
    ''' The database version this release of the program (6.4.7.5, the version the client
    ''' reports) works with; a database at another version must be migrated first.
    ''' </summary>
    Public Shared Function GetCurrentMigrationDBVersion() As Version
        Return New Version(6, 4, 7, 5)
    End Function

    ''' <summary>
    ''' Whether a database at version works with this release (011 MigrateDB, 018 login).
    ''' </summary>
    Public Shared Function SameAsCurrentMigrationDBVersion(version As Version) As Boolean
        Return LevelVersion(version) = LevelVersion(GetCurrentMigrationDBVersion())
    End Function

    ''' <summary>
    ''' Whether the system database (MISBMM64), whose MIOPTN holds its version as text, is at the
    ''' version this release works with (010 ClientGetPermission).
    ''' </summary>
    Public Shared Function SameAsCurrentReleaseDBVersion(version As String) As Boolean
        Return SameAsCurrentMigrationDBVersion(New Version(version))
    End Function

    ''' <summary>
    ''' A version brought to its four-part level, the level a migration or downgrade step starts
    ''' from; it converts to and from Version.
    ''' </summary>
    Public Class MIMajorMinor
        Public ReadOnly Property Version As Version

        Public Sub New(version As Version)
            Me.Version = LevelVersion(version)
        End Sub

        Public Shared Widening Operator CType(version As Version) As MIMajorMinor
            Return If(version Is Nothing, Nothing, New MIMajorMinor(version))
        End Operator

        Public Shared Widening Operator CType(level As MIMajorMinor) As Version
            Return level?.Version
        End Operator

        Public Overrides Function ToString() As String
            Return Version.ToString()
        End Function
    End Class

    ''' <summary>
    ''' One step that takes a database from FromVersion to ToVersion, in this order: drop the
    ''' foreign key DropFKConstraints ("PKTABLE,FKTABLE"), drop the tables DropTables, create the
    ''' tables CreateTables (both comma-separated, each created by its DBScripts script), add the
    ''' foreign key CreateFKConstraints ("pkCols@pkTable;fkCols@fkTable"), then run the DBScripts
    ''' script SqlFile. UpdateSystemDB marks the steps the system database takes too.
    ''' </summary>
    Public Class MIUpdateScript
        Public Property FromVersion As Version
        Public Property ToVersion As Version
        Public Property UpdateSystemDB As Boolean
        Public Property DropFKConstraints As String
        Public Property DropTables As String
        Public Property CreateTables As String
        Public Property CreateFKConstraints As String
        Public Property SqlFile As String
    End Class

    ''' <summary>
    ''' The steps of this release that bring a database of an earlier release up to
    ''' GetCurrentMigrationDBVersion, in running order; this release ships none, so a database of
    ''' another version cannot be converted.
    ''' </summary>
    Private Shared ReadOnly mMigrationScripts As New List(Of MIUpdateScript)

    ''' <summary>
    ''' The steps that take a database back to an earlier release, in running order; this release
    ''' ships none.
    ''' </summary>
    Private Shared ReadOnly mDowngradeScripts As New List(Of MIUpdateScript)

    ''' <summary>
    ''' The migration steps, keyed by their running order.
    ''' </summary>
    Public Shared Function GetMigrationList() As SortedList(Of Integer, MIUpdateScript)
        Dim list As New SortedList(Of Integer, MIUpdateScript)
        For i As Integer = 0 To mMigrationScripts.Count - 1
            list.Add(i, mMigrationScripts(i))
        Next
        Return list
    End Function

    ''' <summary>
    ''' The downgrade steps, keyed by their running order, that start at or below currentVersion
    ''' and end at or above toVersion (any end when Nothing); systemDB keeps only the steps the
    ''' system database takes.
    ''' </summary>
    Public Shared Function GetDowngradeList(currentVersion As Version, Optional toVersion As Version = Nothing, Optional systemDB As Boolean = False) As SortedList(Of Integer, MIUpdateScript)
        Dim list As New SortedList(Of Integer, MIUpdateScript)
        For i As Integer = 0 To mDowngradeScripts.Count - 1
            Dim script As MIUpdateScript = mDowngradeScripts(i)
            If script.FromVersion <= LevelVersion(currentVersion) AndAlso
               (toVersion Is Nothing OrElse script.ToVersion >= LevelVersion(toVersion)) AndAlso
               (Not systemDB OrElse script.UpdateSystemDB) Then
                list.Add(i, script)
            End If
        Next
        Return list
    End Function

End Class
