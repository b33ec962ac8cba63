Option Explicit On
Imports System.Xml.Linq

Public Class GetItemTotals
    Inherits IntacctFunctionBase

    ''' <summary>
    ''' Nothing, the default for both, means the matching element is left out of the request.
    ''' </summary>
    Dim _item, _warehouse As String

    Sub New(Optional ByVal item As String = Nothing, Optional ByVal warehouse As String = Nothing)
        _item = item
        _warehouse = warehouse
    End Sub


    Public Overrides Function GetFunction() As XElement
        Dim node As XElement = <get_icitemtotals></get_icitemtotals>

        ' Only Nothing is tested, so an empty string still writes an empty itemid element;
        ' warehouseid follows itemid when both are set.
        If _item IsNot Nothing Then
            node.Add(<itemid><%= _item %></itemid>)
        End If

        If _warehouse IsNot Nothing Then
            node.Add(<warehouseid><%= _warehouse %></warehouseid>)
        End If

        Return node
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
