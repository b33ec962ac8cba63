Imports System.Xml.Linq

''' <summary>
''' Builds a create_vendor request from one Vendor. Its name, terms and currency go at the top
''' level. Its contact, phone, fax, emails and website go under contactinfo/contact, and its address
''' under mailaddress.
''' </summary>
Public Class CreateVendor
	Inherits IntacctFunctionBase

	Private _vendor As Vendor

	Public Sub New(ByVal v As Vendor)
		_vendor = v
	End Sub

	Public Overrides Function GetFunction() As XElement
		' A vendor with no name gets its Id as the name. This is set on _vendor before the XML is
		' built, so the same value fills both name and printas.
		If String.IsNullOrEmpty(_vendor.Name) Then
			_vendor.Name = _vendor.Id
		End If

		Dim createVendor As XElement = _
			<create_vendor>
				<vendorid><%= _vendor.Id %></vendorid>
				<name><%= _vendor.Name %></name>
				<termname><%= _vendor.Term %></termname>
				<currency><%= _vendor.Currency %></currency>
				<contactinfo>
					<contact>
						<contactname><%= _vendor.Contact %></contactname>
						<printas><%= _vendor.Name %></printas>
						<phone1><%= _vendor.Phone %></phone1>
						<fax><%= _vendor.Fax %></fax>
						<email1><%= _vendor.Email1 %></email1>
						<email2><%= _vendor.Email2 %></email2>
						<url1><%= _vendor.Website %></url1>
						<mailaddress>
							<address1><%= _vendor.Address1 %></address1>
							<address2><%= _vendor.Address2 %></address2>
							<city><%= _vendor.City %></city>
							<state><%= _vendor.State %></state>
							<zip><%= _vendor.Zip %></zip>
							<country><%= _vendor.Country %></country>
						</mailaddress>
					</contact>
				</contactinfo>
			</create_vendor>


		Return createVendor
	End Function

	''' <summary>
	''' Returning False makes SupportsLocationID report that this request takes no location ID.
	''' </summary>
	Protected Overrides Function canWriteLocationID() As Boolean
		Return False
	End Function
End Class
