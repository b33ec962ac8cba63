Option Strict Off
Option Explicit On
Imports System.ServiceProcess
Imports InterfaceEntities
Imports Infragistics.Win.Misc
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.Finance.MIGLServiceInterface

Partial Public Class LorsaNix
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Reads company record 1 and checks a transaction date range against it. When the company
    ''' keeps last year's fiscal data, the earliest date may reach back to last year's start;
    ''' otherwise it must fall within the current year. Each failed check adds its own error row
    ''' instead of throwing, so one call can report both an early and a late date.
    ''' </summary>
    Private Sub checkDates(ByVal earliestTxn As Date, ByVal latestTxn As Date)
        Dim msg As String

        Dim key(0) As Integer

        key(0) = 1
        Dim companyRow As System.Data.DataRow = ReadRecord("tCompany", key)
        Dim currFisStartDate As Date = companyRow.Item("dtSDate")
        Dim currFisEndDate As Date = companyRow.Item("dtFDate")
        Dim prevFisStartDate As Date = companyRow.Item("dtSDateLY")

        ' The tCompOth flag decides which start date applies, so only one of the two early-date
        ' messages can be logged.
        If ReadRecord("tCompOth", key).Item("bHaveLYFis") Then
            If earliestTxn < prevFisStartDate Then
                msg = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "ErrSage50CANPostBeforeLastFiscal", {CStr(prevFisStartDate)})
                Call InsertErrRow(errTable, 0, "", msg, 0, "", "", False)
            End If
        Else
            If earliestTxn < currFisStartDate Then
                Call InsertErrRow(errTable, 0, "", rmLocal.GetString("ErrSage50CANPostBeforeCurrentFiscal"), 0, "", "", False)
            End If
        End If
        ' The end check is separate from the start checks and always runs, against the current
        ' year's end only.
        If latestTxn > currFisEndDate Then
            Call InsertErrRow(errTable, 0, "", rmLocal.GetString("ErrSage50CANPostAfterCurrentFiscal"), 0, "", "", False)
        End If
    End Sub

    Public Overrides Sub AddLedgerEntry(ByVal memo As String, ByVal creditAccountName As String, ByVal creditAmount As Decimal, ByVal debitAccountName As String, ByVal debitAmount As Decimal, ByVal tranDate As Date)
        ' for now do nothing
    End Sub

    ''' <summary>
    ''' Pads an account number with trailing zeros into the wider id the database stores. For
    ''' example, 1200 becomes 12000000, 45000 becomes 45000000, 1234567 becomes 12345670, and an
    ''' 8-digit number passes through unchanged.
    ''' </summary>
    Private Function GetSSAAccountId(ByVal acctnum As Integer) As Integer

        If acctnum < 10000 Then ' first check accounts in hundreds
            GetSSAAccountId = acctnum * 10000
        ElseIf acctnum < 100000 Then  ' check accounts in 1000s
            GetSSAAccountId = acctnum * 1000
        ElseIf acctnum < 1000000 Then   ' account in the 10000s
            GetSSAAccountId = acctnum * 100
        ElseIf acctnum < 10000000 Then   ' account in hundred thousands
            GetSSAAccountId = acctnum * 10
        Else
            GetSSAAccountId = acctnum
        End If
    End Function

	''' <summary>
	''' Strips trailing zeros by testing the largest divisor first, so 12000000 matches the 10000
	''' test and gives 1200, and 12345670 only matches the 10 test and gives 1234567. A number with
	''' no trailing zero is returned as is.
	''' </summary>
	Public Function GetSBMAccountId(ByVal acctnum As Integer) As Integer
		' this converts accountids to account numbers in SBM
		' 1st check if account stored as ddd00000 convert to ddd
		If CInt(Math.Floor(acctnum / 10000)) * 10000 = acctnum Then
			GetSBMAccountId = CInt(acctnum / 10000)
		ElseIf CInt(Math.Floor(acctnum / 1000)) * 1000 = acctnum Then   ' dddd0000 convert to dddd
			GetSBMAccountId = CInt(acctnum / 1000)
		ElseIf CInt(Math.Floor(acctnum / 100)) * 100 = acctnum Then  ' ddddd000 convert to ddddd
			GetSBMAccountId = CInt(acctnum / 100)
		ElseIf CInt(Math.Floor(acctnum / 10)) * 10 = acctnum Then   '=dddddd00 convert to dddddd
			GetSBMAccountId = CInt(acctnum / 10)
		Else
			GetSBMAccountId = acctnum
		End If
	End Function
	''' <summary>
	''' Tests whether the padded form of the account number exists as a tAccount key. A number that
	''' doesn't parse as an integer logs an error and returns False without touching the database.
	''' </summary>
	Friend Overrides Function CheckAccountExists(ByVal accountNum As String, ByVal accountName As String) As Boolean
		Dim hTable As Short
		Dim acctId As Integer
		Dim cTemp As Boolean

		Try
			acctId = Integer.Parse(accountNum)
		Catch e As System.Exception
			' throws exception if not an integer
			Call InsertErrRow(errTable, 0, "accountNumInvalid", rmLocal.GetString(""), 0, "", "", False)
			Return False
		End Try
		cTemp = False
		' Clears the shared buffer so bytes left from an earlier record cannot become part of the
		' lookup key.
		Array.Clear(pRecord, 0, pRecord.Length)

		CreateDataTable("tAccount")

		If wSDBOpenTable(iDBLink, "tAccount", 1, hTable) = DBS_SUCCESS Then
			' get account
			acctId = GetSSAAccountId(acctId)
			' The key is the padded id written as four bytes at the start of the buffer, read on
			' index 0. For example, account "1200" is looked up as 12000000.
			SimplyData.Item.SetBytes(pRecord, BitConverter.GetBytes(acctId), 0, 4)
			If wSDBGetRecord(iDBLink, hTable, 0, pRecord) = DBS_SUCCESS Then
				cTemp = True
			End If
		End If
		wSDBCloseTable(iDBLink, hTable)

		Return cTemp
	End Function

	''' <summary>
	''' Looks the item up through GetSalesItem, logging on first if needed and logging off again
	''' only when this call did the log-on. Any error already shown by CheckForErrors, or a missing
	''' item, makes the result False.
	''' </summary>
	Friend Overrides Function CheckItemExists(ByVal sbmItem As String, ByVal salesItem As String) As Boolean
		Dim wasLoggedOn As Boolean = False

		If Not IsLoggedOn Then
			If Not LogOn(False, False) Then
				Return False
			End If
			wasLoggedOn = True
		End If
		Dim salesRow As System.Data.DataRow = CType(GetSalesItem(salesItem), System.Data.DataRow)
		If IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False) Then
			If wasLoggedOn Then LogOff(False)
			Return False
		End If

		If wasLoggedOn Then LogOff(False)
		If salesRow IsNot Nothing Then
			Return True
		Else
            ' The message gets the sales item first and the other item second, in that order.
            Dim missingItemName() As String = {salesItem, sbmItem}
            Dim msg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "ssaItemNotFound", missingItemName)
            Call InsertErrRow(errTable, 3, "", msg, 0, "", "", False)
            IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(errTable, "", True, False)
			Return False
		End If
	End Function

	''' <summary>
	''' Looks up a vendor by name on index 1. The name is written into its own 4001-byte buffer at
	''' offset 4, up to 52 bytes, because the record's first four bytes hold the id.
	''' </summary>
	Public Overrides Function CheckVendorExists(ByVal vendorName As String) As Boolean
		Dim hTable As Short
		Dim cTemp As Boolean
		Dim recBuf(4000) As Byte

		cTemp = False
		Array.Clear(pRecord, 0, pRecord.Length)

		CreateDataTable("tVendor")

		If wSDBOpenTable(iDBLink, "tVendor", 1, hTable) = DBS_SUCCESS Then

			SimplyData.Item.String2Byte(recBuf, vendorName, 4, 52)
			If wSDBGetRecord(iDBLink, hTable, 1, recBuf) = DBS_SUCCESS Then
				cTemp = True
			End If

		End If

		wSDBCloseTable(iDBLink, hTable)
		' On a match the record is read back into recBuf, so its first four bytes give the vendor
		' id kept for later use.
		ssaVendorId = BitConverter.ToInt32(recBuf, 0)
		Return cTemp
	End Function
	''' <summary>
	''' Adds an account whose key is the padded number and whose tAccount and tActUDF rows are
	''' linked by a separate internal id. All inserts and the table status update run in one
	''' transaction, and any failure rolls back and returns, leaving no partial account. An existing
	''' account is left as it is.
	''' </summary>
	Protected Overrides Sub CreateAccount(ByVal acctNum As String, ByVal acctName As String, ByVal sbmAcctType As IxviLor.Globals.gGLAcctTypes)
		Dim allocate As System.Boolean = True
		Dim tableName As String
		Dim acctId As Integer

		Try
			acctId = Integer.Parse(acctNum)
		Catch e As System.Exception
			' throws exception if not an integer
			Call InsertErrRow(errTable, 0, "accountNumInvalid", rmLocal.GetString(""), 0, "", "", False)
			Return
		End Try


		' CheckAccountExists uses the shared buffer too, so the buffer is cleared again below
		' before the new record is built.
		If Not CheckAccountExists(acctNum, acctName) Then
			wSDBTransBegin(iDBLink)
			tableName = "tAccount"
			Array.Clear(pRecord, 0, pRecord.Length)
			Dim SBAcctId As Integer
			SBAcctId = GetSSAAccountId(acctId)
			' Takes the internal id before any insert, because the user-defined-field row below
			' must carry the same value.
			Dim intId As Integer = GetNextRecId(iDBLink, tableName)
			SetBufValue(tableName, "lId", pRecord, SBAcctId)
			SetBufValue(tableName, "sName", pRecord, acctName)
			SetBufValue(tableName, "sNameAlt", pRecord, acctName)
			SetBufValue(tableName, "lIntrnalId", pRecord, intId)
			Dim cTemp As Char
			cTemp = "R"c
			SetBufValue(tableName, "cFunc", pRecord, cTemp)
			SetBufValue(tableName, "nAcctClass", pRecord, GetSSAAccountingClass(acctNum, sbmAcctType))
			SetBufValue(tableName, "bAllocate", pRecord, allocate)
			SetBufValue(tableName, "lCurrncyId", pRecord, 1)
			SetBufValue(tableName, "lCompId", pRecord, 1)
			If Not InsertRecord(tableName, pRecord) Then
				wSDBTransRollback(iDBLink)
				Return
			End If

			tableName = "tActUDF"
			Array.Clear(pRecord, 0, pRecord.Length)
			SetBufValue(tableName, "lActId", pRecord, intId)
			If Not InsertRecord(tableName, pRecord) Then
				wSDBTransRollback(iDBLink)
				Return
			End If

			If Not UpdateTableStatus("tAccount") Then
				wSDBTransRollback(iDBLink)
				Return
			End If

			wSDBTransCommit(iDBLink)

		End If

	End Sub


	''' <summary>
	''' Creates every selected grid row whose issue cell equals the localized "accountMissing" text;
	''' other rows are skipped. When another interface object is passed in, its session and error
	''' table are used, and it is logged off afterwards only if this call logged it on.
	''' </summary>
	Public Overrides Function CreateAccounts(ByVal acctGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByRef useXFC As MIAccountingInterface) As System.Data.DataTable
		Dim rObj As LorsaNix
		Dim wasLoggedOn As Boolean = False
		If useXFC Is Nothing Then
			rObj = Me
		Else
			rObj = CType(useXFC, LorsaNix)
		End If

		If Not rObj.IsLoggedOn Then
			If Not rObj.LogOn(False, False) Then
				Return rObj.errTable
			End If
			wasLoggedOn = True
		End If
		For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In acctGrid.Selected.Rows
			If row.Cells("issue").Value = rObj.rmLocal.GetString("accountMissing") Then
				Dim acctName As String = CStr(row.Cells("name").Value)
				' Names longer than 35 characters are not created; a warning box is shown for
				' each, and the loop goes on to the next row.
				If acctName.Length > 35 Then
					Dim accountName(0) As String
					accountName(0) = acctName
					MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rObj.rmLocal, "sbmAccountNameTooLong", accountName), "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Else
					rObj.CreateAccount(CStr(row.Cells("acctId").Value), acctName, CType(row.Cells("type").Value, IxviLor.Globals.gGLAcctTypes))
				End If
			End If
		Next

		If wasLoggedOn Then rObj.LogOff(False)
		Return rObj.errTable
	End Function

	''' <summary>
	''' Builds a class name from a job: with id "J100" and name "Widgets" the result is
	''' "J100Widgets", cut to 31 characters. A null or DBNull id gives an empty string, and the
	''' SSAJobIdOnly option set to "1" returns the id alone.
	''' </summary>
	Public Overrides Function ClassNameFromJob(ByVal jobId As Object, ByVal jobName As Object) As String
		Dim newId As String = ""

		If jobId Is Nothing OrElse IsDBNull(jobId) Then Return newId
		' class names are job id + name up to 31 characters in length. (XFC limit)
		newId = CStr(jobId)
		If IxviLor.ClientGlobals.MIConfigManager.GetOptionXML("SSAJobIdOnly") = "1" Then
			Return newId
		End If
		If jobName IsNot Nothing AndAlso Not IsDBNull(jobName) AndAlso CStr(jobName).Trim.Length > 0 Then
			newId = newId & jobName
		End If
		Return MIAccountingInterface.Truncate(newId, 31) ' Truncate name to 31 for pastel limits.
	End Function
	''' <summary>
	''' Creates a project with this name unless one already exists. A duplicate returns True, so
	''' callers can invoke it for every job without checking first.
	''' </summary>
	Protected Overrides Function CreateClass(ByVal className As String) As Boolean

		' CLASSES are treated as Projects in Sage 50

		' make sure it's not a duplicate
		Dim key As New Hashtable()
		Dim row As DataRow

		key.Add("sName", className)

		' Reads by name on index 1. The stored name is cut to 52 characters below, so a longer
		' name is looked up by its full text.
		row = ReadRecord("tProject", key, 1)
		If row IsNot Nothing Then
			Return True
		End If

		wSDBTransBegin(iDBLink)
		Dim intId As Integer
		Dim tableName As String
		tableName = "tProject"
		' The same new id keys the project and its tPrjUDF row, and both inserts plus the status
		' update commit together or roll back together.
		intId = GetNextRecId(iDBLink, tableName)
		Array.Clear(pRecord, 0, pRecord.Length)
		SetBufValue(tableName, "lId", pRecord, intId)
		SetBufValue(tableName, "sName", pRecord, Truncate(className, 52))
		SetBufValue(tableName, "sNameF", pRecord, Truncate(className, 52))
		SetBufValue(tableName, "lCompId", pRecord, 1)
		SetBufValue(tableName, "nStatus", pRecord, 1) ' active
		' The project start is set to January 1 of the year the record is created.
		SetBufValue(tableName, "dtStart", pRecord, New Date(Date.Today.Year, 1, 1))

		If Not InsertRecord(tableName, pRecord) Then
			wSDBTransRollback(iDBLink)
			Return False
		End If

		tableName = "tPrjUDF"
		Array.Clear(pRecord, 0, pRecord.Length)
		SetBufValue(tableName, "lPrjId", pRecord, intId)
		If Not InsertRecord(tableName, pRecord) Then
			wSDBTransRollback(iDBLink)
			Return False
		End If

		If Not UpdateTableStatus("tProject") Then
			wSDBTransRollback(iDBLink)
			Return False
		End If

		wSDBTransCommit(iDBLink)
		Return True

	End Function
	''' <summary>
	''' Creates a project for each row of the table that carries a job, reporting progress on the
	''' status form. A form is created, shown and closed here only when the caller passes none, so a
	''' caller's form stays open.
	''' </summary>
	Protected Overrides Sub CreateNeededClasses(ByRef procTbl0 As DataTable, Optional ByRef frm As MIConnectStatus = Nothing)
		' makes sure the classes for each job exist
		Dim row As DataRow
		Dim className As String
		Dim createdForm As Boolean = False
		Dim rowIdx As Integer = 0
		Dim percent As Double
		Dim action As String
		Dim rows() As DataRow

		' only get rows with jobs
		rows = procTbl0.Select("jobId <> ''")
		action = rmLocal.GetString("creatingJobClasses")
		If frm Is Nothing Then
			createdForm = True
			frm = New MIConnectStatus()
			frm.Show()
		End If
		For Each row In rows
			' Progress is measured against every row in the table, not only the rows with a job.
			' With 4 rows, the updates read 0, 25, 50 and 75 percent.
			percent = rowIdx / procTbl0.Rows.Count * 100
			rowIdx += 1
			frm.UpdateStatus(action, CInt(percent))
			' Rows passed by the filter are checked again for DBNull and length before a class
			' name is built.
			If Not IsDBNull(row.Item("jobId")) AndAlso row.Item("jobId").Length > 0 Then
				className = ClassNameFromJob(row.Item("jobId"), row.Item("jobName"))
				CreateClass(className)
			End If
		Next
		If createdForm Then
			frm.Close()
		End If

	End Sub

	''' <summary>
	''' Creates a vendor with only a name, currency 1 and company 1, linked to every tax authority
	''' in the database. An existing vendor returns True with its id already stored by
	''' CheckVendorExists.
	''' </summary>
	Protected Overrides Function CreateVendor(ByVal vendorName As String) As Boolean
		Dim tid As Integer
		Dim tableName As String

		ssaVendorId = -1
		If CheckVendorExists(vendorName) Then
			Return True
		End If

		ReadAllRecords("tTaxAuth", True)
		' Any row already in the error table, even one from an earlier step, stops the creation
		' before the transaction starts.
		If errTable.Rows.Count > 0 Then
			Return False
		End If
		' Copies the distinct authority ids, so a repeated id in tTaxAuth gives one link row, not
		' two.
		Dim taxAuthIdList As New ArrayList
		For Each row As DataRow In dataDS.Tables("tTaxAuth").Rows
			If Not taxAuthIdList.Contains(row.Item("lId")) Then
				taxAuthIdList.Add(row.Item("lId"))
			End If
		Next


		If errTable.Rows.Count > 0 Then Return False
		wSDBTransBegin(iDBLink)
		tableName = "tVendor"

		tid = GetNextRecId(iDBLink, tableName)
		Array.Clear(pRecord, 0, pRecord.Length)
		SetBufValue(tableName, "lId", pRecord, tid)
		SetBufValue(tableName, "sName", pRecord, vendorName)
		SetBufValue(tableName, "lCurrncyId", pRecord, 1)
		SetBufValue(tableName, "lCompId", pRecord, 1)
		' write to database
		If Not InsertRecord(tableName, pRecord) Then
			wSDBTransRollback(iDBLink)
			Return False
		End If
		' insert into tVenTxDt for each taxAuthId in taxAuthIdlist
		tableName = "tVenTxDt"
		' One tVenTxDt row per authority, all keyed to the new vendor id. A failed insert rolls
		' back the vendor as well.
		For Each taxAuthId As Integer In taxAuthIdList
			Array.Clear(pRecord, 0, pRecord.Length)
			SetBufValue(tableName, "lVenId", pRecord, tid)
			SetBufValue(tableName, "lTaxAuth", pRecord, taxAuthId)
			' write to database
			If Not InsertRecord(tableName, pRecord) Then
				wSDBTransRollback(iDBLink)
				Return False
			End If
		Next


		tableName = "tVenUDF"
		Array.Clear(pRecord, 0, pRecord.Length)
		SetBufValue(tableName, "lVenId", pRecord, tid)
		If Not InsertRecord(tableName, pRecord) Then
			wSDBTransRollback(iDBLink)
			Return False
		End If
		If Not UpdateTableStatus("tVendor") Then
			wSDBTransRollback(iDBLink)
			Return False
		End If
		wSDBTransCommit(iDBLink)
		ssaVendorId = tid

		Return True
	End Function

	''' <summary>
	''' Reads one supplier from the inventory system and creates a matching vendor with its address,
	''' tax code and currency. Nothing happens when the supplier isn't found or the vendor already
	''' exists.
	''' </summary>
	Public Overrides Sub CreateVendorFromSupplier(ByVal suplId As String)
		Dim botherRow As DataRow
		Dim reclist As IxviLor.Client.MISourceComponent.MyStructureClass
		Dim row As System.Data.DataRow
		Dim txGroup As Integer
		Dim currencyId As Integer

		Dim locargs0(0) As String

		ssaVendorId = -1
		Using MISUPLDS As New IxviLor.Client.MISourceComponent.MISourceComponent
			reclist = New IxviLor.Client.MISourceComponent.MyStructureClass
			reclist.TableName = "MISUPL"
			reclist.IsReadOnly = True
			reclist.PageSize = 1
			reclist.ImplicitList = ""
			' Doubles single quotes so the id stays one string literal. For example, O'Neil
			' becomes suplId = 'O''Neil'. A null id filters on an empty string.
			reclist.TableFilter = $"suplId = '{If(suplId, "").Replace("'", "''")}'"

			MISUPLDS.ListCollection.Add(reclist)
			MISUPLDS.CreateDataSet(False, False)

			If MISUPLDS.DS.Tables("MISUPL").Rows.Count = 0 Then
				' do not need to create this vendor, it does not exist in MI
				Return
			Else
				row = MISUPLDS.DS.Tables("MISUPL").Rows(0)
			End If
		End Using

		Dim msgText As String
		Dim vendorName As String = CStr(row("name"))
		' A blank supplier name logs an error at level 1 and creates nothing.
		If vendorName.Trim.Length = 0 Then
			locargs0(0) = suplId
			msgText = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SBMVendorNameMissing", locargs0)
			Call InsertErrRow(errTable, 1, "", msgText, 0, "", "", False)
		ElseIf Not CheckVendorExists(vendorName) Then
			ReadAllRecords("tTaxAuth", True)
			If errTable.Rows.Count > 0 Then Return
			Dim taxAuthIdList As New ArrayList
			For Each botherRow In dataDS.Tables("tTaxAuth").Rows
				If Not taxAuthIdList.Contains(botherRow.Item("lId")) Then
					taxAuthIdList.Add(botherRow.Item("lId"))
				End If
			Next
			' for now assume tax code exactly the same, and that it will always exist
			' i.e. no check for bad tax code
			txGroup = 0
			If Not IsDBNull(row.Item("txGroup")) AndAlso CStr(row.Item("txGroup")).Trim.Length > 0 Then
				ReadAllRecords("tTaxCode", True)
				If errTable.Rows.Count > 0 Then Return
				For Each botherRow In dataDS.Tables("tTaxCode").Rows
					If Not IsDBNull(botherRow.Item("sCode")) AndAlso botherRow.Item("sCode") = row.Item("txGroup") Then
						txGroup = CInt(botherRow("lId"))
						Exit For
					End If
				Next
			End If
			' Currency id defaults to 1 and is replaced by the first tCurrncy row whose sCurCode
			' equals the supplier's currency.
			currencyId = 1
			If Not IsDBNull(row.Item("cur")) AndAlso CStr(row.Item("cur")).Trim.Length > 0 Then
				ReadAllRecords("tCurrncy", True)
				If errTable.Rows.Count > 0 Then Return
				For Each botherRow In dataDS.Tables("tCurrncy").Rows
					If Not IsDBNull(botherRow.Item("sCurCode")) AndAlso botherRow.Item("sCurCode") = row.Item("cur") Then
						currencyId = CInt(botherRow("lId"))
						Exit For
					End If
				Next
			End If
			wSDBTransBegin(iDBLink)
			Dim tableName As String

            Array.Clear(pRecord, 0, pRecord.Length)
            tableName = "tVendor"
            Dim tid As Integer = GetNextRecId(iDBLink, tableName)
            SetBufValue(tableName, "lId", pRecord, tid)
            SetBufValue(tableName, "sName", pRecord, vendorName)
            SetBufValue(tableName, "lCurrncyId", pRecord, currencyId)
            SetBufValue(tableName, "lCompId", pRecord, 1)
            SetBufValue(tableName, "lTaxCode", pRecord, txGroup)
            ' Each contact field is set only when it is neither null nor empty, so such supplier
            ' values leave the cleared buffer bytes in place.
            If Not IsDBNull(row("adr1")) AndAlso row("adr1").length > 0 Then SetBufValue(tableName, "sStreet1", pRecord, row("adr1"))                               ' Address 1 - 2 Fields Needed 30 Chars Each
            If Not IsDBNull(row("adr2")) AndAlso row("adr2").length > 0 Then SetBufValue(tableName, "sStreet2", pRecord, row("adr2"))                        ' Address 2
            If Not IsDBNull(row("city")) AndAlso row("city").length > 0 Then SetBufValue(tableName, "sCity", pRecord, row("city"))
            If Not IsDBNull(row("state")) AndAlso row("state").length > 0 Then SetBufValue(tableName, "sProvState", pRecord, row("state"))   ' State
            If Not IsDBNull(row("zip")) AndAlso row("zip").length > 0 Then SetBufValue(tableName, "sPostalZip", pRecord, row("zip"))      ' Zip
            If Not IsDBNull(row("country")) AndAlso row("country").length > 0 Then SetBufValue(tableName, "sCountry", pRecord, row("country"))
            If Not IsDBNull(row("phone")) AndAlso row("phone").length > 0 Then SetBufValue(tableName, "sPhone1", pRecord, row("phone"))
            If Not IsDBNull(row("fax")) AndAlso row("fax").length > 0 Then SetBufValue(tableName, "sFax", pRecord, row("fax"))
            If Not IsDBNull(row("contact")) AndAlso row("contact").length > 0 Then SetBufValue(tableName, "sCntcName", pRecord, row("contact"))
            If Not IsDBNull(row("email1")) AndAlso row("email1").length > 0 Then SetBufValue(tableName, "sEmail", pRecord, row("email1"))
            If Not InsertRecord(tableName, pRecord) Then
                wSDBTransRollback(iDBLink)
                Return
            End If
            tableName = "tVenTxDt"
            For Each taxAuthId As Integer In taxAuthIdList
                Array.Clear(pRecord, 0, pRecord.Length)
                SetBufValue(tableName, "lVenId", pRecord, tid)
                SetBufValue(tableName, "lTaxAuth", pRecord, taxAuthId)
                ' write to database
                If Not InsertRecord(tableName, pRecord) Then
                    wSDBTransRollback(iDBLink)
                    Return
                End If
            Next

            tableName = "tVenUDF"
            Array.Clear(pRecord, 0, pRecord.Length)
            SetBufValue(tableName, "lVenId", pRecord, tid)
            If Not InsertRecord(tableName, pRecord) Then
                wSDBTransRollback(iDBLink)
                Return
            End If

            If Not UpdateTableStatus("tVendor") Then
                wSDBTransRollback(iDBLink)
                Return
            End If

            ' After a successful commit, a level 1 message naming the vendor is still added to the
            ' error table, so callers see it through the error table with the other entries.
            wSDBTransCommit(iDBLink)
            ssaVendorId = tid
            locargs0(0) = vendorName
            msgText = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "SBMVendorTermsMissing", locargs0)
            Call InsertErrRow(errTable, 1, "", msgText, 0, "", "", False)
        End If

    End Sub


	''' <summary>
	''' Finds an inventory item from either "id|partcode" or a bare part code. For example,
	''' "25|WIDGET" reads record 25 and returns it only if its part code is "WIDGET". A bare
	''' "WIDGET" is looked up by part code on index 1. A non-numeric id returns Nothing.
	''' </summary>
	Friend Overrides Function GetSalesItem(ByVal itemName As String) As Object
		Dim item() As String
		Dim key(0) As Integer

		' Clears rows kept from an earlier lookup so the read below is not mixed with a previous
		' item.
		If dataDS.Tables("tInvent") IsNot Nothing Then dataDS.Tables("tInvent").Clear()

		item = itemName.Split("|"c)
		If item.Length > 1 Then
			Try
				key(0) = CInt(item(0))
			Catch ex As Exception
				Return Nothing
			End Try
			Dim salesRow As DataRow = Me.ReadRecord("tInvent", key)
			If salesRow Is Nothing OrElse salesRow.Item("sPartCode") <> item(1) Then Return Nothing
			Return salesRow
		Else
			Dim salesKey As New Hashtable
			salesKey.Add("sPartCode", item(0))
			Return Me.ReadRecord("tInvent", salesKey, 1)
		End If
	End Function
	''' <summary>
	''' Reads the tInvByLn row for one item at one location, using a two-part key of item id then
	''' location id.
	''' </summary>
	Friend Function GetSalesItemInvByLoc(ByVal itemId As Integer, ByVal locId As Integer) As DataRow
		Dim key(1) As Integer

		If dataDS.Tables("tInvByLn") IsNot Nothing Then dataDS.Tables("tInvByLn").Clear()

		key(0) = itemId
		key(1) = locId
		Return Me.ReadRecord("tInvByLn", key)
	End Function

End Class
