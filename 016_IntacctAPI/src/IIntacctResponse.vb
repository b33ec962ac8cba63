Imports System.Xml.Linq

Public Interface IIntacctResponse
    ReadOnly Property Status() As String
    ReadOnly Property ControlID() As String
    ReadOnly Property HasError() As Boolean
    ReadOnly Property Errors() As List(Of IntacctResponseBase.ErrorInfo)
    ''' <summary>
    ''' Parse takes the whole reply and a control ID; results come back through the read-only
    ''' properties.
    ''' </summary>
    Sub Parse(xml As XDocument, controlID As String)
End Interface
