Imports System.Globalization
Imports System.Runtime.CompilerServices

Public Module IntacctExtensions

    ''' <summary>
    ''' A cost as the gateway takes it: a plain number with a period as decimal separator and no
    ''' group separators, whatever the current culture, and no trailing zeros (12.50 gives 12.5).
    ''' </summary>
    <Extension>
    Public Function FormatCostForIntacct(ByVal cost As Decimal) As String
        Return cost.ToString("0.##########", CultureInfo.InvariantCulture)
    End Function
End Module
