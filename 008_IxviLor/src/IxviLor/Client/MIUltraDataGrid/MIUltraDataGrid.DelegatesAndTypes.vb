Option Explicit On


Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports IxviLor.ClientGlobals
Imports IxviLor.CustomGrid

Imports System.ComponentModel
Imports Infragistics.Win.UltraWinToolbars

Namespace IxviLor.Client.MIUltraDataGrid
    Partial Public Class MIUltraDataGrid
        Inherits Infragistics.Win.UltraWinGrid.UltraGrid

        ''' <summary>
        ''' Several of these delegates take a ByRef flag (cancel, handled, executeBaseHandler) or a
        ''' ByRef row, so a subscriber can pass a value back to the code that raised the event.
        ''' </summary>
        Public Delegate Sub AddNewLineEventHandler(ByVal sender As MIUltraDataGrid)
        Public Delegate Sub AfterDeleteLineEventHandler(ByVal sender As MIUltraDataGrid, ByVal deletedRowView As System.Data.DataRowView)
        Public Delegate Sub BeforeDeleteLineEventHandler(ByVal sender As MIUltraDataGrid, ByRef cancel As Boolean)
        Public Delegate Sub BeforeFindEventHandler(ByVal rowCells As Infragistics.Win.UltraWinGrid.CellsCollection, ByVal colName As String, ByRef handled As Boolean)
        Public Delegate Sub ClickCellButtonEventHandler(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByRef executeBaseHandler As Boolean)
        Public Delegate Sub CountChangedEventHandler(ByVal sender As MIUltraDataGrid)
        Public Delegate Sub DoubleClickOnRowEventHandler(ByVal sender As MIUltraDataGrid, ByVal e As System.EventArgs, ByRef row As Infragistics.Win.UltraWinGrid.UltraGridRow)
        Public Delegate Sub DrillDownEventHandler(ByVal sender As MIUltraDataGrid, ByVal keySets As System.Collections.Hashtable, ByRef handled As Boolean)
        Public Delegate Sub LayoutResetEventHandler()
        Public Delegate Sub MIAfterSelectChangeEventHandler(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs)
        Public Delegate Sub PreferredChangedEventHandler(ByVal sender As MIUltraDataGrid, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByVal setPref As Boolean)

        ' *************************************************************************
        ' Exclude key fields from the column chooser
        '  This prevents key fields from blowing up the column chooser
        ' *************************************************************************
        Private Sub ExcludeKeyFieldsFromColumnChooser()
            ' Both references are needed to look up key fields, so without a source component or a
            ' data member the method does nothing.
            If Not IsNothing(mySource) AndAlso _
               Not IsNothing(Me.DataMember) Then

                ' The key field names come from mySource for the grid's current DataMember, and
                ' each name is passed to ExcludeColFromChooser in turn.
                Dim keyFieldList() As String = mySource.GetKeyIndexFields(Me.DataMember)

                For Each keyField As String In keyFieldList
                    ExcludeColFromChooser(keyField)
                Next

            End If
        End Sub

        ' *************************************************************************
        '   Automatically adjust the row selector background color for the selected
        '   row to match the main background color of the row (they otherwise appear
        '   to be one pixel off...)
        ' *************************************************************************
        Private Sub MIUltraDataGrid_BeforeRowActivate(ByVal sender As Object, ByVal e As RowEventArgs) Handles Me.BeforeRowActivate
            ' The row's own appearance colour is copied onto its selector, so the two match while
            ' the row is active. BeforeRowDeactivate below undoes this.
            e.Row.RowSelectorAppearance.BackColor = e.Row.Appearance.BackColor
        End Sub

        Private Sub MIUltraDataGrid_BeforeRowDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.BeforeRowDeactivate
            ' The handler is wired to this grid's own event, so the sender is this grid.
            Dim dataGrid As MIUltraDataGrid = CType(sender, MIUltraDataGrid)
            If Not IsNothing(dataGrid) Then
                ' At this point ActiveRow is still the row being left. It can be Nothing when no
                ' row is active, so it is checked first.
                Dim currentRow As UltraGridRow = dataGrid.ActiveRow
                If Not IsNothing(currentRow) Then
                    ' The selector is always reset to White, not to whatever colour it had before
                    ' the row was activated.
                    currentRow.RowSelectorAppearance.BackColor = Color.White
                End If
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Holds one column's name, position and width, exactly as they are passed to the constructor.
    ''' </summary>
    Public Class GridColumnLayoutInfo
        Public name As String
        Public position As Integer
        Public width As Integer
        Public Sub New(ByVal colName As String, ByVal pos As Integer, ByVal wid As Integer)
            name = colName
            position = pos
            width = wid
        End Sub
    End Class

    ''' <summary>
    ''' Describes an unbound column: its name, caption, format, type, width, the column to insert it
    ''' after, and flags for read-only, a find button, drill-down and hiding.
    ''' </summary>
    Public Class UnboundColumn
        Public columnName As String
        Public columnCaption As String
        Public columnFormat As String
        Public addAfterColumn As String
        Public dataType As Type
        ''' <summary>
        ''' -1 is the value used when no width is given, both here and as the constructor's default.
        ''' </summary>
        Public columnWidth As Integer = -1
        Public isReadOnly As Boolean
        Public hasFindButton As Boolean
        Public DrillDownSw As Boolean
        Public DrillDownIcon As Integer
        Public srcCurCol As Boolean = False
        Public hiddenByDefault As Boolean = False
        ''' <summary>
        ''' makeReadOnly defaults to True, so a column built through this constructor is read-only
        ''' unless False is passed, even though the field itself starts False. The constructor also
        ''' overwrites the initial values of srcCurCol and hiddenByDefault.
        ''' </summary>
        Public Sub New(ByVal colName As String, ByVal colCaption As String, ByVal addAfterCol As String, Optional ByVal colType As Type = Nothing, Optional ByVal formatStr As String = Nothing, Optional ByVal colWidth As Integer = -1, Optional ByVal makeReadOnly As Boolean = True, Optional ByVal findButton As Boolean = False, Optional ByVal drillDown As Boolean = False, Optional ByVal useDrillDownIcon As Integer = 0, Optional isSrcCurCol As Boolean = False, Optional isHiddenByDefault As Boolean = False)
            columnName = colName
            columnCaption = colCaption
            addAfterColumn = addAfterCol
            columnFormat = formatStr
            dataType = colType
            columnWidth = colWidth
            isReadOnly = makeReadOnly
            hasFindButton = findButton
            DrillDownSw = drillDown
            DrillDownIcon = useDrillDownIcon
            srcCurCol = isSrcCurCol
            hiddenByDefault = isHiddenByDefault
        End Sub
    End Class


End Namespace
