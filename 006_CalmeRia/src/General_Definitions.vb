''' <summary>
''' Definitions LorsaNix.UpdateQuantitiesForTransfer reads: the forecast levels a transfer may run at,
''' numbered as the connectors check them (only levels 1, 2 and 4 are handled).
''' </summary>
Public Class General_Definitions

    Public Enum ForecastLevel
        location = 1
        category = 2
        minimum = 4
    End Enum

End Class
