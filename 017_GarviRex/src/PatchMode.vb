''' <summary>
''' Integer-backed by declaration order: Integrated 0, StandAlone 1, ConfigOnly 2.
''' </summary>
Public Enum PatchMode As Integer
 Integrated
 StandAlone
 ConfigOnly
End Enum
