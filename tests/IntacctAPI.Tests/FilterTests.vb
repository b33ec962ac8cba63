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
        filter.AddFilter(New FilterExpression().AddExpression("C", FilterExpression.ExpressionOperators.GT, "3").AddExpression("D", FilterExpression.ExpressionOperators.LT, "4"), FilterExpression.LogicalOperators.Or)

        Assert.Equal("<filter><or><equalto><field>A</field><value>1</value></equalto><notequalto><field>B</field><value>2</value></notequalto>" &
                     "<greaterthan><field>C</field><value>3</value></greaterthan><lessthan><field>D</field><value>4</value></lessthan></or></filter>",
                     filter.Xml.ToString(SaveOptions.DisableFormatting))
    End Sub
End Class
