Option Explicit On
Imports System.Runtime.CompilerServices
Imports Infragistics.Win.UltraWinToolbars

Public Module ExtensionMethods
    <Extension>
    Public Function RemoveAll(tools As RootToolsCollection, match As Func(Of ToolBase, Boolean)) As Integer
        ' Matches are copied to a list first so the collection is not changed while it is being
        ' enumerated. The return value is the number of tools removed.
        Dim toolsToRemove As List(Of ToolBase) = tools.Cast(Of ToolBase)().Where(match).ToList()
        For Each tool As ToolBase In toolsToRemove
            tools.Remove(tool)
        Next
        Return toolsToRemove.Count
    End Function
End Module
