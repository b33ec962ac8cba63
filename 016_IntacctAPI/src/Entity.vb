''' <summary>
''' An entity (locationentity) as EntityListResponse reads it; Status is True when active.
''' </summary>
Public Class Entity
    Public Property ID As String
    Public Property Name As String
    Public Property Type As String
    Public Property Status As Boolean
    Public Property Currency As String
End Class
