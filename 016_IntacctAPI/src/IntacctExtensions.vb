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

    ''' <summary>
    ''' The StringValue texts of every member that shares this member's number, in declaration order
    ''' and without repeats (SOTransaction.Classes.SalesOrder gives the texts of Order, SalesOrder
    ''' and Sales).
    ''' </summary>
    <Extension>
    Public Function GetStringValues(ByVal value As [Enum]) As List(Of String)
        Dim number = Convert.ToInt64(value)
        Dim texts As New List(Of String)
        For Each name In [Enum].GetNames(value.GetType())
            If Convert.ToInt64([Enum].Parse(value.GetType(), name)) = number Then
                Dim attr = value.GetType().GetField(name).GetCustomAttributes(GetType(StringValueAttribute), False)
                Dim text = If(attr.Length = 0, name, DirectCast(attr(0), StringValueAttribute).Value)
                If Not texts.Contains(text) Then texts.Add(text)
            End If
        Next
        Return texts
    End Function
End Module
