' Builds filters with chained calls, merges a second filter in with AddFilter and checks the
' resulting XML. FilterExpression is compared as an exact unformatted string, and ListFilter by
' the field names found at each level. The cases check that merging loses no expression and that
' an existing outer group stays intact inside the new one.
Imports System.Xml.Linq
Imports IntacctAPI
Imports Xunit

''' <summary>
''' Filters built by FilterExpression and ListFilter and joined with AddFilter, as the accounting
''' connector sends them in its queries and lists.
''' </summary>
Public Class FilterTests

    <Fact>
    Public Sub AddFilterKeepsEveryExpressionOfBothFilters()
        Dim filter = New FilterExpression().AddExpression("A", FilterExpression.ExpressionOperators.EQ, "1").AddExpression("B", FilterExpression.ExpressionOperators.NE, "2")
        filter.AddFilter(New FilterExpression().AddExpression("C", FilterExpression.ExpressionOperators.GT, "3").AddExpression("D", FilterExpression.ExpressionOperators.LT, "4"), FilterExpression.LogicalOperators.Or).AddExpression("E", FilterExpression.ExpressionOperators.EQ, "5")

        ' AddFilter with Or puts A and B from the first filter and C and D from the second
        ' together in one or element. E, added afterwards, sits beside that group directly under
        ' filter.
        Assert.Equal("<filter><or><equalto><field>A</field><value>1</value></equalto><notequalto><field>B</field><value>2</value></notequalto>" &
                     "<greaterthan><field>C</field><value>3</value></greaterthan><lessthan><field>D</field><value>4</value></lessthan></or>" &
                     "<equalto><field>E</field><value>5</value></equalto></filter>",
                     filter.Xml.ToString(SaveOptions.DisableFormatting))
    End Sub

    <Fact>
    Public Sub AddFilterKeepsTheOuterGroupOfANestedFilter()
        Dim filter = New FilterExpression().BeginLogical(FilterExpression.LogicalOperators.Or).BeginLogical(FilterExpression.LogicalOperators.And).
            AddExpression("A", FilterExpression.ExpressionOperators.EQ, "1").AddExpression("B", FilterExpression.ExpressionOperators.EQ, "2").EndLogical().
            AddExpression("C", FilterExpression.ExpressionOperators.EQ, "3").EndLogical()
        filter.AddFilter(New FilterExpression().AddExpression("D", FilterExpression.ExpressionOperators.EQ, "4"))

        ' With no operator given, AddFilter joins with and: the finished or group, still holding
        ' and(A, B) and C, becomes the first child of a new and whose second child is D.
        Assert.Equal("<filter><and><or><and><equalto><field>A</field><value>1</value></equalto><equalto><field>B</field><value>2</value></equalto></and>" &
                     "<equalto><field>C</field><value>3</value></equalto></or><equalto><field>D</field><value>4</value></equalto></and></filter>",
                     filter.Xml.ToString(SaveOptions.DisableFormatting))
    End Sub

    <Fact>
    Public Sub ListAddFilterKeepsEveryExpressionOfBothFilters()
        Dim filter = New ListFilter().AddExpression("billno", ListFilter.ExpressionOperators.EQ, "B1").AddExpression("vendorid", ListFilter.ExpressionOperators.EQ, "V1")
        filter.AddFilter(New ListFilter().AddExpression("state", ListFilter.ExpressionOperators.NE, "Closed").AddExpression("total", ListFilter.ExpressionOperators.GT, "0")).AddExpression("status", ListFilter.ExpressionOperators.EQ, "active")

        ' ListFilter nests the four merged fields, in order, under logical, while status, added
        ' after the merge, is the single expression directly under the root.
        Assert.Equal({"billno", "vendorid", "state", "total"}, filter.Xml.<logical>.<expression>.<field>.Select(Function(f) f.Value))
        Assert.Equal("status", filter.Xml.<expression>.<field>.Single().Value)
    End Sub
End Class
