Imports System.Xml.Linq

''' <summary>
''' Handles parsing output from a Customer List request.
''' </summary>
Public Class CustomerListResponse
    Inherits ListResponse

#Region " Constructors "
    ''' <summary>
    ''' Turns a customer list reply into a name-sorted list of Customer objects. ParseResult
    ''' finds the result element for the given control ID through the inherited
    ''' GetResultElement. It gathers every customer element at any depth beneath that element,
    ''' orders them by name, and copies each one's ID, name and nested contactinfo/contact
    ''' fields into a new Customer appended to one shared list. Customers and Count both read
    ''' that same list, so they show data only after ParseResult has run. Nothing clears the
    ''' list, so a second ParseResult on the same instance appends the records again.
    ''' </summary>
    Sub New()

    End Sub
#End Region

#Region " Public Attributes "
    ''' <summary>
    ''' Created once with the instance and only ever appended to, so it holds the records from
    ''' every ParseResult call made on this object.
    ''' </summary>
    Private _customers As New List(Of Customer)

    ''' <summary>
    ''' Returns the live list rather than a copy, so items a caller adds or removes change what
    ''' Count reports.
    ''' </summary>
    Public ReadOnly Property Customers As List(Of Customer)
        Get
            Return _customers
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
            Return "Get Customer List"
        End Get
    End Property

    ''' <summary>
    ''' Process XML response from Intacct API and populate the list of Customers.
    ''' </summary>
    ''' <param name="xml"></param>
    ''' <remarks></remarks>
    Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
        '
        ' Iterate through the list of customer elements, alpha sorted by customer name
        '
        Dim data = GetResultElement(xml, controlID).Descendants(XName.Get("customer", ""))
        ' Sorting uses the default string ordering of the first name element's text; a
        ' customer with no name element gets Nothing as its key, which sorts ahead of all
        ' named customers.
        Dim orderedData = From c In data Order By c.Elements(XName.Get("name", "")).Value
        '
        ' Read each customer object from the elements
        '
        For Each customer In From c In orderedData Select New Customer() With {
                .Id = c.Elements(XName.Get("customerid", "")).Value,
                .Name = c.Elements(XName.Get("name", "")).Value,
                .Company = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("companyname", "")).Value,
                .Address1 = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("mailaddress", "")).Elements(XName.Get("address1", "")).Value,
                .Address2 = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("mailaddress", "")).Elements(XName.Get("address2", "")).Value,
                .City = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("mailaddress", "")).Elements(XName.Get("city", "")).Value,
                .State = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("mailaddress", "")).Elements(XName.Get("state", "")).Value,
                .Zip = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("mailaddress", "")).Elements(XName.Get("zip", "")).Value,
                .Country = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("mailaddress", "")).Elements(XName.Get("country", "")).Value,
                .Phone = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("phone1", "")).Value,
                .Fax = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("fax", "")).Value,
                .Contact = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("contactname", "")).Value,
                .Email = c.Elements(XName.Get("contactinfo", "")).Elements(XName.Get("contact", "")).Elements(XName.Get("email1", "")).Value
                }
            ' Each field is read through the VB Value axis property, which returns the first
            ' matching element's text or Nothing when the path has no element, so a customer
            ' lacking, say, a fax element is still added with Fax set to Nothing.
            _customers.Add(customer)
        Next

    End Sub

    ''' <summary>
    ''' Always equal to Customers.Count, since both read the same list.
    ''' </summary>
    Public Overrides ReadOnly Property Count As Integer
        Get
            Return _customers.Count
        End Get
    End Property

#End Region

End Class
