Partial Public Class MISAEInterface

    Inherits MIAccountingInterface

#Region "Create Inventory Adjustment Detail Record"


    ''' <summary>
    ''' Creates an Item Inventory(IC) Adjustment detail rec
    ''' </summary>
    ''' <param name="salesItem">Sales Item ID</param>
    ''' <param name="salesLoc">Sales Item Location</param>
    ''' <param name="quantity">Sales quantity</param>
    ''' <param name="cost">Sales item cost</param>
    ''' <param name="transDate">Invoice Date</param>
    ''' <param name="scmnt">Line item comment usually ship line no - alt prod  no </param>
    ''' <param name="reverse">True reverse the quantity and costs</param>
    ''' <param name="transAcctId">Account to process inventory adjust against</param><remarks></remarks>


    Private Function CreateICAdjustmentDetail(ByVal salesItem As String, _
                                               ByVal salesLoc As Object, _
                                               ByVal quantity As Decimal, _
                                               ByVal cost As Decimal, _
                                               ByVal transDate As Date, _
                                               ByVal scmnt As String, _
                                               ByVal reverse As Boolean, _
                                               ByVal transAcctId As String, _
                                               Optional ByRef dtslprc As DataTable = Nothing) As Boolean

        ' Stays False unless every step reaches the end; each Exit Try and each caught
        ' exception returns False, and the adjustment line is not inserted in those cases.
        Dim retVal As Boolean = False
        ' Set only when the final direction is an increase, after any sign flip below. After
        ' the line is inserted it decides whether the item's recent cost at the location is
        ' updated.
        Dim bIsTransfer As Boolean = False

        Try


            ' The currency block supplies cb.Decimals, which rounds every cost written below.
            ' Without it nothing is written and the call returns False.
            Dim cb As Object = GetAccpacCurrencyBlock()
            If cb Is Nothing Then Exit Try


            ' Skip zero quantities.
            If quantity = 0 Then Exit Try

            ' A negative quantity is made positive and the direction flips instead. For
            ' example, -5 with reverse False becomes 5 with reverse True, which records a
            ' decrease.
            If quantity < 0 Then
                quantity = Math.Abs(quantity)
                reverse = Not reverse
            End If
            ' Need this variable to make sure qtys are updated against a service item once
            If reverse = False Then bIsTransfer = True

            ' Sales invoice has absolute values for costs.
            cost = Math.Abs(cost)

            ' Get the item.
            If Not ReadSalesItem(salesItem) Then
                ' Reports the missing item by its ID. ReadSalesItem also has to succeed here
                ' so that mICITEM holds this item's STOCKUNIT, serial and lot flags for the
                ' steps below.
                Dim args(0) As String
                args(0) = salesItem
                Dim msg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "ItemNotFound2", args)
                InsertErrRow(errTable, 1, "", msg)
                Exit Try
            End If

            'Might as well check for posting to Undefined location
            If IsDBNull(salesLoc) Then
                ' Checked before the value reaches the location view, so a DBNull location is
                ' reported instead of being set as a key.
                Dim msg As String = rmLocal.GetString("NullSalesLoc")
                InsertErrRow(errTable, 1, "", msg)
                Exit Try
            End If

            ' Sets the key so that Exists checks this location. The same salesLoc is later
            ' written to the detail, serial, lot and item-location records.
            mICLOC.Fields.FieldByName("LOCATION").SetValue(salesLoc, True)

            ' Find the location to adjust.
            If Not mICLOC.Exists Then
                Dim args(0) As String
                args(0) = salesLoc
                Dim msg As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "BadSalesLoc", args)
                InsertErrRow(errTable, 1, "", msg)
                Exit Try
            End If

            ' Have to init mICACCT.
            If mICACCT.Exists Then
                ' Read only when a record exists. COSTMETHOD is tested below from whatever
                ' mICACCT holds after this step.
                mICACCT.Read(False)
            End If

            Dim unitCost As Decimal

            ' Quantity cannot be zero here because zero quantities already left the Try. For
            ' example, cost 100 over quantity 3 gives 33.3333…, which is kept unrounded and
            ' used to split cost across serial or lot rows.
            unitCost = cost / quantity

            ' Generates a fresh detail record and runs process command 1 before any field is
            ' set, so the fields below land on the new line.
            mICADED.RecordGenerate(False)
            mICADED.Fields.FieldByName("PROCESSCMD").SetValue(1, False)
            mICADED.Process()

            mICADED.Fields.FieldByName("ITEMNO").SetValue(salesItem, False)
            mICADED.Fields.FieldByName("LOCATION").SetValue(salesLoc, False)
            mICADED.Fields.FieldByName("COMMENTS").SetValue(scmnt, False)

            ' A nonzero cost adjusts quantity and cost together and sends the extended cost to
            ' the write-off account. A zero cost only moves quantity, and no EXTCOST or
            ' WOFFACCT is set.
            If cost <> 0 Then
                ' One has to decide if an adjustment is done on qty or 
                ' inventory. 

                If reverse Then
                    mICADED.Fields.FieldByName("TRANSTYPE").SetValue(ICADEDTypes.BOTH_DECREASE, False)
                Else
                    mICADED.Fields.FieldByName("TRANSTYPE").SetValue(ICADEDTypes.BOTH_INCREASE, False)
                End If


                ' The quantity is recorded in the item's stock unit, so callers must pass
                ' quantity in stock units.
                mICADED.Fields.FieldByName("UNIT").SetValue(mICITEM.Fields.FieldByName("STOCKUNIT").Value, False)
                mICADED.Fields.FieldByName("QUANTITY").SetValue(quantity, False)
                ' Rounded to the currency's decimals; with 2 decimals, 100.005 becomes 100.00
                ' or 100.01 by banker's rounding.
                mICADED.Fields.FieldByName("EXTCOST").SetValue(Math.Round(cost, cb.Decimals), False)
                mICADED.Fields.FieldByName("WOFFACCT").SetValue(transAcctId, False)



            Else

                If reverse Then
                    mICADED.Fields.FieldByName("TRANSTYPE").SetValue(ICADEDTypes.QTY_DECREASE, False)
                Else
                    mICADED.Fields.FieldByName("TRANSTYPE").SetValue(ICADEDTypes.QTY_INCREASE, False)
                End If
                mICADED.Fields.FieldByName("UNIT").SetValue(mICITEM.Fields.FieldByName("STOCKUNIT").Value, False)
                mICADED.Fields.FieldByName("QUANTITY").SetValue(quantity, False)


            End If

            ' When writing off inventory in that case the allocation method 
            ' should be forced to direct = 3
            If mICACCT.Fields.FieldByName("COSTMETHOD").Value = 2 OrElse _
                mICACCT.Fields.FieldByName("COSTMETHOD").Value = 3 Then
                ' This applies on both the cost and the quantity-only path.
                mICADED.Fields.FieldByName("MDALLOCATE").SetValue(3, True)

            End If
            ' Sales location related changes
            'sql procedure related changes
            If dtslprc IsNot Nothing Then

                ' This is a string comparison of version codes. Items that are neither serial
                ' nor lot, and older versions, fall through to DoSNLTPreAssignment.
                If (msAccpacICVersion >= "56A") Then
                    'GP and later support serial/lots with the above condition
                    If mICITEM.Fields.FieldByName("SERIALNO").Value OrElse _
                       mICITEM.Fields.FieldByName("LOTITEM").Value Then

                        Dim row As DataRow
                        ' qty counts down the quantity not yet assigned to rows. When it
                        ' reaches near zero on a row, that row takes all of the remaining
                        ' cost, so the row costs add up to the rounded total. For example,
                        ' cost 100 over three lot rows of 1 gives 33.33, 33.33 and then 33.34.
                        Dim qty As Decimal = quantity
                        ' Only rows with a positive recQty are used, in ascending seqNo order.
                        ' That order decides which row receives the final rounding remainder.
                        For Each row In dtslprc.Select("recQty > 0.0", "seqNo ASC")
                            qty -= row.Item("recQty")
                            If mICITEM.Fields.FieldByName("SERIALNO").Value Then ' serial item
                                Dim findxser As Boolean
                                ' Fills findxser with whether the serial already exists at
                                ' this location. A failed read abandons the line.
                                If ICReadXserial(row.Item("lotId"), salesLoc, findxser) = False Then Exit Try
                                Dim serMask As String = ReadICSerialMask()
                                ' Only increases create a missing serial. A decrease against
                                ' an unknown serial goes on to the adjustment row without
                                ' creating it.
                                If reverse = False AndAlso findxser = False Then ' we need to insert a new record for serial
                                    'Create a XSER record first before the item serial no is incremented.
                                    mICXSER.Fields.FieldByName("SERIALNUMF").SetValue(ApplyMask(row.Item("lotId"), serMask), True)
                                    mICXSER.Fields.FieldByName("EXPIRYDATE").SetValue(SetAccpacSLTExpiryDate(row.Item("expireDate")), False)
                                    mICXSER.Insert()

                                    ' Records the inserted serial as the item's next serial
                                    ' format. The item is updated only if this changed it.
                                    mICITEM.Fields.FieldByName("NEXTSERFMT").SetValue(mICXSER.Fields.FieldByName("SERIALNUMF").Value, False)
                                    If mICITEM.Dirty Then mICITEM.Update()
                                End If

                                mICADEDS.RecordGenerate(False)
                                mICADEDS.Fields.FieldByName("SERIALNUMF").SetValue(ApplyMask(row.Item("lotId"), serMask), True)
                                ' Serial counts are whole numbers, rounded half up: a recQty
                                ' of 1.4 becomes 1 and 1.5 becomes 2.
                                Dim xserialqty As Long = CLng(Math.Floor(row.Item("recQty") + 0.5))
                                mICADEDS.Fields.FieldByName("SCOUNT").SetValue(xserialqty, False)
                                ' Per-serial cost is set only for the combined
                                ' quantity-and-cost types; quantity-only lines carry no serial
                                ' cost.
                                If mICADED.Fields.FieldByName("TRANSTYPE").Value = ICADEDTypes.BOTH_DECREASE OrElse _
                                   mICADED.Fields.FieldByName("TRANSTYPE").Value = ICADEDTypes.BOTH_INCREASE Then
                                    Dim extcost As Decimal
                                    If NearZero(qty) Then
                                        extcost = Math.Round(cost, cb.Decimals)
                                    Else
                                        ' A row that is not the last is charged the unit cost
                                        ' times its serial count, rounded, and that amount is
                                        ' taken from the remaining cost.
                                        extcost = Math.Round(unitCost * xserialqty, cb.Decimals)
                                        cost = cost - extcost
                                    End If
                                    mICADEDS.Fields.FieldByName("COST").SetValue(extcost, False)
                                End If
                                mICADEDS.Insert()
                            Else 'lot item

                                Dim findxlot As Boolean
                                ' Works like the serial branch. findxlot reports whether the
                                ' lot already exists at this location, and a failed read
                                ' abandons the line.
                                If ICReadXlot(row.Item("lotId"), salesLoc, findxlot) = False Then Exit Try
                                Dim lotMask As String = ReadICLotMask()
                                If reverse = False AndAlso findxlot = False Then ' we need to insert a new record for lot
                                    'Create a XLOT record first before the item lot no is incremented.
                                    mICXLOT.Fields.FieldByName("LOTNUMF").SetValue(ApplyMask(row.Item("lotId"), lotMask), True)
                                    mICXLOT.Fields.FieldByName("EXPIRYDATE").SetValue(SetAccpacSLTExpiryDate(row.Item("expireDate")), False)
                                    mICXLOT.Insert()

                                    mICITEM.Fields.FieldByName("NEXTLOTFMT").SetValue(mICXLOT.Fields.FieldByName("LOTNUMF").Value, False)
                                    If mICITEM.Dirty Then mICITEM.Update()
                                End If

                                mICADEDL.RecordGenerate(False)
                                mICADEDL.Fields.FieldByName("LOTNUMF").SetValue(ApplyMask(row.Item("lotId"), lotMask), True)
                                mICADEDL.Fields.FieldByName("EXPIRYDATE").SetValue(SetAccpacSLTExpiryDate(row.Item("expireDate")), False)

                                ' QTY takes the fractional recQty unchanged, unlike serial
                                ' counts. QTYSQ is set to the same value only on cost-bearing
                                ' lines.
                                mICADEDL.Fields.FieldByName("QTY").SetValue(row.Item("recQty"), False)
                                If mICADED.Fields.FieldByName("TRANSTYPE").Value = ICADEDTypes.BOTH_DECREASE OrElse _
                                   mICADED.Fields.FieldByName("TRANSTYPE").Value = ICADEDTypes.BOTH_INCREASE Then

                                    mICADEDL.Fields.FieldByName("QTYSQ").SetValue(row.Item("recQty"), False)
                                    Dim extcost As Decimal
                                    If NearZero(qty) Then
                                        extcost = Math.Round(cost, cb.Decimals)
                                    Else
                                        ' The row's share is the unit cost times its quantity.
                                        ' For example, 33.3333 × 2 gives 66.67, leaving 33.33
                                        ' of a 100 total for the last row.
                                        extcost = Math.Round((unitCost * (row.Item("recQty"))), cb.Decimals)
                                        cost -= extcost
                                    End If
                                    mICADEDL.Fields.FieldByName("COST").SetValue(extcost, False)
                                End If
                                mICADEDL.Insert()
                            End If
                        Next row

                        ' Jumps past DoSNLTPreAssignment, because the serial or lot rows were
                        ' already built from dtslprc.
                        GoTo DONE
                    End If
                End If

                'Fall back to the old way of Pre assign 
                If Not DoSNLTPreAssignment(dtslprc, transDate, reverse, salesLoc, unitCost) Then Exit Try

            End If
DONE:
            ' The line is inserted only after its serial and lot rows are added. This point is
            ' also reached when dtslprc is Nothing, with no serial or lot assignment at all.
            mICADED.Insert()

            ' Now create a transfer to a service item.
            If bIsTransfer Then

                ' The item-location record for item and location is created if absent, using
                ' the stock unit as its cost unit, so that recent cost can be stored for it.
                mICILOC.Fields.FieldByName("ITEMNO").SetValue(salesItem, True)
                mICILOC.Fields.FieldByName("LOCATION").SetValue(salesLoc, True)
                If Not mICILOC.Exists Then
                    mICILOC.Fields.FieldByName("COSTUNIT").SetValue(mICITEM.Fields.FieldByName("STOCKUNIT").Value, False)
                    mICILOC.Insert()
                End If
                ' Read the item and adjust its quantity.

                If mICILOC.Read(False) Then

                    ' Converts the stock-unit cost to the location's cost unit. For example,
                    ' 2.00 per unit with COSTCONV 12 gives 24.00.
                    unitCost *= mICILOC.Fields.FieldByName("COSTCONV").Value
                    ' Quantity-only increases have a zero unit cost, so they leave the
                    ' existing recent cost unchanged.
                    If unitCost > 0 Then

                        mICILOC.Fields.FieldByName("RECENTCOST").SetValue(Math.Round(unitCost, cb.Decimals), False)


                        ' The update is followed by Post so that the recent cost is also
                        ' posted when posting is periodic.
                        mICILOC.Update()

                        ' Post the item in case there's a periodic posting.
                        mICILOC.Post()


                    End If
                End If
            End If
            retVal = True

        Catch ex As Exception
            ' Any exception from the views is reported through ReportSAEError and the call
            ' returns False. Serial, lot or item records inserted before the exception are not
            ' removed here.
            ReportSAEError(ex)
        End Try

        Return retVal

    End Function
#End Region


End Class
