Imports System.Reflection
Imports System.Runtime.CompilerServices

''' <summary>
''' Gives an enum member the text that stands for it in requests, files and the database.
''' </summary>
<AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)>
Public Class StringValueAttribute
    Inherits Attribute

    Public ReadOnly Property Value As String

    Public Sub New(value As String)
        Me.Value = value
    End Sub
End Class

Public Module StringValueExtensions

    ''' <summary>
    ''' The StringValue text of an enum member; a member without the attribute gives its name.
    ''' </summary>
    <Extension>
    Public Function GetStringValue(value As [Enum]) As String
        Dim field As FieldInfo = value.GetType().GetField(value.ToString())
        If field Is Nothing Then Return value.ToString()
        Dim attr = field.GetCustomAttribute(Of StringValueAttribute)()
        Return If(attr Is Nothing, value.ToString(), attr.Value)
    End Function

    ''' <summary>
    ''' The member of enum T whose StringValue text (or else name) matches the text, ignoring case.
    ''' Throws ArgumentException when no member matches.
    ''' </summary>
    <Extension>
    Public Function GetEnumValue(Of T As Structure)(text As String) As T
        For Each field In GetType(T).GetFields(BindingFlags.Public Or BindingFlags.Static)
            Dim attr = field.GetCustomAttribute(Of StringValueAttribute)()
            If attr IsNot Nothing AndAlso String.Equals(attr.Value, text, StringComparison.OrdinalIgnoreCase) Then
                Return DirectCast(field.GetValue(Nothing), T)
            End If
        Next
        Return DirectCast([Enum].Parse(GetType(T), text, True), T)
    End Function
End Module
