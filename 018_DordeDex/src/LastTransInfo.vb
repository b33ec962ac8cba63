Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MISession
Imports IxviLor.ClientGlobals.MIConfigManager
Imports IxviLor.ClientGlobals.MIGlobalUtils

Public Class LastTransInfo
    Public userId As String = Nothing
    ''' <summary>
    ''' transactionDate starts as today's date in ISO form, so it holds a date even before SetInfo
    ''' runs.
    ''' </summary>
    Public transactionDate As String = IxviLor.Globals.MIGlobalUtils.ConvertToISODateString(Date.Today(), True)
    Public entry1 As Integer
    Public entry2 As Integer

    Friend Sub SetInfo(ByVal firstEntry As Integer, _
                       Optional ByVal lastEntry As Integer = -1, _
                       Optional ByVal transDate As Object = Nothing, _
                       Optional ByVal user As String = Nothing)

        entry1 = firstEntry
        ' entry2 mirrors entry1 unless a lastEntry of 0 or more is given, so SetInfo(5) gives 5
        ' and 5, and SetInfo(5, 9) gives 5 and 9.
        entry2 = entry1
        If lastEntry >= 0 Then

            entry2 = lastEntry
        End If

        ' Without an explicit user, the id is read from the current session's sUserId.
        If user Is Nothing Then
            Dim session As MISession = ConversionUtilities.ConvertToMISession(MISession.getCurrentSession())
            userId = session.sUserId
        Else
            userId = user
        End If

        ' Without a date, today is used again. A supplied date goes through CDate, so a Date or a
        ' parsable string both work, and an unparsable value throws.
        If transDate Is Nothing Then
            transactionDate = MIGlobalUtils.ConvertToISODateString(Date.Today(), True)
        Else
            transactionDate = MIGlobalUtils.ConvertToISODateString(ConversionUtilities.ConvertToDate(transDate), True)
        End If


    End Sub

End Class
