Imports System.Xml.Linq

Public Class VendorListResponse
    Inherits ListResponse

    ''' <summary>
    ''' Parses add to this list without clearing it, so parsing twice keeps the earlier vendors as
    ''' well.
    ''' </summary>
    Private _vendors As New List(Of Vendor)
    Public ReadOnly Property Vendors() As List(Of Vendor)
        Get
            Return _vendors
        End Get
    End Property

    Public Overrides ReadOnly Property Operation As String
        Get
            Return "Get Vendor List"
        End Get
    End Property

    ''' <summary>
    ''' Contact joins first and last name with a space and trims, so "Ann" with no last name gives
    ''' "Ann", and neither name gives an empty string. Status is True only for the exact lowercase
    ''' text "active".
    ''' </summary>
    Protected Friend Overrides Sub ParseResult(ByVal xml As System.Xml.Linq.XDocument, ByVal controlID As String)
        Dim result As XElement = GetResultElement(xml, controlID)
        ' Deferred: the query runs in the loop below and sorts by vendorid as text, so "10" comes
        ' before "9". Fields read with Descendants take the first match at any depth; the rest
        ' must be direct children.
        Dim vendorQuery = From v In result.Descendants(XName.Get("vendor")) Order By v.Elements(XName.Get("vendorid")).Value Select New Vendor With {
            .Id = v.Elements(XName.Get("vendorid")).Value,
            .Name = v.Elements(XName.Get("name")).Value,
            .Address1 = v.Descendants(XName.Get("address1")).Value,
            .Address2 = v.Descendants(XName.Get("address2")).Value,
            .City = v.Descendants(XName.Get("city")).Value,
            .State = v.Descendants(XName.Get("state")).Value,
            .Zip = v.Descendants(XName.Get("zip")).Value,
            .Country = v.Descendants(XName.Get("country")).Value,
            .Phone = v.Descendants(XName.Get("phone1")).Value,
            .Fax = v.Descendants(XName.Get("fax")).Value,
            .Contact = (v.Elements(XName.Get("contactinfo")).Elements(XName.Get("contact")).Elements(XName.Get("firstname")).Value & " " & v.Elements(XName.Get("contactinfo")).Elements(XName.Get("contact")).Elements(XName.Get("lastname")).Value).Trim(),
            .Email1 = v.Descendants(XName.Get("email1")).Value,
            .Email2 = v.Descendants(XName.Get("email2")).Value,
            .Website = v.Descendants(XName.Get("url1")).Value,
            .Term = v.Elements(XName.Get("termname")).Value,
            .Currency = v.Elements(XName.Get("currency")).Value,
            .Status = v.Elements(XName.Get("status")).Value = "active"
        }

        For Each newVendor In vendorQuery
            _vendors.Add(newVendor)
        Next
    End Sub

    ''' <summary>
    ''' Reports the number of parsed vendors, including any kept from earlier parses.
    ''' </summary>
    Public Overrides ReadOnly Property Count As Integer
        Get
            Return _vendors.Count
        End Get
    End Property
End Class
