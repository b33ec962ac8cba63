Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace DBScripts

    ''' <summary>
    ''' The SQL scripts that create the tables of the system and company databases and convert them
    ''' between versions. Each script is a DBScripts/NAME.sql file embedded in this assembly as
    ''' "DBScripts.NAME.sql" (NAME a table, "manual", "sysmanual" or a migration script), its
    ''' commands separated by lines holding only GO.
    ''' </summary>
    Public NotInheritable Class Utils

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The commands of script name, without the GO lines and empty commands; Nothing when this
        ''' assembly holds no such script.
        ''' </summary>
        Public Shared Function GetCommands(ByVal name As String) As String()
            Dim text As String = ReadResource(String.Format("DBScripts.{0}.sql", name))
            If text Is Nothing Then Return Nothing
            Return (From command In Regex.Split(text, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    Where command.Trim.Length > 0
                    Select command.Trim).ToArray()
        End Function

        ''' <summary>
        ''' The text of an embedded resource of this assembly, its name matched without regard to
        ''' case; Nothing when there is none.
        ''' </summary>
        Friend Shared Function ReadResource(ByVal resourceName As String) As String
            Dim asm As Assembly = GetType(Utils).Assembly
            Dim found As String = asm.GetManifestResourceNames().FirstOrDefault(Function(n) String.Equals(n, resourceName, StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then Return Nothing
            Using reader As New StreamReader(asm.GetManifestResourceStream(found))
                Return reader.ReadToEnd()
            End Using
        End Function

    End Class

End Namespace
