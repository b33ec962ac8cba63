Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports IxviLor.ClientGlobals
Imports IxviLor.ClientGlobals.MIUtils
Imports IxviLor.SharedGlobals
Imports System.ServiceModel
Imports System.Environment
Imports Simply.SBAccountsIntegration
Imports IxviLor.SBAccountsIntegration
Imports IxviLor.SBAccountsIntegration.Proxy

Imports System.Runtime.InteropServices.Marshal
Imports System.Text

Partial Public Class MISAEInterface
   Inherits MIAccountingInterface

#Region "MISA 5 Integration"
#Region "Purchase Receiving Journal Integration"
#Region "Write IC Receipt Detail"
   ''' <summary>
   ''' Returns True only after the receipt line has been inserted and processed. Each validation
   ''' failure exits with False, and most log a message to errTable first. Any exception is passed
   ''' to ReportSAEError and also leaves False. Several stateful view objects are positioned and
   ''' written in a fixed order: mICLOC, mICITEM, mICREED, the serial and lot detail views, and the
   ''' cross-reference views.
   ''' </summary>
   Private Function CreateICReceiptDetail(ByVal salesItem As String, ByVal salesLoc As String, ByVal quantity As Decimal,
            ByVal cost As Decimal, ByVal transDate As Date, ByVal scmnt As String, ByVal reverse As Boolean, Optional ByRef dtslprc As DataTable = Nothing) As Boolean

      ' Holds the lotId of the current tracking row so it can be looked up in the serial or lot
      ' cross-reference.
      Dim sLOTSerialNumber As String             'hold serial number
      ' Passed to ICReadXserial or ICReadXlot and checked right after; when it is True, no new
      ' cross-reference record is inserted for that number.
      Dim bCommentUsed As Boolean

      ' The False result is assigned before any work, so every Exit Function and the Catch path
      ' report failure unless the final Process completes.
      Try
         ' assume failure initially
         CreateICReceiptDetail = False

         'get Accpac currency block
         Dim blockCurrency As Object = GetAccpacCurrencyBlock()

         'check default currency validated at beginning of this procedure
         If blockCurrency Is Nothing Then
            ' With no currency block there are no decimals to round to, so the line is abandoned
            ' without logging an error.
            Exit Function
         End If

         ' A zero quantity is skipped silently, without an error row; the unit-cost division later
         ' also depends on this check.
         If quantity = 0 Then                            ' no quantity in line item
            Exit Function
         Else
            ' Zero cost is rejected and logged with the item number substituted into the
            ' BadItemCost message.
            If cost = 0 Then                             ' unit cost must not be zero; otherwise, we cannot process this line item
               Dim msg(0) As String
               msg(0) = salesItem
               Dim errorMessage As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "BadItemCost", msg)
               InsertErrRow(errTable, 1, "", errorMessage)

               Exit Function
            Else
               ' A negative cost becomes positive here, so the direction of a reversal is carried
               ' only by the reverse flag, not by the sign of the cost.
               cost = Math.Abs(cost)
               ' The item must read successfully before its STOCKUNIT, SERIALNO and LOTITEM fields
               ' are used further down.
               If Not ReadSalesItem(salesItem) Then                                                 'item suppose to be read in by PreprocessInvoice
                  Dim msg(0) As String
                  msg(0) = salesItem
                  Dim errorMessage As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "ItemNotFound2", msg)
                  InsertErrRow(errTable, 1, "", errorMessage)

                  Exit Function
               Else
                  If IsDBNull(salesLoc) Then
                     Dim errorMessage As String = rmLocal.GetString("NullSalesLoc")
                     InsertErrRow(errTable, 1, "", errorMessage)

                     Exit Function
                  End If

                  ' The location key is set with verification on, and Exists is then checked, so
                  ' an unknown location is logged as BadSalesLoc before any receipt line is
                  ' generated.
                  mICLOC.Fields.FieldByName("LOCATION").SetValue(salesLoc, True)
                  If Not mICLOC.Exists Then
                     Dim msg(0) As String
                     msg(0) = salesLoc
                     Dim errorMessage As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "BadSalesLoc", msg)
                     InsertErrRow(errTable, 1, "", errorMessage)

                     Exit Function
                  End If

                  'need to use decimal places on currency for rounding!
                  Dim cost1 As Decimal = Math.Round(cost / quantity, blockCurrency.Decimals)

                  'about to create a receiving document
                  mICREED.RecordGenerate(False)

                  'change the processcmd to 1, not 3.
                  mICREED.Fields.FieldByName("PROCESSCMD").SetValue(1, False)

                  ' Generate the ItemNo and Location in ICREED
                  mICREED.Process()
                  ' Set the rest of the ICREED (Line Detail) fields 
                  mICREED.Fields.FieldByName("ITEMNO").SetValue(salesItem, False)              'Item number from the sales order
                  mICREED.Fields.FieldByName("LOCATION").SetValue(salesLoc, False)             'location
                  ' The quantity is written as passed, with no Abs applied, unlike cost.
                  mICREED.Fields.FieldByName("RECPQTY").SetValue(quantity, False)              'Quantity
                  ' Get the UM from the ICITEM table
                  mICREED.Fields.FieldByName("RECPUNIT").SetValue(mICITEM.Fields.FieldByName("STOCKUNIT").Value, False)
                  ' Unit cost is cost divided by quantity, rounded to the currency's decimals. For
                  ' example, 100 over 3 with 2 decimals gives 33.33, while the extended cost stays
                  ' 100.00, so unit times quantity can differ from the extended cost by the
                  ' rounding.
                  mICREED.Fields.FieldByName("UNITCOST").SetValue(cost1, False)                 ' Unit cost, computed above
                  'need to use decimal places on currency for rounding!
                  cost = Math.Round(cost, blockCurrency.Decimals)
                  ' The extended cost is rounded separately, using Decimal's default
                  ' round-half-to-even: 12.345 with 2 decimals becomes 12.34.
                  mICREED.Fields.FieldByName("RECPCOST").SetValue(cost, False)                  ' Extended cost

                  If reverse Then
                     ' Distingwish voided
                     mICREED.Fields.FieldByName("RETURNQTY").SetValue(quantity, False)
                     ' For reversals, the return quantity and the home-currency cost fields all
                     ' take the same already-rounded extended cost.
                     mICREED.Fields.FieldByName("RECPCOSTHM").SetValue(cost, False)
                     mICREED.Fields.FieldByName("ORIGEXTHM").SetValue(cost, False)

                     'Backup old values
                     mICREED.Fields.FieldByName("PREVQTY").SetValue(quantity, False)
                     ' The previous-value fields repeat the current quantity and cost, so the
                     ' reversed line's before and after values match.
                     mICREED.Fields.FieldByName("PREVEXTCST").SetValue(cost, False)
                     mICREED.Fields.FieldByName("PREVEXTHM").SetValue(cost, False)
                  End If

                  mICREED.Fields.FieldByName("COMMENTS").SetValue(scmnt, False)

                  ' Serial and lot work happens only when a tracking table is supplied; without
                  ' one, the line is inserted with no tracking details.
                  If Not dtslprc Is Nothing Then
                     ' This is a string comparison, so a version such as "57A" passes and "55A"
                     ' falls through to DoSNLTPreAssignment.
                     If msAccpacICVersion >= "56A" Then
                        ' Serial or lot items get detail records written here. Other items on this
                        ' version are handed to DoSNLTPreAssignment instead.
                        If mICITEM.Fields.FieldByName("SERIALNO").Value OrElse mICITEM.Fields.FieldByName("LOTITEM").Value Then
                           Dim drSL As DataRow      'created in PreprocessInvoice and already expanded (one row per LOT/Serial)
                           Dim rows() As DataRow
                           'put in conditional so xref items are THE FIRST LINE ITEM
                           rows = dtslprc.Select("recQty > 0.0", "seqNo ASC")
                           ' Each selected row produces exactly one serial or lot detail record
                           ' under the current receipt line.
                           For Each drSL In rows 'each row this loop
                              If mICITEM.Fields.FieldByName("SERIALNO").Value Then  'serial tracked
                                 'insert serial number into list and receive qty in recQty
                                 sLOTSerialNumber = drSL("lotId")
                                 ' A failed lookup returns False before the receipt line is
                                 ' inserted. Detail or cross-reference records written for earlier
                                 ' rows are not removed here.
                                 If Not ICReadXserial(sLOTSerialNumber, salesLoc, bCommentUsed) Then
                                    Exit Function
                                 End If
                                 ' The same mask is applied to lotId for both the cross-reference
                                 ' and the detail record, so the two formatted numbers match.
                                 Dim sMask As String = ReadICSerialMask()
                                 'xRef non-existent serial numbers
                                 If Not reverse AndAlso Not bCommentUsed Then
                                    mICXSER.Fields.FieldByName("SERIALNUMF").SetValue(ApplyMask(drSL("lotId"), sMask), True)
                                    mICXSER.Fields.FieldByName("EXPIRYDATE").SetValue(SetAccpacSLTExpiryDate(drSL("expireDate")), False)
                                    mICXSER.Insert()
                                    ' NEXTSERFMT records the serial just inserted, and the item
                                    ' record is written back only if something actually changed.
                                    mICITEM.Fields.FieldByName("NEXTSERFMT").SetValue(mICXSER.Fields.FieldByName("SERIALNUMF").Value, False)
                                    If mICITEM.Dirty Then mICITEM.Update()
                                 End If
                                 mICREEDS.RecordGenerate(False)
                                 mICREEDS.Fields.FieldByName("SERIALNUMF").SetValue(ApplyMask(drSL("lotId"), sMask), True)
                                 ' The serial quantity is rounded to a whole number, so 2.5
                                 ' becomes Floor(3.0), which is 3, and 2.4 becomes 2. The recQty
                                 ' value itself is left untouched.
                                 Dim rcvQty As Long = Math.Floor(drSL("recQty") + 0.5)      're-use drSL("recQty") for available qty, never change drSL("recQty") afterward
                                 If reverse Then
                                    ' A reversal marks the serial as moved and puts the count in
                                    ' QTYMOVED instead of QTY.
                                    mICREEDS.Fields.FieldByName("MOVED").SetValue(True, False)
                                    mICREEDS.Fields.FieldByName("QTYMOVED").SetValue(rcvQty, False)
                                 Else
                                    mICREEDS.Fields.FieldByName("QTY").SetValue(rcvQty, False)
                                 End If
                                 mICREEDS.Insert()
                              Else  'lot-tracked
                                 sLOTSerialNumber = drSL("lotId")
                                 ' Same failure rule as for serials: return False before the
                                 ' receipt line is inserted.
                                 If Not ICReadXlot(sLOTSerialNumber, salesLoc, bCommentUsed) Then
                                    Exit Function
                                 End If
                                 Dim sMask As String = ReadICLotMask()
                                 'xRef non-existent lot numbers
                                 If Not reverse AndAlso Not bCommentUsed Then
                                    mICXLOT.Fields.FieldByName("LOTNUMF").SetValue(ApplyMask(drSL("lotId"), sMask), True)
                                    mICXLOT.Fields.FieldByName("EXPIRYDATE").SetValue(SetAccpacSLTExpiryDate(drSL("expireDate")), False)
                                    mICXLOT.Insert()
                                    ' NEXTLOTFMT records the lot just inserted, and the item is
                                    ' updated only when dirty.
                                    mICITEM.Fields.FieldByName("NEXTLOTFMT").SetValue(mICXLOT.Fields.FieldByName("LOTNUMF").Value, False)
                                    If mICITEM.Dirty Then mICITEM.Update()
                                 End If
                                 mICREEDL.RecordGenerate(False)
                                 mICREEDL.Fields.FieldByName("LOTNUMF").SetValue(ApplyMask(drSL("lotId"), sMask), True)
                                 mICREEDL.Fields.FieldByName("EXPIRYDATE").SetValue(SetAccpacSLTExpiryDate(drSL("expireDate")), False)
                                 ' Lot quantities keep recQty unrounded, unlike serial counts, and
                                 ' the same value also goes into the QTYSQ field.
                                 mICREEDL.Fields.FieldByName("QTY").SetValue(drSL("recQty"), False)
                                 mICREEDL.Fields.FieldByName("QTYSQ").SetValue(drSL("recQty"), False)
                                 If reverse Then
                                    ' A reversal additionally records the whole lot quantity as
                                    ' moved.
                                    mICREEDL.Fields.FieldByName("QTYMOVED").SetValue(drSL("recQty"), False)
                                    mICREEDL.Fields.FieldByName("QTYMOVEDSQ").SetValue(drSL("recQty"), False)
                                 End If
                                 mICREEDL.Insert()
                              End If
                           Next
                        ElseIf Not DoSNLTPreAssignment(dtslprc, transDate, reverse, salesLoc, cost1) Then  'also pre-issues
                           ' A failure from DoSNLTPreAssignment abandons the line before the
                           ' receipt line is inserted.
                           Exit Function
                        End If
                     Else
                        ' Below version 56A, every item with a tracking table goes through
                        ' DoSNLTPreAssignment, which is given the rounded unit cost.
                        If Not DoSNLTPreAssignment(dtslprc, transDate, reverse, salesLoc, cost1) Then
                           Exit Function
                        End If
                     End If
                  End If
               End If
            End If
         End If


         ' The line is inserted only after all its details are written. PROCESSCMD is then reset
         ' to 0 and Process is called again to commit.
         mICREED.Insert()

         'Reset the ICREED.PROCESSCMD field so APAR will reset it to 3 to process the next time.
         mICREED.Fields.FieldByName("PROCESSCMD").SetValue(0, False)

         'Process the ICREED, i.e. commits the changes onto the server
         mICREED.Process()

         'success
         CreateICReceiptDetail = True

      Catch ex As Exception
         'report the error
         ReportSAEError(ex)
      End Try
   End Function
#End Region

#End Region

#End Region
End Class    'public MISAEInterface
