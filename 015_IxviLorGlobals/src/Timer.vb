Imports Microsoft.VisualBasic.DateAndTime
Imports System.IO

''' <summary>
''' Each timing field is ThreadStatic, so every thread keeps its own clock, counter and table, and
''' marks made on one thread never appear in another thread's table or log.
''' </summary>
Public Class Timer

    ''' <summary>
    ''' BuildTimingDt creates this table on first use, and MarkTime and Log both add rows to it.
    ''' printLog writes the columns by position, so the column order set in BuildTimingDt is also
    ''' the CSV column order.
    ''' </summary>
    <ThreadStatic()> Public Shared myTimingDt As DataTable
    <ThreadStatic()> Private Shared timings As New ArrayList
    <ThreadStatic()> Private Shared startTime As Double = 0
    <ThreadStatic()> Private Shared timeMarkNum As Integer = 0
    <ThreadStatic()> Private Shared elapsedTime As Double = 0

    <ThreadStatic()> Private Shared delta As Double = 0
    <ThreadStatic()> Private Shared timeMarker As Double = 0
    <ThreadStatic()> Private Shared prevMarker As Double = 0

    ''' <summary>
    ''' Starts a new MarkTime sequence: durations are measured from here, and the running total and
    ''' mark number restart at zero. Like the other Conditional members, calls to it are dropped
    ''' unless the calling code defines MITimingFlag.
    ''' </summary>
    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub ResetTime()
        startTime = DateAndTime.Timer
        timeMarkNum = 0
        If timings Is Nothing Then timings = New ArrayList
        timings.Clear()
        elapsedTime = 0
    End Sub

    ''' <summary>
    ''' Resets only the Log clock and empties the table's rows; the MarkTime clock and counter
    ''' belong to ResetTime and are left as they are.
    ''' </summary>
    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub ResetServerTime()
        prevMarker = 0
        timeMarker = 0

        ' ensure table not nothing
        If myTimingDt IsNot Nothing Then
            myTimingDt.Clear()
        End If

    End Sub

    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub MarkTime(Optional ByVal label As String = "", Optional ByVal level As String = "")
        Dim endTime As Double = DateAndTime.Timer
        ' DateAndTime.Timer gives seconds since midnight, so with startTime 100.0 and a mark at
        ' 100.5 the duration is 0.5 and elapsedTime grows by 0.5.
        If timings Is Nothing Then timings = New ArrayList
        Dim duration As Double = endTime - startTime
        elapsedTime += duration
        timings.Add(label.PadRight(30) & ": " & duration.ToString & " , " & elapsedTime.ToString)

        timeMarkNum += 1
        ' The next mark measures from this one, so consecutive durations never overlap.
        startTime = endTime

        BuildTimingDt()
        Dim dr As DataRow = myTimingDt.NewRow
        dr("NUM") = timeMarkNum
        dr("LEVEL") = level
        dr("LOCATION") = label
        dr("TIME") = endTime
        dr("ELAPSED") = elapsedTime
        dr("DURATION") = duration
        myTimingDt.Rows.Add(dr)

    End Sub

    ''' <summary>
    ''' Works like the other MarkTime, but the location also lists each table's row count, for
    ''' example "Load DS=12 Orders,3 Lines"; a null DataSet leaves that list empty.
    ''' </summary>
    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub MarkTime(ByVal label As String, ByRef ds As DataSet)

        Dim dsPart As String = ""
        If ds IsNot Nothing Then
            For Each dt As DataTable In ds.Tables
                If dsPart.Length > 0 Then dsPart &= ","
                dsPart &= dt.Rows.Count.ToString & " " & dt.TableName
            Next
        End If
        If timings Is Nothing Then timings = New ArrayList

        Dim endTime As Double = DateAndTime.Timer
        Dim duration As Double = endTime - startTime
        elapsedTime += duration
        timings.Add(label.PadRight(30) & ": " & duration.ToString & " , " & elapsedTime.ToString)

        timeMarkNum += 1
        startTime = endTime

        BuildTimingDt()
        Dim dr As DataRow = myTimingDt.NewRow
        dr("NUM") = timeMarkNum
        dr("LEVEL") = ""
        dr("LOCATION") = label & " DS=" & dsPart
        dr("TIME") = endTime
        dr("ELAPSED") = elapsedTime
        dr("DURATION") = duration
        myTimingDt.Rows.Add(dr)

    End Sub

    ''' <summary>
    ''' Keeps a clock separate from MarkTime: the duration is the gap since the previous Log call,
    ''' NUM is left empty and ELAPSED is set to 0.
    ''' </summary>
    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub Log(ByVal lable As String, Optional ByVal level As String = "", Optional ByVal reset As Boolean = False)
        prevMarker = timeMarker
        timeMarker = DateAndTime.Timer

        ' Right after ResetServerTime, prevMarker is 0, so the first row's duration equals its own
        ' timestamp, such as 36000 at ten in the morning.
        delta = timeMarker - prevMarker

        BuildTimingDt()
        Dim dr As DataRow = myTimingDt.NewRow
        dr("LEVEL") = level
        dr("LOCATION") = lable
        dr("TIME") = timeMarker
        dr("ELAPSED") = 0
        dr("DURATION") = delta
        myTimingDt.Rows.Add(dr)

    End Sub

    ''' <summary>
    ''' Builds the table only when none exists yet; later calls reuse it together with all earlier
    ''' rows.
    ''' </summary>
    Private Shared Sub BuildTimingDt()
        If myTimingDt Is Nothing Then
            Dim dt As DataTable = New DataTable
            Dim dc As DataColumn = New DataColumn
            dc.ColumnName = "NUM"
            dc.DataType = Type.GetType("System.Int32")
            dc.Caption = "Number"
            dt.Columns.Add(dc)

            dc = New DataColumn
            dc.ColumnName = "LEVEL"
            dc.DataType = Type.GetType("System.String")
            dc.Caption = "Level"
            dt.Columns.Add(dc)

            Dim dcLoc As DataColumn = New DataColumn
            dcLoc.ColumnName = "LOCATION"
            dcLoc.DataType = Type.GetType("System.String")
            dcLoc.Caption = "Location"
            dt.Columns.Add(dcLoc)

            Dim dcTim As DataColumn = New DataColumn
            dcTim.ColumnName = "TIME"
            dcTim.DataType = Type.GetType("System.Double")
            dcTim.Caption = "Timestamp"
            dt.Columns.Add(dcTim)

            Dim dcAcc As DataColumn = New DataColumn
            dcAcc.ColumnName = "ELAPSED"
            dcAcc.DataType = Type.GetType("System.Double")
            dcAcc.Caption = "Running time"
            dt.Columns.Add(dcAcc)

            Dim dcDel As DataColumn = New DataColumn
            dcDel.ColumnName = "DURATION"
            dcDel.DataType = Type.GetType("System.Double")
            dcDel.Caption = "Duration"
            dt.Columns.Add(dcDel)

            myTimingDt = dt
        End If
    End Sub

    <Diagnostics.Conditional("MITimingFlag")> Public Shared Sub printLog(ByVal filename As String)
        Try

            ' The old file is deleted first, so opening it in append mode still produces a file
            ' holding only this run.
            If File.Exists(filename) Then
                File.Delete(filename)
            End If

            ' Create a writer and open the file:
            Using sw As New StreamWriter(filename, True)
                ' empty line first, then the titles
                sw.WriteLine(vbCrLf & "Number,Level,Location,Time,Elapsed,Duration")
                ' With no table, only the blank line and the header are written; Exit Sub still
                ' closes the writer through Using.
                If myTimingDt Is Nothing Then Exit Sub
                For Each dr As DataRow In myTimingDt.Rows
                    ' The location is wrapped in double quotes so that commas from the DataSet
                    ' version of MarkTime stay in one field. Any error while writing is swallowed
                    ' by the empty Catch.
                    sw.WriteLine(dr(0) & "," & dr(1) & "," & Chr(34) & dr(2) & Chr(34) & "," & dr(3) & "," & dr(4) & "," & dr(5))
                    sw.Flush()
                Next
            End Using

        Catch e As Exception
        End Try
    End Sub

End Class
