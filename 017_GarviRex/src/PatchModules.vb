''' <summary>
''' Explicit values fix the integers, so All is 0 and None is 3.
''' </summary>
Public Enum PatchModules As Integer

 All = 0
 IxviLorManufacturing = 1
 IxviLorExtension = 2
 None = 3

End Enum
