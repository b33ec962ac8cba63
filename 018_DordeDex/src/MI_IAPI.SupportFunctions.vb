Imports System
Imports System.Data

Imports IxviLor.Client.MISourceComponent
Imports IxviLor.Client.MISourceComponent.MyStructureClass
Imports IxviLor.Client.MISourceComponent.MyNameClass

Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIConfigManager
Imports IxviLor.ClientGlobals.MILegacyConfigManager
Imports IxviLor.ClientGlobals.ConversionUtilities
Imports IxviLor.ClientGlobals.MIUtils
Imports IxviLor.SharedGlobals
Imports IxviLor.SharedGlobals.MIQuery
Imports System.IO
Imports IxviLor.TblDefManager.MITblDefManager
Imports IxviLor.SharedGlobals.JobVerb
Imports IxviLor.Client

Partial Public Class MI_IAPI

    'Bin Tracking


    ' Accounting Integration

    ''' <summary>
    ''' Builds the check source on first use: a read-only MIXCHK list plus a read-only MISLPRC
    ''' price list, then creates its dataset. Later calls only clear the error table. Either way
    ''' both tables are emptied and MIXCHK gets exactly one new blank row. Callers therefore
    ''' always start with a single row to fill and no prices left over from an earlier check.
    ''' </summary>
    Private Sub EnsureSrcXCHK()
        ' Set up the proper XCHK structure...
        If srcXCHK Is Nothing Then
            srcXCHK = New MISourceComponent
            Dim myStructure As New MyStructureClass
            myStructure.TableName = "MIXCHK"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            ' Each entry names the key column or columns, then the table after @, then the
            ' column brought back after >. MIXCHK rows therefore carry looked-up values from
            ' MIITEM, MIJOBH and MIPOD beside their own columns.
            myStructure.ImplicitList = "itemId@MIITEM>sales;jobId@MIJOBH>jobName;" & _
                "xvarPOId,xvarPORev,xvarXDtl@MIPOD>poUOfM;" & _
                "xvarPOId,xvarPORev,xvarXDtl@MIPOD>poXStk"
            srcXCHK.ListCollection.Add(myStructure)

            ' Price list table...
            myStructure = New MyStructureClass
            myStructure.TableName = "MISLPRC"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            srcXCHK.ListCollection.Add(myStructure)

            ' The named tables exist in DS only after CreateDataSet, so the clearing below
            ' depends on this having run once.
            srcXCHK.CreateDataSet()
        Else
            ' On reuse only the error table is reset, so callers see just the errors raised
            ' during this round.
            srcXCHK.ErrorTable.Clear()
        End If

        srcXCHK.DS.Tables("MISLPRC").Clear()
        srcXCHK.DS.Tables("MIXCHK").Clear()
        ' NewRow only makes a detached row with the table's schema; adding it makes it
        ' Rows(0), the row callers fill in.
        srcXCHK.DS.Tables("MIXCHK").Rows.Add(srcXCHK.DS.Tables("MIXCHK").NewRow)
    End Sub

    ''' <summary>
    ''' Builds the production-charge source on first use with MIXMOPC, MIXWOPC, MIMOH, MIWOH,
    ''' MISLPRC and MIBOMH lists, then creates the dataset. Later calls only clear errors. Every
    ''' call empties MISLPRC and gives MIXMOPC and MIXWOPC one blank row each. The MIMOH, MIWOH
    ''' and MIBOMH tables are not cleared here, so they keep whatever was last read into them.
    ''' </summary>
    Private Sub EnsureSrcXMOPC()
        ' Set up the proper XMOPC structure...
        If srcXMOPC Is Nothing Then
            srcXMOPC = New MISourceComponent
            Dim myStructure As New MyStructureClass
            myStructure.TableName = "MIXMOPC"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            ' Both lookups are keyed on mohId, so each MIXMOPC row brings back the MIMOH icLoc
            ' and buildSales values.
            myStructure.ImplicitList = "mohId@MIMOH>icLoc;mohId@MIMOH>buildSales"
            srcXMOPC.ListCollection.Add(myStructure)

            ' Production Charges table...
            myStructure = New MyStructureClass
            myStructure.TableName = "MIXWOPC"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            srcXMOPC.ListCollection.Add(myStructure)

            ' Make sure we get the build detail XMOPC works with
            myStructure = New MyStructureClass
            myStructure.TableName = "MIMOH"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            ' The header's own lookups are keyed on buildItem. MIMOMD and MIMORD are added as
            ' explicit child tables.
            myStructure.ImplicitList = "buildItem@MIITEM>type;buildItem@MIITEM>track;buildItem@MIITEM>descr;buildItem@MIITEM>pick;" & _
                "buildItem@MIITEM>uOfM;buildItem@MIITEM>sales"
            Dim myName As New MyNameClass
            myName.MyName = "MIMOMD"
            myStructure.ExplicitList.Add(myName)
            myName = New MyNameClass
            ' Lookups keyed on partId are kept apart from the header's buildItem lookups, in
            ' ExpImplicitList, the list tied to the explicit child tables.
            myName.MyName = "partId@MIITEM>type;partId@MIITEM>track;partId@MIITEM>descr;" & _
                "partId@MIITEM>pick;partId@MIITEM>uOfM"
            myStructure.ExpImplicitList.Add(myName)
            myName = New MyNameClass
            myName.MyName = "MIMORD"
            myStructure.ExplicitList.Add(myName)
            srcXMOPC.ListCollection.Add(myStructure)

            myStructure = New MyStructureClass
            ' The MIWOH header comes with MIWOD as its explicit child table.
            myStructure.TableName = "MIWOH"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            myName = New MyNameClass
            myName.MyName = "MIWOD"
            myStructure.ExplicitList.Add(myName)
            srcXMOPC.ListCollection.Add(myStructure)

            ' Make sure we get the price to load for the WO
            myStructure = New MyStructureClass
            myStructure.TableName = "MISLPRC"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            srcXMOPC.ListCollection.Add(myStructure)

            ' Also for bomItem cost
            myStructure = New MyStructureClass
            ' Mirrors the MIMOH list: bomItem lookups on the header, MIBOMD and MIBORD as
            ' explicit children, and partId lookups in ExpImplicitList.
            myStructure.TableName = "MIBOMH"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            myStructure.ImplicitList = "bomItem@MIITEM>type;bomItem@MIITEM>track;bomItem@MIITEM>descr;bomItem@MIITEM>pick;" & _
                "bomItem@MIITEM>uOfM"
            myName = New MyNameClass
            myName.MyName = "MIBOMD"
            myStructure.ExplicitList.Add(myName)

            myName = New MyNameClass
            myName.MyName = "partId@MIITEM>type;partId@MIITEM>track;partId@MIITEM>descr;partId@MIITEM>pick;" & _
                "partId@MIITEM>uOfM"
            myStructure.ExpImplicitList.Add(myName)
            myName = New MyNameClass
            myName.MyName = "MIBORD"
            myStructure.ExplicitList.Add(myName)
            srcXMOPC.ListCollection.Add(myStructure)

            srcXMOPC.CreateDataSet()
        Else
            srcXMOPC.ErrorTable.Clear()
        End If

        ' Prices are emptied but no row is added; callers read the price they need into this
        ' table.
        srcXMOPC.DS.Tables("MISLPRC").Clear()

        srcXMOPC.DS.Tables("MIXMOPC").Clear()
        ' Each charge table ends with exactly one blank row, as MIXCHK does in EnsureSrcXCHK.
        srcXMOPC.DS.Tables("MIXMOPC").Rows.Add(srcXMOPC.DS.Tables("MIXMOPC").NewRow)

        srcXMOPC.DS.Tables("MIXWOPC").Clear()
        srcXMOPC.DS.Tables("MIXWOPC").Rows.Add(srcXMOPC.DS.Tables("MIXWOPC").NewRow)

    End Sub

    ''' <summary>
    ''' Unlike the other two Ensure methods, this one only builds the physical count source
    ''' once. It never clears tables or errors on later calls. Readers such as
    ''' UpdateRecordedItemQtys therefore rely on ReadOne, FlushDT or GetFirst to replace the
    ''' table contents.
    ''' </summary>
    Private Sub EnsureSrcPIB()
        ' So that we don't read tables for each itemId
        ' we have to update the table... to ensure this we
        ' must be able to identify that the table has been created.
        If srcPIB Is Nothing Then
            srcPIB = New MISourceComponent
            Dim myStructure As New MyStructureClass
            ' The count header comes with MIPIBD and MIPIBDD as explicit child tables.
            myStructure.TableName = "MIPIBH"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            Dim myName As New MyNameClass
            myName.MyName = "MIPIBD"
            myStructure.ExplicitList.Add(myName)
            myName = New MyNameClass
            myName.MyName = "MIPIBDD"
            myStructure.ExplicitList.Add(myName)
            srcPIB.ListCollection.Add(myStructure)

            ' Only one item is shown in the Zone
            myStructure = New MyStructureClass
            myStructure.TableName = "MISLNH"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            srcPIB.ListCollection.Add(myStructure)

            ' add in parameters
            myStructure = New MyStructureClass
            ' MIITEM, MIILOC and MIBINQ are added as single lookup tables. MIILOC and MIBINQ
            ' are read one key at a time in UpdateRecordedItemQtys.
            myStructure.TableName = "MIITEM"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            srcPIB.ListCollection.Add(myStructure)

            ' add in input mi iloc fields parameters for physical inventory
            myStructure = New MyStructureClass
            myStructure.TableName = "MIILOC"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            srcPIB.ListCollection.Add(myStructure)

            ' add in input mi bin location params
            myStructure = New MyStructureClass
            myStructure.TableName = "MIBINQ"
            myStructure.IsReadOnly = True
            myStructure.PageSize = 1
            srcPIB.ListCollection.Add(myStructure)

            srcPIB.CreateDataSet()
        End If

    End Sub

    ''' <summary>
    ''' Sets itemId only where it is Nothing, so ids already present, even empty strings, are
    ''' kept. For example, entries with itemIds Nothing and "A", given itemNo "B", end as "B"
    ''' and "A".
    ''' </summary>
    Private Sub FillInItemID(ByVal slInfoList As List(Of SLTInfo), _
                                ByVal itemNo As String)
        ' This fills in empty item slots so we can do programmatically
        ' saving of a serial lot collection.
        If slInfoList Is Nothing Then Exit Sub

        For Each slInfo As SLTInfo In slInfoList
            If slInfo.itemId Is Nothing Then
                slInfo.itemId = itemNo
            End If
        Next
    End Sub

    ''' <summary>
    ''' Assigns binNo only to entries with no bin whose itemId equals itemNo. Run after
    ''' FillInItemID for each item, this puts only that item's entries in the bin. For example,
    ''' entries (A, no bin) and (B, no bin), with binNo "X" and itemNo "A", leave B's entry
    ''' untouched.
    ''' </summary>
    Private Sub FillInBinID(ByVal slInfoList As List(Of SLTInfo), _
                                ByVal binNo As String, ByVal itemNo As String)
        ' This fills in empty bin slots so we can do programmatically
        ' saving of a serial lot/bin collection.

        '       Problem: Only showing the first item Bin.
        '       Solution: We need to add the ItemID into the table to make sure we add just one item record
        '                 to the Bin table.


        If slInfoList Is Nothing Then Exit Sub
        For Each slInfo As SLTInfo In slInfoList
            If slInfo.binNo Is Nothing AndAlso itemNo = slInfo.itemId Then
                slInfo.binNo = binNo
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills recQty and recWip on a count detail row from current stock. Nothing happens unless
    ''' both itemId and locId are non-blank after trimming. The location totals come from
    ''' MIILOC. The bin figures from MIBINQ then adjust or replace recQty, depending on whether
    ''' the row names a bin.
    ''' </summary>
    Private Sub UpdateRecordedItemQtys(ByRef drPIBD As DataRow)
        If Not IsDBNull(drPIBD("itemId")) AndAlso Len(ConvertToString(drPIBD("itemId")).TrimEnd) <> 0 AndAlso _
           Not IsDBNull(drPIBD("locId")) AndAlso Len(ConvertToString(drPIBD("locId")).TrimEnd) <> 0 Then
            ' The MIILOC key is itemId then locId, in that order.
            Dim locIdParams(1) As Object
            ' Read in MIILOC record
            locIdParams(0) = drPIBD("itemId")
            locIdParams(1) = drPIBD("locId")
            srcPIB.ReadOne("MIILOC", locIdParams)
            If srcPIB.DS.Tables("MIILOC").Rows.Count > 0 Then
                Dim drLoc As DataRow = srcPIB.DS.Tables("MIILOC").Rows(0)
                ' recQty starts as qStk plus qRes of the location row. For example, qStk 10
                ' and qRes 2 give 12.
                drPIBD("recQty") = ConvertToDecimal(drLoc("qStk")) + ConvertToDecimal(drLoc("qRes"))
                drPIBD("recWip") = drLoc("qWip")
            Else
                ' With no MIILOC row, both recorded values become zero rather than keeping
                ' what the row held before.
                drPIBD("recQty") = 0D
                drPIBD("recWip") = 0D
            End If
            ' Read in MIBINQ records
            If IsDBNull(drPIBD("binId")) OrElse Len(ConvertToString(drPIBD("binId")).TrimEnd) = 0 Then
                ' get all the bin records and sum up total qty in that loc...
                srcPIB.FlushDT("MIBINQ")
                ' MIBINQ is flushed first so rows from an earlier item are not counted again.
                ' Quotes are doubled so an apostrophe in an id cannot end the literal. The
                ' qStk of each loaded bin row is then subtracted. For example, a location
                ' recQty of 12 with bins holding 5 and 4 ends at 3.
                srcPIB.GetFirst("MIBINQ", , "itemId = '" & ConvertToString(drPIBD("itemId")).Replace("'", "''") & _
                    "' AND locId = '" & ConvertToString(drPIBD("locId")).Replace("'", "''") & "'")
                Dim drBin As DataRow
                For Each drBin In srcPIB.DS.Tables("MIBINQ").Rows
                    drPIBD("recQty") -= drBin("qStk")
                Next
            Else
                ' The bin key is locId then binId, with no item. The row read may therefore
                ' belong to another item, which is why its itemId is checked before use.
                Dim binIdParams(1) As Object
                binIdParams(0) = drPIBD("locId")
                binIdParams(1) = drPIBD("binId")

                srcPIB.ReadOne("MIBINQ", binIdParams)

                If srcPIB.DS.Tables("MIBINQ").Rows.Count > 0 Then
                    Dim drBin As DataRow = srcPIB.DS.Tables("MIBINQ").Rows(0)
                    If Not drBin Is Nothing Then
                        If IsDBNull(drBin("itemId")) OrElse ConvertToString(drBin("itemId")) = ConvertToString(drPIBD("itemId")) Then
                            ' A matching bin replaces the location figure outright. For
                            ' example, bin qStk 7 makes recQty 7. If the bin belongs to
                            ' another item or is missing, recQty keeps the MIILOC total.
                            drPIBD("recQty") = drBin("qStk")
                        End If
                    End If
                End If

                ' recWip is always zeroed on a row that names a bin, whatever MIILOC held.
                drPIBD("recWip") = 0D
            End If
        End If
    End Sub

    '**********************************************************************************
    '   Support Functions
    '**********************************************************************************
    Public Function ConvertFieldToSQL(ByVal tableName As String, ByVal colName As String) As String
        ' The query engine is created only to reach its column-to-SQL conversion for this
        ' table; nothing else of it is used.
        Dim dummyQuery As New MIQueryEngine(tableName, Nothing)
        Return dummyQuery.ConvertFieldToSQL(colName, Nothing)
    End Function

    ''' <summary>
    ''' Turns display text back into a stored value. The field definition picks the rule in a
    ''' fixed order: presents list, numeric, int or smallint, bit, mask, then plain text. A
    ''' column with no definition returns the text unchanged.
    ''' </summary>
    Public Function UnformattedColValue(ByVal tableName As String, ByVal colName As String, ByVal formattedValue As String) As Object
        Dim drFieldDef As DataRow = GetFieldDef(tableName, colName, True)
        If Not drFieldDef Is Nothing Then

            If Not drFieldDef.IsNull("PRESENTS_LIST") Then
                ' The presents list is checked before the type, so list-backed integer fields
                ' map their display label back to the stored value.
                Return GetPresentsValue(tableName, colName, formattedValue)
            ElseIf ConvertToString(drFieldDef("TYPE_NAME")) = "numeric" Then
                Return ConvertToDecimal(formattedValue)
            ElseIf {"int", "smallint"}.Contains(ConvertToString(drFieldDef("TYPE_NAME"))) Then
                Return ConvertToInteger(formattedValue)
            ElseIf ConvertToString(drFieldDef("TYPE_NAME")) = "bit" Then
                ' Only the exact texts "Yes" and "True" give True. For example, "yes" or "No"
                ' gives False.
                Return (formattedValue = "Yes" OrElse formattedValue = Boolean.TrueString) ' convert true/false values
            ElseIf Not drFieldDef.IsNull("MASK") Then
                Return GetUnmaskedStringFromFieldMask(tableName, colName, formattedValue)
            Else
                ' The "(Empty)" display placeholder becomes an empty string; any other text
                ' passes through.
                If formattedValue = "(Empty)" Then Return String.Empty
                Return formattedValue
            End If
        Else
            Return formattedValue
        End If
    End Function

    ''' <summary>
    ''' Turns a row value into display form. DBNull passes through untouched. Booleans become
    ''' labels and date values or yyyyMMdd strings become date text. Beyond those, an explicit
    ''' dataType wins; otherwise the field definition, passed in or looked up, decides the
    ''' numeric, integer, mask or presents-list formatting.
    ''' </summary>
    Private Function FormattedColValue(ByRef dr As DataRow, _
                                       ByRef col As DataColumn, _
                                       Optional ByVal fieldDefRow As DataRow = Nothing, _
                                       Optional ByVal format As String = "0", _
                                       Optional ByVal dataType As Type = Nothing, _
                                       Optional ByVal alternativeBooleanLabels As Generic.Dictionary(Of Boolean, String) = Nothing) As Object
        Dim val As Object = dr(col.ColumnName)

        If IsDBNull(val) Then
            Return val
        End If

        ' Brackets are stripped so definition and format lookups use the bare column name.
        Dim shortColname As String = col.ColumnName.Replace("[", "").Replace("]", "")

        ' we need to convert the String date field to a DateTime value.
        Dim finalDate As DateTime = DateTime.MinValue

        If TypeOf val Is Boolean Then
            ' showing boolean field as Yes or No value.
            Dim defaultLabels As Generic.Dictionary(Of Boolean, String) = New Generic.Dictionary(Of Boolean, String) From
            {
                {True, "Yes"},
                {False, "No"}
            }
            ' Caller labels must hold both a True and a False key, or the lookup below throws
            ' KeyNotFoundException.
            Dim labels As Generic.Dictionary(Of Boolean, String) = If(alternativeBooleanLabels IsNot Nothing, alternativeBooleanLabels, defaultLabels)
            Return If(ConvertToBoolean(val), labels(True), labels(False))
        ElseIf TypeOf val Is DateTime OrElse (TypeOf val Is String AndAlso
            col.ColumnName.EndsWith("Date") AndAlso
            DateTime.TryParseExact(CStr(val), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, finalDate)) Then
            ' if the val is a date or a date string like 20130101
            Dim valDate As Object = If(finalDate <> DateTime.MinValue, finalDate, val)
            ' A string counts as a date only in a column whose name ends in "Date" and which
            ' parses exactly as yyyyMMdd. For example, "20130101" in shipDate with format
            ' "date" returns the short date for the current culture.
            Select Case format
                Case "date"
                    Return ConvertToDate(valDate).ToShortDateString
                Case "datetime"
                    Return String.Format("{0} {1}", ConvertToDate(valDate).ToShortDateString, ConvertToDate(valDate).ToShortTimeString)
                Case "time"
                    Return ConvertToDate(valDate).ToShortTimeString
                Case Else
                    ' The default format "0" lands here, so a date formatted without "date",
                    ' "datetime" or "time" comes back as plain text.
                    Return ConvertToString(valDate)
            End Select
        Else
            ' With dataType set, String wins first. Any non-Nothing format, including the
            ' default "0", goes to numeric formatting. CTypeDynamic is reached only when
            ' format is passed as Nothing.
            If dataType IsNot Nothing Then
                If dataType Is GetType(String) Then
                    Return ConvertToString(val)
                ElseIf format IsNot Nothing Then
                    Return FormattedNumericValue(val, format)
                End If
                Return CTypeDynamic(val, dataType)
            Else
                Dim drFieldDef As DataRow
                If fieldDefRow IsNot Nothing Then
                    drFieldDef = fieldDefRow
                Else
                    ' Allow join tables to be used.
                    drFieldDef = GetFieldDef(col.Table.TableName, shortColname, True)
                End If
                ' Without a field definition, the value is returned as stored.
                If drFieldDef Is Nothing Then Return val

                If TypeOf val Is Int16 OrElse TypeOf val Is Int32 Then
                    If Not drFieldDef.IsNull("PRESENTS_LIST") Then
                        ' Integer codes with a presents list are shown as their list label.
                        Return GetPresentsString(drFieldDef, ConvertToInteger(val))
                    End If
                End If
                ' Numeric non-key columns resolve the default "0" format in order: the field's
                ' display format, then "tdec" when ATTRIBUTES contains "$", then SCALE when it
                ' contains "U". For example, a "U" field with SCALE 2 gets format "2" and two
                ' decimals. If none applies, "0" stays and no decimals are shown.
                If ConvertToString(drFieldDef("TYPE_NAME")) = "numeric" AndAlso Not col.Table.PrimaryKey.Contains(col) Then
                    Dim actualFormat As String
                    If format = "0" Then
                        actualFormat = FieldDispFormat(col.Table.TableName, shortColname)
                        If actualFormat <> "" Then
                            format = actualFormat
                        Else
                            If drFieldDef("ATTRIBUTES").ToString.Contains("$") Then
                                format = "tdec"
                            Else
                                If drFieldDef("ATTRIBUTES").ToString.Contains("U") Then format = drFieldDef("SCALE").ToString
                            End If
                        End If
                    End If
                    Return FormattedNumericValue(val, format)
                ElseIf ConvertToString(drFieldDef("TYPE_NAME")) = "smallint" AndAlso Not col.Table.PrimaryKey.Contains(col) Then
                    ' Primary key columns skip these branches and keep their stored form.
                    ' smallint has no group separators, while int gets them: 1234567 shows as
                    ' "1,234,567".
                    Return ConvertToInteger(val).ToString("####0")
                ElseIf ConvertToString(drFieldDef("TYPE_NAME")) = "int" AndAlso Not col.Table.PrimaryKey.Contains(col) Then
                    Return ConvertToInteger(val).ToString("###,###,##0")
                ElseIf TypeOf val Is String AndAlso Not drFieldDef.IsNull("MASK") Then
                    ' Only string values with a mask reach the mask formatter.
                    Return GetFormattedStringFromFieldMask(col.Table.TableName, shortColname, val, True)
                ElseIf shortColname = "oeOrdNo" Then
                    ' Order numbers are shown through the accounting integration's reference
                    ' formatter, but only when no earlier rule matched.
                    Return CalmeRia.MIAccountingInterface.DisplayableSORef(CStr(val), 0, False)
                Else
                    Return val
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Builds a .NET custom numeric format string and applies it. A leading "$" and then a
    ''' leading "+" are stripped. The remainder gives the scale: empty means 0, a number is
    ''' parsed, and anything else is looked up in Options. For example, "2" builds
    ''' "##,###,###,##0.00", so 1234.5 shows as "1,234.50".
    ''' </summary>
    Private Function FormattedNumericValue(ByRef value As Object, _
                                            ByVal decimalPrecision As String) As String
        Dim result As String

        Dim bMDec, bCurrency As Boolean
        If decimalPrecision.Length > 0 AndAlso decimalPrecision(0) = "$" Then
            decimalPrecision = decimalPrecision.Substring(1)
            bCurrency = True
        End If
        If decimalPrecision.Length > 0 AndAlso decimalPrecision(0) = "+" Then
            decimalPrecision = decimalPrecision.Substring(1)
        End If
        ' "mdec" and "tdec" select the currency-symbol layout below; their scale is whatever
        ' Options holds for that name.
        If Not bMDec Then bMDec = (decimalPrecision = "mdec" Or decimalPrecision = "tdec")

        Dim bThouSep As Boolean
        If bCurrency Then
            bThouSep = True
        Else
            bThouSep = True
        End If

        Dim blank As String = "0"
        Dim digit As String = "#"
        Dim scale As Integer

        If decimalPrecision.Length = 0 Then
            scale = 0
        ElseIf Char.IsDigit(decimalPrecision(0)) Then
            scale = Integer.Parse(decimalPrecision)
        Else
            scale = ConvertToInteger(MIConfigManager.Options(decimalPrecision))
        End If

        Dim currency As String = "$"
        Dim thouSep As String = ","
        Dim decimalSep As String = "."
        If bMDec AndAlso Not bThouSep Then
            ' mdec & tdec replaces leading zeros with asterisks
            blank = "*"
            digit = "*"
            thouSep = ""
            decimalSep = ""
        End If

        Dim i, t As Integer
        Dim significantDigits As Integer = 10

        result = blank
        t = 1
        Dim currencyPosition As Integer
        ' Ten digit placeholders are prepended to the "0", with a separator after every third.
        ' This yields "##,###,###,##0". .NET renders the commas and point with the current
        ' culture's separators and still shows digits beyond the placeholders.
        For i = 1 To significantDigits
            t += 1
            result = digit & result
            If t = 3 And i < significantDigits Then
                t = 0
                result = thouSep & result
            End If
        Next
        If scale > 0 Then
            result &= decimalSep
            ' The blank character is repeated once per decimal place. For example, scale 3
            ' appends ".000", so trailing zeros are always shown.
            result &= String.Concat(Enumerable.Repeat(blank, scale))
        End If

        currencyPosition = 1
        If bMDec Then
            Select Case currencyPosition
                Case 0 'Workstation locale
                    result = currency & " " & result
                Case 1 'Currency symbol first
                    ' currencyPosition is fixed at 1, so mdec and tdec values always get "$"
                    ' in front. For example, "tdec" with an Options scale of 2 shows 1234.5 as
                    ' "$1,234.50".
                    result = currency & result
                Case 2 'Number first
                    result = result & " " & currency
                Case 3 'Currency last
                    result &= currency
            End Select
        End If

        ' The value is converted to Decimal before formatting, and digits past the scale are
        ' rounded away by the format.
        Return ConvertToDecimal(value).ToString(result)
    End Function


    '**********************************************************************************
    '   Accounting Integration Functions
    '**********************************************************************************

    Private Function CanLoadAccountingInterface() As Boolean
        ' First looks in physicalPath. Failing that, if the running assembly's path contains
        ' "FullBuild" after its first character, it looks in IxviLor.NET\bin under the part
        ' before it. For example, C:\x\FullBuild\bin\a.dll leads to C:\x\IxviLor.NET\bin.
        Dim rfExe As String = Reflection.Assembly.GetExecutingAssembly.Location
        Dim acctIntegrationFI As New System.IO.FileInfo(physicalPath & "\" & "CalmeRia.dll")
        If Not acctIntegrationFI.Exists Then
            Dim buildNodeIx As Integer = rfExe.IndexOf("FullBuild")
            If buildNodeIx > 0 Then
                acctIntegrationFI = New System.IO.FileInfo(rfExe.Substring(0, buildNodeIx) & "IxviLor.NET\bin\CalmeRia.dll")
            End If
        End If
        Return acctIntegrationFI.Exists
    End Function

    ''' <summary>
    ''' Uses the same two-place probe as CanLoadAccountingInterface, then loads the assembly by
    ''' reflection and calls its CreateAccountingInterface factory. A missing file, a missing
    ''' type (GetType is told to throw) or any failure during the call all add the same error
    ''' and return Nothing.
    ''' </summary>
    Private Function LoadAccountingInterface() As CalmeRia.MIAccountingInterface
        Dim acctInt As CalmeRia.MIAccountingInterface
        Try
            ' The following block should be used to load components (.dll's) that are not ActiveX.
            Dim rfExe As String = Reflection.Assembly.GetExecutingAssembly.Location
            Dim acctIntegrationFI As New System.IO.FileInfo(physicalPath & "\" & "CalmeRia.dll")
            If Not acctIntegrationFI.Exists Then
                Dim buildNodeIx As Integer = rfExe.IndexOf("FullBuild")
                If buildNodeIx > 0 Then
                    acctIntegrationFI = New System.IO.FileInfo(rfExe.Substring(0, buildNodeIx) & "IxviLor.NET\bin\CalmeRia.dll")
                End If
            End If
            If Not acctIntegrationFI.Exists Then
                AddError("Accounting inferface not available!")
                Return Nothing
            End If

            Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(acctIntegrationFI.FullName)
            Dim aiType As Type = asm.GetType("CalmeRia.MIAccountingInterface", True)

            Dim paramList(1) As Object
            paramList(0) = eAccountingInterface
            ' The null-conditional passes Nothing as the config path when AppSettings is not
            ' set.
            paramList(1) = MIConfigManager.AppSettings?.ConfigPath

            Dim paramTypeList(1) As System.Type
            paramTypeList(0) = GetType(gAcctModules)
            paramTypeList(1) = GetType(String)
            ' The factory is chosen by its exact (gAcctModules, String) signature; a different
            ' overload would not match here.
            acctInt = ConvertToAccountingInterface(aiType.GetMethod("CreateAccountingInterface", paramTypeList).Invoke("test", paramList))
            If acctInt Is Nothing Then Return Nothing
            ' Every interface handed back has silent set to True.
            acctInt.silent = True

        Catch ex As Exception
            AddError("Accounting inferface not available!")
            Return Nothing
        End Try
        Return acctInt
    End Function

    ''' <summary>
    ''' Stamps txnId into xvarBillId on every MILOGD row of one MILOGH entry and saves. loghKeys
    ''' must hold tranDate, userId and entry in that order. A Nothing txnId does nothing, while
    ''' an empty string is still written.
    ''' </summary>
    Private Sub UpdateBillTxnId(ByVal loghKeys() As Object, _
                                ByVal txnId As String)
        ' Make sure the MILOGD has the MILOGH.xvarBillId...
        If txnId Is Nothing Then
            Exit Sub
        End If

        Using src As New MISourceComponent
            Dim mySL As New MyStructureClass
            mySL.TableName = "MILOGH"
            mySL.IsReadOnly = True
            mySL.PageSize = 1
            ' Quotes in the text keys are doubled. The entry is converted to an integer, so it
            ' is inserted unquoted.
            mySL.TableFilter = String.Format( _
                "MILOGH.tranDate = '{0}' AND MILOGH.userId = '{1}' AND MILOGH.entry = {2}", _
                ConvertToString(loghKeys(0)).Replace("'", "''"), ConvertToString(loghKeys(1)).Replace("'", "''"), ConvertToInteger(loghKeys(2)))
            ' add the MILOGD as explicit. There are a lot of these rows
            ' and we don't want them ALL!!!!
            Dim mnLOGD As New MyNameClass
            mnLOGD.MyName = "MILOGD"
            ' Because MILOGD is an explicit child, only the detail rows of the filtered header
            ' are loaded.
            mySL.ExplicitList.Add(mnLOGD)
            src.ListCollection.Add(mySL)
            src.CreateDataSet()

            ' no records... nothing to do...
            If src.DS.Tables("MILOGH").Rows.Count = 0 Then
                ' With no matching header, nothing is written or saved.
                Exit Sub
            End If

            ' set the xvarBillId to the MILOGH value...
            For Each drLOGD As DataRow In src.DS.Tables("MILOGD").Rows
                drLOGD("xvarBillId") = txnId
            Next

            ' update the src
            src.Update()
            ' Save errors are passed through ConvertErrors instead of being thrown; the Using
            ' block disposes the source either way.
            ConvertErrors(src.ErrorTable)
        End Using
    End Sub

    ''' <summary>
    ''' Returns the binId of the first MIBINQ row in srcItemInfo for this item and location with
    ''' enough stock, or Nothing. With bin tracking off it always returns Nothing. A zero
    ''' quantity needs qStk above zero; otherwise qStk must be at least the quantity. For
    ''' example, asking for 5 with bins holding 3 and 8 returns the second bin.
    ''' </summary>
    Private Function CheckItemInBin(ByVal itemId As String, _
                                        ByVal location As String, _
                                        Optional ByVal quantity As Decimal = 0D) As String
        ' Only check valid bin numbers that have bin quantity greater than zero,
        ' or at least the requested quantity when one is given.
        If Not bBinTracking Then Return Nothing
        Dim dr() As DataRow
        If quantity = 0D Then
            dr = srcItemInfo.DS.Tables("MIBINQ").Select("itemId = '" & itemId.Replace("'", "''") & "' AND locId = '" & location.Replace("'", "''") & "' AND qStk > " & quantity.ToString)
        Else
            dr = srcItemInfo.DS.Tables("MIBINQ").Select("itemId = '" & itemId.Replace("'", "''") & "' AND locId = '" & location.Replace("'", "''") & "' AND qStk >= " & quantity.ToString(Globalization.CultureInfo.InvariantCulture))
        End If
        If dr IsNot Nothing AndAlso dr.Length > 0 Then
            Return ConvertToString(dr(0)("binId"))
        Else
            Return Nothing
        End If
    End Function

    ' General function to see if a variable has something in it...
    Private Function AnyValue(ByVal s As String) As Boolean
        ' Nothing and "" give False, but whitespace such as " " gives True, since nothing is
        ' trimmed.
        Return s IsNot Nothing AndAlso s.Length > 0
    End Function
End Class
