Option Explicit On

Imports System.Reflection
Imports System.Runtime.InteropServices

Imports System.Xml
Imports System.Text
Imports CalmeRia.MIAccountingInterface
Imports IxviLor.ClientGlobals

Imports System.Resources
Imports System.Threading
Imports IxviLor.ClientGlobals.MIUtils

Partial Public Class MISPTInterface

    Inherits CalmeRia.MIAccountingInterface

    ''' <summary>
    ''' Writes a one-line sales order to a temporary XML file, feeds that file to the accounting
    ''' importer and returns the order number on success. It returns Nothing after any failed
    ''' step: no logon, a blank order number, an unknown item or an import error. The orderNum
    ''' argument is replaced by the number carried in newSOConfig; customer and salesItem go
    ''' into the file as given.
    ''' </summary>
    Public Overrides Function AddSalesOrder(ByVal customer As String, _
                                            ByVal orderNum As String, _
                                            ByVal shipDate As Date, _
                                            ByVal comment As String, _
                                            ByVal salesItem As String, _
                                            ByVal qty As Decimal, _
                                            ByVal itemPrice As Decimal, _
                 ByRef newSOConfig As MIAccountingNewSOConfig) _
                 As String ' return MI order ID

        ' bt is passed ByRef so VerifyLogonCompany can report the logon state; this method
        ' does not read it afterwards.
        Dim bt As Boolean = False
        'we;ll check the transdate against past sessions dates later
        If Not VerifyLogonCompany(bt) Then
            AddSalesOrder = Nothing
            Exit Function
        End If

        Dim soExportXML As String
        ' The path returned here is both the XML output and the importer's input below, so
        ' both steps must keep using soExportXML.
        Dim Counter As Integer = 0
        soExportXML = MIUtils.GetSafeTempFileName(Counter)

        Dim sbmSONum As String

        'Get the SoNumber from the custom property
        orderNum = DirectCast(newSOConfig, MISPTNewSOConfig).salesOrderNumber

        ' The order number comes from newSOConfig, which DirectCast requires to be an
        ' MISPTNewSOConfig, since any other type throws. A Nothing, empty or all-space number
        ' is rejected with an error row before any file is written.
        If orderNum Is Nothing OrElse orderNum.Trim.Length = 0 Then
            MIAccountingInterface.InsertErrRow(errTable, 0, "", _
                            rmLocal.GetString("soNumberRequired"))
            AddSalesOrder = Nothing
            Exit Function
        End If
        sbmSONum = orderNum
        Dim sbmItem As PeachtreeItem
        ' The item is looked up before the file is opened because its description, sales
        ' account and tax type fill the SOLine. When the lookup yields Nothing, this method
        ' returns Nothing without adding an error row itself.
        sbmItem = DirectCast(GetSalesItem(salesItem), PeachtreeItem)
        If sbmItem Is Nothing Then
            AddSalesOrder = Nothing
            Exit Function
        End If

        ' End Using disposes the writer, which flushes and closes the file, so the import
        ' below reads a complete document.
        Using xmlWriter As New System.Xml.XmlTextWriter(soExportXML, System.Text.Encoding.UTF8)
            With xmlWriter
                ' The root element declares the namespace prefixes as attributes, and the
                ' xsi:type attribute on the order uses the xsi prefix declared here.
                .WriteStartElement("PAW_SalesOrders")
                .WriteAttributeString("xmlns:paw", "urn:schemas-peachtree-com/paw8.02-datatypes")
                .WriteAttributeString("xmlns:xsi", "http://www.w3.org/2000/10/XMLSchema-instance")
                .WriteAttributeString("xmlns:xsd", "http://www.w3.org/2000/10/XMLSchema-datatypes")

                .WriteStartElement("PAW_SalesOrder")
                .WriteAttributeString("xsi:type", "paw:salesorder")


                .WriteElementString("Sales_Order_Number", sbmSONum)
                ' The order date is always today's date in PeachtreeExportDate format; only
                ' Ship_By comes from the caller.
                .WriteElementString("Date", PeachtreeExportDate(Today))
                .WriteElementString("Ship_By", PeachtreeExportDate(shipDate))
                .WriteElementString("Customer_ID", customer)
                .WriteElementString("Internal_Note", comment)
                ' The receivables account is fetched from the accounting side while the file
                ' is written, not taken from the caller.
                .WriteElementString("Accounts_Receivable_Account", getARAccountIDfromSPT)
                ' Number_of_Distributions is fixed at 1 to match the single SOLine written
                ' below, whose DistributionNumber is also 1.
                .WriteElementString("Number_of_Distributions", CStr(1))
                .WriteStartElement("SOLines")

                .WriteStartElement("SOLine")


                .WriteElementString("DistributionNumber", CStr(1))
                .WriteElementString("Quantity", CStr(qty))
                .WriteElementString("Item_ID", salesItem)
                .WriteElementString("SO_Description", sbmItem.Description)
                .WriteElementString("GL_Account", sbmItem.SalesAccountID)
                .WriteElementString("Tax_Type", sbmItem.TaxType)
                ' The line total is written negated and computed in Decimal: qty 3 at
                ' itemPrice 12.50 gives 37.50, written as -37.50.
                .WriteElementString("Amount", System.Decimal.Negate(System.Decimal.Multiply(qty, itemPrice)).ToString)
                ' Each WriteEndElement closes the most recently opened element, so these four
                ' calls must stay in reverse order of the four WriteStartElement calls.
                .WriteEndElement() 'close SOLine
                .WriteEndElement() 'close SOLines
                .WriteEndElement() 'close PAW_SalesOrder
                .WriteEndElement() 'close PAW_SalesOrders
            End With
        End Using

        Dim idwImport = CreateImporter(8)
        ' The list is cleared first so that only the field numbers added below are in it when
        ' Import runs.
        idwImport.ClearImportFieldList()
        Try
            With idwImport
                .AddToImportFieldList(0)
                .AddToImportFieldList(3)
                .AddToImportFieldList(39)
                .AddToImportFieldList(26)
                .AddToImportFieldList(29)
                .AddToImportFieldList(30)
                .AddToImportFieldList(28)
                .AddToImportFieldList(27)
                .AddToImportFieldList(19)
                .AddToImportFieldList(31)
                .AddToImportFieldList(33)
                .AddToImportFieldList(34)
                .AddToImportFieldList(40)
                .SetFileType(1)


                ' SetFilename points the importer at the file just closed, and Import then
                ' reads it to create the order.
                .SetFilename(soExportXML)
                .Import()
            End With
        Catch ex As Exception
            ' Any exception from configuring or running the import becomes an error row with
            ' the localized prefix and is shown at once through CheckForErrors; the method
            ' then returns Nothing.
            MIAccountingInterface.InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") + ex.Message)
            MIShowErrors.CheckForErrors(errTable)
            AddSalesOrder = Nothing
            Exit Function
        Finally
            System.IO.File.Delete(soExportXML)
        End Try

        Dim strMsg(0) As String
        strMsg(0) = sbmSONum
        ' The SOCreated resource text is filled with the order number and used as both the
        ' message and the caption.
        Dim soCreatedMsg As String = MessageReplace(rmLocal, "SOCreated", strMsg)
        MessageBox.Show(soCreatedMsg, soCreatedMsg, _
                MessageBoxButtons.OK, MessageBoxIcon.Information)

        ' Returns the number taken from newSOConfig, not an identifier read back from the
        ' accounting system.
        AddSalesOrder = sbmSONum

    End Function

    ''' <summary>
    ''' Returns True when transDate falls inside the period chosen from the current period, or
    ''' when the check is switched off or cannot be made. Returns False with an error row when
    ''' the date is outside that period or the period index is outside the arrays. Returns False
    ''' with no row from this method when VerifyLogonCompany fails.
    ''' </summary>
    Public Overrides Function CheckValidSessionDate(ByVal transDate As System.DateTime) As Boolean
        Dim laIntacctOptions As DataRowView = Nothing
        ' laIntacctOptions is Nothing going in; a checkPastSession value of "0" turns the
        ' check off and any other value lets it run.
        Dim checkPastSession As String = _
            MIConfigManager.GetOptionXML(laIntacctOptions, "checkPastSession")
        If checkPastSession = "0" Then
            'return valid
            CheckValidSessionDate = True
            Exit Function
        End If

        Dim alreadyOpened As Boolean = False
        ' A failed logon exits with the Boolean default, so the method returns False.
        If Not VerifyLogonCompany(alreadyOpened) Then
            Exit Function
        End If

        'use the sesssion dates
        'initialize variables for calling GetAccountingPeriods
        Dim Year As Integer
        Dim Period As Integer
        ' Both arrays have 51 slots, indexes 0 to 50. The period index computed below must
        ' stay in that range, or the Try further down catches the IndexOutOfRangeException and
        ' returns False.
        Dim PeriodOpenAndClose(50) As Date
        Dim PeriodCloseAndOpen(50) As Date
        Dim startPeriodDisplay As Integer
        Try
            ' Year and Period start at 0 and, like the two date arrays, are filled by this
            ' late-bound call. A failure is logged but the date is accepted, so the
            ' transaction is not blocked.
            PeachtreeInstance.GetAccountingPeriods(Year, Period, PeriodOpenAndClose, PeriodCloseAndOpen)
        Catch ex As Exception
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") + ex.Message)
            If alreadyOpened Then
                LogOff()
            End If
            CheckValidSessionDate = True
            Exit Function
        End Try

        'make sure a session is open to check the transdate 
        If Period <= 0 Or Period > 41 Then 'this will not catch a session set to period 41 until
            'even after the main peachtree set the main session to the next period.
            If alreadyOpened Then
                LogOff()
            End If
            ' Any Period outside 1 to 41 accepts the date without comparing it to a period.
            CheckValidSessionDate = True
            Exit Function
        End If
        'get the open period from the startPeriodDisplay (12 months forward from first session)
        If Period < 15 Then
            ' Periods 1 to 14 map straight to a zero-based index: Period 3 gives 2.
            startPeriodDisplay = Period - 1
        ElseIf Period > 14 And Period < 29 Then
            ' Periods 15 to 28 are offset by Year: Period 16 with Year 12 gives 16 + 12 - 15 =
            ' 13.
            startPeriodDisplay = Period + Year - 15
        ElseIf Period > 28 Then
            ' Periods 29 to 41 add twice Year: Period 30 with Year 12 gives 30 + 24 - 29 = 25.
            ' A Year large enough to push the index past 50 ends in the catch below.
            startPeriodDisplay = Period + (2 * Year) - 29
        End If

        'check transdate is with period open and close dates 
        Dim openDateForPeriod, closeDateForPeriod As Date
        ' These sentinels are replaced whenever the date misses the period, so the message
        ' branch always compares against real period bounds.
        openDateForPeriod = Date.MinValue
        closeDateForPeriod = Date.MaxValue
        Dim dateInSession As Boolean
        dateInSession = False

        Try
            ' The date part of transDate must lie between PeriodOpenAndClose (lower bound) and
            ' PeriodCloseAndOpen (upper bound) at the same index, both ends inclusive; And
            ' evaluates both comparisons.
            If Date.Compare(transDate.Date, PeriodCloseAndOpen(startPeriodDisplay)) <= 0 _
            And Date.Compare(transDate.Date, PeriodOpenAndClose(startPeriodDisplay)) >= 0 Then
                dateInSession = True
            Else 'we know the correct dates
                ' openDateForPeriod receives the upper bound and closeDateForPeriod the lower
                ' bound; the message branch below relies on exactly this assignment.
                openDateForPeriod = PeriodCloseAndOpen(startPeriodDisplay)
                closeDateForPeriod = PeriodOpenAndClose(startPeriodDisplay)
            End If
        Catch ex As Exception
            ' Reached when startPeriodDisplay lies outside 0 to 50; this path returns False,
            ' unlike the earlier failure paths.
            InsertErrRow(errTable, 0, "", rmLocal.GetString("sptErrPrefix") + ex.Message)
            If alreadyOpened Then
                LogOff()
            End If
            CheckValidSessionDate = False
            Exit Function
        End Try

        If dateInSession Then
            ' LogOff runs only when VerifyLogonCompany set alreadyOpened, as on the other
            ' exits above.
            If alreadyOpened Then
                LogOff()
            End If
            CheckValidSessionDate = True
        Else 'find out which date the session date is before

            Dim dateStr(1) As String
            dateStr(0) = transDate.ToShortDateString
            Dim errString As String
            ' A date after the upper bound gets the "After" message quoting that bound, and
            ' one before the lower bound gets the "Before" message quoting it. For a period of
            ' 1/1 to 1/31, transDate 2/5 produces "After" with 1/31. A date passing neither
            ' comparison gets the "None" text with transDate alone.
            If Date.Compare(transDate, openDateForPeriod) > 0 Then

                dateStr(1) = openDateForPeriod.ToShortDateString

                errString = MessageReplace(rmLocal, "warnPastSessionDateAfter", dateStr)

            ElseIf Date.Compare(transDate, closeDateForPeriod) < 0 Then

                dateStr(1) = closeDateForPeriod.ToShortDateString


                errString = MessageReplace(rmLocal, "warnPastSessionDateBefore", dateStr)

            Else

                errString = MessageReplace(rmLocal, "warnPastSessionDateNone", dateStr)
            End If
            ' The row is added whichever message was picked; this method never calls
            ' CheckForErrors, so displaying it is left to the caller.
            MIAccountingInterface.InsertErrRow(errTable, 0, "", errString)
            If alreadyOpened Then
                LogOff()
            End If
            CheckValidSessionDate = False
        End If

    End Function

    ''' <summary>
    ''' Checks that an item's serial tracking in this system fits the serial type of the
    ''' matching accounting item. Returns False for a missing item, a lookup result that is not
    ''' a PeachtreeItem, or a serialized accounting item paired with SERIAL_TFT_REQUIRED or
    ''' SERIAL_TFT_BLANK. A SERIAL-tracked item on a non-serialized accounting item adds a row
    ''' but still returns True. showErrors only decides whether rows are displayed; they are
    ''' inserted either way.
    ''' </summary>
    Public Overrides Function CheckSalesItemSLTMode(ByVal sbmItemId As String, ByVal sbmItemTrack As IxviLor.Globals.gItemTrack, _
                                                    ByVal salesItem As String, Optional ByVal showErrors As Boolean = True) As Boolean

        Dim sbmItem
        Dim ptItem As PeachtreeItem
        Dim sbmItemIdArray() As String
        Dim bt As Boolean = False
        ' The logon result is not checked here; the item lookup below decides the outcome.
        VerifyLogonCompany(bt)

        sbmItem = GetSalesItem(salesItem)

        If sbmItem Is Nothing Then
            Dim strMsg(0) As String
            ' The message names the item through DisplayableSalesItem rather than the raw
            ' salesItem text.
            strMsg(0) = DisplayableSalesItem(salesItem)
            Dim errStr As String = MessageReplace(rmLocal, "sptItemNotFound2", strMsg)
            InsertErrRow(errTable, Nothing, "", errStr)
            If showErrors = True Then
                MIShowErrors.CheckForErrors(errTable)
            End If

            CheckSalesItemSLTMode = False
            Exit Function
        End If

        Try
            ' sbmItem is an untyped Object, so DirectCast throws for any non-PeachtreeItem
            ' result, and the catch returns False without an error row.
            ptItem = DirectCast(sbmItem, PeachtreeItem)

        Catch exp2 As Exception
            CheckSalesItemSLTMode = False
            Exit Function
        End Try
        ' This one-element array supplies the item id placeholder for both mapping messages
        ' below.
        ReDim sbmItemIdArray(0)
        sbmItemIdArray(0) = sbmItemId
        If ptItem Is Nothing Then
            CheckSalesItemSLTMode = True 'custom object
            Exit Function 'should only be used when unattended interface compatible
        End If
        'do not map templatized PT task items to SLT tasks
        If ptItem.PTType = "Serialized Stock item" Or _
           ptItem.PTType = "Serialized Assembly" Then
            'lot serial required SLT task
            If sbmItemTrack = gItemTrack.SERIAL_TFT_REQUIRED _
            Or sbmItemTrack = gItemTrack.SERIAL_TFT_BLANK Then
                'lot serials needed for SLT Item
                InsertErrRow(errTable, 0, "", _
                        MessageReplace(rmLocal, "SPTMaptoSLTitem", sbmItemIdArray))
                If showErrors = True Then
                    MIShowErrors.CheckForErrors(errTable)
                End If

                ' Only the two TFT tracking values fail here; a serialized accounting item
                ' with any other tracking falls through to True at the end.
                CheckSalesItemSLTMode = False

                Exit Function
            End If
        ElseIf sbmItemTrack = gItemTrack.SERIAL Then
            ' The row is logged under gErrNumbers.ePx instead of 0, and the True return below
            ' lets the transaction proceed.
            InsertErrRow(errTable, gErrNumbers.ePx, "", _
                    MessageReplace(rmLocal, "SLTMaptononSLTsPTitem", sbmItemIdArray))
            If showErrors = True Then
                MIShowErrors.CheckForErrors(errTable)
            End If
            'peachtree lot serial (these are not loot serial, sincee not SLT tasks) has no concept of HOldings
            ' or lot serial assginemts
            'send transactions as errors that act like warnings.
            CheckSalesItemSLTMode = True
            Exit Function
        End If

        'NOTE, item checek may be better here because when items only equlivalence lot/serials are included
        ' However, this forces them to check using a user button and we alredy know we liek item when we check the SO import
        'so keep item checking like N-Abled as an SO check
        CheckSalesItemSLTMode = True
    End Function


    ''' <summary>
    ''' Converts an accounting account-type number to its display name; numbers with no case,
    ''' such as 7, 9 or 13, give "Invalid Account Type". These names must match the strings
    ''' getSBMAcctTypeIDfromPTWords looks for.
    ''' </summary>
    Function getPTAcctTypeWordsfromPTID(ByVal ptAcctTypeNum As Integer) As String
        Select Case ptAcctTypeNum
            Case 0 : getPTAcctTypeWordsfromPTID = "Cash"
            Case 1 : getPTAcctTypeWordsfromPTID = "Accounts Receivable"
            Case 2 : getPTAcctTypeWordsfromPTID = "Inventory"
            Case 3 : getPTAcctTypeWordsfromPTID = "Receivables Retainage (PPAC Only)"
            Case 4 : getPTAcctTypeWordsfromPTID = "Other Current Assets"
            Case 5 : getPTAcctTypeWordsfromPTID = "Fixed Asset"
            Case 6 : getPTAcctTypeWordsfromPTID = "Accumulated Depreciation"
            Case 8 : getPTAcctTypeWordsfromPTID = "Other Asset"
            Case 10 : getPTAcctTypeWordsfromPTID = "Accounts Payable"
            Case 11 : getPTAcctTypeWordsfromPTID = "Payables Retainage (PPAC Only)"
            Case 12 : getPTAcctTypeWordsfromPTID = "Other Current Liabilities"
            Case 14 : getPTAcctTypeWordsfromPTID = "Long Term Liabilities"
            Case 16 : getPTAcctTypeWordsfromPTID = "Equity - Doesn't Close"
            Case 18 : getPTAcctTypeWordsfromPTID = "Equity - Retained Earnings"
            Case 19 : getPTAcctTypeWordsfromPTID = "Equity - Gets Closed"
            Case 21 : getPTAcctTypeWordsfromPTID = "Income"
            Case 23 : getPTAcctTypeWordsfromPTID = "Cost of Sales"
            Case 24 : getPTAcctTypeWordsfromPTID = "Expenses"
            Case Else : getPTAcctTypeWordsfromPTID = "Invalid Account Type"
        End Select
    End Function
    ''' <summary>
    ''' Gives the accounting type name for this system's account type number, with several codes
    ''' sharing a name: 14, 15 and 17 give "Expenses", 9 and 8 "Accounts Payable", 18 and 3
    ''' "Cash". For every listed code the result equals
    ''' getPTAcctTypeWordsfromPTID(getPTAcctTypeIDfromSBMID(code)); for example 13 maps to 21,
    ''' which names "Income". The two paths must therefore change together.
    ''' </summary>
    Function getPTAcctTypeWordsfromSBMID(ByVal sbmAcctTypeNum As Integer) As String
        Select Case sbmAcctTypeNum
            Case 13 : getPTAcctTypeWordsfromSBMID = "Income" '1 income
            Case 18 : getPTAcctTypeWordsfromSBMID = "Cash" '2 bank
            Case 14 : getPTAcctTypeWordsfromSBMID = "Expenses" '3 cost of sales
            Case 9 : getPTAcctTypeWordsfromSBMID = "Accounts Payable" '4 current liabilities
            Case 12 : getPTAcctTypeWordsfromSBMID = "Equity - Doesn't Close" '5 equity (doesn't close)

            Case 15 : getPTAcctTypeWordsfromSBMID = "Expenses" '6 expense
            Case 6 : getPTAcctTypeWordsfromSBMID = "Fixed Asset" '7 fixed assest
            Case 19 : getPTAcctTypeWordsfromSBMID = "Inventory" '8 inventory
            Case 11 : getPTAcctTypeWordsfromSBMID = "Long Term Liabilities" '9 long-term liabilities
            Case 7 : getPTAcctTypeWordsfromSBMID = "Other Asset" '10 other assets
            Case 5 : getPTAcctTypeWordsfromSBMID = "Other Current Assets" '11 other current assets
            Case 10 : getPTAcctTypeWordsfromSBMID = "Other Current Liabilities" '12 other current liabilties
            Case 17 : getPTAcctTypeWordsfromSBMID = "Expenses" '13 other expense
            Case 16 : getPTAcctTypeWordsfromSBMID = "Income" '14 other income
            Case 2 : getPTAcctTypeWordsfromSBMID = "Equity - Retained Earnings" '15 retained earnings (closing)


            Case 4 : getPTAcctTypeWordsfromSBMID = "Accounts Receivable"
            Case 8 : getPTAcctTypeWordsfromSBMID = "Accounts Payable"
            Case 3 : getPTAcctTypeWordsfromSBMID = "Cash"

            ' Unlisted codes get this text here, whereas getPTAcctTypeIDfromSBMID maps the
            ' same codes to 24, which names "Expenses".
            Case Else : getPTAcctTypeWordsfromSBMID = "Invalid Account Type"
        End Select
    End Function

    ''' <summary>
    ''' Maps this system's account type number to the accounting type number, using the same
    ''' grouping that getPTAcctTypeWordsfromSBMID uses for names.
    ''' </summary>
    Function getPTAcctTypeIDfromSBMID(ByVal sbmAcctTypeNum As Integer) As Integer
        Select Case sbmAcctTypeNum

            Case 13 : getPTAcctTypeIDfromSBMID = 21 '1 income  was 16, will be 13
            Case 18 : getPTAcctTypeIDfromSBMID = 0 '2 bank was 15, will be 18
            Case 14 : getPTAcctTypeIDfromSBMID = 24 '3 cost of sales was 7, will be 14
            Case 9 : getPTAcctTypeIDfromSBMID = 10 '4 current liabilities  9
            Case 12 : getPTAcctTypeIDfromSBMID = 16 '5 equity (doesn't close) was 3 will be 12

            Case 15 : getPTAcctTypeIDfromSBMID = 24 '6 expense was 11 will be 15
            Case 6 : getPTAcctTypeIDfromSBMID = 5 '7 fixed assets was 2 will be 6
            Case 19 : getPTAcctTypeIDfromSBMID = 2 '8 inventory was 19 will be 19
            Case 11 : getPTAcctTypeIDfromSBMID = 14 '9 long-term liabilities was 2 will be 11
            Case 7 : getPTAcctTypeIDfromSBMID = 8 '10 other assets was 13 will be 7
            Case 5 : getPTAcctTypeIDfromSBMID = 4 '11 other current assets was 6 will be 5
            Case 10 : getPTAcctTypeIDfromSBMID = 12 '12 other current liabilties was 10  will be 10
            Case 17 : getPTAcctTypeIDfromSBMID = 24 '13 other expense was 18 will be 17
            Case 16 : getPTAcctTypeIDfromSBMID = 21 '14 other income was 17 will be 16
            Case 2 : getPTAcctTypeIDfromSBMID = 18 '15 retained earnings (closing was 4 will be 2


            Case 4 : getPTAcctTypeIDfromSBMID = 1 '16 sbmII only accounts rec was 1 will be 4
            Case 8 : getPTAcctTypeIDfromSBMID = 10 '17 sbmII only accounts pay  was 0 will be 8
            Case 3 : getPTAcctTypeIDfromSBMID = 0 '18 sbm payroll was 14 will be 3

            ' Any unlisted code, such as 1 or 20, defaults to 24, so this function never
            ' returns a number outside its mapped set.
            Case Else : getPTAcctTypeIDfromSBMID = 24 'invalid account type will be set to expense
        End Select
    End Function
    ''' <summary>
    ''' Reverse mapping from an accounting type name to gGLAcctTypes, matching the exact text
    ''' the words functions produce. Because several codes share a name, a round trip can change
    ''' the type: expense code 15 becomes "Expenses" and comes back as COST_OF_SALES.
    ''' </summary>
    Function getSBMAcctTypeIDfromPTWords(ByVal sptAcctTypeName As String) As gGLAcctTypes
        Select Case sptAcctTypeName
            Case "Income" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.INCOME '1 income  was 16, will be 13
            Case "Cash" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.BANK '2 bank was 15, will be 18
            Case "Expenses" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.COST_OF_SALES  '3 cost of sales was 7, will be 14
            Case "Accounts Payable" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.CURRENT_LIABILITY '4 current liabilities  9
            Case "Equity - Doesn't Close" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.EQUITY '5 equity (doesn't close) was 3 will be 12

            Case "Fixed Asset" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.FIXED_ASSET '7 fixed assets was 2 will be 6
            Case "Inventory" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.INVENTORY '8 inventory was 19 will be 19
            Case "Long Term Liabilities" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.LONG_TERM_LIABILITY '9 long-term liabilities was 2 will be 11
            Case "Other Asset" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.OTHER_ASSET '10 other assets was 13 will be 7
            Case "Other Current Assets" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.OTHER_CURRENT_ASSET '11 other current assets was 6 will be 5
            Case "Other Current Liabilities" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.OTHER_CURRENT_LIABILITY '12 other current liabilties was 10  will be 10
            Case "Equity - Retained Earnings" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.RETAINED_EARNINGS '15 retained earnings (closing was 4 will be 2


            Case "Accounts Receivable" : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.ACCTS_REC '16 sbmII only accounts rec was 1 will be 4
            ' Names with no case, such as "Cost of Sales", "Equity - Gets Closed",
            ' "Accumulated Depreciation" or "Invalid Account Type", return NOT_SET.
            Case Else : getSBMAcctTypeIDfromPTWords = gGLAcctTypes.NOT_SET 'invalid account type will be set by user, type left to not set for now

        End Select

    End Function

End Class ' MISPTInterface
