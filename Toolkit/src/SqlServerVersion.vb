''' <summary>
''' One SQL Server release: its name and the first internal and product version numbers it has.
''' </summary>
Public Class SqlServerVersion
    Public Property Name As String
    Public Property EarliestInternalVersion As Integer
    Public Property EarliestProductVersion As Decimal

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
