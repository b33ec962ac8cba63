Imports System.Xml.Linq
Imports Toolkit

REM ####################Xml Doc Comments Start#######################

'''<summary>
''' Namespace for managing Intacct API SDKs.
'''</summary>
#Region "IntacctResponse"

'''<summary>
''' Handles basic intacct API response parsing and errors.
'''</summary>
Public MustInherit Class IntacctResponseBase
    Implements IIntacctResponse
    '******************properties***************************
    Private _controlID As String = ""
    '''<summary>
    ''' Response control id, issed in <see cref="funct@IntacctClient.IntacctClient.sendRequest">SendRequest()</see> method
    '''</summary>
    Public Overridable ReadOnly Property ControlID() As String Implements IIntacctResponse.ControlID
        Get
            ' ControlID is never read from the XML; Parse copies it from its caller's
            ' argument, so it stays empty until Parse has run.
            Return _controlID
        End Get
    End Property

    ''' <summary>
    ''' Parse fills the status in one of two ways. With a control ID and no earlier errors, it
    ''' takes the matched result's status element. Otherwise it takes response/control/status.
    ''' </summary>
    Private _status As String = ""
    '''<summary>
    ''' Response status
    '''</summary>
    Public Overridable ReadOnly Property Status() As String Implements IIntacctResponse.Status
        Get
            Return _status
        End Get
    End Property

    '''<summary>
    ''' Specifies if this instance has any errors in response
    '''</summary>
    '''<returns>Boolean Specifies if this instance has any errors in response</returns>
    Public Overridable ReadOnly Property HasError() As Boolean Implements IIntacctResponse.HasError
        Get
            ' Counts every error collected by Parse: the top-level errormessage, the
            ' authentication errors and the matched result's own errormessage all add to the
            ' same list.
            Return _errors.Count > 0
        End Get
    End Property

    '''<summary>
    ''' Error sturcture. Should be used to parse error information from 
    ''' <see cref="IntacctResponseBase.ParseError">ParseError()</see> method
    '''</summary>
    Public Class ErrorInfo
        '''<summary>
        ''' Error control id
        '''</summary>
        Public ControlID As String = ""
        '''<summary>
        ''' Error basic description
        '''</summary>
        Public Description As String = ""
        '''<summary>
        ''' Error detailed desription, corection instructions and etc.
        '''</summary>
        Public DescriptionDetail As String = ""
        '''<summary>
        ''' Error number, code.
        '''</summary>
        Public Number As String = ""
        '''<summary>
        ''' Error Source
        '''</summary>
        Public Source As String = ""
        '''<summary>
        ''' Error Correction comes after corrective action
        '''</summary>
        Public Correction As String = ""

        '''<summary>
        ''' Returns all error information
        '''</summary>
        Public Function GetErrorString() As String
            ' Joins the three texts with fixed separators. For example, Description "Bad
            ' field", DescriptionDetail "Name is required." and Correction "Supply a name"
            ' give "Bad field: Name is required. - Supply a name."
            Dim err As String = String.Empty
            If (Me.Description.Length > 0) Then
                err &= String.Format("{0}", Me.Description)
            End If
            If (Me.DescriptionDetail.Length > 0) Then
                If (err.Length > 0) Then
                    err &= ": "
                End If
                err &= String.Format("{0}", Me.DescriptionDetail)
            End If
            If (Me.Correction.Length > 0) Then
                If (err.Length > 0) Then
                    ' Puts a period before the correction unless the text so far already ends
                    ' with one, so "Bad field" plus "Retry" becomes "Bad field. - Retry".
                    err &= If(err.EndsWith("."), " - ", ". - ")
                End If
                err &= String.Format("{0}", Me.Correction)
            End If
            If (err.Length > 0) Then
                ' Adds a single trailing period unless one is already there; when all three
                ' parts are empty, the result stays empty instead of becoming ".".
                err &= If(err.EndsWith("."), String.Empty, ".")
            End If
            ' The joined text goes through the Toolkit extension
            ' RemoveReservedHTMLCharacterEntities before it is returned.
            Return err.RemoveReservedHTMLCharacterEntities()
        End Function
    End Class

    ''' <summary>
    ''' Only Parse adds to this list, and nothing ever clears it, so calling Parse twice on the
    ''' same instance appends to the first call's errors.
    ''' </summary>
    Private _errors As New List(Of ErrorInfo)
    '''<summary>
    ''' List of response errors
    '''</summary>
    Public ReadOnly Property Errors() As List(Of ErrorInfo) Implements IIntacctResponse.Errors
        Get
            Return _errors
        End Get
    End Property
    '******************end of properties*************************

    '******************CONSTRUCTOR************************************
    Protected Sub New()
    End Sub
    '****************END CONSTRUCTOR***********************************

    '*****************PUBLIC methods**********************
    '''<summary>
    ''' Parse raw xml and fill <see cref="IntacctResponseBase">Response object</see>. In normal usage should not be used
    '''</summary>
    '''<param name="xml">
    ''' valid Intacct responce
    '''</param>
    Public Overridable Sub Parse(ByVal xml As XDocument, ByVal controlID As String) Implements IIntacctResponse.Parse
        'get HTTP controlId
        Dim httpControlId As String = Me.GetHTTPResponseControlID(xml)

        ' Top-level errors under response/errormessage are tagged with the HTTP control id
        ' from response/control, not with the caller's control ID.
        For Each err As XElement In xml.Elements("response").Elements("errormessage").Elements("error")
            _errors.Add(Me.ParseError(httpControlId, err))
        Next

        ' Set before any exception can be thrown below, so ControlID is available even when
        ' Parse ends with InvalidSessionException.
        _controlID = controlID
        'check for errors
        If _errors.Count = 0 Then
            ' Authentication errors are read only when there is no top-level error, the status
            ' element exists, and its text is not "success" (compared case-insensitively); if
            ' the element is missing, no authentication check happens.
            Dim status As XElement = xml.Elements("response").Elements("operation").Elements("authentication").Elements("status").ElementAtOrDefault(0)
            If status IsNot Nothing Then
                If status.Value.ToLower <> "success" Then
                    For Each err As XElement In xml.Elements("response").Elements("operation").Elements("errormessage").Elements("error")
                        _errors.Add(Me.ParseError(httpControlId, err))
                    Next
                End If
            End If
        End If

        'check for Invalid Session error
        For Each e As ErrorInfo In _errors
            ' An expired session needs this error number plus the text "invalid session" in
            ' either description; Parse then throws instead of returning normally, so callers
            ' must catch InvalidSessionException, and the collected errors remain on the
            ' instance.
            If e.Number = "XL03000006" AndAlso (e.Description.ToLower.Contains("invalid session") Or e.DescriptionDetail.ToLower.Contains("invalid session")) Then
                Throw New InvalidSessionException()
            End If
        Next

        'if no errors and the control ID was specified, parse it.
        If Me._errors.Count = 0 AndAlso controlID <> "" Then
            ' With the base implementation, GetResultElement throws ControlIDNotFoundException
            ' when no controlid matches, so an unknown control ID surfaces as an exception
            ' rather than as an empty result.
            Dim result As XElement = Me.GetResultElement(xml, controlID)
            If result IsNot Nothing Then
                'parse result element
                _status = result.Elements("status").Value()
                ' Errors inside the matched result carry the caller's controlID, unlike the
                ' top-level and authentication errors.
                For Each err As XElement In result.Elements("errormessage").Elements("error")
                    _errors.Add(Me.ParseError(controlID, err))
                Next
                If _errors.Count = 0 Then
                    ' ParseResult runs only when neither the whole response nor this result
                    ' has any errors, so a subclass's collections stay empty after a failed
                    ' request.
                    Me.ParseResult(xml, controlID)
                End If
            End If
        Else
            ' Reached when errors were found or no control ID was given; in both cases the
            ' status comes from the HTTP control section.
            _status = xml.Elements("response").Elements("control").Elements("status").Value
        End If
    End Sub

    '''<summary>
    ''' Returns all response errors into a string
    '''</summary>
    Public Overridable Function GetErrorString() As String
        ' Puts each error on its own line with a trailing CRLF; returns an empty string when
        ' there are no errors.
        Dim result As String = ""
        For Each err As ErrorInfo In Me._errors
            result &= err.GetErrorString()
            result &= vbCrLf
        Next
        Return result
    End Function
    '***************END OF PUBLIC methods
    '*****************PROTECTED MEMBERS******************
    Protected Overridable Function GetResultElement(ByVal xml As XDocument, ByVal controlID As String) As XElement
        Dim result As XElement = Nothing
        ' Scans every controlid element in document order, including the one under
        ' response/control; the first value match wins, and its parent element is treated as
        ' the result.
        For Each resultNode As XElement In xml.Descendants("controlid")
            If resultNode.Value = controlID Then
                result = resultNode.Parent
                Exit For
            End If
        Next
        If result Is Nothing Then
            'if we got here, we did not find control it in Intacct XML response
            Throw New ControlIDNotFoundException(controlID)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Value on an element sequence reads the first matching child; in VB a missing child gives
    ''' Nothing, so a missing description, description2 or correction is kept as the empty string
    ''' these fields start with.
    ''' </summary>
    Protected Overridable Function ParseError(ByVal controlID As String, ByVal errorNode As XElement) As ErrorInfo
        Dim result As New ErrorInfo
        result.ControlID = controlID
        result.Number = errorNode.Elements("errorno").Value
        result.Description = If(errorNode.Elements("description").Value, "")
        result.DescriptionDetail = If(errorNode.Elements("description2").Value, "")
        result.Source = errorNode.Elements("source").Value
        result.Correction = If(errorNode.Elements("correction").Value, "")
        Return result
    End Function

    ''' <summary>
    ''' Used only to tag the top-level and authentication errors in Parse.
    ''' </summary>
    Protected Overridable Function GetHTTPResponseControlID(ByVal xml As XDocument) As String
        Return xml.Elements("response").Elements("control").Elements("controlid").Value
    End Function
    '*****************END OF PROTECTED MEMBERS
    '*****************Must implement need methods
    '''<summary>
    ''' Returns type name of this response. To be used as read-only text, like message and etc. In normal usage no need to be use, just for information.
    '''</summary>
    '''<value>String type name of response</value>
    Public MustOverride ReadOnly Property Operation() As String
    ''' <summary>
    ''' Parse calls this only after all error checks have passed; the overrides find their rows
    ''' through GetResultElement with the same controlID.
    ''' </summary>
    Protected Friend MustOverride Sub ParseResult(ByVal xml As XDocument, ByVal controlID As String)

    '*****************End of MUST implelent need methods
End Class
#End Region

#Region "Insrences Exceptions"
''' <summary>
''' Raised by GetResultElement when no controlid element in the response matches the requested
''' one.
''' </summary>
Public Class ControlIDNotFoundException
    Inherits Exception
    Private _controlID As String = ""
    Public Sub New(ByVal controlID As String)
        _controlID = controlID
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Dim msg As String
            msg = MyBase.Message()
            ' Puts the missing control ID in front of the base exception message, on its own
            ' line.
            Return "Unable to locate control ID: " & _controlID & " in Intacct response XML." & vbCrLf & msg
        End Get
    End Property
End Class
#End Region

#Region "Get Item Totals"

Public Class ItemTotalsResponse
    Inherits IntacctResponseBase

    ''' <summary>
    ''' The outer key is the item id and the inner key is the warehouse id, so an item has one
    ''' entry for each warehouse that reported a total for it.
    ''' </summary>
    Private _itemTotals As New Dictionary(Of String, Dictionary(Of String, ItemTotal))

    Public ReadOnly Property ItemTotals As Dictionary(Of String, Dictionary(Of String, ItemTotal))
        Get
            Return _itemTotals
        End Get
    End Property

    Public Class ItemTotal
        Public Property Id As String
        Public Property Warehouse As String
        Public Property OnHand As Decimal
        Public Property OnOrder As Decimal
        Public Property OnHold As Decimal
    End Class

    Public Overrides ReadOnly Property Operation() As String
        Get
            Return "Get Item Totals"
        End Get
    End Property

    Protected Friend Overrides Sub ParseResult(ByVal xml As System.Xml.Linq.XDocument, ByVal controlID As String)
        ' An empty or missing quantity becomes 0; any other text is read as a Decimal in the
        ' invariant culture, as Intacct writes it. For example, onhand "12.5" with no onorder
        ' element gives OnHand 12.5 and OnOrder 0.
        Dim itemtotals As IEnumerable(Of ItemTotal) = From i In GetResultElement(xml, controlID).Descendants("itemtotal") Select New ItemTotal With {.Id = i.Elements("itemid").Value, .Warehouse = i.Elements("warehouseid").Value, .OnHand = If(Not String.IsNullOrEmpty(i.Elements("onhand").Value), Decimal.Parse(i.Elements("onhand").Value, Globalization.CultureInfo.InvariantCulture), 0), .OnOrder = If(Not String.IsNullOrEmpty(i.Elements("onorder").Value), Decimal.Parse(i.Elements("onorder").Value, Globalization.CultureInfo.InvariantCulture), 0), .OnHold = If(Not String.IsNullOrEmpty(i.Elements("onhold").Value), Decimal.Parse(i.Elements("onhold").Value, Globalization.CultureInfo.InvariantCulture), 0)}
        For Each total In itemtotals
            ' For a repeated item and warehouse pair, the first row is kept and later ones are
            ' ignored: rows for item A in W1 with onhand 5 and then 7 keep 5.
            If Not _itemTotals.ContainsKey(total.Id) Then
                _itemTotals.Add(total.Id, New Dictionary(Of String, ItemTotal) From {{total.Warehouse, total}})
            Else
                If Not _itemTotals(total.Id).ContainsKey(total.Warehouse) Then
                    _itemTotals(total.Id).Add(total.Warehouse, total)
                End If
            End If
        Next
    End Sub
End Class
#End Region

#Region "Get List"
''' <summary>
''' Shared base for responses that expose a Count; JournalListResponse and POBillListResponse
''' derive from it.
''' </summary>
Public Class ListResponse
    Inherits IntacctResponseBase

    Public Overrides ReadOnly Property Operation() As String
        Get
            Return "Generic List"
        End Get
    End Property

    Protected Friend Overrides Sub ParseResult(ByVal xml As System.Xml.Linq.XDocument, ByVal controlID As String)
    End Sub

    Public Overridable ReadOnly Property Count As Integer
        Get

        End Get
    End Property
End Class
#End Region

#Region "Get Journal List"
Public Class JournalListResponse
    Inherits ListResponse

    Private _journals As New List(Of Journal)

    Public ReadOnly Property Journals() As List(Of Journal)
        Get
            Return _journals
        End Get
    End Property

    Public Overrides ReadOnly Property Operation() As String
        Get
            Return "Get Journal List"
        End Get
    End Property

    Protected Friend Overrides Sub ParseResult(ByVal xml As System.Xml.Linq.XDocument, ByVal controlID As String)
        ' Each journal descendant becomes a Journal built from its title and symbol; Active is
        ' true only when status is exactly "active", compared case-sensitively.
        Dim journals As IEnumerable(Of Journal) = From j In GetResultElement(xml, controlID).Descendants("journal") _
            Select New Journal(j.Elements("title").Value, j.Elements("symbol").Value) With {.Active = (j.Elements("status").Value = "active")}

        ' The query is deferred and runs in this loop; results are appended, so the list grows
        ' if ParseResult runs more than once.
        For Each j In journals
            _journals.Add(j)
        Next
    End Sub

    ''' <summary>
    ''' Reports the number of journals parsed so far, which is zero until a successful Parse.
    ''' </summary>
    Public Overrides ReadOnly Property Count As Integer
        Get
            Return _journals.Count
        End Get
    End Property
