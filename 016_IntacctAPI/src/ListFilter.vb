Imports System.Xml.Linq
Imports Toolkit

''' <summary>
''' Builds a filter element through chained calls. BeginLogical opens a logical group and moves the
''' insertion point into it. AddExpression adds a field/operator/value triple at the insertion
''' point. EndLogical moves the insertion point back to the parent. Xml checks the result before
''' handing it out.
''' </summary>
Public Class ListFilter
	Private Class InvalidFilterException
		Inherits Exception

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
	End Class

	''' <summary>
	''' The text sent for each operator comes from its StringValue attribute, read by
	''' GetStringValue.
	''' </summary>
	Public Enum LogicalOperators
		<StringValue("and")> _
		[And]
		<StringValue("or")> _
		[Or]
	    ' Names 006 uses (MIIntacctInterface, finders).
	    <StringValue("and")> _AND = [And]
	    <StringValue("or")> _OR = [Or]
	    <StringValue("or")> OR_ = [Or]
	    <StringValue("or")> OrLogical = [Or]
	    <StringValue("or")> OrOp = [Or]
	End Enum

	Public Enum ExpressionOperators
		<StringValue("=")> _
		EQ
		<StringValue("<")> _
		LT
		<StringValue(">")> _
		GT
		<StringValue("<=")> _
		LTE
		<StringValue(">=")> _
		GTE
		<StringValue("is null")> _
		IsNull
		<StringValue("like")> _
		[Like]
		<StringValue("!=")> _
		NE
	    ' Names 006 uses (MIIntacctInterface, finders).
	    <StringValue("=")> _EQ = EQ
	    <StringValue("=")> EqualTo = EQ
	    <StringValue("is null")> _ISBLANK = IsNull
	    <StringValue("like")> _LK = [Like]
	End Enum

	Public ReadOnly Property Xml() As XElement
		Get
			Dim err As String

			' _current is either the filter root or a logical element, so a different name means
			' some group was never closed.
			If _current.Name <> _xml.Name Then
				err = "Not at the Root node. A logical tag was not properly closed."
				Throw New InvalidFilterException(err)
			End If
			' Counts expressions anywhere in the tree, so one inside a nested group is enough.
			If (From el In _xml.Descendants("expression")).Count() = 0 Then
				err = "No Expressions were added to this Filter."
				Throw New InvalidFilterException(err)
			End If

			Return _xml
		End Get
	End Property

	Private _xml As XElement = <filter></filter>
	Private _current As XElement = _xml
	''' <summary>
	''' Set by the first BeginLogical and never cleared. From then on, every expression must sit
	''' inside a logical element.
	''' </summary>
	Private _isLogical As Boolean = False
	Private _hasExpression As Boolean = False

	Public Function BeginLogical(ByVal op As LogicalOperators) As ListFilter
		Dim logOp As XElement =
				<logical logical_operator=<%= op.GetStringValue() %>></logical>

		' _hasExpression counts expressions anywhere in the tree. Once any expression exists, a
		' new group can only be opened inside a group that is still open, not at the root.
		If _hasExpression AndAlso _current.Name = _xml.Name Then Throw New InvalidFilterException("Cannot add a new logical tag after an Expression has been added to the Element's root.")

		_current.Add(logOp)
		_current = logOp
		_isLogical = True

		Return Me
	End Function

	Public Function EndLogical() As ListFilter
		If _current.Name = _xml.Name Then Throw New InvalidFilterException("Attempt to close a logical tag that was not open. Already at the root node of the Element.")

		' The parent is either the enclosing logical group or the filter root.
		_current = _current.Parent

		Return Me
	End Function

	Public Function AddExpression(ByVal field As String, ByVal op As ExpressionOperators, ByVal value As String) As ListFilter
		Dim expression As XElement =
			<expression>
				<field><%= field %></field>
				<operator><%= op.GetStringValue() %></operator>
				<value><%= value %></value>
			</expression>

		' For example, BeginLogical(And), AddExpression, EndLogical, then AddExpression throws
		' here, because the insertion point is back at the root.
		If _isLogical AndAlso Not _current.Name = "logical" Then Throw New InvalidFilterException("Cannot add an exception outside of logical tags if logical tags exist in the Element.")
		_current.Add(expression)
		_hasExpression = True

		Return Me
	End Function

	''' <summary>
	''' Combines this filter with another under a new logical group using op. Each side contributes
	''' its first logical element, which is its outermost group, or all its expressions if it has
	''' no group. Reading Me.Xml and other.Xml also validates both filters first.
	''' </summary>
	Public Function AddFilter(ByVal other As ListFilter, Optional ByVal op As LogicalOperators = LogicalOperators.And) As ListFilter

		Dim newFilter As XElement =
			<filter>
				<logical logical_operator=<%= op.GetStringValue() %>>
					<%= If(Me.Xml.Descendants("logical").ElementAtOrDefault(0) IsNot Nothing, Me.Xml.Descendants("logical").ElementAtOrDefault(0), Me.Xml.Elements("expression")) %>
					<%= If(other.Xml.Descendants("logical").ElementAtOrDefault(0) IsNot Nothing, other.Xml.Descendants("logical").ElementAtOrDefault(0), other.Xml.Elements("expression")) %>
				</logical>
			</filter>

		' LINQ to XML copies elements that already have a parent, so other's tree is left
		' unchanged.
		_xml = newFilter
		_current = _xml

		Return Me
    End Function

End Class
