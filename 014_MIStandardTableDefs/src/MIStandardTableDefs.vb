Imports System.Collections.Generic
Imports IxviLor.Client
Imports IxviLor.Client.MIUltraDataGrid
Partial Public Class MIStandardTableDefs

#Region " Table Defintion"

    ' The master list of tables in order

    Public source As IxviLor.Client.MISourceComponent.MISourceComponent

    ''' <summary>
    ''' Calculated grid columns for each table key, read through the default property below.
    ''' </summary>
    Private _tableGridUnboundColumns As New Dictionary(Of String, UnboundColumn())

    ''' <summary>
    ''' As the default property, it lets callers write defs(tableKey), and a key with no entry
    ''' yields Nothing rather than an empty array, so callers must test for Nothing.
    ''' </summary>
    Default Public ReadOnly Property GetTableGridUnboundColumns(tableKey As String) As UnboundColumn()
        Get
            ' Checking ContainsKey first avoids the KeyNotFoundException that the Dictionary
            ' indexer throws for a missing key.
            If _tableGridUnboundColumns.ContainsKey(tableKey) Then Return _tableGridUnboundColumns(tableKey) Else Return Nothing
        End Get
    End Property

    Protected rmLocal As Resources.ResourceManager

#End Region


End Class