End Class
#End Region

#Region "Get Location List"
''' <summary>
''' Derives from IntacctResponseBase directly rather than from ListResponse, so it has no Count
''' property.
''' </summary>
Public Class LocationListResponse
    Inherits IntacctResponseBase

    Private _locations As New List(Of Location)

    Public ReadOnly Property Locations() As List(Of Location)
        Get
            Return _locations
        End Get
    End Property

    Public Overrides ReadOnly Property Operation() As String
        Get
            Return "Get Warehouse List"
        End Get
    End Property

    Protected Friend Overrides Sub ParseResult(ByVal xml As System.Xml.Linq.XDocument, ByVal controlID As String)
        ' Warehouses are ordered by name with the default string comparison; Active needs the
        ' exact status text "active".
        Dim locations As IEnumerable(Of Location) = From l In GetResultElement(xml, controlID).Descendants("warehouse") _
            Order By l.Elements("name").Value _
            Select New Location With {.Id = l.Elements("warehouseid").Value, .Name = l.Elements("name").Value, .Active = (l.Elements("status").Value = "active")}

        For Each loc As Location In locations
            _locations.Add(loc)
        Next
    End Sub
End Class
#End Region

#Region "Get PO Payble Bill List"

Public Class POBillListResponse
    Inherits ListResponse

    Private _bills As New List(Of POBill)

    Public ReadOnly Property Bills() As List(Of POBill)
        Get
            Return _bills
        End Get
    End Property

    Public Overrides ReadOnly Property Operation() As String
        Get
            Return "Get Purchase Order Bill List"
        End Get
    End Property

    Protected Friend Overrides Sub ParseResult(ByVal xml As System.Xml.Linq.XDocument, ByVal controlID As String)
        ' y and val serve as shared output variables for TryParse; reusing them works because
        ' each If reads y right after its own TryParse call.
        Dim y As Integer
        Dim val As Double
        ' Fetched once and reused for all bills, instead of searching the document for each
        ' element.
        Dim resultElement As XElement = Me.GetResultElement(xml, controlID)
        ' Unlike the other lists, this replaces _bills rather than appending to it. Each date
        ' part that fails to parse falls back separately: a creation date uses
        ' DateTime.MinValue's parts (year 1, month 1, day 1), and a due date uses
        ' DateTime.MaxValue's (year 9999, month 12) and then its month's last day. So a due date
        ' with only the year parsed ends up in month 12, day 31 of that year. Each billitems
        ' descendant becomes one item, and a non-numeric amount becomes 0.
        _bills = (From b As XElement In resultElement.Descendants("bill") Select New POBill With {
                      .ID = b.Elements("billno").Value, .PONumber = b.Elements("ponumber").Value, .Created = New DateTime(If(Not Integer.TryParse(b.Elements("datecreated").Elements("year").Value, y), Date.MinValue.Year, y), If(Not Integer.TryParse(b.Elements("datecreated").Elements("month").Value, y), Date.MinValue.Month, y), If(Not Integer.TryParse(b.Elements("datecreated").Elements("day").Value, y), Date.MinValue.Day, y)), .Due = New DateTime(If(Not Integer.TryParse(b.Elements("datedue").Elements("year").Value, y), Date.MaxValue.Year, y), If(Not Integer.TryParse(b.Elements("datedue").Elements("month").Value, y), Date.MaxValue.Month, y), If(Not Integer.TryParse(b.Elements("datedue").Elements("day").Value, y), Date.DaysInMonth(If(Not Integer.TryParse(b.Elements("datedue").Elements("year").Value, y), Date.MaxValue.Year, y), If(Not Integer.TryParse(b.Elements("datedue").Elements("month").Value, y), Date.MaxValue.Month, y)), y)), .Term = b.Elements("termname").Value, .VendorId = b.Elements("vendorid").Value, .BaseCurrency = b.Elements("basecurr").Value, .Currency = b.Elements("currency").Value,
                      .Items = (From li As XElement In b.Descendants("billitems") Select New POBill.Item With {.Amount = If(Double.TryParse(li.Elements("amount").Value, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, val), val, 0), .GLAccountNo = li.Elements("glaccountno").Value}).ToList
                  }).ToList
    End Sub
End Class
#End Region
