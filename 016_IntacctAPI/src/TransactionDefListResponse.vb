Imports System.Xml.Linq
Imports Toolkit

Public Class TransactionDefListResponse
    Inherits ListResponse

    ''' <summary>
    ''' Defs hands out this list itself, and each parse swaps in a new list rather than adding to
    ''' it.
    ''' </summary>
    Private _defs As New List(Of TransactionDef)
    Public ReadOnly Property Defs() As List(Of TransactionDef)
        Get
            Return _defs
        End Get
    End Property

    Public Overrides ReadOnly Property Operation As String
        Get
            Return "Get Transaction Definition List"
        End Get
    End Property

    Protected Friend Overrides Sub ParseResult(ByVal xml As System.Xml.Linq.XDocument, ByVal controlID As String)
        Dim result As XElement = GetResultElement(xml, controlID)
        ' Every child element of every data element becomes one definition, and its tag name gives
        ' Type; a missing transdefid or transclass child leaves that field Nothing, because Value
        ' on an empty sequence yields Nothing.
        _defs = (From trDef As XElement In result.Descendants(XName.Get("data", "")).Elements() _
            Select New TransactionDef With{ _
             .ID = trDef.Elements(XName.Get("transdefid")).Value, _
             .Class = trDef.Elements(XName.Get("transclass")).Value, _
             .Type = trDef.Name.ToString.GetEnumValue(Of TransactionDef.Types)()}).ToList
    End Sub
End Class
