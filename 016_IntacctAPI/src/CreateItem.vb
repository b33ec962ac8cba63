Imports System.Xml.Linq
Imports Toolkit

''' <summary>
''' Reads the wrapped Item only when GetFunction runs, so changes made to the item after
''' construction still appear in the request.
''' </summary>
Public Class CreateItem
    Inherits IntacctFunctionBase
    Private _newItem As Item = Nothing

    Public Sub New(newItem As Item)
        _newItem = newItem
    End Sub

    Public Overrides Function GetFunction() As XElement
        Dim _create As XElement = New XElement("create_item")

        _create.Add(New XElement("itemid", _newItem.ID))
        _create.Add(New XElement("name", _newItem.Name))

        ' Enum values are turned into text with GetStringValue, and the standard cost with
        ' FormatCostForIntacct, instead of plain ToString.
        _create.Add(New XElement("status", _newItem.Status.GetStringValue))
        _create.Add(New XElement("itemtype", _newItem.Type.GetStringValue))

        _create.Add(New XElement("extended_description", _newItem.Description))
        _create.Add(New XElement("cost_method", _newItem.CostMethod.GetStringValue))
        _create.Add(New XElement("standard_cost", _newItem.Cost.FormatCostForIntacct))
        ' average_cost is always sent as an empty element, whatever the item holds.
        _create.Add(New XElement("average_cost", ""))
        _create.Add(New XElement("base_price", _newItem.BasePrice.ToString(Globalization.CultureInfo.InvariantCulture)))
        _create.Add(New XElement("sales_unit", _newItem.Unit))
        Return _create
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
