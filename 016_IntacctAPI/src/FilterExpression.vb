Option Explicit On
Option Strict On

Imports System.Xml.Linq
Imports Toolkit

''' <summary>
''' Allows constructing of complex filter expressions using LogicalOperators and ExpressionOperators enumerations
''' </summary>
''' <remarks></remarks>
Public Class FilterExpression
    ''' <summary>
    ''' Each value's StringValue text becomes the element name of a grouping tag that BeginLogical
    ''' and AddFilter create.
    ''' </summary>
    Public Enum LogicalOperators
        <StringValue("and")>
        [And]
        <StringValue("or")>
        [Or]
        ' Names 006 uses (MIIntacctInterface).
        <StringValue("and")> _AND = [And]
        <StringValue("or")> _OR = [Or]
    End Enum

    ''' <summary>
    ''' Each value's StringValue text becomes the element that wraps one field/value pair in
    ''' AddExpression.
    ''' </summary>
    Public Enum ExpressionOperators
        <StringValue("equalto")>
        EQ
        <StringValue("lessthan")>
        LT
        <StringValue("greaterthan")>
        GT
        <StringValue("lessthanorequalto")>
        LTE
        <StringValue("greaterthanorequalto")>
        GTE
        <StringValue("isnull")>
        IsNull
        <StringValue("isnotnull")>
        IsNotNull
        <StringValue("notequalto")>
        NE
        ' Names 006 uses (MIIntacctInterface).
        <StringValue("equalto")> _EQ = EQ
        <StringValue("notequalto")> _NOTEQ = NE
    End Enum

    Private Class InvalidFilterException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Private _xml As XElement
    ''' <summary>
    ''' Cursor where BeginLogical and AddExpression attach new elements; BeginLogical moves it down
    ''' into the new group and EndLogical moves it back to the parent.
    ''' </summary>
    Private _current As XElement
    ''' <summary>
    ''' Set by the first BeginLogical and never cleared, so after that every expression must be
    ''' added inside an and/or group.
    ''' </summary>
    Private _isLogical As Boolean
    ''' <summary>
    ''' Set by the first AddExpression anywhere in the tree; BeginLogical uses it to refuse to open
    ''' a group at the root afterwards.
    ''' </summary>
    Private _hasExpression As Boolean

    ''' <summary>
    ''' Checks that every group has been closed and that at least one field element exists, then
    ''' returns _xml itself rather than a copy.
    ''' </summary>
    Public ReadOnly Property Xml() As XElement
        Get
            If _current.Name <> _xml.Name Then
                Throw New InvalidFilterException("Not at the Root node. An and/or tag was not properly closed.")
            ElseIf Not _xml.Descendants("field").Any Then
                Throw New InvalidFilterException("No expressions were added to this Filter.")
            Else
                Return _xml
            End If
        End Get
    End Property

    Public Sub New()
        _xml = <filter><%= "" %></filter>
        _current = _xml
        _isLogical = False
        _hasExpression = False
    End Sub

    Public Function BeginLogical(ByVal op As LogicalOperators) As FilterExpression
        Dim x As XElement = XElement.Parse($"<{op.GetStringValue()}></{op.GetStringValue()}>")

        ' For example, AddExpression followed by BeginLogical throws here, and so does
        ' BeginLogical(And), AddExpression, EndLogical, BeginLogical(Or), because the cursor is
        ' back at the root after an expression was added.
        If _hasExpression AndAlso _current.Name = _xml.Name Then
            Throw New InvalidFilterException("Cannot add a new and/or tag after an expression has been added to the Element's root.")
        End If
        _current.Add(x)
        _current = x
        _isLogical = True
        Return Me
    End Function

    Public Function EndLogical() As FilterExpression
        If _current.Name = _xml.Name Then
            Throw New InvalidFilterException("Attempt to close an and/or tag that was not open. Already at the root node of the Element.")
        Else
            ' Each EndLogical must pair with one BeginLogical, because Xml throws while the cursor
            ' is still inside a group.
            _current = _current.Parent
        End If
        Return Me
    End Function

    Public Function AddExpression(ByVal field As String, ByVal op As ExpressionOperators, ByVal value As String) As FilterExpression
        ' Produces an element such as equalto holding a field child and a value child; IsNull and
        ' IsNotNull also get a value element.
        Dim expr As XElement = XElement.Parse($"<{op.GetStringValue()}></{op.GetStringValue()}>")
        expr.Add(<field><%= field %></field>)
        expr.Add(<value><%= value %></value>)

        ' Tests the name of the cursor element, so once groups exist, an expression added at the
        ' root after the last EndLogical is rejected.
        If _isLogical Then
            If Not {"and", "or"}.Contains(_current.Name.ToString()) Then
                Throw New InvalidFilterException("Cannot add an exception outside of and/or tags if they exist in the Element.")
            End If
        End If
        _current.Add(expr)
        _hasExpression = True
        Return Me
    End Function

    ''' <summary>
    ''' Reading Xml on both filters runs its checks, so if either filter is unbalanced or empty this
    ''' throws before anything is combined.
    ''' </summary>
    Public Function AddFilter(ByVal other As FilterExpression, Optional ByVal op As LogicalOperators = LogicalOperators.And) As FilterExpression
        Dim and_ As XElement = XElement.Parse($"<{op.GetStringValue()}></{op.GetStringValue()}>")

        ' Takes the and group at the root, else the or group at the root, else every expression
        ' at the root.
        If Me.Xml.Elements("and").ElementAtOrDefault(0) IsNot Nothing Then
            and_.Add(Me.Xml.Elements("and").ElementAtOrDefault(0))
        Else
            and_.Add(If(Me.Xml.Elements("or").ElementAtOrDefault(0) IsNot Nothing,
                        Me.Xml.Elements("or").ElementAtOrDefault(0),
                        CObj(Me.Xml.Nodes())))
        End If

        If other.Xml.Elements("and").ElementAtOrDefault(0) IsNot Nothing Then
            and_.Add(other.Xml.Elements("and").ElementAtOrDefault(0))
        Else
            and_.Add(If(other.Xml.Elements("or").ElementAtOrDefault(0) IsNot Nothing,
                        other.Xml.Elements("or").ElementAtOrDefault(0),
                        CObj(other.Xml.Nodes())))
        End If

        ' The new root holds just the combined group, which replaces this filter's previous root
        ' content.
        Me._xml = <filter><%= "" %><%= and_ %></filter>
        _current = _xml

        Return Me
    End Function
End Class
