Public Class UnitOfMeasure
	Public Property Name As String
	Public Property Group As String
	''' <summary>
	''' Holds Decimal.MaxValue when the reply's CONVFACTOR did not parse.
	''' </summary>
	Public Property Factor As Decimal
End Class
