Imports IxviLor.ClientGlobals

''' <summary>
''' Accumulates ErrorInfo entries from plain messages or from database error tables. CheckForErrors
''' and AlreadyLoggedOn inspect the list, while Any also counts informational entries.
''' </summary>
Friend Class ErrorCollection
#Region " Declarations "
    Private errorList As List(Of ErrorInfo)
#End Region

#Region " Constructors "
    Public Sub New()
        Me.errorList = New List(Of ErrorInfo)
    End Sub
#End Region

#Region " Public functions "

    ''' <summary>
    ''' Replaces the list instead of emptying it, so a list obtained earlier from GetList keeps its
    ''' old entries.
    ''' </summary>
    Public Sub Clear()
        Me.errorList = New List(Of ErrorInfo)
    End Sub
    ''' <summary>
    ''' Returns the live list rather than a copy, so adding to it changes this collection.
    ''' </summary>
    Public Function GetList() As List(Of ErrorInfo)
        Return Me.errorList
    End Function
    Public Function Any() As Boolean
        Return Me.errorList.Count > 0
    End Function
    ''' <summary>
    ''' Informational entries are skipped, so a table with only INFO-priority rows gives False here
    ''' while Any gives True.
    ''' </summary>
    Public Function CheckForErrors() As Boolean
        For Each err As ErrorInfo In Me.errorList
            If Not err.informational Then
                Return True
            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' Plain messages keep errorCode -1 and informational False, so CheckForErrors counts them as
    ''' real errors.
    ''' </summary>
    Public Sub Add(ByVal message As String)

        Dim item As New ErrorInfo
        item.message = message

        ' We are done.
        Me.errorList.Add(item)
    End Sub

    Public Sub Add(ByRef errorTable As DataTable)

        If errorTable Is Nothing OrElse errorTable.Rows.Count = 0 Then Exit Sub

        ' Only the first row's ERRCODE decides the branch, and a DBNull there throws.
        Dim topErr As Integer = ConvertToInteger(errorTable.Rows(0)("ERRCODE"))

        ' First either error out with the actual error, or an explanatory pair of user-already-logged-on errors.
        If errorTable.Rows.Count = 1 OrElse topErr = 751 Then
            ' Example: two rows starting with code 751 add only the first entry, while two rows
            ' starting with any other code add both.
            Me.Add(errorTable.Rows(0))

            ' Otherwise add every error row.
        Else
            For Each errorRow As DataRow In errorTable.Rows
                Me.Add(errorRow)
            Next
        End If

    End Sub

    ''' <summary>
    ''' True when any entry has code 750 or 752. The loop never stops early, so the whole list is
    ''' always scanned.
    ''' </summary>
    Public Function AlreadyLoggedOn() As Boolean

        ' These are the "special" errors that we can allow users to quit gracefully.
        Dim done As Boolean = False

        Dim mySEERR As New ErrorInfo
        mySEERR.errorCode = 750
        Dim myNESerr As New ErrorInfo
        myNESerr.errorCode = 752
        For Each myErr As ErrorInfo In Me.errorList
            If myErr.errorCode = mySEERR.errorCode OrElse myErr.errorCode = myNESerr.errorCode Then
                done = True
            End If
        Next

        Return done

    End Function

#End Region

#Region " Private functions "

    ''' <summary>
    ''' The table overload routes each row here. The row must have ERRCODE, PRIORITY, FRIENDLY_NAME,
    ''' FRIENDLY_KEY, ERRMSG and EXCEPTION_MSG columns, and DBNull in ERRCODE or PRIORITY throws.
    ''' </summary>
    Private Sub Add(ByRef errorRow As DataRow)

        ' Create, update, and save the error message.
        Dim item As New ErrorInfo
        item.errorCode = ConversionUtilities.ConvertToInteger(errorRow("ERRCODE"))
        item.message = MIUtils.GetFriendlyErrorText(errorRow)

        With errorRow
            ' If we are only receiving an informational, then we should not process the error message.
            Dim level As gErrLevels
            level = ConversionUtilities.ConvertToInteralErrorLevel(.Item("PRIORITY"))
            item.informational = If(level = gErrLevels.gInformational, True, False)

            ' See if we have details that we can add to the error message.
            Dim frName As String = ConversionUtilities.ConvertToString(.Item("FRIENDLY_NAME"))
            Dim frKey As String = ConversionUtilities.ConvertToString(.Item("FRIENDLY_KEY"))
            Dim errMsg As String = ConversionUtilities.ConvertToString(.Item("ERRMSG"))
            ' Null parts become empty text, so details keeps its three-part shape: "Part | A1 |
            ' Not found", or " |  | " when all three are null.
            item.details = frName & " | " & frKey & " | " & errMsg

            If Not IsDBNull(.Item("EXCEPTION_MSG")) Then
                Dim sEx = ConversionUtilities.ConvertToString(.Item("EXCEPTION_MSG"))
                ' An empty exception message is not appended, so details stays at three parts.
                If sEx.Length > 0 Then
                    item.details &= " | " & sEx
                End If
            End If

        End With

        ' We are done.
        Me.errorList.Add(item)
    End Sub
    ''' <summary>
    ''' Shows only the first entry's message in a modal box and ignores the rest.
    ''' </summary>
    Public Sub ShowErrors()
        If Me.errorList.Count > 0 Then
            MsgBox(Me.errorList(0).message)
        End If
    End Sub
#End Region


End Class
<CLSCompliant(True)> _
Public Class ErrorInfo
    Public informational As Boolean
    Public errorCode As Integer
    Public message As String
    Public details As String

    ''' <summary>
    ''' Defaults: errorCode -1 is what entries added from a plain message keep, and the empty
    ''' strings keep message and details non-null.
    ''' </summary>
    Public Sub New()
        informational = False
        errorCode = -1
        message = ""
        details = ""
    End Sub
End Class
