Imports System.Xml.Linq

''' <summary>
''' Updates an item (the 3.0 update function on ITEM, keyed by RECORDNO): the fields that are set,
''' and each location in Locations as one ITEMWAREHOUSEINFO line with its standard cost.
''' </summary>
Public Class UpdateItem
    Inherits IntacctFunctionBase

    Private _recordNo As String

    Public Property Locations As List(Of Item.Location) = New List(Of Item.Location)

    ''' <summary>
    ''' Item fields to overwrite; each is sent only when set (Cost when it is not UNDEFINED_COST).
    ''' </summary>
    Public Property Name As String
    Public Property Description As String
    Public Property Unit As String
    Public Property Cost As Decimal = Item.Location.UNDEFINED_COST

    Public Sub New(ByVal recordNo As String)
        _recordNo = recordNo
    End Sub

    Public Overrides ReadOnly Property Version() As DTDVersion
        Get
            Return DTDVersion.ThreeZero
        End Get
    End Property

    Public Overrides Function GetFunction() As XElement
        Dim warehouses = <WAREHOUSEINFO/>
        For Each location In Locations
            warehouses.Add(<ITEMWAREHOUSEINFO>
                               <WAREHOUSEID><%= location.ID %></WAREHOUSEID>
                               <STANDARD_COST><%= location.StandardCost.FormatCostForIntacct %></STANDARD_COST>
                           </ITEMWAREHOUSEINFO>)
        Next
        Dim itemNode = <ITEM>
                           <RECORDNO><%= _recordNo %></RECORDNO>
                       </ITEM>
        If Name IsNot Nothing Then itemNode.Add(<NAME><%= Name %></NAME>)
        If Description IsNot Nothing Then itemNode.Add(<EXTENDED_DESCRIPTION><%= Description %></EXTENDED_DESCRIPTION>)
        If Unit IsNot Nothing Then itemNode.Add(<UOMGRP><%= Unit %></UOMGRP>)
        If Cost <> Item.Location.UNDEFINED_COST Then itemNode.Add(<STANDARD_COST><%= Cost.FormatCostForIntacct %></STANDARD_COST>)
        If Locations.Count > 0 Then itemNode.Add(warehouses)
        Return <update><%= itemNode %></update>
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
