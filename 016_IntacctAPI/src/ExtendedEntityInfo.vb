''' <summary>
''' An entity read by query, which also carries its record number.
''' </summary>
Public Class ExtendedEntityInfo
    Inherits Entity

    Public Property RecordNumber As Integer
End Class
