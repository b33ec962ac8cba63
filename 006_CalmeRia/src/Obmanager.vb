''' <summary>
''' Where the Peachtree connector finds the interop libraries it loads: MISPTInterface sets
''' Objectdirectory to the folder of this assembly before it loads them.
''' </summary>
Public NotInheritable Class Obmanager

    Private Sub New()
    End Sub

    Public Shared Property Objectdirectory As String

End Class
