Imports IxviLor.ClientGlobals

Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' Maps a US state, territory, military mail region or Canadian province name to its two-letter
    ''' postal code, and returns an empty string when the name is not recognised.
    ''' </summary>
    Private Function getStateAbbrev(ByVal statename As String) As String
        statename = Trim(statename)
        ' Periods are removed before the length test and the lookup, so "N.J." becomes "NJ" and
        ' passes through, "P.E.I." becomes "PEI", and "N. H." becomes "N H". Both of those last
        ' two have their own cases.
        statename = statename.Replace(".", "")
        If statename.Length = 0 Then
            getStateAbbrev = ""
        ElseIf statename.Length = 2 Then
            ' Any two-character input is taken as a code already and returned unchecked, so "nj"
            ' or "ZZ" comes back unchanged.
            getStateAbbrev = statename
        Else
            ' Some codes have more than one spelling. For example, the Africa, Canada, Europe and
            ' Middle East armed-forces names all give "AE", and "Newfoundland", "Labrador" and the
            ' full name all give "NL".
            Select Case statename
                Case "Armed Forces Americas"
                    getStateAbbrev = "AA"
                Case "Armed Forces Africa"
                    getStateAbbrev = "AE"
                Case "Armed Forces Canada"
                    getStateAbbrev = "AE"
                Case "Armed Forces Europe"
                    getStateAbbrev = "AE"
                Case "Armed Forces Middle East"
                    getStateAbbrev = "AE"
                Case "Alaska"
                    getStateAbbrev = "AK"
                Case "Alabama"
                    getStateAbbrev = "AL"
                Case "Armed Forces Pacific"
                    getStateAbbrev = "AP"
                Case "Arkansas"
                    getStateAbbrev = "AR"
                Case "Arizona"
                    getStateAbbrev = "AZ"
                Case "California"
                    getStateAbbrev = "CA"
                Case "Calif"
                    getStateAbbrev = "CA"
                Case "Colorado"
                    getStateAbbrev = "CO"
                Case "Connecticut"
                    getStateAbbrev = "CT"
                Case "District of Columbia"
                    getStateAbbrev = "DC"
                Case "D C"
                    getStateAbbrev = "DC"
                Case "Delaware"
                    getStateAbbrev = "DE"
                Case "Florida"
                    getStateAbbrev = "FL"
                Case "Georgia"
                    getStateAbbrev = "GA"
                Case "Hawaii"
                    getStateAbbrev = "HI"
                Case "Iowa"
                    getStateAbbrev = "IA"
                Case "Idaho"
                    getStateAbbrev = "ID"
                Case "Illinois"
                    getStateAbbrev = "IL"
                Case "Indiana"
                    getStateAbbrev = "IN"
                Case "Kansas"
                    getStateAbbrev = "KS"
                Case "Kentucky"
                    getStateAbbrev = "KY"
                Case "Louisiana"
                    getStateAbbrev = "LA"
                Case "Massachusetts"
                    getStateAbbrev = "MA"
                Case "Maryland"
                    getStateAbbrev = "MD"
                Case "Maine"
                    getStateAbbrev = "ME"
                Case "Michigan"
                    getStateAbbrev = "MI"
                Case "Minnesota"
                    getStateAbbrev = "MN"
                Case "Missouri"
                    getStateAbbrev = "MO"
                Case "Mississippi"
                    getStateAbbrev = "MS"
                Case "Montana"
                    getStateAbbrev = "MT"
                Case "North Carolina"
                    getStateAbbrev = "NC"
                Case "North Dakota"
                    getStateAbbrev = "ND"
                Case "Nebraska"
                    getStateAbbrev = "NE"
                Case "New Hampshire"
                    getStateAbbrev = "NH"
                Case "New Jersey"
                    getStateAbbrev = "NJ"
                Case "New Mexico"
                    getStateAbbrev = "NM"
                Case "N H"
                    getStateAbbrev = "NH"
                Case "N J"
                    getStateAbbrev = "NJ"
                Case "N M"
                    getStateAbbrev = "NM"
                Case "Nevada"
                    getStateAbbrev = "NV"
                Case "New York"
                    getStateAbbrev = "NY"
                Case "Ohio"
                    getStateAbbrev = "OH"
                Case "Oklahoma"
                    getStateAbbrev = "OK"
                Case "Oregon"
                    getStateAbbrev = "OR"
                Case "Pennsylvania"
                    getStateAbbrev = "PA"
                Case "Puerto Rico"
                    getStateAbbrev = "PR"
                Case "Rhode Island"
                    getStateAbbrev = "RI"
                Case "South Carolina"
                    getStateAbbrev = "SC"
                Case "South Dakota"
                    getStateAbbrev = "SD"
                Case "Tennessee"
                    getStateAbbrev = "TN"
                Case "Texas"
                    getStateAbbrev = "TX"
                Case "Utah"
                    getStateAbbrev = "UT"
                Case "Virginia"
                    getStateAbbrev = "VA"
                Case "Virgin Islands"
                    getStateAbbrev = "VI"
                Case "Vermont"
                    getStateAbbrev = "VT"
                Case "Washington"
                    getStateAbbrev = "WA"
                Case "Wisconsin"
                    getStateAbbrev = "WI"
                Case "West Virginia"
                    getStateAbbrev = "WV"
                Case "Wyoming"
                    getStateAbbrev = "WY"
                Case "Alberta"
                    getStateAbbrev = "AB"
                Case "British Columbia"
                    getStateAbbrev = "BC"
                Case "B C"
                    getStateAbbrev = "BC"
                Case "Manitoba"
                    getStateAbbrev = "MB"
                Case "New Brunswick"
                    getStateAbbrev = "NB"
                Case "N B"
                    getStateAbbrev = "NB"
                Case "Newfoundland and Labrador"
                    getStateAbbrev = "NL"
                Case "Labrador"
                    getStateAbbrev = "NL"
                Case "Newfoundland"
                    getStateAbbrev = "NL"
                Case "Northwest Territories"
                    getStateAbbrev = "NT"
                Case "Nova Scotia"
                    getStateAbbrev = "NS"
                Case "N S"
                    getStateAbbrev = "NS"
                Case "Nunavut"
                    getStateAbbrev = "NU"
                Case "Ontario"
                    getStateAbbrev = "ON"
                Case "Prince Edward Island"
                    getStateAbbrev = "PE"
                Case "PEI"
                    getStateAbbrev = "PE"
                Case "P E I"
                    getStateAbbrev = "PE"
                Case "Quebec"
                    getStateAbbrev = "QC"
                Case "Saskatchewan"
                    getStateAbbrev = "SK"
                Case "Yukon"
                    getStateAbbrev = "YT"
                ' Unlisted names and abbreviations fall through to the empty string, for example
                ' "Ont" or "Mass".
                Case Else
                    getStateAbbrev = ""
            End Select
        End If
    End Function

    ''' <summary>
    ''' The retry counter starts at zero on every call, so each request gets a fresh set of attempts
    ''' from MIUtils.GetSafeTempFileName.
    ''' </summary>
    Public Function getTempFileName() As String
        Dim retryCount As Integer = 0
        Return MIUtils.GetSafeTempFileName(retryCount)
    End Function

    ''' <summary>
    ''' Returns the text before the first "|" and ignores the line number and includeLineNum, so
    ''' "SO1001|3" shows as "SO1001". An id with no "|" is returned whole.
    ''' </summary>
    Public Overrides Function DisplayableSalesOrderRef(soId As String, soLineNum As Integer, includeLineNum As Boolean) As String
        Return soId.Split("|"c)(0)
    End Function

    ''' <summary>
    ''' Logs on first if needed, then checks that the item exists. A found name is returned
    ''' unchanged, and a missing item gives "", with an error box only when displayErrors is set.
    ''' </summary>
    Public Overrides Function ParseSalesItemRef(ByVal itemName As String, Optional ByVal displayErrors As Boolean = True) As String
        If Not IsLoggedOn Then LogOn(True, False)
        Dim sptItem As Object = GetSalesItem(itemName)
        If sptItem Is Nothing Then
            If displayErrors Then
                ' The message comes from the "sptItemNotFound2" resource, with the item name
                ' filled in.
                MessageBox.Show(MIUtils.MessageReplace(rmLocal, "sptItemNotFound2", New String() {itemName}), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ParseSalesItemRef = ""
            Else
                ParseSalesItemRef = ""
            End If
        Else
            Return itemName
        End If
    End Function

    ''' <summary>
    ''' Expects month/day/year separated by "/". Fewer than three parts fails when element 2 is
    ''' read.
    ''' </summary>
    Public Function ConvertPeachtreeDate(ByVal peachtreeDate As String) As DateTime

        Dim myDateArray() As String
        Dim myYYYY As Short
        myDateArray = Split(peachtreeDate, "/")

        ' Two-digit years are split into centuries: above 50 and below 100 means 1900s, 50 or less
        ' means 2000s. For example, "7/4/99" gives 1999-07-04 and "3/15/24" gives 2024-03-15.
        If CDbl(myDateArray(2)) > 50 And CDbl(myDateArray(2)) < 100 Then
            myYYYY = 1900
        ElseIf CDbl(myDateArray(2)) <= 50 Then
            myYYYY = 2000
        End If
        ' A four-digit year such as "3/15/2024" matches neither branch, so the offset stays 0 and
        ' 2024 is used as written.
        ConvertPeachtreeDate = New DateTime(CInt(myYYYY + CDbl(myDateArray(2))), CInt(myDateArray(0)), CInt(myDateArray(1)))

    End Function

    Public Function PeachtreeExportDate(ByVal peachtreeDate As DateTime) As String

        ' Writes month and day without leading zeros and a four-digit year, so 5 January 2024
        ' becomes "1/5/2024". The invariant culture keeps the "/" separator on every machine.
        PeachtreeExportDate = peachtreeDate.ToString("M/d/yyyy", System.Globalization.CultureInfo.InvariantCulture)

    End Function

    ''' <summary>
    ''' Returns a non-negative unit cost and rewrites both ByRef arguments to the package's
    ''' rounding. A zero quantity zeroes the total and returns 0.
    ''' </summary>
    Public Function PeachtreeUnitCostRound(ByRef totalCost As Decimal, ByRef qty As Decimal, _
                                           Optional ByVal isInventoryAdjustment As Boolean = False) As Decimal
        Dim useLegacyCalc As Boolean = False

        If qty = 0 Then
            totalCost = 0D
            Return 0D
        End If

        ' The older calculation is used only for inventory adjustments when is2011SR2orLater
        ' reports false. All other calls take the newer path.
        If isInventoryAdjustment Then
            useLegacyCalc = Not is2011SR2orLater()
        End If

        ' Older path: quantity and total are rounded first, the unit cost is taken from them, and
        ' the total is rebuilt as unit times quantity. With two decimals everywhere, total 10 and
        ' qty 3 give unit 3.33 and total 9.99, and the total takes the sign of the quantity.
        If useLegacyCalc Then
            qty = Math.Round(qty, glQtyDec)
            If qty = 0 Then
                totalCost = 0D
                Return 0D
            End If
            Dim unitCost As Decimal = Math.Round(Math.Abs(Math.Round(totalCost, glTotalDec) / qty), glUnitDec)
            totalCost = unitCost * qty
            Return unitCost
        Else
            ' Newer path: the unit cost comes from the unrounded values before qty and total are
            ' rounded. Total 10 and qty 3 give unit 3.33 but keep total 10.00, so the total is not
            ' forced to equal unit times quantity.
            Dim unitCost As Decimal = Math.Round(Math.Abs(totalCost / qty), glUnitDec)
            qty = Math.Round(qty, glQtyDec)
            totalCost = Math.Round(totalCost, glTotalDec)

            ' The total's sign is set by the quantity, not by the incoming cost. For example,
            ' total 5 with qty -2 becomes -5, and total -5 with qty 2 becomes 5.
            totalCost = Math.Abs(totalCost)
            If qty < 0 Then
                totalCost = -totalCost
            End If
            Return unitCost
        End If

    End Function

End Class
