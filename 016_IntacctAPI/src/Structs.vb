Public Structure ControlAuthentication
	Public SenderID, Password, ControlID As String

	Public Sub New(senderID As String, password As String)
		Me.SenderID = senderID
		Me.Password = password
		' Each instance built with this constructor gets a fresh GUID as its control ID. A
		' default-initialized structure leaves all three fields Nothing.
		ControlID = Guid.NewGuid.ToString
	End Sub
End Structure

Public Structure ClientAuthentication
	Public UserID, CompanyID, Password, LocationID, ClientID, SessionID As String

	Public Sub New(userID As String, password As String, companyID As String, Optional locationId As String = "", Optional clientId As String = "")
		Me.UserID = userID
		Me.Password = password
		Me.CompanyID = companyID
		Me.LocationID = locationId
		Me.ClientID = clientId
		' An empty session ID makes CreateAuthElement build a login element instead of a session
		' element.
		SessionID = ""
	End Sub
End Structure

''' <summary>
''' A class rather than a structure, so callers can pass Nothing. Its non-Nothing LocationID and
''' SessionID override the client values.
''' </summary>
Public Class APISession
	Public LocationID As String
	Public SessionID As String
	Public EndpointURL As String
End Class
