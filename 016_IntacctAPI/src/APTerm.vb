''' <summary>
''' An accounts payable term; Due says how the due date is reached from the bill date.
''' </summary>
Public Class APTerm
    Public Property Name As String
    Public Property Description As String
    Public Property Status As Boolean
    Public Property Due As DateModifier = New DateModifier

    Public Class DateModifier
        Public Property DaysForward As Integer
        Public Property DayOfMonth As Integer
        Public Property MonthsForward As Integer
    End Class
End Class
