Imports Toolkit

''' <summary>
''' Item record with a name, cost and costing method, plus its per-location stock settings and kit
''' components; the optional constructor arguments default to Standard costing and empty strings.
''' </summary>
Public Class Item
    Public Sub New(ByVal id As String, ByVal name As String, ByVal type As ItemType, ByVal cost As Double, Optional ByVal costMethod As CostMethods = CostMethods.Standard, Optional ByVal unit As String = "", Optional ByVal description As String = "", Optional ByVal recordno As String = "")
        Me.ID = id
        Me.Name = name
        Me.Type = type
        Me.CostMethod = costMethod
        ' The Double argument is converted with CDec, which throws OverflowException for values
        ' outside Decimal's range.
        Me.Cost = CDec(cost)
        Me.Unit = unit
        Me.Description = description
        Me.RecordNo = recordno
    End Sub

    Public Property Type As ItemType = ItemType.Inventory
    Public Property RecordNo As String = ""
    Public Property ID As String = ""
    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property CostMethod As CostMethods = CostMethods.Standard
    Public Property Cost As Decimal = 0
    ''' <summary>
    ''' Both lists start empty rather than Nothing, so HasLocation and callers can iterate without a
    ''' null check unless the property is replaced.
    ''' </summary>
    Public Property Locations As List(Of Location) = New List(Of Location)
    Public Property Components As List(Of Component) = New List(Of Component)
    Public Property BasePrice As Decimal = 0
    Public Property Unit As String = ""
    Public Property Status As StatusType = StatusType.Active

    ''' <summary>
    ''' Scans Locations in order and stops at the first entry whose ID equals locationID; the test
    ''' is case-sensitive under the default Option Compare Binary, and the result is False for an
    ''' empty list.
    ''' </summary>
    Public Function HasLocation(ByVal locationID As String) As Boolean
        Dim result As Boolean = False

        For Each preference In Locations
            If preference.ID = locationID Then
                result = True
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' The StringValue attributes hold each value's text form; UNDEFINED is the enum's zero value,
    ''' while the Type property starts at Inventory.
    ''' </summary>
    Public Enum ItemType
        <StringValue("undefined")> UNDEFINED
        <StringValue("Inventory")> Inventory
        <StringValue("Non-Inventory")> Non_Inventory
        <StringValue("Non-Inventory (Purchase only)")> Non_Inventory_Purchase_Only
        <StringValue("Non-Inventory (Sales only)")> Non_Inventory_Sales_Only
        <StringValue("Kit")> Kit
        <StringValue("Stockable Kit")> Stockable_Kit
        ' Names 006 uses (MIIntacctInterface, MIIntacctItemFinder).
        <StringValue("Inventory")> Stock = Inventory
        <StringValue("Non-Inventory")> NonInventory = Non_Inventory
        <StringValue("Non-Inventory (Sales only)")> Service = Non_Inventory_Sales_Only
        <StringValue("Stockable Kit")> IC = Stockable_Kit
    End Enum

    Public Enum CostMethods
        <StringValue("Standard")> Standard
        <StringValue("Average")> Average
        <StringValue("FIFO")> FIFO
        <StringValue("LIFO")> LIFO
        <StringValue("Standard")> StandardCost = Standard ' 006 MIIntacctInterface
    End Enum

    Public Enum StatusType
        <StringValue("active")> Active
        <StringValue("inactive")> Inactive
    End Enum

    Public Class Location
        Public Property ID As String = ""
        ''' <summary>
        ''' Starting at UNDEFINED_COST (Decimal.MinValue) lets an unset standard cost be told apart
        ''' from a real cost of zero.
        ''' </summary>
        Public Property StandardCost As Decimal = UNDEFINED_COST
        Public Property ReorderPoint As Decimal = 0
        Public Property MinOrderQty As Decimal = 0
        Public Property MaxOrderQty As Decimal = 0
        Public Property MinStockQty As Decimal = 0
        Public Property MaxStockQty As Decimal = 0

        Public Const NO_EFFECTIVE_COST As Decimal = -1
        Public Const UNDEFINED_COST As Decimal = Decimal.MinValue
    End Class

    ''' <summary>
    ''' Kit component; Id has no initializer and stays Nothing until assigned.
    ''' </summary>
    Public Class Component
        Public Property Id As String
        Public Property Quantity As Decimal
    End Class
End Class
