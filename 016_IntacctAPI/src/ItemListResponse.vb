Imports System.Globalization
Imports System.Xml.Linq
Imports Toolkit

''' <summary>
''' Handles parsing output from an Item List request.
''' </summary>
Public Class ItemListResponse
    Inherits ListResponse

#Region " Constructors "
    ''' <summary>
    ''' Builds a list of inventory items from an item list reply, sorted by item ID, each with
    ''' its warehouse rows and components attached. ParseResult finds the result element for the
    ''' control ID and takes every icitem element at any depth below it. For each one it works
    ''' out the cost method, standard cost and item type with defaults, and builds the Location
    ''' and Component lists from the whslineitems and complineitems children. It then passes the
    ''' scalar fields to the Item constructor. Items and Count share one list that ParseResult
    ''' appends to without clearing.
    ''' </summary>
    Sub New()

    End Sub
#End Region

#Region " Public Attributes "
    ''' <summary>
    ''' Grows with every ParseResult call; nothing here resets it.
    ''' </summary>
    Private _items As New List(Of Item)

    Public ReadOnly Property Items As List(Of Item)
        Get
            Return _items
        End Get
    End Property

#End Region

#Region " Public Properties/Methods "

    ''' <summary>
    ''' Friendly name of the response operation
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Operation As String
        Get
            Return "Get Item List"
        End Get
    End Property

    ''' <summary>
    ''' Process XML response from Intacct API and populate the list of Inventory Items.
    ''' </summary>
    ''' <param name="xml"></param>
    ''' <remarks></remarks>
    Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
        '
        ' Iterate through the list of Item elements, alpha sorted by item ID
        '
        Dim data = GetResultElement(xml, controlID).Descendants(XName.Get("icitem", ""))
        ' Ordering uses the itemid text; an item with no itemid sorts first because its key is
        ' Nothing.
        Dim orderedData = From i In data Order By i.Elements(XName.Get("itemid", "")).Value
        '
        ' Read each Item object from the elements and then load its children items
        '
        For Each itemElement In From i In orderedData

            ' These are the values kept when the reply omits costmethod or itemtype: Standard,
            ' zero cost and UNDEFINED.
            Dim costMethod = Item.CostMethods.Standard
            Dim standardCost As Decimal = 0
            Dim itemType As Item.ItemType = Item.ItemType.UNDEFINED
            Dim elmCostMethod = itemElement.Elements(XName.Get("costmethod", "")).ElementAtOrDefault(0)
            If elmCostMethod IsNot Nothing Then
                costMethod = elmCostMethod.Value.GetEnumValue(Of Item.CostMethods)()
                ' The standard cost is read only when costmethod is present. A missing
                ' standardcost element gives Nothing from the Value axis property, and that or
                ' text that is not a valid decimal leaves standardCost at 0, since TryParse
                ' writes 0 on failure.
                Decimal.TryParse(itemElement.Elements(XName.Get("standardcost", "")).Value, NumberStyles.Number, CultureInfo.InvariantCulture, standardCost)
            End If
            Dim elmItemType = itemElement.Elements(XName.Get("itemtype", "")).ElementAtOrDefault(0)
            If elmItemType IsNot Nothing Then
                ' Reads the first itemtype element again through the Value axis property; this
                ' is the same element elmItemType holds.
                itemType = itemElement.Elements(XName.Get("itemtype", "")).Value.GetEnumValue(Of Item.ItemType)()
            End If
            ' A blank or missing stdcost becomes Decimal.MinValue, which stays distinct from a
            ' stored zero cost, while blank or missing quantity fields become 0. Non-empty
            ' text goes through Decimal.Parse with the invariant culture and throws if it is not
            ' a number, so reorder text 5 gives 5 and an empty reorder gives 0. ToList builds
            ' the rows here rather than when Locations is read.
            Dim itemLocations = (From l In itemElement.Elements(XName.Get("whslineitems", "")).Elements(XName.Get("whslineitem", "")) Select New Item.Location() With {
                                         .ID = l.Elements(XName.Get("whsid", "")).Value,
                                         .StandardCost = If(l.Elements(XName.Get("stdcost", "")).Value <> "", Decimal.Parse(l.Elements(XName.Get("stdcost", "")).Value, CultureInfo.InvariantCulture), Decimal.MinValue),
                                         .ReorderPoint = If(l.Elements(XName.Get("reorder", "")).Value <> "", Decimal.Parse(l.Elements(XName.Get("reorder", "")).Value, CultureInfo.InvariantCulture), 0),
                                         .MinOrderQty = If(l.Elements(XName.Get("minorderqty", "")).Value <> "", Decimal.Parse(l.Elements(XName.Get("minorderqty", "")).Value, CultureInfo.InvariantCulture), 0),
                                         .MaxOrderQty = If(l.Elements(XName.Get("maxorderqty", "")).Value <> "", Decimal.Parse(l.Elements(XName.Get("maxorderqty", "")).Value, CultureInfo.InvariantCulture), 0),
                                         .MinStockQty = If(l.Elements(XName.Get("minstock", "")).Value <> "", Decimal.Parse(l.Elements(XName.Get("minstock", "")).Value, CultureInfo.InvariantCulture), 0),
                                         .MaxStockQty = If(l.Elements(XName.Get("maxstock", "")).Value <> "", Decimal.Parse(l.Elements(XName.Get("maxstock", "")).Value, CultureInfo.InvariantCulture), 0)
                                         }).ToList
            ' An empty or missing quantity becomes 0; any other text goes through Decimal.Parse
            ' with the invariant culture.
            Dim itemComponents = (From c In itemElement.Elements(XName.Get("complineitems", "")).Elements(XName.Get("complineitem", "")) Select New Item.Component() With {
                                         .Id = c.Elements(XName.Get("componentkey", "")).Value,
                                         .Quantity = If(String.IsNullOrEmpty(c.Elements(XName.Get("quantity", "")).Value), 0, Decimal.Parse(c.Elements(XName.Get("quantity", "")).Value, CultureInfo.InvariantCulture))
                                         }).ToList
            ' Arguments are positional, so ID, name, type, standard cost, cost method,
            ' standard unit, extended description and record number must stay in the order the
            ' Item constructor expects. An empty or missing status becomes Active.
            Dim newItem As New Item(itemElement.Elements(XName.Get("itemid", "")).Value,
                                       itemElement.Elements(XName.Get("itemname", "")).Value,
                                       itemType,
                                       standardCost,
                                       costMethod,
                                       itemElement.Elements(XName.Get("standardunit", "")).Value,
                                       itemElement.Elements(XName.Get("extdescription", "")).Value,
                                       itemElement.Elements(XName.Get("recordno", "")).Value
                                       ) With {
                                       .Status = If(String.IsNullOrEmpty(itemElement.Elements(XName.Get("status", "")).Value), Item.StatusType.Active, itemElement.Elements(XName.Get("status", "")).Value.GetEnumValue(Of Item.StatusType)()),
                                       .Locations = itemLocations,
                                       .Components = itemComponents
                                      }
            _items.Add(newItem)
        Next

    End Sub

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return _items.Count
        End Get
    End Property
#End Region

End Class
