Option Explicit On
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices

Namespace GallaLio
Public Module ExtensionMethods
    ''' <summary>
    ''' Pairs a control with its new cell so that every target position is collected before any
    ''' control is moved.
    ''' </summary>
    Public Structure HoldingCell
        Public cntrl As Control
        Public pos As TableLayoutPanelCellPosition
    End Structure

    <Extension>
    Public Function ToDictionary(relatedTableFieldsList As List(Of RelatedTableField)) As Dictionary(Of String, String)
        ' Enumerable.ToDictionary throws ArgumentException if two fields share the same Name.
        Return relatedTableFieldsList.ToDictionary(Function([field]) [field].Name, Function([field]) [field].Value)
    End Function

    <Extension>
    Public Function ToRelatedTableFieldList(dict As Dictionary(Of String, String)) As List(Of RelatedTableField)
        Return dict.Select(Function(kvPair) New RelatedTableField(kvPair.Key, kvPair.Value)).ToList()
    End Function

    ' does the deleting of the row and the rearanging of the remaining rows
    ' to fill the gap created by the deletion
    <Extension>
    Public Sub DeleteRow(ByVal tlp As TableLayoutPanel, ByVal deleteIndex As Integer)
        ' The controls in the deleted row are removed from the panel and disposed, not kept for
        ' reuse.
        Dim holdingControls As New List(Of HoldingCell)
        For i As Integer = 0 To tlp.ColumnCount - 1
            Dim cntrl As Control = tlp.GetControlFromPosition(i, deleteIndex)
            If cntrl IsNot Nothing Then
                tlp.Controls.Remove(cntrl)
                cntrl.Dispose()
            End If
        Next

        ' Every cell below the deleted row is recorded one row higher, including empty ones. For
        ' example, with deleteIndex 2 a control at column 1, row 4 moves to row 3.
        For row As Integer = deleteIndex + 1 To tlp.RowCount - 1
            For col As Integer = 0 To tlp.ColumnCount - 1
                Dim hc As New HoldingCell
                hc.cntrl = tlp.GetControlFromPosition(col, row)
                hc.pos = New TableLayoutPanelCellPosition(col, row - 1)
                holdingControls.Add(hc)
            Next
        Next

        ' Removing the style at deleteIndex keeps the remaining row styles lined up with their
        ' shifted rows.
        tlp.RowStyles.RemoveAt(deleteIndex)
        tlp.RowCount -= 1
        ' New positions are applied only after RowCount shrinks, and empty cells are skipped.
        For Each location As HoldingCell In holdingControls
            If location.cntrl IsNot Nothing Then
                tlp.SetCellPosition(location.cntrl, location.pos)
            End If
        Next
    End Sub
    <Extension>
    Public Sub DeleteAllRows(ByVal tlp As TableLayoutPanel)
        ' Unlike DeleteRow, this removes the controls without calling Dispose on them.
        tlp.Controls.Clear()
        tlp.RowStyles.Clear()
        tlp.RowCount = 0
    End Sub
End Module
End Namespace
