Imports System.Xml.Linq

''' <summary>
''' Contains the result from a LogonRequest object.
''' </summary>
''' <remarks></remarks>
Public Class GetAPISessionResponse
    Inherits IntacctResponseBase

#Region " Constructors "
    ''' <summary>
    ''' Holds the API session details returned for a session request: the session ID, endpoint
    ''' URL and location ID. ParseResult does nothing when the inherited HasError is set, so
    ''' these properties stay Nothing for a failed reply. Otherwise it reads each value from the
    ''' first matching element under data/api inside the result element for the control ID. The
    ''' properties are settable, so callers can also fill them without parsing.
    ''' </summary>
    Sub New()

    End Sub
#End Region

#Region " Public Properties/Methods "

    ''' <summary>
    ''' The Intacct API Endpoint URL
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EndpointURL As String

    ''' <summary>
    ''' The Intacct Session ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SessionID As String

    ''' <summary>
    ''' The Intacct Phsyical Location ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LocationID As String

    ''' <summary>
    ''' Friendly name of the response operation
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Operation As String
        Get
            Return "Get API Session"
        End Get
    End Property

    ''' <summary>
    ''' Process XML response from Intacct API and populate the session attributes
    ''' </summary>
    ''' <param name="xml"></param>
    ''' <remarks></remarks>
    Protected Friend Overrides Sub ParseResult(xml As XDocument, controlID As String)
        If Not HasError Then
            Dim data = GetResultElement(xml, controlID)
            ' ElementAtOrDefault(0) returns Nothing when an element is absent, and reading
            ' Value from Nothing throws NullReferenceException, so a successful reply must
            ' contain sessionid, endpoint and locationid under data/api. The three reads run
            ' in order, so a missing endpoint leaves SessionID already set.
            _SessionID = data.Elements(XName.Get("data", "")).Elements(XName.Get("api", "")).Elements(XName.Get("sessionid", "")).ElementAtOrDefault(0).Value
            _EndpointURL = data.Elements(XName.Get("data", "")).Elements(XName.Get("api", "")).Elements(XName.Get("endpoint", "")).ElementAtOrDefault(0).Value
            _LocationID = data.Elements(XName.Get("data", "")).Elements(XName.Get("api", "")).Elements(XName.Get("locationid", "")).ElementAtOrDefault(0).Value
        End If

    End Sub
#End Region
End Class
