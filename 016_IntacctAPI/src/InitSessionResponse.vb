Imports System.Xml.Linq

''' <summary>
''' Contains the result from a LogonRequest object.
''' </summary>
''' <remarks></remarks>
Public Class InitSessionResponse
    Inherits IntacctResponseBase

    ''' <summary>
    ''' Captures the session created at login: the session ID, an auto-login URL and the moment
    ''' the session expires. Unless the inherited HasError is set, ParseResult reads expires,
    ''' url and session from the first matching elements under data/sessioninfo, in that order.
    ''' Because of that order, a missing expires element throws before the other two are stored.
    ''' ComputeSessionEndTime turns the expiry into an absolute local time.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Session Expiration Date/Time
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SessionEnds As Date

    ''' <summary>
    ''' Auto-login URL for web service hosting
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AutoLoginURL As String

#Region " Public Properties "

    ''' <summary>
    ''' Session ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SessionID As String

    ''' <summary>
    ''' Friendly name of the response operation
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Operation As String
        Get
            Return "Initialize Session"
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
            Dim sessionExpires = data.Elements(XName.Get("data", "")).Elements(XName.Get("sessioninfo", "")).Elements(XName.Get("expires", "")).ElementAtOrDefault(0).Value
            ComputeSessionEndTime(sessionExpires)
            _AutoLoginURL = data.Elements(XName.Get("data", "")).Elements(XName.Get("sessioninfo", "")).Elements(XName.Get("url", "")).ElementAtOrDefault(0).Value
            _SessionID = data.Elements(XName.Get("data", "")).Elements(XName.Get("sessioninfo", "")).Elements(XName.Get("session", "")).ElementAtOrDefault(0).Value
        End If

    End Sub

    Private Sub ComputeSessionEndTime(expires As String)
        ' expires is taken as a count of seconds from the moment of parsing, measured on the
        ' local clock, so "3600" sets SessionEnds one hour after this call. CInt throws
        ' InvalidCastException for non-numeric text and rounds fractional text to an integer.
        _SessionEnds = Now.AddSeconds(CInt(expires))
    End Sub
#End Region

End Class
