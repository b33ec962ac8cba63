Option Explicit On
Imports System.Xml.Linq
Imports Toolkit

Public Class ICTransactionItem
    Inherits IntacctFunctionBase

    ''' <summary>
    ''' One lot or serial line for an item; the outer GetFunction gathers its itemdetail elements
    ''' under itemdetails.
    ''' </summary>
    Public Class ItemDetail
        Inherits IntacctFunctionBase

        Public Property Quantity As Double = 1
        Public Property SerialNo As String = ""
        Public Property LotNo As String = ""
        Public Property ExpirationDate As Date? = Nothing

        ''' <summary>
        ''' Lot form: SerialNo stays empty, so only lotno is written for this detail.
        ''' </summary>
        Public Sub New(ByVal quantity As Double, ByVal lotNo As String, ByVal expirationDate As Date?)
            Me.Quantity = quantity
            Me.LotNo = lotNo
            Me.ExpirationDate = expirationDate
        End Sub

        ''' <summary>
        ''' Serial form: the quantity is always 1 and LotNo stays empty, so only serialno is
        ''' written.
        ''' </summary>
        Public Sub New(ByVal serialNo As String, ByVal expirationDate As Date?)
            Me.SerialNo = serialNo
            Me.Quantity = 1
            Me.ExpirationDate = expirationDate
        End Sub

        Protected Overrides Function canWriteLocationID() As Boolean
            Return False
        End Function

        Public Overrides Function GetFunction() As System.Xml.Linq.XElement
            Dim node As XElement = <itemdetail>
                                       <quantity><%= Me.Quantity.ToString(Globalization.CultureInfo.InvariantCulture) %></quantity>
                                   </itemdetail>

            ' Optional children are left out when null or empty; when present they follow quantity
            ' in the order lotno, serialno, itemexpiration.
            If Not String.IsNullOrEmpty(Me.LotNo) Then
                node.Add(<lotno><%= Me.LotNo %></lotno>)
            End If

            If Not String.IsNullOrEmpty(Me.SerialNo) Then
                node.Add(<serialno><%= Me.SerialNo %></serialno>)
            End If

            ' The expiration parts use two-digit month and day formats, so month 3 is written as
            ' 03, unlike the unpadded date in CreateICTransaction.
            If Me.ExpirationDate.HasValue Then
                If IsDate(Me.ExpirationDate.Value) Then
                    node.Add(
                        <itemexpiration>
                            <year><%= Me.ExpirationDate.Value.ToString("yyyy") %></year>
                            <month><%= Me.ExpirationDate.Value.ToString("MM") %></month>
                            <day><%= Me.ExpirationDate.Value.ToString("dd") %></day>
                        </itemexpiration>
                    )
                End If
            End If

            Return node
        End Function
    End Class

    Public Property ItemID As String = ""
    Public Property Description As String = ""
    Public Property WarehouseID As String = ""
    Public Property Quantity As Double = 0.0
    Public Property Unit As String = ""
    Public Property Cost As Decimal = 0.0
    Public Property JobID As String = ""
    ''' <summary>
    ''' Derived rather than stored, and not written by GetFunction; for example, a Cost of 2.5 and a
    ''' Quantity of 4 give 10.
    ''' </summary>
    Public ReadOnly Property TotalAmount As Double
        Get
            Return (Convert.ToDouble(Me.Cost) * Me.Quantity)
        End Get
    End Property

    Public Property LocationID As String = ""

    Private _itemDetails As New List(Of ICTransactionItem.ItemDetail)

    ''' <summary>
    ''' Description, JobID and LocationID keep their empty defaults until set, and are still written
    ''' as empty elements if left unset.
    ''' </summary>
    Sub New(ByVal id As String, ByVal warehouseID As String, ByVal qty As Double, ByVal cost As Decimal, ByVal unit As String)
        Me.ItemID = id
        Me.WarehouseID = warehouseID
        Me.Quantity = qty
        Me.Cost = cost
        Me.Unit = unit
    End Sub

    ''' <summary>
    ''' All three overloads append to the same list, and details are written in the order they were
    ''' added.
    ''' </summary>
    Public Sub AddItemDetails(ByVal details As ICTransactionItem.ItemDetail)
        _itemDetails.Add(details)
    End Sub
    Public Sub AddItemDetails(ByVal qty As Double, ByVal lotNo As String, ByVal expirationDate As Date?)
        Me._itemDetails.Add(New ItemDetail(qty, lotNo, expirationDate))
    End Sub

    Public Sub AddItemDetails(ByVal serialNo As String, ByVal expirationDate As Date?)
        Me._itemDetails.Add(New ItemDetail(serialNo, expirationDate))
    End Sub

    ''' <summary>
    ''' Every property is written even when empty; cost goes through FormatCostForIntacct, while
    ''' quantity uses Double.ToString with the invariant culture.
    ''' </summary>
    Public Overrides Function GetFunction() As System.Xml.Linq.XElement

        'Item List
        Dim node As XElement =
            <ictransitem>
                <itemid><%= Me.ItemID %></itemid>
                <itemdesc><%= Me.Description %></itemdesc>
                <warehouseid><%= Me.WarehouseID %></warehouseid>
                <quantity><%= Me.Quantity.ToString(Globalization.CultureInfo.InvariantCulture) %></quantity>
                <unit><%= Me.Unit %></unit>
                <cost><%= Me.Cost.FormatCostForIntacct() %></cost>
                <locationid><%= Me.LocationID %></locationid>
                <projectid><%= Me.JobID %></projectid>
            </ictransitem>

        ' The itemdetails element is created only when details exist and is placed right after
        ' locationid, so it sits before projectid.
        If (_itemDetails.Count > 0) Then
            Dim details As XElement = node.Elements("locationid").ElementAtOrDefault(0)
            details.AddAfterSelf(<itemdetails/>)

            For Each i As ICTransactionItem.ItemDetail In _itemDetails
                ' The lookup finds the same itemdetails element on each pass, so all details land
                ' in one container.
                node.Elements("itemdetails").ElementAtOrDefault(0).Add(i.GetFunction())
            Next
        End If

        Return node
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return True
    End Function
End Class
