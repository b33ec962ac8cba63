''' <summary>
''' Keeps one AsynHolder per job name in a shared Hashtable. A worker registers with AddName,
''' reports with UpdateStatus and learns of cancellation when UpdateStatus returns False. Other
''' callers read progress or call SetProcessCanceled, and every access to the table happens under
''' SyncLock on it.
''' </summary>
Public Class MIProcessManager
    Private Shared ProcessList As Hashtable = New Hashtable
    ''' <summary>
    ''' Holds the tick count of the last accepted UpdateStatus call and is shared by all job names.
    ''' </summary>
    Private Shared timeMark As Int64 = 0

    ''' <summary>
    ''' Returns True when the name is new, or when its entry was cancelled; in that case the same
    ''' holder is reset to 0 percent, no message and not cancelled. A name that is still running
    ''' gives False, so the same job cannot be started twice.
    ''' </summary>
    Public Shared Function AddName(ByVal strName As String) As Boolean
        If String.IsNullOrEmpty(strName) Then
            Return False
        End If
        If ProcessList Is Nothing Then
            ProcessList = New Hashtable
        End If

        SyncLock ProcessList
            If ProcessList.ContainsKey(strName) = False Then
                Dim objHolder As New AsynHolder
                objHolder.Percents = 0
                objHolder.ProcessCanceled = False   ' assume not cancelled - start it up
                objHolder.InfoMsg = ""
                ProcessList.Add(strName, objHolder)
                Return True
            Else
                Dim objInfo As AsynHolder = ProcessList(strName)
                If objInfo.ProcessCanceled = True Then
                    ProcessList.Remove(strName)         ' remove the bad boy
                    objInfo.ProcessCanceled = False     ' now we can add him again as being a new process
                    objInfo.Percents = 0
                    objInfo.InfoMsg = ""
                    objInfo.Result = Nothing
                    ProcessList.Add(strName, objInfo)
                    Return True
                End If
                Return False
            End If
        End SyncLock
    End Function

    Public Shared Function UpdateStatus(ByVal strName As String, ByVal ValProc As Integer, ByVal ValMsg As String) As Boolean
        If String.IsNullOrEmpty(strName) Then Return False

        ' Update requests coming in too fast (within 2500 ticks of previous request) will simply be discarded - just return True as if successful
        Dim newticks As Int64 = DateTime.Now.Ticks
        ' A tick is 100 nanoseconds, so 2500 ticks is 0.25 ms. The throttle is shared by all
        ' names, so an update for one job can cause an update for another to be discarded, and a
        ' discarded call returns True even for an unknown name.
        If newticks - timeMark < 2500 Then Return True
        timeMark = newticks

        If ProcessList Is Nothing Then
            ProcessList = New Hashtable
        End If

        SyncLock ProcessList
            If ProcessList.ContainsKey(strName) = False Then
                Return False
            End If

            Dim objInfo As AsynHolder = ProcessList(strName)
            ' A cancelled entry is removed on the worker's next update, and False tells the worker
            ' to stop. After that the name is unknown, so a second update also returns False.
            If objInfo.ProcessCanceled = True Then
                ProcessList.Remove(strName)
                Return False
            End If
            ' AsynHolder is a class, so removing and re-adding stores the same object with its
            ' fields changed.
            ProcessList.Remove(strName)
            objInfo.ProcessCanceled = False
            objInfo.Percents = ValProc
            objInfo.InfoMsg = ValMsg
            ProcessList.Add(strName, objInfo)
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Only flags the entry; the worker sees the flag on its next UpdateStatus. Returns False for
    ''' an unknown name.
    ''' </summary>
    Public Shared Function SetProcessCanceled(ByVal strName As String) As Boolean
        If String.IsNullOrEmpty(strName) Then
            Return False
        End If
        If ProcessList Is Nothing Then
            ProcessList = New Hashtable
        End If

        SyncLock ProcessList
            If ProcessList.ContainsKey(strName) = False Then
                Return False
            End If
            Dim objInfo As AsynHolder = ProcessList(strName)
            ProcessList.Remove(strName)
            objInfo.ProcessCanceled = True
            ProcessList.Add(strName, objInfo)
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' A running entry is kept and only one already flagged as cancelled is removed, so the job
    ''' must be cancelled first if the name has to go.
    ''' </summary>
    Public Shared Sub DeleteName(ByVal strName As String)
        If String.IsNullOrEmpty(strName) Then
            Exit Sub        ' already not existing - nothing to do
        End If
        If ProcessList Is Nothing Then
            ProcessList = New Hashtable
        End If

        SyncLock ProcessList
            If ProcessList.ContainsKey(strName) = False Then
                Exit Sub    ' already not existing - nothing to do
            End If
            Dim objInfo As AsynHolder = ProcessList(strName)
            If objInfo.ProcessCanceled = True Then
                ProcessList.Remove(strName)         ' we can remove only if already cancelled
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' An unknown name gives 0, the same as a job that has made no progress; GetInfoAndPercents
    ''' tells the two apart by returning Nothing.
    ''' </summary>
    Public Shared Function GetPercents(ByVal strName As String) As Integer
        If String.IsNullOrEmpty(strName) Then
            Return 0
        End If
        If ProcessList Is Nothing Then
            ProcessList = New Hashtable
        End If

        SyncLock ProcessList
            If ProcessList.ContainsKey(strName) = False Then
                Return 0
            End If
            Return CType(ProcessList(strName), AsynHolder).Percents
        End SyncLock
    End Function

    ''' <summary>
    ''' The DataSet a finished job left in its entry (010 GetProcessResults), or Nothing for an
    ''' unknown name or a job that left none.
    ''' </summary>
    Public Shared Function GetProcessResult(ByVal strName As String) As System.Data.DataSet
        If String.IsNullOrEmpty(strName) OrElse ProcessList Is Nothing Then
            Return Nothing
        End If

        SyncLock ProcessList
            If ProcessList.ContainsKey(strName) = False Then
                Return Nothing
            End If
            Return CType(ProcessList(strName), AsynHolder).Result
        End SyncLock
    End Function

    ''' <summary>
    ''' Keeps the DataSet a job left when it ended (011 Source.SrcLocalProcess) for GetProcessResult.
    ''' The entry counts as ended, like a cancelled one, so AddName can start the name again.
    ''' </summary>
    Public Shared Sub SetProcessResult(ByVal strName As String, ByVal result As System.Data.DataSet)
        If String.IsNullOrEmpty(strName) Then Exit Sub
        If ProcessList Is Nothing Then ProcessList = New Hashtable
        SyncLock ProcessList
            ProcessList(strName) = New AsynHolder With {.ProcessCanceled = True, .InfoMsg = "", .Result = result}
        End SyncLock
    End Sub

    Public Shared Function GetInfoMsg(ByVal strName As String) As String
        If String.IsNullOrEmpty(strName) Then
            Return ""
        End If
        If ProcessList Is Nothing Then
            ProcessList = New Hashtable
        End If

        SyncLock ProcessList
            If ProcessList.ContainsKey(strName) = False Then
                Return ""
            End If
            Return CType(ProcessList(strName), AsynHolder).InfoMsg
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the message at index 0 and the percent as text at index 1, for example {"Loading",
    ''' "40"}, or Nothing for an empty or unknown name.
    ''' </summary>
    Public Shared Function GetInfoAndPercents(ByVal strName As String) As String()
        Dim alsRes(1) As String

        If String.IsNullOrEmpty(strName) Then
            Return Nothing
        End If
        If ProcessList Is Nothing Then
            ProcessList = New Hashtable
        End If

        SyncLock ProcessList
            If ProcessList.ContainsKey(strName) = False Then
                Return Nothing
            End If

            alsRes(0) = CType(ProcessList(strName), AsynHolder).InfoMsg
            alsRes(1) = CType(ProcessList(strName), AsynHolder).Percents.ToString()
            Return alsRes
        End SyncLock
    End Function

    ''' <summary>
    ''' Matches by substring, so "Job" finds both "Job1" and "ImportJob", and an empty KeyId matches
    ''' every key. When nothing matches, the result is an empty array, never Nothing.
    ''' </summary>
    Public Shared Function GetKeyNames(ByVal KeyId As String) As String()   ' return ALL keynames in List that contain the KeyId as part of their KeyNames
        Dim res As New ArrayList
        Dim tmpKey As String
        Dim alsKeys(-1) As String
        Dim alsRes(-1) As String

        If ProcessList Is Nothing Then
            ProcessList = New Hashtable
        End If

        SyncLock ProcessList
            If ProcessList.Count > 0 Then
                ReDim alsKeys(ProcessList.Count() - 1)
                ProcessList.Keys.CopyTo(alsKeys, 0)
                For intI As Integer = 0 To alsKeys.Length - 1
                    tmpKey = alsKeys(intI)
                    If tmpKey.IndexOf(KeyId) >= 0 Then
                        res.Add(tmpKey)
                    End If
                Next
                ReDim alsRes(res.Count - 1)
                res.CopyTo(alsRes, 0)
            End If
        End SyncLock
        Return alsRes
    End Function

    ' Find and Clear/Delete Old Obsolete KeyNames from the List
    ' Actually this should clear out ALL keynames containing the KeyId - should be called AFTER a real execution - otherwise a running thread could be shut down prematurely
    Public Shared Sub ClearByKeyName(ByVal KeyId As String)
        Dim res As New ArrayList

        If ProcessList Is Nothing Then
            ProcessList = New Hashtable
        End If

        Dim tmpKey As String

        SyncLock ProcessList
            For Each tmpKey In ProcessList.Keys
                If tmpKey.IndexOf(KeyId) >= 0 Then      ' then we found one that needs to be cleared/removed
                    res.Add(tmpKey)
                End If
            Next

            ' Keys are removed in a second pass because changing a Hashtable while enumerating its
            ' Keys throws InvalidOperationException. Matching entries are removed whether or not
            ' they are cancelled.
            For Each tmpKey In res
                ProcessList.Remove(tmpKey)      ' removes an entry
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Increments the rightmost run of digits in id in place, carrying leftwards. sz is the maximum
    ''' length: id can grow by one character only while its trimmed length is below sz. Returns
    ''' False when nothing could be incremented.
    ''' </summary>
    Public Shared Function GetNextId(ByRef id As String, ByVal sz As Integer) As Boolean
        Dim alsId() As Char = id.ToCharArray()
        Dim chrC As Char
        Dim endPos As Integer = 0
        Dim iC As Integer
        Dim isBo As Boolean = False
        Dim cVal As Integer
        Dim freeLen As Integer = sz - id.TrimEnd().Length

        For iC = id.Length - 1 To 0 Step -1
            chrC = alsId(iC)

            ' For "AB09" with sz 6, the 9 becomes 0, then the 0 becomes 1 and the loop stops,
            ' giving "AB10".
            If Char.IsDigit(chrC) Then
                endPos = iC
                ' Asc of "0" is 48, so this gives the digit's value.
                cVal = Asc(chrC) - 48
                If cVal < 9 Then
                    cVal += 1
                    alsId(iC) = cVal.ToString()
                    isBo = True
                    Exit For
                Else
                    ' A 9 becomes 0 and the carry moves left; endPos records the leftmost digit
                    ' reached.
                    alsId(iC) = "0"
                End If
            ElseIf endPos > 0 Then
                ' A carry that reaches a non-digit inserts a 1 before the zeros when there is
                ' room, so "A9" with sz 3 becomes "A10". Without room the loop goes on, so "1A9"
                ' with sz 3 carries into the earlier digit and becomes "2A0".
                If freeLen > 0 Then
                    ReDim Preserve alsId(id.Length)
                    For cVal = id.Length To endPos + 1 Step -1
                        alsId(cVal) = alsId(cVal - 1)
                    Next
                    alsId(endPos) = "1"
                    isBo = True
                    Exit For
                End If
            End If
        Next

        ' Reached when the carry ran through the whole id. For "99" with sz 3, the characters
        ' shift right and a 1 goes at position 0, giving "100". With no room, "99" with sz 2 comes
        ' back as "00" and the result is False.
        If isBo = False And freeLen > 0 AndAlso id.Length > 0 AndAlso Char.IsDigit(alsId(endPos)) Then
            ReDim Preserve alsId(id.Length)
            For cVal = id.Length To endPos + 1 Step -1
                alsId(cVal) = alsId(cVal - 1)
            Next
            alsId(endPos) = "1"
            isBo = True
        End If

        id = New String(alsId)
        Return isBo
    End Function

End Class

''' <summary>
''' Holds the status of one named job; it is stored in MIProcessManager's table and changed only
''' under that table's lock.
''' </summary>
Public Class AsynHolder
    ''' <summary>
    ''' Progress value exactly as given to UpdateStatus; its range is whatever the caller sends.
    ''' </summary>
    Public Percents As Integer
    ''' <summary>
    ''' Set by SetProcessCanceled and cleared by AddName when it restarts a cancelled name.
    ''' </summary>
    Public ProcessCanceled As Boolean
    Public InfoMsg As String
    ''' <summary>The DataSet the job leaves when it ends, for GetProcessResult.</summary>
    Public Result As System.Data.DataSet
End Class
