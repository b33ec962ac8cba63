Imports System.Data.SqlClient

''' <summary>
''' Process-wide list of open SqlTransactions with at most one per organisation and user pair. They
''' are held in a shared Hashtable that is created once with the class and then guarded with
''' SyncLock on the table itself.
''' </summary>
Public Class MITransactionManager

    ''' <summary>
    ''' Keys are orgId and userId joined by a pipe, e.g. org A and user U1 give "A|U1"; values are
    ''' the SqlTransaction objects.
    ''' </summary>
    Private Shared TxnList As Hashtable = New Hashtable

    ' adds transaction to the list ensuring that it doesn't duplicate an entry
    ' Returns true if the txn was successfully added TxnList, false otherwise
    Public Shared Function AddTxn(ByVal orgId As String, ByVal userId As String, ByVal txn As SqlTransaction) As Boolean

        ' ensure that the list exists
        If TxnList Is Nothing Then
            TxnList = New Hashtable
        End If

        SyncLock (TxnList)
            Dim key As String = orgId & "|" & userId

            ' can't overwrite a transaction from the same orgid & userid we have to choose one.
            If Not TxnList.ContainsKey(key) Then
                TxnList.Add(key, txn)
                AddTxn = True
            Else
                AddTxn = False
            End If
        End SyncLock

    End Function

    ' Removes the transaction record from the txnList.  We assume that the record exists in the list.  
    Public Shared Function DeleteTxn(ByVal orgId As String, ByVal userId As String) As Boolean
        ' true means we deleted the txn successfully
        ' false means we never found the txn because it never existed when we attempted to delete it

        DeleteTxn = True

        ' ensure that the list exists
        If TxnList Is Nothing Then
            TxnList = New Hashtable()
        End If

        SyncLock (TxnList)

            Dim key As String = orgId & "|" & userId

            ' Only drops the entry; the transaction is neither committed nor rolled back, and the
            ' function returns True whether or not the key was present.
            If TxnList.ContainsKey(key) Then
                TxnList.Remove(key)
            End If

        End SyncLock

    End Function


    ' Rolls back the txn and then attempts to remove the txn from the txnList.   A return value of false
    ' means that there was no txn with this orgid userid combo in the txnList
    Public Shared Function ClearTxn(ByVal orgId As String, ByVal userId As String) As Boolean


        ClearTxn = True

        ' ensure that the list exists
        If TxnList Is Nothing Then
            TxnList = New Hashtable()
        End If

        SyncLock (TxnList)
            Dim key As String = orgId & "|" & userId

            ' Rolls back before removing. If Rollback throws, the exception leaves the method, the
            ' lock is released and the entry stays in the list; otherwise the result is True
            ' whether or not an entry existed.
            If TxnList.ContainsKey(key) Then
                ' rollback txn
                CType(TxnList(key), SqlTransaction).Rollback()
                ' remove txn from list
                TxnList.Remove(key)
            End If

        End SyncLock

    End Function

    ' return the transaction if one exists, null otherwise  
    Public Shared Function GetTxn(ByVal orgId As String, ByVal userId As String) As SqlTransaction

        ' Unlike the other members this does not create the table, so before any AddTxn it simply
        ' returns Nothing.
        If TxnList Is Nothing Then
            GetTxn = Nothing
        Else
            SyncLock (TxnList)
                Dim key As String = orgId & "|" & userId

                If TxnList.ContainsKey(key) Then
                    GetTxn = CType(TxnList(key), SqlTransaction)
                Else
                    GetTxn = Nothing
                End If
            End SyncLock

        End If

    End Function

    ' return the number of transactions currently in the list
    Public Shared Function ListCount() As Integer

        ' ensure that the list exists
        If TxnList Is Nothing Then
            TxnList = New Hashtable()
        End If

        SyncLock (TxnList)
            ListCount = TxnList.Count
        End SyncLock


    End Function

    ' return an array containing all the names of txn currently in list
    Public Shared Function GetNames() As String()

        Dim returnArray() As String = New String() {}


        ' ensure that the list exists
        If TxnList Is Nothing Then
            TxnList = New Hashtable()
        End If

        SyncLock (TxnList)
            ' An empty table returns a zero-length array rather than Nothing; key order follows
            ' the Hashtable and is not sorted.
            If TxnList.Count > 0 Then
                ReDim returnArray(TxnList.Count - 1)
                TxnList.Keys.CopyTo(returnArray, 0)
            End If
        End SyncLock

        Return returnArray
    End Function

    ' return an array containing all the names of txn currently in the list
    ' and match the given organization
    Public Shared Function GetOrgNames(ByVal orgId As String) As String()

        Dim orgList As New ArrayList
        Dim allList() As String = New String() {}
        Dim returnArray() As String = New String() {}
        Dim orgName As String

        ' ensure that the list exists
        If TxnList Is Nothing Then
            TxnList = New Hashtable()
        End If

        SyncLock (TxnList)
            If TxnList.Count > 0 Then
                ReDim allList(TxnList.Count - 1)
                TxnList.Keys.CopyTo(allList, 0)

                Dim i As Integer
                For i = 0 To allList.Length - 1
                    orgName = allList(i)
                    ' Matches keys whose org part, up to the pipe, equals orgId.
                    If orgName.StartsWith(orgId & "|") Then
                        orgList.Add(orgName)
                    End If
                Next i

                ' When no key matches, orgList.Count is 0, so ReDim to -1 yields an empty array.
                ReDim returnArray(orgList.Count - 1)
                orgList.CopyTo(returnArray)

            End If
        End SyncLock

        Return returnArray
    End Function

End Class
