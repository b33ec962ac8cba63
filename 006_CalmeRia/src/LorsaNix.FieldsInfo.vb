Partial Public Class LorsaNix
	Inherits MIAccountingInterface

	''' <summary>
	''' Returns the field layout for one named table as a Hashtable keyed by field name, each
	''' value being a SimplyData.Item built from a name, a byte offset within the record, a type
	''' string, a byte size and a display label. Layouts are built once per table name and then
	''' served from the fieldInfo cache. iFileVer and tCompanyOffSet are read only on that first
	''' build, because the cache key is the table name alone and not the file version.
	''' </summary>
	Public Function GetFieldsInfo(ByVal tableName As String) As System.Collections.Hashtable
		' The cache check comes first, so a table already seen returns its stored Hashtable
		' without re-running the Select Case below. A second call for "tAccount" returns the
		' same object as the first call.
		If fieldInfo.ContainsKey(tableName) Then
			Return fieldInfo(tableName)
		End If

		' A fresh Hashtable is filled for a table not yet cached. Keys are unique within each
		' Case, so Hashtable.Add never meets a duplicate here; a repeated key added during
		' later edits would throw ArgumentException.
		Dim tempFieldInfo As New Hashtable()
		' There is no Case Else. A table name that matches no Case leaves tempFieldInfo empty,
		' and that empty Hashtable is still cached and returned, so callers receive zero
		' fields rather than an error. Later calls for the same unknown name then get the
		' cached empty table.
		Select Case tableName
			' Account record. Offsets are absolute positions from the start of each record,
			' and the map holds only the listed fields. Between sName (4 plus 35, ending at
			' 39) and lIntrnalId at 69, bytes 39 through 68 are not mapped.
			Case "tAccount"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Account Number"))
				tempFieldInfo.Add("sName", New CalmeRia.SimplyData.Item("sName", 4, "String", 35, "Account Name"))
				tempFieldInfo.Add("lIntrnalId", New CalmeRia.SimplyData.Item("lIntrnalId", 69, "Long", 4, "Internal Id"))
				' cFunc is the one field in this method read as a single Char of size 1, at
				' 73, directly before the two-byte nAcctClass at 74.
				tempFieldInfo.Add("cFunc", New CalmeRia.SimplyData.Item("cFunc", 73, "Char", 1, "Account Type"))
				tempFieldInfo.Add("nAcctClass", New CalmeRia.SimplyData.Item("nAcctClass", 74, "Short", 2, "Account Class"))
				' The three balances are 8-byte reals. dYts occupies 84 to 91 and dYtc
				' occupies 92 to 99, and dYtcLY starts at 108, leaving 100 through 107
				' unmapped.
				tempFieldInfo.Add("dYts", New CalmeRia.SimplyData.Item("dYts", 84, "Real", 8, "Starting Balance"))
				tempFieldInfo.Add("dYtc", New CalmeRia.SimplyData.Item("dYtc", 92, "Real", 8, "Current Balance"))
				tempFieldInfo.Add("dYtcLY", New CalmeRia.SimplyData.Item("dYtcLY", 108, "Real", 8, "Last Year's Current Balance"))
				tempFieldInfo.Add("bInactive", New CalmeRia.SimplyData.Item("bInactive", 116, "Short", 2, "Account Inactive"))
				' bUsed, bAllocate and bUsedLY are declared Boolean with size 2, the same
				' width used for every Boolean field in this method. bInactive, declared just
				' above, is typed Short even though it is also 2 bytes.
				tempFieldInfo.Add("bUsed", New CalmeRia.SimplyData.Item("bUsed", 124, "Boolean", 2, "Account posted this year"))
				tempFieldInfo.Add("bAllocate", New CalmeRia.SimplyData.Item("bAllocate", 132, "Boolean", 2, "Allow project distribution"))
				tempFieldInfo.Add("bUsedLY", New CalmeRia.SimplyData.Item("bUsedLY", 136, "Boolean", 2, "Account posted last year"))
				tempFieldInfo.Add("lCurrncyId", New CalmeRia.SimplyData.Item("lCurrncyId", 138, "Long", 4, "Currency Id"))
				' The foreign-currency balances sit far past lCurrncyId, which ends at 142.
				' They start at 455, then 463, then 479, matching the home-currency spacing:
				' dForYts and dForYtc are adjacent, and the last-year value is 16 bytes after
				' the start of dForYtc.
				tempFieldInfo.Add("dForYts", New CalmeRia.SimplyData.Item("dForYts", 455, "Real", 8, "Starting Foreign Balance"))
				tempFieldInfo.Add("dForYtc", New CalmeRia.SimplyData.Item("dForYtc", 463, "Real", 8, "Current Foreign Balance"))
				tempFieldInfo.Add("dForYtcLY", New CalmeRia.SimplyData.Item("dForYtcLY", 479, "Real", 8, "Current Foreign Balance Last Year"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 491, "Long", 4, "Company Id"))
				' sNameAlt has the same 35-byte width as sName. It occupies 495 through 529,
				' directly after the 4-byte lCompId at 491.
				tempFieldInfo.Add("sNameAlt", New CalmeRia.SimplyData.Item("sNameAlt", 495, "String", 35, "Account Name"))
			' Per-currency account balance record. The first three 4-byte ids run from 0 to
			' 11, and bytes 12 through 41 are not mapped. The home-currency pair then sits at
			' 42 and 50, and the source-currency pair at 74 and 82.
			Case "tActFBal"
				tempFieldInfo.Add("lAcctId", New CalmeRia.SimplyData.Item("lAcctId", 0, "Long", 4, "Account Number"))
				tempFieldInfo.Add("lCurrncyId", New CalmeRia.SimplyData.Item("lCurrncyId", 4, "Long", 4, "Currency Id"))
				tempFieldInfo.Add("lDeptId", New CalmeRia.SimplyData.Item("lDeptId", 8, "Long", 4, "Account Number"))
				tempFieldInfo.Add("dFTSBHm", New CalmeRia.SimplyData.Item("dFTSBHm", 42, "Real", 8, "Starting Balance Home Currency"))
				tempFieldInfo.Add("dFTCBHm", New CalmeRia.SimplyData.Item("dFTCBHm", 50, "Real", 8, "Current Balance Home Currency"))
				tempFieldInfo.Add("dFTSBSrc", New CalmeRia.SimplyData.Item("dFTSBSrc", 74, "Real", 8, "Starting Balance Source Currency"))
				tempFieldInfo.Add("dFTCBSrc", New CalmeRia.SimplyData.Item("dFTCBSrc", 82, "Real", 8, "Current Balance SourceCurrency"))
			' Account range record. After lId at 0 the next mapped field is at 34, and
			' nAcctClass (2 bytes) is followed immediately by the two 4-byte account numbers
			' at 36 and 40, ending at 44.
			Case "tActRang"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Company Id"))
				tempFieldInfo.Add("nAcctClass", New CalmeRia.SimplyData.Item("nAcctClass", 34, "Short", 2, "Account Class"))
				tempFieldInfo.Add("lStartAcct", New CalmeRia.SimplyData.Item("lStartAcct", 36, "Long", 4, "Starting Account Number"))
				tempFieldInfo.Add("lEndAcct", New CalmeRia.SimplyData.Item("lEndAcct", 40, "Long", 4, "Ending Account Number"))
			' Currency record. sDesc runs from 34 for 30 bytes to 64, where the 3-byte
			' sCurCode begins. sCurCode ends at 67, so sSym starts two bytes later at 69.
			Case "tCurrncy"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Currency ID"))
				tempFieldInfo.Add("sDesc", New CalmeRia.SimplyData.Item("sDesc", 34, "String", 30, "Decription"))
				tempFieldInfo.Add("sCurCode", New CalmeRia.SimplyData.Item("sCurCode", 64, "String", 3, "Currency Code"))
				tempFieldInfo.Add("sSym", New CalmeRia.SimplyData.Item("sSym", 69, "String", 4, "Currency Symbol"))
				tempFieldInfo.Add("nSymPos", New CalmeRia.SimplyData.Item("nSymPos", 73, "Short", 2, "Symbol Position"))
				tempFieldInfo.Add("nDecPlace", New CalmeRia.SimplyData.Item("nDecPlace", 75, "Short", 2, "Decimal Precision"))
				' The decimal and thousands separators are declared as String of size 1 at
				' adjacent offsets 77 and 78, unlike cFunc in tAccount, which uses the Char
				' type.
				tempFieldInfo.Add("cDecSep", New CalmeRia.SimplyData.Item("cDecSep", 77, "String", 1, "Decimal Separator"))
				tempFieldInfo.Add("cThouSep", New CalmeRia.SimplyData.Item("cThouSep", 78, "String", 1, "Decimal Separator"))
				' bHome is the only mapped flag in the currency record, at 83, four bytes
				' after the thousands separator ends at 79.
				tempFieldInfo.Add("bHome", New CalmeRia.SimplyData.Item("bHome", 83, "Boolean", 2, "Home Currency"))
			' Exchange-rate record. dtDate is 5 bytes wide, as are all Date fields here,
			' ending at 9. The rate itself is at 39, leaving 9 through 38 unmapped.
			Case "tCurrExR"
				tempFieldInfo.Add("lCurrncyId", New CalmeRia.SimplyData.Item("lCurrncyId", 0, "Long", 4, "Currency ID"))
				tempFieldInfo.Add("dtDate", New CalmeRia.SimplyData.Item("dtDate", 4, "Date", 5, "Exchange Rate Date"))
				tempFieldInfo.Add("dExchRate", New CalmeRia.SimplyData.Item("dExchRate", 39, "Real", 8, "Exchange Rate"))
			' The same layout is used for both table names. Each name still gets its own cache
			' entry, so the two tables share field offsets but not the same Hashtable object.
			Case "tJourEnt", "tJEntLY"
				'posted tJourEnt
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Journal Entry Number"))
				' From 34 onward the header fields are packed: the 5-byte date ends at 39, the
				' two Shorts run to 43, the 20-byte source ends at 63, and the 75-byte comment
				' ends at 138, where lCurrncyId begins.
				tempFieldInfo.Add("dtJourDate", New CalmeRia.SimplyData.Item("dtJourDate", 34, "Date", 5, "Journal Date"))
				tempFieldInfo.Add("nModule", New CalmeRia.SimplyData.Item("nModule", 39, "Short", 2, "Module Tag"))
				tempFieldInfo.Add("nType", New CalmeRia.SimplyData.Item("nType", 41, "Short", 2, "Entry Type"))
				tempFieldInfo.Add("sSource", New CalmeRia.SimplyData.Item("sSource", 43, "String", 20, "Source Description"))
				tempFieldInfo.Add("sComment", New CalmeRia.SimplyData.Item("sComment", 63, "String", 75, "Comment Description"))
				tempFieldInfo.Add("lCurrncyId", New CalmeRia.SimplyData.Item("lCurrncyId", 138, "Long", 4, "Currency Id"))
				tempFieldInfo.Add("dExchRate", New CalmeRia.SimplyData.Item("dExchRate", 142, "Real", 8, "Exchange Rate"))
				' lRecId starts at 150, right after the 8-byte exchange rate at 142, and
				' nPymtClass follows it at 154. The mapped fields then jump to lCompId at 238.
				tempFieldInfo.Add("lRecId", New CalmeRia.SimplyData.Item("lRecId", 150, "Long", 4, "General Id"))
				tempFieldInfo.Add("nPymtClass", New CalmeRia.SimplyData.Item("nPymtClass", 154, "Short", 2, "Payment Class"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 238, "Long", 4, "Company Id"))
				tempFieldInfo.Add("bAftYEnd", New CalmeRia.SimplyData.Item("bAftYEnd", 246, "Boolean", 2, "The entry is posted after year end"))
			' tGJMsc and tGJMscLY have identical layouts in separate Cases. Changing an offset
			' in one does not change the other.
			Case "tGJMsc"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Journal Entry Number"))
				' bAlocToAll is 2 bytes at 4, so lCompId lands at 6 rather than at a 4-byte
				' boundary. Offsets are byte positions with no alignment padding assumed.
				tempFieldInfo.Add("bAlocToAll", New CalmeRia.SimplyData.Item("bAlocToAll", 4, "Boolean", 2, "Apply Project Allocation to All"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 6, "Long", 4, "Company Id"))
			Case "tGJMscLY"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Journal Entry Number"))
				tempFieldInfo.Add("bAlocToAll", New CalmeRia.SimplyData.Item("bAlocToAll", 4, "Boolean", 2, "Apply Project Allocation to All"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 6, "Long", 4, "Company Id"))
			' Journal detail lines are packed with no gaps. The offsets run 0, 4, 6, 10, 18
			' and 26, and the 75-byte comment ends at 101, where lAcctDptId starts; lCompId at
			' 105 makes the mapped part 109 bytes long.
			Case "tJEntAct"
				tempFieldInfo.Add("lJEntId", New CalmeRia.SimplyData.Item("lJEntId", 0, "Long", 4, "Journal Entry Number"))
				tempFieldInfo.Add("nLineNum", New CalmeRia.SimplyData.Item("nLineNum", 4, "Short", 2, "Detail Line Number"))
				tempFieldInfo.Add("lAcctId", New CalmeRia.SimplyData.Item("lAcctId", 6, "Long", 4, "Account Number"))
				tempFieldInfo.Add("dAmount", New CalmeRia.SimplyData.Item("dAmount", 10, "Real", 8, "Amount"))
				tempFieldInfo.Add("dAmountFor", New CalmeRia.SimplyData.Item("dAmountFor", 18, "Real", 8, "Foreign Amount"))
				tempFieldInfo.Add("szComment", New CalmeRia.SimplyData.Item("szComment", 26, "String", 75, "Line Comment"))
				tempFieldInfo.Add("lAcctDptId", New CalmeRia.SimplyData.Item("lAcctDptId", 101, "Long", 4, "Department Id"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 105, "Long", 4, "Company Id"))
			' Repeats the tJEntAct layout under the last-year table name. Both Cases must be
			' edited together if the detail layout changes.
			Case "tJEntLYA"
				tempFieldInfo.Add("lJEntId", New CalmeRia.SimplyData.Item("lJEntId", 0, "Long", 4, "Journal Entry Number"))
				tempFieldInfo.Add("nLineNum", New CalmeRia.SimplyData.Item("nLineNum", 4, "Short", 2, "Detail Line Number"))
				tempFieldInfo.Add("lAcctId", New CalmeRia.SimplyData.Item("lAcctId", 6, "Long", 4, "Account Number"))
				tempFieldInfo.Add("dAmount", New CalmeRia.SimplyData.Item("dAmount", 10, "Real", 8, "Amount"))
				tempFieldInfo.Add("dAmountFor", New CalmeRia.SimplyData.Item("dAmountFor", 18, "Real", 8, "Foreign Amount"))
				tempFieldInfo.Add("szComment", New CalmeRia.SimplyData.Item("szComment", 26, "String", 75, "Line Comment"))
				tempFieldInfo.Add("lAcctDptId", New CalmeRia.SimplyData.Item("lAcctDptId", 101, "Long", 4, "Department Id"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 105, "Long", 4, "Company Id"))
			' Project allocation line. It carries two Shorts, nLineNumAc at 4 and nLineNumPj
			' at 6, so an allocation is identified by entry id, detail line and allocation
			' line together before the 4-byte project id at 8.
			Case "tJEntPrj"
				tempFieldInfo.Add("lJEntId", New CalmeRia.SimplyData.Item("lJEntId", 0, "Long", 4, "Journal Entry Number"))
				tempFieldInfo.Add("nLineNumAc", New CalmeRia.SimplyData.Item("nLineNumAc", 4, "Short", 2, "Detail Line Number"))
				tempFieldInfo.Add("nLineNumPj", New CalmeRia.SimplyData.Item("nLineNumPj", 6, "Short", 2, "Detail Line Number"))
				tempFieldInfo.Add("lPrjId", New CalmeRia.SimplyData.Item("lPrjId", 8, "Long", 4, "Project ID"))
				tempFieldInfo.Add("dAmount", New CalmeRia.SimplyData.Item("dAmount", 12, "Real", 8, "Amount"))
				tempFieldInfo.Add("dAmountFor", New CalmeRia.SimplyData.Item("dAmountFor", 20, "Real", 8, "Foreign Amount"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 28, "Long", 4, "Company Id"))
			' Same offsets as tJEntPrj for the last-year table, kept as a separate Case.
			Case "tJEntLYP"
				tempFieldInfo.Add("lJEntId", New CalmeRia.SimplyData.Item("lJEntId", 0, "Long", 4, "Journal Entry Number"))
				tempFieldInfo.Add("nLineNumAc", New CalmeRia.SimplyData.Item("nLineNumAc", 4, "Short", 2, "Detail Line Number"))
				tempFieldInfo.Add("nLineNumPj", New CalmeRia.SimplyData.Item("nLineNumPj", 6, "Short", 2, "Detail Line Number"))
				tempFieldInfo.Add("lPrjId", New CalmeRia.SimplyData.Item("lPrjId", 8, "Long", 4, "Project ID"))
				tempFieldInfo.Add("dAmount", New CalmeRia.SimplyData.Item("dAmount", 12, "Real", 8, "Amount"))
				tempFieldInfo.Add("dAmountFor", New CalmeRia.SimplyData.Item("dAmountFor", 20, "Real", 8, "Foreign Amount"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 28, "Long", 4, "Company Id"))
			' Tax detail for a journal entry, packed from 0 to 56. The ids run through 22,
			' nType is a Short at 22, the three 8-byte amounts sit at 24, 32 and 40, and the
			' department and company ids follow at 48 and 52.
			Case "tJEntTax"
				tempFieldInfo.Add("lJEntId", New CalmeRia.SimplyData.Item("lJEntId", 0, "Long", 4, "Journal Entry Number"))
				tempFieldInfo.Add("nLineNum", New CalmeRia.SimplyData.Item("nLineNum", 4, "Short", 2, "Tax Detail Line Number"))
				tempFieldInfo.Add("lAcctId", New CalmeRia.SimplyData.Item("lAcctId", 6, "Long", 4, "Account Number"))
				tempFieldInfo.Add("lTaxAuth", New CalmeRia.SimplyData.Item("lTaxAuth", 10, "Long", 4, "Tax Authority ID"))
				tempFieldInfo.Add("lTaxCode", New CalmeRia.SimplyData.Item("lTaxCode", 14, "Long", 4, "Tax Code ID"))
				tempFieldInfo.Add("lTaxRev", New CalmeRia.SimplyData.Item("lTaxRev", 18, "Long", 4, "Tax Code Revision Number"))
				tempFieldInfo.Add("nType", New CalmeRia.SimplyData.Item("nType", 22, "Short", 2, "Transaction Type"))
				tempFieldInfo.Add("dTax", New CalmeRia.SimplyData.Item("dTax", 24, "Real", 8, "Tax Amount"))
				tempFieldInfo.Add("dOthTax", New CalmeRia.SimplyData.Item("dOthTax", 32, "Real", 8, "Other taxes paid"))
				tempFieldInfo.Add("dTaxable", New CalmeRia.SimplyData.Item("dTaxable", 40, "Real", 8, "Amount subject to Tax"))
				tempFieldInfo.Add("lAcctDptId", New CalmeRia.SimplyData.Item("lAcctDptId", 48, "Long", 4, "Department Id"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 52, "Long", 4, "Company Id"))
			' Last-year counterpart of tJEntTax with identical offsets.
			Case "tJEntLYT"
				tempFieldInfo.Add("lJEntId", New CalmeRia.SimplyData.Item("lJEntId", 0, "Long", 4, "Journal Entry Number"))
				tempFieldInfo.Add("nLineNum", New CalmeRia.SimplyData.Item("nLineNum", 4, "Short", 2, "Tax Detail Line Number"))
				tempFieldInfo.Add("lAcctId", New CalmeRia.SimplyData.Item("lAcctId", 6, "Long", 4, "Account Number"))
				tempFieldInfo.Add("lTaxAuth", New CalmeRia.SimplyData.Item("lTaxAuth", 10, "Long", 4, "Tax Authority ID"))
				tempFieldInfo.Add("lTaxCode", New CalmeRia.SimplyData.Item("lTaxCode", 14, "Long", 4, "Tax Code ID"))
				tempFieldInfo.Add("lTaxRev", New CalmeRia.SimplyData.Item("lTaxRev", 18, "Long", 4, "Tax Code Revision Number"))
				tempFieldInfo.Add("nType", New CalmeRia.SimplyData.Item("nType", 22, "Short", 2, "Transaction Type"))
				tempFieldInfo.Add("dTax", New CalmeRia.SimplyData.Item("dTax", 24, "Real", 8, "Tax Amount"))
				tempFieldInfo.Add("dOthTax", New CalmeRia.SimplyData.Item("dOthTax", 32, "Real", 8, "Other taxes paid"))
				tempFieldInfo.Add("dTaxable", New CalmeRia.SimplyData.Item("dTaxable", 40, "Real", 8, "Amount subject to Tax"))
				tempFieldInfo.Add("lAcctDptId", New CalmeRia.SimplyData.Item("lAcctDptId", 48, "Long", 4, "Department Id"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 52, "Long", 4, "Company Id"))
			' Vendor record. sName is 52 bytes from 4 to 56, and sCntcName starts at 86, so
			' bytes 56 through 85 are unmapped.
			Case "tVendor"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Vendor Id"))
				tempFieldInfo.Add("sName", New CalmeRia.SimplyData.Item("sName", 4, "String", 52, "Vendor Name"))
				tempFieldInfo.Add("sCntcName", New CalmeRia.SimplyData.Item("sCntcName", 86, "String", 30, "Contact Name"))
				' The address block is contiguous. Street1 at 116 plus 50 gives Street2 at
				' 166, plus 50 gives City at 216, plus 35 gives ProvState at 251, plus 20
				' gives Country at 271, plus 30 gives PostalZip at 301, and plus 9 gives
				' Phone1 at 310. The phone and fax fields are 25 bytes each, ending at 385.
				tempFieldInfo.Add("sStreet1", New CalmeRia.SimplyData.Item("sStreet1", 116, "String", 50, "Street Address1"))
				tempFieldInfo.Add("sStreet2", New CalmeRia.SimplyData.Item("sStreet2", 166, "String", 50, "Street Address2"))
				tempFieldInfo.Add("sCity", New CalmeRia.SimplyData.Item("sCity", 216, "String", 35, "City"))
				tempFieldInfo.Add("sProvState", New CalmeRia.SimplyData.Item("sProvState", 251, "String", 20, "Province/State"))
				tempFieldInfo.Add("sCountry", New CalmeRia.SimplyData.Item("sCountry", 271, "String", 30, "Country"))
				tempFieldInfo.Add("sPostalZip", New CalmeRia.SimplyData.Item("sPostalZip", 301, "String", 9, "Postal/Zip Code"))
				tempFieldInfo.Add("sPhone1", New CalmeRia.SimplyData.Item("sPhone1", 310, "String", 25, "Phone Number1"))
				tempFieldInfo.Add("sPhone2", New CalmeRia.SimplyData.Item("sPhone2", 335, "String", 25, "Phone Number2"))
				tempFieldInfo.Add("sFax", New CalmeRia.SimplyData.Item("sFax", 360, "String", 25, "Fax Number"))
				tempFieldInfo.Add("dLastYrAmt", New CalmeRia.SimplyData.Item("dLastYrAmt", 413, "Real", 8, "Last year's total amount of sales"))
				' The payment terms run from 453: the 8-byte discount percentage, then two
				' Shorts for the discount days at 461 and the net days at 463. The flag at 469
				' follows after a 4-byte unmapped span.
				tempFieldInfo.Add("fDiscPay", New CalmeRia.SimplyData.Item("fDiscPay", 453, "Real", 8, "Discount Percentage"))
				tempFieldInfo.Add("nDiscDay", New CalmeRia.SimplyData.Item("nDiscDay", 461, "Short", 2, "Discount Days"))
				tempFieldInfo.Add("nNetDay", New CalmeRia.SimplyData.Item("nNetDay", 463, "Short", 2, "Net Days"))
				tempFieldInfo.Add("bDiscBfrTx", New CalmeRia.SimplyData.Item("bDiscBfrTx", 469, "Boolean", 2, "Discount calculated before tax"))
				' Lookups go by the Hashtable key given first. The name passed inside the Item
				' is a separate value and is not used for lookup here.
				tempFieldInfo.Add("dAmtYtdHm", New CalmeRia.SimplyData.Item("dAmtYtd", 475, "Real", 8, "Year to Date Purchase Amount in Home Currency"))
				tempFieldInfo.Add("dAmtLYHm", New CalmeRia.SimplyData.Item("dAmtLYHm", 483, "Real", 8, "Last year's total amount of purchases in home currency"))
				tempFieldInfo.Add("bUsed", New CalmeRia.SimplyData.Item("bUsed", 523, "Boolean", 2, "Vendor used"))
				' The currency id at 525 comes after the bUsed flag at 523. The email and web
				' site strings are 50 bytes each, back to back from 539 to 639.
				tempFieldInfo.Add("lCurrncyId", New CalmeRia.SimplyData.Item("lCurrncyId", 525, "Long", 4, "Currency Id"))
				tempFieldInfo.Add("sEmail", New CalmeRia.SimplyData.Item("sEmail", 539, "String", 50, "Email Address"))
				tempFieldInfo.Add("sWebSite", New CalmeRia.SimplyData.Item("sWebSite", 589, "String", 50, "Web Site"))
				tempFieldInfo.Add("lTaxCode", New CalmeRia.SimplyData.Item("lTaxCode", 643, "Long", 4, "Default Tax Code"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 659, "Long", 4, "Company Id"))
			' Next-id table. It maps only the table id at 0 and the next id to assign at 34.
			Case "tNxtPIds"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Table Id"))
				tempFieldInfo.Add("lNextId", New CalmeRia.SimplyData.Item("lNextId", 34, "Long", 4, "Next Id"))
			' Only the leading record id is mapped for this table, and the same holds for the
			' UDF and info tables further down. Readers of these tables can rely on no other
			' field.
			Case "tTBStat"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Table Id"))
			Case "tVenUDF"
				tempFieldInfo.Add("lVenId", New CalmeRia.SimplyData.Item("lVenId", 0, "Long", 4, "Table Id"))
			' Per-vendor tax record. The vendor id and tax authority id are adjacent Longs,
			' followed by a 2-byte exemption flag at 8, so the mapped part is 10 bytes.
			Case "tVenTxDt"
				tempFieldInfo.Add("lVenId", New CalmeRia.SimplyData.Item("lVenId", 0, "Long", 4, "Location Id"))
				tempFieldInfo.Add("lTaxAuth", New CalmeRia.SimplyData.Item("lTaxAuth", 4, "Long", 4, "Tax Authority Id"))
				tempFieldInfo.Add("bExempt", New CalmeRia.SimplyData.Item("bExempt", 8, "Boolean", 2, "Tax Exempt"))
			Case "tActUDF"
				tempFieldInfo.Add("lActId", New CalmeRia.SimplyData.Item("lActId", 0, "Long", 4, "Table Id"))
			' Inventory item record. sPartCode is 52 bytes from 4 to 56, and sName is 75 bytes
			' from 56 to 131. The four 4-byte ledger account ids then run contiguously from
			' 161 to 177.
			Case "tInvent"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Location Id"))
				tempFieldInfo.Add("sPartCode", New CalmeRia.SimplyData.Item("sPartCode", 4, "String", 52, "Code"))
				tempFieldInfo.Add("sName", New CalmeRia.SimplyData.Item("sName", 56, "String", 75, "Decription"))
				tempFieldInfo.Add("lAcNAsset", New CalmeRia.SimplyData.Item("lAcNAsset", 161, "Long", 4, "Asset Account Id"))
				tempFieldInfo.Add("lAcNExp", New CalmeRia.SimplyData.Item("lAcNExp", 165, "Long", 4, "Expense Account Id"))
				tempFieldInfo.Add("lAcNRev", New CalmeRia.SimplyData.Item("lAcNRev", 169, "Long", 4, "Revenue Account Id"))
				tempFieldInfo.Add("lAcNVar", New CalmeRia.SimplyData.Item("lAcNVar", 173, "Long", 4, "Variance Account Id"))
				' The five stocking flags are 2-byte Booleans at consecutive offsets 177, 179,
				' 181, 183 and 185. All five carry the same display label, so only the key
				' tells them apart.
				tempFieldInfo.Add("bService", New CalmeRia.SimplyData.Item("bService", 177, "Boolean", 2, "Inactive"))
				tempFieldInfo.Add("bSellAsStk", New CalmeRia.SimplyData.Item("bSellAsStk", 179, "Boolean", 2, "Inactive"))
				tempFieldInfo.Add("bBuyAsStk", New CalmeRia.SimplyData.Item("bBuyAsStk", 181, "Boolean", 2, "Inactive"))
				tempFieldInfo.Add("bSellToStk", New CalmeRia.SimplyData.Item("bSellToStk", 183, "Boolean", 2, "Inactive"))
				tempFieldInfo.Add("bBuyToStk", New CalmeRia.SimplyData.Item("bBuyToStk", 185, "Boolean", 2, "Inactive"))
				' sStockUnit is 15 bytes from 217, ending at exactly 232, where the two 8-byte
				' relationship values begin. bInactive follows them at 248.
				tempFieldInfo.Add("sStockUnit", New CalmeRia.SimplyData.Item("sStockUnit", 217, "String", 15, "Decription"))
				tempFieldInfo.Add("dSellRel", New CalmeRia.SimplyData.Item("dSellRel", 232, "Real", 8, "Order Point"))
				tempFieldInfo.Add("dBuyRel", New CalmeRia.SimplyData.Item("dBuyRel", 240, "Real", 8, "Order Point"))
				tempFieldInfo.Add("bInactive", New CalmeRia.SimplyData.Item("bInactive", 248, "Boolean", 2, "Inactive"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 326, "Long", 4, "Company Id"))
				tempFieldInfo.Add("lInvCatId", New CalmeRia.SimplyData.Item("lInvCatId", 334, "Long", 4, "Category Id"))
				' sNameF is the last mapped field, at 338 for 75 bytes, so a record must be at
				' least 413 bytes long for every mapped field to be read.
				tempFieldInfo.Add("sNameF", New CalmeRia.SimplyData.Item("sNameF", 338, "String", 75, "Decription"))
			' Inventory location record. The 35-byte code runs from 34 to 69, and the 255-byte
			' description fills 69 through 323, ending exactly where bActive begins at 324.
			Case "tInvLoc"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Location Id"))
				tempFieldInfo.Add("sGrpCode", New CalmeRia.SimplyData.Item("sGrpCode", 34, "String", 35, "Code"))
				tempFieldInfo.Add("sGrpDesc", New CalmeRia.SimplyData.Item("sGrpDesc", 69, "String", 255, "Decription"))
				tempFieldInfo.Add("bActive", New CalmeRia.SimplyData.Item("bActive", 324, "Boolean", 2, "Active"))
			' Per-location stock record, keyed by item id and location id. From 38 the seven
			' 8-byte reals are packed with no gaps, running 38, 46, 54, 62, 70, 78 and 86 and
			' ending at 94.
			Case "tInvByLn"
				tempFieldInfo.Add("lInventId", New CalmeRia.SimplyData.Item("lInventId", 0, "Long", 4, "Item Id"))
				tempFieldInfo.Add("lInvLocId", New CalmeRia.SimplyData.Item("lInvLocId", 4, "Long", 4, "Location Id"))
				tempFieldInfo.Add("dInStock", New CalmeRia.SimplyData.Item("dInStock", 38, "Real", 8, "Quantity On Hand"))
				tempFieldInfo.Add("dCostStk", New CalmeRia.SimplyData.Item("dCostStk", 46, "Real", 8, "Cost of Quantity On Hand"))
				tempFieldInfo.Add("dOrderPt", New CalmeRia.SimplyData.Item("dOrderPt", 54, "Real", 8, "Order Point"))
				tempFieldInfo.Add("dLastCost", New CalmeRia.SimplyData.Item("dLastCost", 62, "Real", 8, "Last Selling Price"))
				tempFieldInfo.Add("dQtyOnOrd", New CalmeRia.SimplyData.Item("dQtyOnOrd", 70, "Real", 8, "Qty on Order"))
				tempFieldInfo.Add("dLastPPrce", New CalmeRia.SimplyData.Item("dLastPPrce", 78, "Real", 8, "Last Purchase Price"))
				tempFieldInfo.Add("dQOnSalOrd", New CalmeRia.SimplyData.Item("dQOnSalOrd", 86, "Real", 8, "Qty on Sales Order"))
			' Bill of materials line. The parent item and line number occupy 0 to 5, and the
			' component item id and its quantity are at 36 and 40.
			Case "tInvBOM"
				tempFieldInfo.Add("lInventId", New CalmeRia.SimplyData.Item("lInventId", 0, "Long", 4, "Item Id"))
				tempFieldInfo.Add("nLineNum", New CalmeRia.SimplyData.Item("nLineNum", 4, "Short", 2, "Line Number"))
				tempFieldInfo.Add("lBldInvId", New CalmeRia.SimplyData.Item("lBldInvId", 36, "Long", 4, "Item Id"))
				tempFieldInfo.Add("dQuantity", New CalmeRia.SimplyData.Item("dQuantity", 40, "Real", 8, "Qty on Order"))
			Case "tInvUDF"
				tempFieldInfo.Add("lInventId", New CalmeRia.SimplyData.Item("lInventId", 0, "Long", 4, "Table Id"))
			Case "tInvInfo"
				tempFieldInfo.Add("lInventId", New CalmeRia.SimplyData.Item("lInventId", 0, "Long", 4, "Table Id"))
			' Extended item record. Besides the item id, only the location id at 127 is
			' mapped.
			Case "tInvExt"
				tempFieldInfo.Add("lInventId", New CalmeRia.SimplyData.Item("lInventId", 0, "Long", 4, "Table Id"))
				tempFieldInfo.Add("lInvLocId", New CalmeRia.SimplyData.Item("lInvLocId", 127, "Long", 4, "Location Id"))

			' Same shape as tVenTxDt: an id, a tax authority id and a 2-byte exemption flag at
			' 0, 4 and 8.
			Case "tInvTxDt"
				tempFieldInfo.Add("lInvId", New CalmeRia.SimplyData.Item("lInvId", 0, "Long", 4, "Location Id"))
				tempFieldInfo.Add("lTaxAuth", New CalmeRia.SimplyData.Item("lTaxAuth", 4, "Long", 4, "Tax Authority Id"))
				tempFieldInfo.Add("bExempt", New CalmeRia.SimplyData.Item("bExempt", 8, "Boolean", 2, "Tax Exempt"))
			' Item price record, keyed by three 4-byte ids at 0, 4 and 8 (item, currency and
			' price list). The 2-byte flag at 12 precedes the 8-byte price at 14.
			Case "tInvPrc"
				tempFieldInfo.Add("lInventId", New CalmeRia.SimplyData.Item("lInventId", 0, "Long", 4, "Table Id"))
				tempFieldInfo.Add("lCurrncyId", New CalmeRia.SimplyData.Item("lCurrncyId", 4, "Long", 4, "Table Id"))
				tempFieldInfo.Add("lPrcListId", New CalmeRia.SimplyData.Item("lPrcListId", 8, "Long", 4, "Table Id"))
				tempFieldInfo.Add("bSpecified", New CalmeRia.SimplyData.Item("bSpecified", 12, "Boolean", 2, "Tax Exempt"))
				tempFieldInfo.Add("dPrice", New CalmeRia.SimplyData.Item("dPrice", 14, "Real", 8, "Last Purchase Price"))
			' Sales order header. The mapped fields are sparse across a record reaching at
			' least 1248 bytes, ending with the location id at 1244. The two 5-byte dates are
			' adjacent at 935 and 940.
			Case "tSalOrdr"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Order Id"))
				tempFieldInfo.Add("sSONum", New CalmeRia.SimplyData.Item("sSONum", 8, "String", 20, "Order Number"))
				tempFieldInfo.Add("sName", New CalmeRia.SimplyData.Item("sName", 58, "String", 52, "Customer Name"))
				tempFieldInfo.Add("dtShipDate", New CalmeRia.SimplyData.Item("dtShipDate", 935, "Date", 5, "Ship Date"))
				tempFieldInfo.Add("dtSODate", New CalmeRia.SimplyData.Item("dtSODate", 940, "Date", 5, "Order Date"))
				tempFieldInfo.Add("sComment", New CalmeRia.SimplyData.Item("sComment", 993, "String", 100, "Invoice Comment"))
				tempFieldInfo.Add("bQuote", New CalmeRia.SimplyData.Item("bQuote", 1113, "Boolean", 2, "Is Quote"))
				tempFieldInfo.Add("bCleared", New CalmeRia.SimplyData.Item("bCleared", 1238, "Boolean", 2, "Cleared"))
				tempFieldInfo.Add("lInvLocId", New CalmeRia.SimplyData.Item("lInvLocId", 1244, "Long", 4, "Inventory Location Id"))
			' Sales order line. sPartCode is 52 bytes from 10 to 62, where the three 8-byte
			' quantities run contiguously to 86. sDesc is 255 bytes from 103 to 358.
			Case "tSOLine"
				tempFieldInfo.Add("lSOId", New CalmeRia.SimplyData.Item("lSOId", 0, "Long", 4, "Order Id"))
				tempFieldInfo.Add("nLineNum", New CalmeRia.SimplyData.Item("nLineNum", 4, "Short", 2, "Line Number"))
				tempFieldInfo.Add("lInventId", New CalmeRia.SimplyData.Item("lInventId", 6, "Long", 4, "Item Id"))
				tempFieldInfo.Add("sPartCode", New CalmeRia.SimplyData.Item("sPartCode", 10, "String", 52, "Code"))
				tempFieldInfo.Add("dQuantity", New CalmeRia.SimplyData.Item("dQuantity", 62, "Real", 8, "Qty Received"))
				tempFieldInfo.Add("dOrdered", New CalmeRia.SimplyData.Item("dOrdered", 70, "Real", 8, "Qty Ordered"))
				tempFieldInfo.Add("dRemaining", New CalmeRia.SimplyData.Item("dRemaining", 78, "Real", 8, "Qty On Back Order"))
				tempFieldInfo.Add("sDesc", New CalmeRia.SimplyData.Item("sDesc", 103, "String", 255, "Description"))
				tempFieldInfo.Add("bInvItem", New CalmeRia.SimplyData.Item("bInvItem", 388, "Boolean", 2, "Inventory (True) Service (false)"))
			' Tax authority record. This is the only layout here whose offsets are computed,
			' because the width of sName depends on the data file version.
			Case "tTaxAuth"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Tax Authority Id"))

				' posDiff carries the extra name width into every later field, so offsets
				' after sName are written as the older position plus posDiff.
				Dim posDiff As Integer = 0
				' For iFileVer of 26101 or above, sName is 40 bytes instead of 20, and
				' everything after it moves by the 20-byte difference. Old layout: sName 34 to
				' 53, sTaxId at 54. New layout: sName 34 to 73, sTaxId at 74, and lDpPurTax
				' moves from 104 to 124.
				If iFileVer >= 26101 Then
					posDiff = 20
					tempFieldInfo.Add("sName", New CalmeRia.SimplyData.Item("sName", 34, "String", 40, "Tax Authority Name"))
				Else
					tempFieldInfo.Add("sName", New CalmeRia.SimplyData.Item("sName", 34, "String", 20, "Tax Authority Name"))
				End If
				tempFieldInfo.Add("sTaxId", New CalmeRia.SimplyData.Item("sTaxId", 54 + posDiff, "String", 20, "Tax Number"))
				' The Boolean flags at 78 and 80 (or 98 and 100) follow sTaxId after a 4-byte
				' gap. That gap keeps its size because it shifts by posDiff like every other
				' field.
				tempFieldInfo.Add("bTaxable", New CalmeRia.SimplyData.Item("bTaxable", 78 + posDiff, "Boolean", 2, "Taxable"))
				tempFieldInfo.Add("bPTxExmpt", New CalmeRia.SimplyData.Item("bPTxExmpt", 80 + posDiff, "Boolean", 2, "Taxable"))
				tempFieldInfo.Add("lAcPurTax", New CalmeRia.SimplyData.Item("lAcPurTax", 84 + posDiff, "Long", 4, "Taxes Paid Account"))
				tempFieldInfo.Add("lFirstRev", New CalmeRia.SimplyData.Item("lFirstRev", 92 + posDiff, "Long", 4, "Tax Authority Rev"))
				tempFieldInfo.Add("lLastRev", New CalmeRia.SimplyData.Item("lLastRev", 96 + posDiff, "Long", 4, "Tax Authority Rev"))
				tempFieldInfo.Add("lDpPurTax", New CalmeRia.SimplyData.Item("lDpPurTax", 104 + posDiff, "Long", 4, "Taxes Paid Account Department"))

			' Inventory tracking record header. After the 4-byte id, the vendor or customer id
			' and the journal id are at 34 and 38, and the journal type Short at 44 is
			' followed by two 5-byte dates at 46 and 51.
			Case "tITRec"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Inventory Tracking Record Id"))
				tempFieldInfo.Add("lVenCusId", New CalmeRia.SimplyData.Item("lVenCusId", 34, "Long", 4, "Vendor/Customer Id"))
				tempFieldInfo.Add("lJourId", New CalmeRia.SimplyData.Item("lJourId", 38, "Long", 4, "Journal Entry Id"))
				tempFieldInfo.Add("nJournal", New CalmeRia.SimplyData.Item("nJournal", 44, "Short", 2, "Parent Journal Type"))
				tempFieldInfo.Add("dtJournal", New CalmeRia.SimplyData.Item("dtJournal", 46, "Date", 5, "Journal Entry Date"))
				tempFieldInfo.Add("dtUsing", New CalmeRia.SimplyData.Item("dtUsing", 51, "Date", 5, "Session Date"))
				' The two 20-byte source codes and the reference string are back to back from
				' 156 to 216.
				tempFieldInfo.Add("sSource1", New CalmeRia.SimplyData.Item("sSource1", 156, "String", 20, "Source Code"))
				tempFieldInfo.Add("sSource2", New CalmeRia.SimplyData.Item("sSource2", 176, "String", 20, "Source Code"))
				tempFieldInfo.Add("sRef", New CalmeRia.SimplyData.Item("sRef", 196, "String", 20, "Reference Number"))
				' The invoice amount and its terms are packed from 224: the 8-byte amount, the
				' 8-byte percentage at 232, two Shorts at 240 and 242, and the 8-byte discount
				' amount at 244, ending at 252.
				tempFieldInfo.Add("dInvAmt", New CalmeRia.SimplyData.Item("dInvAmt", 224, "Real", 8, "Total amount, including taxes on invoice"))
				tempFieldInfo.Add("fDiscPer", New CalmeRia.SimplyData.Item("fDiscPer", 232, "Real", 8, "Discount Percentage"))
				tempFieldInfo.Add("nDiscDay", New CalmeRia.SimplyData.Item("nDiscDay", 240, "Short", 2, "Discount Days"))
				tempFieldInfo.Add("nNetDay", New CalmeRia.SimplyData.Item("nNetDay", 242, "Short", 2, "Net Days"))
				tempFieldInfo.Add("dDiscAmt", New CalmeRia.SimplyData.Item("dDiscAmt", 244, "Real", 8, "Discount Amount"))
				' The key is bReversal while the Item is constructed with the name bReversed.
				' Code fetching this field must use the key.
				tempFieldInfo.Add("bReversal", New CalmeRia.SimplyData.Item("bReversed", 260, "Boolean", 2, "Reversal"))
				tempFieldInfo.Add("bFromPO", New CalmeRia.SimplyData.Item("bFromPO", 262, "Boolean", 2, "From PO"))
				tempFieldInfo.Add("bDiscBfTax", New CalmeRia.SimplyData.Item("bDiscBfTax", 268, "Boolean", 2, "Discount calculated before tax"))
				' bUseMCurr at 272 precedes the currency id at 278 and the exchange rate at
				' 282. The rate is only meaningful together with the currency id stored beside
				' it.
				tempFieldInfo.Add("bUseMCurr", New CalmeRia.SimplyData.Item("bUseMCurr", 272, "Boolean", 2, "Multi-currency Information is Stored"))
				tempFieldInfo.Add("lCurIdUsed", New CalmeRia.SimplyData.Item("lCurIdUsed", 278, "Long", 4, "Currency ID used"))
				tempFieldInfo.Add("dExchRate", New CalmeRia.SimplyData.Item("dExchRate", 282, "Real", 8, "Exchange Rate"))
			' Inventory tracking line. The 52-byte sSource runs from 6 to 58, then item id,
			' account id and the 8-byte quantity are contiguous to 74. dAmt and dCost start at
			' 82.
			Case "tITRLine"
				tempFieldInfo.Add("lITRecId", New CalmeRia.SimplyData.Item("lITRecId", 0, "Long", 4, "Inventory Tracking Record Id"))
				tempFieldInfo.Add("nLineNum", New CalmeRia.SimplyData.Item("nLineNum", 4, "Short", 2, "Line Number"))
				tempFieldInfo.Add("sSource", New CalmeRia.SimplyData.Item("sSource", 6, "String", 52, "Source Code"))
				tempFieldInfo.Add("lInventId", New CalmeRia.SimplyData.Item("lInventId", 58, "Long", 4, "Inventory and Service Item Id"))
				tempFieldInfo.Add("lAcctId", New CalmeRia.SimplyData.Item("lAcctId", 62, "Long", 4, "Account Id"))
				tempFieldInfo.Add("dQty", New CalmeRia.SimplyData.Item("dQty", 66, "Real", 8, "Qty received"))
				tempFieldInfo.Add("dAmt", New CalmeRia.SimplyData.Item("dAmt", 82, "Real", 8, "Amount"))
				tempFieldInfo.Add("dCost", New CalmeRia.SimplyData.Item("dCost", 90, "Real", 8, "Cost"))
				tempFieldInfo.Add("bReversal", New CalmeRia.SimplyData.Item("bReversal", 110, "Boolean", 2, "Reversal"))
				tempFieldInfo.Add("lInvLocId", New CalmeRia.SimplyData.Item("lInvLocId", 118, "Long", 4, "Inventory Location"))
			' Lookup record for an inventory tracking entry. sName is 52 bytes from 4 to 56,
			' then five 75-byte address lines follow at 56, 131, 206, 281 and 356, each
			' starting 75 past the previous one and ending at 431.
			Case "tITLU"
				tempFieldInfo.Add("lITRecId", New CalmeRia.SimplyData.Item("lITRecId", 0, "Long", 4, "Inventory Tracking Record Id"))
				tempFieldInfo.Add("sName", New CalmeRia.SimplyData.Item("sName", 4, "String", 52, "Customer Name"))
				tempFieldInfo.Add("sAddress1", New CalmeRia.SimplyData.Item("sAddress1", 56, "String", 75, "Customer Name"))
				tempFieldInfo.Add("sAddress2", New CalmeRia.SimplyData.Item("sAddress2", 131, "String", 75, "Customer Name"))
				tempFieldInfo.Add("sAddress3", New CalmeRia.SimplyData.Item("sAddress3", 206, "String", 75, "Customer Name"))
				tempFieldInfo.Add("sAddress4", New CalmeRia.SimplyData.Item("sAddress4", 281, "String", 75, "Customer Name"))
				tempFieldInfo.Add("sAddress5", New CalmeRia.SimplyData.Item("sAddress5", 356, "String", 75, "Customer Name"))
				' The total, the PO number and the allocation fields are scattered far beyond
				' the address block, up to lProjId at 1011.
				tempFieldInfo.Add("dTotal", New CalmeRia.SimplyData.Item("dTotal", 881, "Real", 8, "Total"))
				tempFieldInfo.Add("sPONum", New CalmeRia.SimplyData.Item("sPONum", 901, "String", 20, "PO Number"))
				tempFieldInfo.Add("bDistByAmt", New CalmeRia.SimplyData.Item("bDistByAmt", 980, "Boolean", 2, "Distribute by Amount"))
				tempFieldInfo.Add("bAlocToAll", New CalmeRia.SimplyData.Item("bAlocToAll", 994, "Boolean", 2, "Apply Project Allocation to All"))
				tempFieldInfo.Add("lProjId", New CalmeRia.SimplyData.Item("lProjId", 1011, "Long", 4, "Project ID"))
			' Tracking line detail. The 255-byte sDesc runs from 75 to 330, where the 8-byte
			' amounts and quantities run contiguously through 362. The tax code, revision and
			' tax amount begin at 380.
			Case "tITLULi"
				tempFieldInfo.Add("lITRecId", New CalmeRia.SimplyData.Item("lITRecId", 0, "Long", 4, "Inventory Tracking Record Id"))
				tempFieldInfo.Add("nLineNum", New CalmeRia.SimplyData.Item("nLineNum", 4, "Short", 2, "Line Number"))
				tempFieldInfo.Add("sItem", New CalmeRia.SimplyData.Item("sItem", 6, "String", 52, "Item Number"))
				tempFieldInfo.Add("nUnitType", New CalmeRia.SimplyData.Item("nUnitType", 73, "Short", 2, "Unit Type"))
				tempFieldInfo.Add("sDesc", New CalmeRia.SimplyData.Item("sDesc", 75, "String", 255, "Description"))
				tempFieldInfo.Add("dAmtInclTx", New CalmeRia.SimplyData.Item("dAmtInclTx", 330, "Real", 8, "Amount"))
				tempFieldInfo.Add("dOrdered", New CalmeRia.SimplyData.Item("dOrdered", 338, "Real", 8, "Qty Ordered"))
				tempFieldInfo.Add("dRemaining", New CalmeRia.SimplyData.Item("dRemaining", 346, "Real", 8, "Qty On Back Order"))
				tempFieldInfo.Add("dPrice", New CalmeRia.SimplyData.Item("dPrice", 354, "Real", 8, "Price"))
				tempFieldInfo.Add("lTaxCode", New CalmeRia.SimplyData.Item("lTaxCode", 380, "Long", 4, "Tax Code"))
				tempFieldInfo.Add("lTaxRev", New CalmeRia.SimplyData.Item("lTaxRev", 384, "Long", 4, "Tax Revision"))
				tempFieldInfo.Add("dTaxAmt", New CalmeRia.SimplyData.Item("dTaxAmt", 388, "Real", 8, "Tax Amount"))
			' Project allocation for a tracking line, indexed like tJEntPrj by the owning
			' record id, an account line number and an allocation line number.
			Case "tITLULiP"
				tempFieldInfo.Add("lITRecId", New CalmeRia.SimplyData.Item("lITRecId", 0, "Long", 4, "Inventory Tracking Record Id"))
				tempFieldInfo.Add("nLineNumAc", New CalmeRia.SimplyData.Item("nLineNumAc", 4, "Short", 2, "Line Number"))
				tempFieldInfo.Add("nLineNumPj", New CalmeRia.SimplyData.Item("nLineNumPj", 6, "Short", 2, "Allocation Line Number"))
				tempFieldInfo.Add("lProjId", New CalmeRia.SimplyData.Item("lProjId", 8, "Long", 4, "Project ID"))
				tempFieldInfo.Add("dAmount", New CalmeRia.SimplyData.Item("dAmount", 12, "Real", 8, "Amount"))
			' Tax detail record, packed with no gaps from 0 to 186. The 75-byte comment ends
			' at 83, the 20-byte source runs from 89 to 109, and the seven 8-byte amounts run
			' from 114 to 162.
			Case "tTaxDtl"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Tax detail ID"))
				tempFieldInfo.Add("lTaxAuth", New CalmeRia.SimplyData.Item("lTaxAuth", 4, "Long", 4, "Tax ID"))
				tempFieldInfo.Add("sComment", New CalmeRia.SimplyData.Item("sComment", 8, "String", 75, "Journal entry comment"))
				tempFieldInfo.Add("lRecId", New CalmeRia.SimplyData.Item("lRecId", 83, "Long", 4, "ID of vendor or customer"))
				tempFieldInfo.Add("nModule", New CalmeRia.SimplyData.Item("nModule", 87, "Short", 2, "Module where this tax record was created"))
				tempFieldInfo.Add("sSource", New CalmeRia.SimplyData.Item("sSource", 89, "String", 20, "Journal entry source code"))
				tempFieldInfo.Add("dtDate", New CalmeRia.SimplyData.Item("dtDate", 109, "Date", 5, "Date of purchase or sale"))
				tempFieldInfo.Add("dTotal", New CalmeRia.SimplyData.Item("dTotal", 114, "Real", 8, "Total of invoice including taxes"))
				tempFieldInfo.Add("dTaxable", New CalmeRia.SimplyData.Item("dTaxable", 122, "Real", 8, "Total taxable amount"))
				tempFieldInfo.Add("dTax", New CalmeRia.SimplyData.Item("dTax", 130, "Real", 8, "Amount of tax paid or charged"))
				tempFieldInfo.Add("dNonRef", New CalmeRia.SimplyData.Item("dNonRef", 138, "Real", 8, "Total non-refundable tax"))
				tempFieldInfo.Add("dTotTax", New CalmeRia.SimplyData.Item("dTotTax", 146, "Real", 8, "Total of all taxes paid or charged"))
				tempFieldInfo.Add("dRate", New CalmeRia.SimplyData.Item("dRate", 154, "Real", 8, "Tax rate"))
				tempFieldInfo.Add("lJourId", New CalmeRia.SimplyData.Item("lJourId", 162, "Long", 4, "Journal entry number"))
				' lVersion is read as a plain 4-byte Long, like the other ids. Its value is
				' not tied to iFileVer anywhere in this method.
				tempFieldInfo.Add("lVersion", New CalmeRia.SimplyData.Item("lVersion", 166, "Long", 4, "Version this tax record was created"))
				tempFieldInfo.Add("nReport", New CalmeRia.SimplyData.Item("nReport", 170, "Short", 2, "Reporting level of tax detail"))
				tempFieldInfo.Add("nStatus", New CalmeRia.SimplyData.Item("nStatus", 172, "Short", 2, "Tax Status"))
				tempFieldInfo.Add("lTaxCode", New CalmeRia.SimplyData.Item("lTaxCode", 174, "Long", 4, "Tax code ID"))
				tempFieldInfo.Add("lTaxRev", New CalmeRia.SimplyData.Item("lTaxRev", 178, "Long", 4, "Tax revision"))
				tempFieldInfo.Add("lTarifCd", New CalmeRia.SimplyData.Item("lTarifCd", 182, "Long", 4, "Not currently used"))
			' Vendor transaction. Fields are packed from 0 to 55: the 5-byte date at 8 ends at
			' 13, the 20-byte source ends at 33, and the Short and two reals reach 51. The two
			' Short day counts end at 55.
			Case "tVenTr"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Transaction Id"))
				tempFieldInfo.Add("lVenId", New CalmeRia.SimplyData.Item("lVenId", 4, "Long", 4, "Vendor Id"))
				tempFieldInfo.Add("dtDate", New CalmeRia.SimplyData.Item("dtDate", 8, "Date", 5, "Transaction Date"))
				tempFieldInfo.Add("sSource", New CalmeRia.SimplyData.Item("sSource", 13, "String", 20, "Code"))
				tempFieldInfo.Add("nTranType", New CalmeRia.SimplyData.Item("nTranType", 33, "Short", 2, "Transaction Type"))
				tempFieldInfo.Add("dPreTaxAmt", New CalmeRia.SimplyData.Item("dPreTaxAmt", 35, "Real", 8, "Amount"))
				tempFieldInfo.Add("dDiscPer", New CalmeRia.SimplyData.Item("dDiscPer", 43, "Real", 8, "Discount Percentage"))
				tempFieldInfo.Add("nDiscDay", New CalmeRia.SimplyData.Item("nDiscDay", 51, "Short", 2, "Discount Days"))
				tempFieldInfo.Add("nNetDay", New CalmeRia.SimplyData.Item("nNetDay", 53, "Short", 2, "Net Days"))
				tempFieldInfo.Add("bDiscBfrTx", New CalmeRia.SimplyData.Item("bDiscBfrTx", 59, "Boolean", 2, "Discount calculated before tax"))
				' bIsForCurr at 63 comes just before the currency id at 65 and the 8-byte
				' exchange rate at 69.
				tempFieldInfo.Add("bIsForCurr", New CalmeRia.SimplyData.Item("bIsForCurr", 63, "Boolean", 2, "Transaction is in a Foreign Currency"))
				tempFieldInfo.Add("lCurrncyId", New CalmeRia.SimplyData.Item("lCurrncyId", 65, "Long", 4, "Currency Id"))
				tempFieldInfo.Add("dExchRate", New CalmeRia.SimplyData.Item("dExchRate", 69, "Real", 8, "Exchange Rate"))
				tempFieldInfo.Add("sRef", New CalmeRia.SimplyData.Item("sRef", 81, "String", 20, "Code"))
				tempFieldInfo.Add("nPdType", New CalmeRia.SimplyData.Item("nPdType", 105, "Short", 2, "Transaction Type"))
			' Vendor transaction detail, linked to its header through lVenTrId at 34. From 38
			' the fields are packed through nTranType, which ends at 81, and the exchange rate
			' is at 89.
			Case "tVenTrDt"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Transaction Id"))
				tempFieldInfo.Add("lVenTrId", New CalmeRia.SimplyData.Item("lVenTrId", 34, "Long", 4, "Vendor Trans Id"))
				tempFieldInfo.Add("dtDate", New CalmeRia.SimplyData.Item("dtDate", 38, "Date", 5, "Transaction Date"))
				tempFieldInfo.Add("dAmount", New CalmeRia.SimplyData.Item("dAmount", 43, "Real", 8, "Amount"))
				tempFieldInfo.Add("dAmtHm", New CalmeRia.SimplyData.Item("dAmtHm", 51, "Real", 8, "Amount in Home Currency"))
				tempFieldInfo.Add("sSource", New CalmeRia.SimplyData.Item("sSource", 59, "String", 20, "Code"))
				tempFieldInfo.Add("nTranType", New CalmeRia.SimplyData.Item("nTranType", 79, "Short", 2, "Transaction Type"))
				tempFieldInfo.Add("dExchRate", New CalmeRia.SimplyData.Item("dExchRate", 89, "Real", 8, "Exchange Rate"))
			' Company session record. The 5-byte dates at 34 and 44 are followed by the first
			' journal numbers for this year and last year at 54 and 58.
			Case "tCompShr"
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 0, "Long", 4, "Company Id"))
				tempFieldInfo.Add("dtUDate", New CalmeRia.SimplyData.Item("dtUDate", 34, "Date", 5, "Session Date"))
				tempFieldInfo.Add("dtLtstTran", New CalmeRia.SimplyData.Item("dtLtstTran", 44, "Date", 5, "Latest Transaction Date"))
				tempFieldInfo.Add("lFirstJNum", New CalmeRia.SimplyData.Item("lFirstJNum", 54, "Long", 4, "First Journal Number"))
				tempFieldInfo.Add("l1stJNLY", New CalmeRia.SimplyData.Item("l1stJNLY", 58, "Long", 4, "Last year's First Journal Number"))
				tempFieldInfo.Add("bPstedToLY", New CalmeRia.SimplyData.Item("bPstedToLY", 86, "Boolean", 2, "Transactions Posted Last Year"))
				tempFieldInfo.Add("bPstedToTY", New CalmeRia.SimplyData.Item("bPstedToTY", 88, "Boolean", 2, "Transactions Posted This Year"))
			' Project record. The 52-byte name from 4 ends at 56, and the alternate-language
			' name at 154 uses the same 52-byte width.
			Case "tProject"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Project Id"))
				tempFieldInfo.Add("sName", New CalmeRia.SimplyData.Item("sName", 4, "String", 52, "Project Name"))
				tempFieldInfo.Add("dtStart", New CalmeRia.SimplyData.Item("dtStart", 86, "Date", 5, "Project Start Date"))
				tempFieldInfo.Add("bInactive", New CalmeRia.SimplyData.Item("bInactive", 141, "Boolean", 2, "Project InActive"))
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lCompId", 143, "Long", 4, "Company Id"))
				tempFieldInfo.Add("nStatus", New CalmeRia.SimplyData.Item("nStatus", 152, "Short", 2, "Project Status"))
				tempFieldInfo.Add("sNameF", New CalmeRia.SimplyData.Item("sNameF", 154, "String", 52, "French Project Name"))
			Case "tPrjUDF"
				tempFieldInfo.Add("lPrjId", New CalmeRia.SimplyData.Item("lPrjId", 0, "Long", 4, "Project Id"))
			' Company settings record. The two calendar-year fields carry the type string in
			' lowercase, "short", while every other Short here is written "Short". Whether the
			' reader treats these alike depends on how SimplyData.Item handles the text.
			Case "tCompOth"
				tempFieldInfo.Add("lCompId", New CalmeRia.SimplyData.Item("lComId", 0, "Long", 4, "Company Id"))
				tempFieldInfo.Add("nHistLCYr", New CalmeRia.SimplyData.Item("nHistLCYr", 34, "short", 2, "Last calendar year"))
				tempFieldInfo.Add("nCurrCalYr", New CalmeRia.SimplyData.Item("nCurrCalYr", 36, "short", 2, "Current calendar year"))
				tempFieldInfo.Add("bHaveLYCal", New CalmeRia.SimplyData.Item("bHaveLYCal", 80, "Boolean", 2, "Last calendar year data exists"))
				tempFieldInfo.Add("bHaveLYFis", New CalmeRia.SimplyData.Item("bHaveLYFis", 82, "Boolean", 2, "Last fiscal year data exists"))
				tempFieldInfo.Add("bClearedJE", New CalmeRia.SimplyData.Item("bClearedJE", 86, "Boolean", 2, "Journal Entries cleared for this fiscal year"))
				' nActNumLen and bInvFIFO sit deep in the record, at 269 and 550, apart from
				' the fiscal-year flags clustered between 80 and 87.
				tempFieldInfo.Add("nActNumLen", New CalmeRia.SimplyData.Item("nActNumLen", 269, "Short", 2, "Account Number Digits"))
				tempFieldInfo.Add("bInvFIFO", New CalmeRia.SimplyData.Item("bInvFIFO", 550, "Boolean", 2, "Use FIFO costing"))
			' Company record. Every date offset adds tCompanyOffSet, so a single value shifts
			' all four dates together while the id at 0 stays fixed.
			Case "tCompany"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lComId", 0, "Long", 4, "Company Id"))
				' With tCompanyOffSet of 0 the dates sit at 405, 415, 420 and 430. With 10
				' they move to 415, 425, 430 and 440. The spacing between them never changes,
				' and dtSDateLY always starts right where the 5-byte dtFDate ends.
				tempFieldInfo.Add("dtSDate", New CalmeRia.SimplyData.Item("dtSDate", 405 + tCompanyOffSet, "Date", 5, "Fiscal start date"))
				tempFieldInfo.Add("dtFDate", New CalmeRia.SimplyData.Item("dtFDate", 415 + tCompanyOffSet, "Date", 5, "Fiscal end date"))
				tempFieldInfo.Add("dtSDateLY", New CalmeRia.SimplyData.Item("dtSDateLY", 420 + tCompanyOffSet, "Date", 5, "Last year's fiscal start date"))
				tempFieldInfo.Add("dtFDateLY", New CalmeRia.SimplyData.Item("dtFDateLY", 430 + tCompanyOffSet, "Date", 5, "Last year's fiscal end date"))
			' Inventory lot record. The three ids at 0, 4 and 8 are followed, from 42, by a
			' packed run of four 8-byte reals, a 5-byte date, a Short and two Longs ending at
			' 89, and then a 52-byte source string.
			Case "tInvLot"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Transaction Id"))
				tempFieldInfo.Add("lInventId", New CalmeRia.SimplyData.Item("lInventId", 4, "Long", 4, "Transaction Id"))
				tempFieldInfo.Add("lInvLocId", New CalmeRia.SimplyData.Item("lInvLocId", 8, "Long", 4, "Transaction Id"))
				tempFieldInfo.Add("dOrigQty", New CalmeRia.SimplyData.Item("dOrigQty", 42, "Real", 8, "Amount"))
				tempFieldInfo.Add("dQty", New CalmeRia.SimplyData.Item("dQty", 50, "Real", 8, "Amount"))
				tempFieldInfo.Add("dValue", New CalmeRia.SimplyData.Item("dValue", 58, "Real", 8, "Amount"))
				tempFieldInfo.Add("dUnitCost", New CalmeRia.SimplyData.Item("dUnitCost", 66, "Real", 8, "Amount"))
				tempFieldInfo.Add("dtEntDate", New CalmeRia.SimplyData.Item("dtEntDate", 74, "Date", 5, "Transaction Date"))
				tempFieldInfo.Add("nITJour", New CalmeRia.SimplyData.Item("nITJour", 79, "Short", 2, "Transaction Type"))
				tempFieldInfo.Add("lOrigITId", New CalmeRia.SimplyData.Item("lOrigITId", 81, "Long", 4, "Transaction Id"))
				tempFieldInfo.Add("lJourNum", New CalmeRia.SimplyData.Item("lJourNum", 85, "Long", 4, "Transaction Id"))
				tempFieldInfo.Add("szSource", New CalmeRia.SimplyData.Item("szSource", 89, "String", 52, "Customer Name"))
			' Tax code record. Unlike tTaxAuth, each version branch writes its offsets out in
			' full rather than applying a shift.
			Case "tTaxCode"
				tempFieldInfo.Add("lId", New CalmeRia.SimplyData.Item("lId", 0, "Long", 4, "Tax Id"))
				' For iFileVer of 26101 or above, sCode widens from 2 to 12 bytes and sDesc
				' from 50 to 150. The old layout runs sCode 34 to 36, sDesc 36 to 86, then
				' bHidden at 88. The new one runs sCode 34 to 46, sDesc 46 to 196, then
				' bHidden at 198. The two-byte gap before bHidden holds in both, and the
				' revision fields move by 110.
				If iFileVer >= 26101 Then
					tempFieldInfo.Add("sCode", New CalmeRia.SimplyData.Item("sCode", 34, "String", 12, "Tax Code"))
					tempFieldInfo.Add("sDesc", New CalmeRia.SimplyData.Item("sDesc", 46, "String", 150, "Tax Description"))
					tempFieldInfo.Add("bHidden", New CalmeRia.SimplyData.Item("bHidden", 198, "Boolean", 2, "Non-standard Tax Code"))
					tempFieldInfo.Add("lFirstRev", New CalmeRia.SimplyData.Item("lFirstRev", 200, "Long", 4, "Tax Code First Rev"))
					tempFieldInfo.Add("lLastRev", New CalmeRia.SimplyData.Item("lLastRev", 204, "Long", 4, "Tax Code Last Rev"))
				Else
					tempFieldInfo.Add("sCode", New CalmeRia.SimplyData.Item("sCode", 34, "String", 2, "Tax Code"))
					tempFieldInfo.Add("sDesc", New CalmeRia.SimplyData.Item("sDesc", 36, "String", 50, "Tax Description"))
					tempFieldInfo.Add("bHidden", New CalmeRia.SimplyData.Item("bHidden", 88, "Boolean", 2, "Non-standard Tax Code"))
					tempFieldInfo.Add("lFirstRev", New CalmeRia.SimplyData.Item("lFirstRev", 90, "Long", 4, "Tax Code First Rev"))
					tempFieldInfo.Add("lLastRev", New CalmeRia.SimplyData.Item("lLastRev", 94, "Long", 4, "Tax Code Last Rev"))
				End If
			' Tax code detail, one row per tax authority and revision range of a code. It is
			' packed from 0 to 30: four Longs, the 8-byte rate at 16, two 2-byte flags and a
			' Short status.
			Case "tTxCdDtl"
				tempFieldInfo.Add("lTaxId", New CalmeRia.SimplyData.Item("lTaxId", 0, "Long", 4, "Tax Id"))
				tempFieldInfo.Add("lTaxAuth", New CalmeRia.SimplyData.Item("lTaxAuth", 4, "Long", 4, "Tax Id"))
				tempFieldInfo.Add("lFirstRev", New CalmeRia.SimplyData.Item("lFirstRev", 8, "Long", 4, "First Rev"))
				tempFieldInfo.Add("lLastRev", New CalmeRia.SimplyData.Item("lLastRev", 12, "Long", 4, "Last Rev"))
				tempFieldInfo.Add("dPct", New CalmeRia.SimplyData.Item("dPct", 16, "Real", 8, "Tax Rate"))
				tempFieldInfo.Add("bInPrice", New CalmeRia.SimplyData.Item("bInPrice", 24, "Boolean", 2, "Tax is Included in Price"))
				tempFieldInfo.Add("bRefundbl", New CalmeRia.SimplyData.Item("bRefundbl", 26, "Boolean", 2, "Tax is refundable"))
				tempFieldInfo.Add("nStatus", New CalmeRia.SimplyData.Item("nStatus", 28, "Short", 2, "Status"))
			' Per-line tax for a tracking line, keyed by record id and line number. The packed
			' fields end with the department id at 20.
			Case "tITLULiT"
				tempFieldInfo.Add("lITRecId", New CalmeRia.SimplyData.Item("lITRecId", 0, "Long", 4, "Inventory Tracking Record Id"))
				tempFieldInfo.Add("nLineNum", New CalmeRia.SimplyData.Item("nLineNum", 4, "Short", 2, "Line Number"))
				tempFieldInfo.Add("lTaxAuth", New CalmeRia.SimplyData.Item("lTaxAuth", 6, "Long", 4, "Tax Authority"))
				tempFieldInfo.Add("bExempt", New CalmeRia.SimplyData.Item("bExempt", 10, "Boolean", 2, "Tax is Exempt"))
				tempFieldInfo.Add("dTaxAmt", New CalmeRia.SimplyData.Item("dTaxAmt", 12, "Real", 8, "Tax Amount"))
				tempFieldInfo.Add("lDeptId", New CalmeRia.SimplyData.Item("lDeptId", 20, "Long", 4, "Department Id"))
			' Per-record tax totals for a tracking record. The tax amount and the
			' non-refundable amount are adjacent 8-byte reals at 8 and 16.
			Case "tITLUToT"
				tempFieldInfo.Add("lITRecId", New CalmeRia.SimplyData.Item("lITRecId", 0, "Long", 4, "Inventory Tracking Record Id"))
				tempFieldInfo.Add("lTaxAuth", New CalmeRia.SimplyData.Item("lTaxAuth", 4, "Long", 4, "Tax Authority"))
				tempFieldInfo.Add("dTaxAmt", New CalmeRia.SimplyData.Item("dTaxAmt", 8, "Real", 8, "Tax Amount"))
				tempFieldInfo.Add("dNonRef", New CalmeRia.SimplyData.Item("dNonRef", 16, "Real", 8, "Tax Amount"))
		End Select
		' The finished layout is cached under the exact tableName passed in. The ContainsKey
		' check at the top ensures this Add never runs twice for the same key within the flow
		' of this method.
		fieldInfo.Add(tableName, tempFieldInfo)
		' The caller receives the same Hashtable instance that is stored in the cache. Adding,
		' removing or replacing entries in it changes the layout every later caller sees for
		' that table.
		Return tempFieldInfo
	End Function

End Class
