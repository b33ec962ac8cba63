Imports System.Xml.Linq

''' <summary>
''' A request function that builds its own XML element and supplies a control ID.
''' </summary>
Public Interface IIntacctFunction
    ReadOnly Property Version() As DTDVersion
    ReadOnly Property SupportsLocationID() As Boolean
    Function GetFunction() As XElement
    Function GetControlID() As String
End Interface
