Imports System.Xml.Linq

''' <summary>
''' Common base for every request. Subclasses build the XML in GetFunction and report through
''' canWriteLocationID whether a location ID applies. Callers read that answer via
''' SupportsLocationID.
''' </summary>
Public MustInherit Class IntacctFunctionBase
	Implements IIntacctFunction

	''' <summary>
	''' One GUID per instance is created when the object is built, so repeated GetControlID calls on
	''' one request return the same ID.
	''' </summary>
	Private _controlID As Object = Guid.NewGuid.ToString()

	Protected MustOverride Function canWriteLocationID() As Boolean
	Public MustOverride Function GetFunction() As XElement Implements IIntacctFunction.GetFunction

	Public Overridable ReadOnly Property Version() As DTDVersion Implements IIntacctFunction.Version
		Get
			' Every request reports DTDVersion.TwoOne unless a subclass overrides this.
			Return DTDVersion.TwoOne
		End Get
	End Property

	Public Overridable Function GetControlID() As String Implements IIntacctFunction.GetControlID
		Return _controlID
	End Function

	Public ReadOnly Property SupportsLocationID() As Boolean Implements IIntacctFunction.SupportsLocationID
		Get
			Return Me.canWriteLocationID
		End Get
	End Property
End Class
