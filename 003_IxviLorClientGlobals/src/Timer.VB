Option Explicit On
Public Class Timer
    <ThreadStatic> Public Shared myTimingDt As DataTable
    <ThreadStatic> Private Shared timings As New ArrayList
    <ThreadStatic> Private Shared startTime As Double = 0
    <ThreadStatic> Private Shared timeMarkNum As Integer = 0
    <ThreadStatic> Private Shared elapsedTime As Double = 0
    <ThreadStatic> Private Shared delta As Double = 0
    <ThreadStatic> Private Shared timeMarker As Double = 0
    <ThreadStatic> Private Shared prevMarker As Double = 0
    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub ResetTime()
        startTime = Microsoft.VisualBasic.Timer
        timeMarkNum = 0
        If timings Is Nothing Then timings = New ArrayList
        timings.Clear()
        elapsedTime = 0
    End Sub
    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub ResetServerTime()
        prevMarker = 0
        timeMarker = 0
        If myTimingDt IsNot Nothing Then myTimingDt.Clear()
    End Sub

    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub MarkTime(Optional ByVal label As String = "", Optional ByVal level As String = "")
        Dim stopTime As Double = Microsoft.VisualBasic.Timer
        Dim timeUsed As Double = stopTime - startTime
        elapsedTime += timeUsed
        If timings Is Nothing Then timings = New ArrayList
        timings.Add(label.PadRight(30) & ": " & timeUsed.ToString & " , " & elapsedTime.ToString)
        timeMarkNum += 1
        startTime = stopTime
        ' start accumulating a date table.
        BuildTimingDt()
        Dim newRow As DataRow = myTimingDt.NewRow
        newRow("NUM") = timeMarkNum
        newRow("LEVEL") = level
        newRow("LOCATION") = label
        newRow("TIME") = stopTime
        newRow("ELAPSED") = elapsedTime
        newRow("DURATION") = timeUsed
        myTimingDt.Rows.Add(newRow)
      End Sub
    <Diagnostics.Conditional("MITimingFlag")>
    Public Shared Sub MarkTime(ByVal label As String, ByRef ds As DataSet)
        Dim tableNames As String = ""
        If ds IsNot Nothing Then
            For Each dt As DataTable In ds.Tables
                If tableNames.Length > 0 Then tableNames += ","
                tableNames += dt.Rows.Count.ToString & " " & dt.TableName
            Next
        End If
        Dim stopTime As Double = Microsoft.VisualBasic.Timer
        Dim timeUsed As Double = stopTime - startTime
        elapsedTime += timeUsed
        If timings Is Nothing Then timings = New ArrayList
        timings.Add(label.PadRight(30) & ": " & timeUsed.ToString & " , " & elapsedTime.ToString)
        timeMarkNum += 1
        startTime = stopTime
        ' start accumulating a date table.
        BuildTimingDt()
        Dim newRow As DataRow = myTimingDt.NewRow
        newRow("NUM") = timeMarkNum
        newRow("LEVEL") = ""
        newRow("LOCATION") = label & " DS=" & tableNames
        newRow("TIME") = stopTime
        newRow("ELAPSED") = elapsedTime
        newRow("DURATION") = timeUsed
        myTimingDt.Rows.Add(newRow)
    End Sub

    ''' <summary>
    ''' new timer with delta check
    ''' </summary>
    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub Log(ByVal lable As String, Optional ByVal level As String = "", Optional ByVal reset As Boolean = False)
        prevMarker = timeMarker
        timeMarker = Microsoft.VisualBasic.Timer
        delta = timeMarker - prevMarker

        ' start accumulating a date table.
        BuildTimingDt()
        Dim newRow As DataRow = myTimingDt.NewRow
        newRow("LEVEL") = level
        newRow("LOCATION") = lable
        newRow("TIME") = timeMarker
        newRow("ELAPSED") = 0
        newRow("DURATION") = delta
        myTimingDt.Rows.Add(newRow)
    End Sub

    Private Shared Sub BuildTimingDt()
        If myTimingDt IsNot Nothing Then Return
        Dim newTable As New DataTable

        Dim dataCol As New DataColumn
        dataCol.ColumnName = "NUM"
        dataCol.DataType = Type.GetType("System.Int32")
        dataCol.Caption = "Number"
        newTable.Columns.Add(dataCol)

        dataCol = New DataColumn
        dataCol.ColumnName = "LEVEL"
        dataCol.DataType = Type.GetType("System.String")
        dataCol.Caption = "Level"
        newTable.Columns.Add(dataCol)

        Dim dataCol2 As New DataColumn
        dataCol2.ColumnName = "LOCATION"
        dataCol2.DataType = Type.GetType("System.String")
        dataCol2.Caption = "Location"
        newTable.Columns.Add(dataCol2)

        Dim dataCol3 As New DataColumn
        dataCol3.ColumnName = "TIME"
        dataCol3.DataType = Type.GetType("System.Double")
        dataCol3.Caption = "Timestamp"
        newTable.Columns.Add(dataCol3)

        Dim dataCol4 As New DataColumn
        dataCol4.ColumnName = "ELAPSED"
        dataCol4.DataType = Type.GetType("System.Double")
        dataCol4.Caption = "Running time"
        newTable.Columns.Add(dataCol4)

        Dim dataCol5 As New DataColumn
        dataCol5.ColumnName = "DURATION"
        dataCol5.DataType = Type.GetType("System.Double")
        dataCol5.Caption = "Duration"
        newTable.Columns.Add(dataCol5)

        myTimingDt = newTable
    End Sub
    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub printLog(ByVal filename As String)

        Try
            If IO.File.Exists(filename) Then
                IO.File.Delete(filename)
            End If
            Using myFile As New IO.StreamWriter(filename, True)
                myFile.WriteLine(vbCrLf & "Number,Level,Location,Time,Elapsed,Duration")
                If myTimingDt Is Nothing Then Return
                Dim row As DataRow
                For Each row In myTimingDt.Rows
                    myFile.WriteLine(row(0) & "," & row(1) & ",""" & row(2) & """," & row(3) & "," & row(4) & "," & row(5))
                    myFile.Flush()
                Next
            End Using
        Catch ex As Exception

        End Try
    End Sub
End Class
