<CLSCompliant(True)> _
Public Class DashboardAlertInfo
    'Id and Display name values must match the values found in Dashboards information.
    Public Property ID As String
    Public Property DisplayName As String
    ''' <summary>
    ''' Both flags default to False when a caller does not set them.
    ''' </summary>
    Public Property HasChartConfig As Boolean
    Public Property IncludeInMultiChartView As Boolean
End Class

<CLSCompliant(True)> _
Public Class DashboardAlertDetailsInfo
    'This is the transation Id value of a record inside DashboardInfo Table
    Public AlertID As String
    ''' <summary>
    ''' PageSize has no initializer, so an unset value is 0. The string fields start as Nothing.
    ''' </summary>
    Public PageSize As Integer
    Public DisplayName As String
    Public Actions As String
    Public GroupBy As String
    Public GroupByDisplayName As String
    Public ShowLegend As Boolean
    Public ChartType As String
    'this is a true or false flag to be used as whether this chart will be shown to a dashboard user or not
    Public IncludeInMultiChartView As Boolean
    'this is the table name from which we can extract where condition for setting up filtering
    Public TableName As String
    'this is the where condition applied for a filtering. This condition is generated based on a custom filter which we save.
    Public WhereClause As String

End Class

<CLSCompliant(True)> _
Public Class DashboardChartLayoutInfo
    'This is the ID of one of the layouts defined in the Dashboards configuration file. "Default" is the ID for a single chart with all actions/trend/top records.
    Public ID As String
    ''' <summary>
    ''' IncludedCharts starts as Nothing, so readers must handle a list that was never set.
    ''' </summary>
    Public IncludedCharts As List(Of DashboardAlertInfo)

End Class

<CLSCompliant(True)> _
Public Class DashboardAlertGridInfo
    ''' <summary>
    ''' Sort is an AlertSort, an ordered list of column and direction pairs with its own Serialize
    ''' and Deserialize methods. Columns starts as Nothing.
    ''' </summary>
    Public Sort As AlertSort
    Public Columns As List(Of DashboardAlertGridColumnInfo)
End Class

<CLSCompliant(True)> _
Public Class DashboardAlertGridColumnInfo
    Public Name As String
    ''' <summary>
    ''' Position defaults to 0 when unset.
    ''' </summary>
    Public Position As Integer
End Class
