Imports System.Xml.Linq

''' <summary>
''' Builds a single glentry element. CreateGLTransaction calls it for each entry it holds, and the
''' debit or credit side comes from the sign of Amount.
''' </summary>
Public Class GLEntry
    Inherits IntacctFunctionBase

    ''' <summary>
    ''' Private, and set only inside GetFunction from the sign of Amount, so callers cannot choose
    ''' it directly.
    ''' </summary>
    Private Property TransactionType As TransactionType = TransactionType.CREDIT
    Public Property Amount As Double = 0
    Public Property AccountNumber As String = ""
    Public Property Document As String = ""
    Public Property CreationDate As Date = Now
    Public Property Memo As String = ""
    Public Property LocationID As String = ""
    Public Property DepartmentID As String = ""
    Public Property JobID As String = ""
    Public Property ItemID As String = ""
    Public Property SupplierID As String = ""

    Public Overrides Function GetFunction() As XElement
        ' A positive amount is a debit; zero or a negative amount is a credit sent as its absolute
        ' value. For example, -125.5 becomes credit 125.5 and 0 becomes credit 0. Amount keeps its
        ' sign, so a request built again sends the same side.
        If Me.Amount > 0 Then
            Me.TransactionType = TransactionType.DEBIT
        Else
            Me.TransactionType = TransactionType.CREDIT
        End If
        Dim _entry As XElement = New XElement("glentry")

        _entry.Add(New XElement("trtype", GetEnumString(Me.TransactionType)))
        ' Written with a period whatever the current culture.
        _entry.Add(New XElement("amount", Math.Abs(Me.Amount).ToString(Globalization.CultureInfo.InvariantCulture)))
        _entry.Add(New XElement("glaccountno", Me.AccountNumber))
        _entry.Add(New XElement("document", Me.Document))
        _entry.Add(New XElement("datecreated", _
                                            New XElement("year", Me.CreationDate.Year.ToString), _
                                            New XElement("month", Me.CreationDate.Month.ToString), _
                                            New XElement("day", Me.CreationDate.Day.ToString)))
        _entry.Add(New XElement("memo", Me.Memo))
        _entry.Add(New XElement("locationid", Me.LocationID))
        _entry.Add(New XElement("departmentid", Me.DepartmentID))
        ' SupplierID is sent as vendorid and JobID as projectid, and all ID fields are written
        ' even when empty.
        _entry.Add(New XElement("vendorid", Me.SupplierID))
        _entry.Add(New XElement("projectid", Me.JobID))
        _entry.Add(New XElement("itemid", Me.ItemID))

        Return _entry
    End Function

#Region "Get Enum String"
    ''' <summary>
    ''' Values other than CREDIT are written as "debit".
    ''' </summary>
    Private Function GetEnumString(ByVal value As TransactionType) As String
        Select Case value
            Case TransactionType.CREDIT
                Return "credit"
            Case TransactionType.DEBIT
                Return "debit"
            Case Else
                Return "debit"
        End Select
    End Function

#End Region

    Protected Overrides Function canWriteLocationID() As Boolean
        Return True
    End Function
End Class
