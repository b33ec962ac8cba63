''' <summary>
''' An item read by name or by query, with the lot, serial, expiration and bin tracking flags.
''' </summary>
Public Class ExtendedItemInfo
    Inherits Item

    Public Sub New(ByVal recordNo As String, ByVal id As String, ByVal name As String, ByVal type As ItemType, ByVal cost As Decimal, ByVal costMethod As CostMethods, ByVal unit As String, ByVal description As String)
        MyBase.New(id, name, type, cost, costMethod, unit, description, recordNo)
        ' Keeps the exact Decimal cost rather than the Double the base constructor takes.
        Me.Cost = cost
    End Sub

    Public Property SerialTracked As Boolean
    Public Property LotTracked As Boolean
    Public Property EnableExpiration As Boolean
    Public Property BinTracked As Boolean
End Class
