' Builds the create_bill XML element from the POBill given to the constructor, reading the bill
' afresh on each GetFunction call. Children follow a fixed order: vendor, creation date, due date
' or term, bill, PO and description texts, an optional currency block, then billitems. Dates pass
' through DateElement.
Imports System.Xml.Linq

''' <summary>
''' Creates an accounts payable bill from a POBill (the 2.1 create_bill function): one lineitem per
''' bill line, with its GL account, amount and memo, and the job and customer when given. The due
''' date is sent when set, otherwise the payment term.
''' </summary>
Public Class CreatePOBill
    Inherits IntacctFunctionBase

    Private _bill As POBill

    Public Sub New(ByVal bill As POBill)
        _bill = bill
    End Sub

    Public Overrides Function GetFunction() As XElement
        ' VendorId wins; Vendor.Id is used only when VendorId is empty and a Vendor is set, so
        ' VendorId "" with Vendor.Id "V100" sends V100.
        Dim vendorId = If(String.IsNullOrEmpty(_bill.VendorId) AndAlso _bill.Vendor IsNot Nothing, _bill.Vendor.Id, _bill.VendorId)
        Dim node = <create_bill>
                       <vendorid><%= vendorId %></vendorid>
                       <%= DateElement("datecreated", _bill.Created) %>
                   </create_bill>
        ' Date.MinValue marks an unset due date, so exactly one of datedue and termname is sent.
        If _bill.Due <> Date.MinValue Then
            node.Add(DateElement("datedue", _bill.Due))
        Else
            node.Add(<termname><%= _bill.Term %></termname>)
        End If
        node.Add(<billno><%= _bill.ID %></billno>,
                 <ponumber><%= _bill.PONumber %></ponumber>,
                 <description><%= _bill.Description %></description>)
        ' The currency block goes only when Currency is set; its other fields are then sent as
        ' they stand, even if empty.
        If Not String.IsNullOrEmpty(_bill.Currency) Then
            node.Add(<basecurr><%= _bill.BaseCurrency %></basecurr>,
                     <currency><%= _bill.Currency %></currency>,
                     DateElement("exchratedate", _bill.ExchangeRateDate),
                     <exchratetype><%= _bill.ExchangeRateType %></exchratetype>,
                     <exchrate><%= _bill.ExchangeRate %></exchrate>)
        End If
        Dim lines = <billitems/>
        For Each line In _bill.Items
            ' CDec converts Amount before FormatCostForIntacct, so the amount is a Decimal in
            ' invariant form.
            Dim lineItem = <lineitem>
                               <glaccountno><%= line.GLAccountNo %></glaccountno>
                               <amount><%= CDec(line.Amount).FormatCostForIntacct %></amount>
                               <memo><%= line.Memo %></memo>
                           </lineitem>
            ' Project, customer and line vendor are added after memo, each only when set.
            If Not String.IsNullOrEmpty(line.Job) Then lineItem.Add(<projectid><%= line.Job %></projectid>)
            If Not String.IsNullOrEmpty(line.Customer) Then lineItem.Add(<customerid><%= line.Customer %></customerid>)
            If line.Vendor IsNot Nothing Then lineItem.Add(<vendorid><%= line.Vendor.Id %></vendorid>)
            lines.Add(lineItem)
        Next
        node.Add(lines)
        Return node
    End Function

    ''' <summary>
    ''' Each part is written as a plain number, so month 3 and day 5 give "3" and "5", with no
    ''' leading zero.
    ''' </summary>
    Private Shared Function DateElement(ByVal name As String, ByVal value As Date) As XElement
        Return New XElement(name,
                            New XElement("year", value.Year.ToString()),
                            New XElement("month", value.Month.ToString()),
                            New XElement("day", value.Day.ToString()))
    End Function

    Protected Overrides Function canWriteLocationID() As Boolean
        Return True
    End Function
End Class
