Option Strict Off
Option Explicit On 

#Region "Imports statements"

Imports IxviLor.NetControlLibrary.WinFormsUI
Imports IxviLor.NetControlLibrary.SharedCode
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.ClientGlobals
Imports IxviLor
Imports System.ServiceProcess
Imports System.Collections.Generic

#End Region

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    'only relevant when mapping is being used


    ''' <summary>
    ''' Fills soTable with demand rows from two optional sources picked by readTypes: shipped sales
    ''' invoice lines, then lines of estimate orders. Each line is matched to an MIITEM row through
    ''' its sales reference and to a location, and is either added as a new row or added onto the
    ''' quantity of a row with the same key. Both sources read their records with label-and-GoTo
    ''' loops. Each loop does one Fetch per record and ends when Fetch returns False or the status
    ''' form has been closed.
    ''' </summary>
    Public Overrides Sub ReadSalesInvoiceInfo(ByRef soTable As System.Data.DataTable, ByVal salesLoc As String, ByVal qScale As Decimal, _
    ByVal dateOffset As Integer, ByVal offsetUnits As String, ByVal fromDate As Date, ByVal toDate As Date, ByVal locId As String, ByVal fromOrdRef As String, ByVal toOrdRef As String, itemFilter As String, readTypes As List(Of readSalesInvoiceTypes), Optional locsRows() As DataRow = Nothing)
        ' mustLogOff is True only when this call made the connection, so the Finally block closes
        ' only a session that it opened itself.
        Dim mustLogOff As Boolean = False
        If Not IsLoggedOn Then
            If Not LogOn(False, False) Then
                Exit Sub
            Else
                mustLogOff = True
            End If
        End If

        ' The Using block disposes the component and its dataset when the read ends. The MIITEM
        ' and MIDLOC tables are used only inside it.
        Using mimisrcecomp As IxviLor.Client.MISourceComponent.MISourceComponent = New IxviLor.Client.MISourceComponent.MISourceComponent()
            Dim mystructure As MyStructureClass = New MyStructureClass()
            mystructure.TableName = "MIITEM"
            mystructure.IsReadOnly = True
            mystructure.PageSize = 0
            mystructure.ImplicitList = ""
            ' Only items with a non-blank sales reference are loaded, because lines are matched on
            ' that column. itemFilter is added unchanged as one more ANDed clause, for example
            ' "... AND (itemId LIKE 'A%')".
            mystructure.TableFilter = "MIITEM.sales <> '' AND MIITEM.sales <> ' '"
            If (Not itemFilter Is Nothing) Then
                mystructure.TableFilter &= String.Format(" AND ({0})", itemFilter)
            End If

            mimisrcecomp.ListCollection.Add(mystructure)

            Dim mystructure2 As MyStructureClass = New MyStructureClass()
            mystructure2.TableName = "MIDLOC"
            mystructure2.IsReadOnly = True
            ' The MIDLOC rows that are loaded decide how locId is filled later. The mapped marker
            ' loads every location that has an icLoc. A real locId loads the single row for it,
            ' with its quotes doubled. An empty or Nothing locId sets no filter.
            If Not locId Is Nothing AndAlso locId = strMAPPED Then
                mystructure2.PageSize = -1
                mystructure2.TableFilter = "icLoc <> '' AND icLoc <> ' '"
            ElseIf Not locId Is Nothing AndAlso locId.Length > 0 Then
                mystructure2.PageSize = 1
                mystructure2.TableFilter = String.Format("locId = '{0}'", locId.Replace("'", "''"))
            Else
                mystructure2.PageSize = 0
            End If

            mystructure2.ImplicitList = ""
            mimisrcecomp.ListCollection.Add(mystructure2)

            ' This must run before any Select on DS.Tables("MIITEM") or DS.Tables("MIDLOC")
            ' further down.
            mimisrcecomp.CreateDataSet(False, False)

            ' The form is also the abort signal: if the user closes it, Visible becomes False and
            ' the read loops stop.
            Dim statFrm As New MIConnectStatus(InterfaceDisplayName())
            statFrm.Show()

            Try
                Dim whereclause As String
                Dim msgArgs() As String
                Dim itemRows() As DataRow

                If readTypes.Contains(readSalesInvoiceTypes.salesInvoices) Then
                    ' The dates are written as unquoted yyyyMMdd numbers, so EXPDATE is compared
                    ' as a number.
                    whereclause = String.Format("LINETYPE = 1 AND EXPDATE >= {0} AND EXPDATE <= {1}", fromDate.ToString("yyyyMMdd"), toDate.ToString("yyyyMMdd"))
                    If Not salesLoc Is Nothing AndAlso salesLoc.Length > 0 Then
                        ' salesLoc holds locations separated by pipes. "A|B" adds ' AND (LOCATION
                        ' = "A" OR LOCATION = "B")', and a single "A" adds ' AND LOCATION = "A"'.
                        Dim locAry() As String = salesLoc.Split("|"c)
                        If locAry.Length = 1 Then
                            whereclause &= String.Format(" AND LOCATION = ""{0}""", locAry(0))
                        Else
                            Dim locFilter As String = ""
                            For Each theLoc As String In locAry
                                If locFilter.Length > 0 Then locFilter &= " OR "
                                locFilter &= String.Format("LOCATION = ""{0}""", theLoc)
                            Next
                            whereclause &= String.Format(" AND ({0})", locFilter)
                        End If
                    End If
                    ' The order-number bounds are compared as strings, with trailing blanks
                    ' removed, and only apply when they are not blank. The estimates read below
                    ' has no such range.
                    If Not fromOrdRef Is Nothing AndAlso fromOrdRef.Trim.Length > 0 Then
                        whereclause &= String.Format(" AND ORDNUMBER >= ""{0}""", fromOrdRef.TrimEnd())
                    End If
                    If Not toOrdRef Is Nothing AndAlso toOrdRef.Trim.Length > 0 Then
                        whereclause &= String.Format(" AND ORDNUMBER <= ""{0}""", toOrdRef.TrimEnd())
                    End If
                    OpenView(mOEINVD, "OE0400", True)
                    mOEINVD.Init()
                    'Browse/Filter data
                    mOEINVD.Browse(whereclause, True)
                    ' Jumps past the loop body to the first Fetch, so that the body only ever runs
                    ' on a record that has been fetched.
                    GoTo InvdErrHndlr

fetchInvoices:
                    ' msgArgs(0) holds the order number. It is used both in the status text and as
                    ' the first key for soTable.
                    msgArgs = New String(0) {}
                    Dim Keys(2) As Object
                    msgArgs(0) = mOEINVD.Fields.FieldByName("ORDNUMBER").Value

                    statFrm.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingInvoicesStatus", msgArgs), 0)

                    ' The shipped quantity is converted to stocking units. For example, 3 shipped
                    ' with UNITCONV 12 gives 36, and a qScale of 0.5 then makes soqty 18.
                    Dim qordout As Decimal = mOEINVD.Fields.FieldByName("QTYSHIPPED").Value * mOEINVD.Fields.FieldByName("UNITCONV").Value
                    Dim itemNumber As String = mOEINVD.Fields.FieldByName("ITEM").Value
                    Dim whereclause2 As String = String.Format("sales = '{0}'", CStr(JoinItemRef(mOEINVD.Fields.FieldByName("UNFMTITEM").Value, mOEINVD.Fields.FieldByName("ITEM").Value)).Replace("'", "''"))

                    'select itemid from miitem where sales = 'xxx'
                    ' add to datarow
                    itemRows = mimisrcecomp.DS.Tables("MIITEM").Select(whereclause2)
                    ' A line whose sales reference matches no loaded MIITEM row is skipped without
                    ' any row being created. When several rows match, only the first is used.
                    If itemRows.Length > 0 Then
                        Dim itemid As String = itemRows(0).Item("itemId")
                        Dim soqty As Decimal = qordout * qScale

                        'get row  --(check soId too, do not know if that makes things slower
                        Keys(0) = msgArgs(0)
                        Keys(1) = mOEINVD.Fields.FieldByName("DETAILNUM").Value
                        Keys(2) = itemid
                        ' Find needs soTable to have a three-column primary key in the order soId,
                        ' soLine, itemId. When a second invoice has the same key, its quantity is
                        ' added to the row: 18 and then 6 gives a qOrd of 24.
                        Dim foundRow = soTable.Rows.Find(Keys)
                        'update row
                        If Not foundRow Is Nothing Then
                            foundRow("qOrd") += soqty
                        Else 'add row
                            foundRow = soTable.NewRow
                            foundRow("soId") = msgArgs(0)
                            foundRow("soLine") = mOEINVD.Fields.FieldByName("DETAILNUM").Value
                            foundRow("itemId") = itemid
                            foundRow("salesId") = itemNumber
                            foundRow("qOrd") = soqty
                            ' The ship date is moved by dateOffset in offsetUnits before it is
                            ' stored as the demand date.
                            If mOEINVD.Fields.FieldByName("EXPDATE").Value Is Nothing = False Then
                                foundRow("ordDate") = MIUtils.OffsetDate(CDate(mOEINVD.Fields.FieldByName("EXPDATE").Value), dateOffset, offsetUnits)
                            Else
                                foundRow("ordDate") = DBNull.Value
                            End If
                            ' A fixed locId is used as it is. Lookup by the accounting LOCATION
                            ' happens only in mapped mode or when no locId was given.
                            If Not locId Is Nothing AndAlso locId.Length > 0 AndAlso locId <> strMAPPED Then
                                foundRow("locId") = locId
                            Else
                                ' lookup LocId
                                Dim whereclause3 As String
                                Dim LocRows() As DataRow
                                whereclause3 = "icLoc = '" & CStr(mOEINVD.Fields.FieldByName("LOCATION").Value).Replace("'", "''") & "'"
                                LocRows = mimisrcecomp.DS.Tables("MIDLOC").Select(whereclause3)
                                ' When no location matches, the new row is dropped before it is
                                ' added. Control goes straight to the next Fetch and skips the
                                ' abort check for this line.
                                If LocRows.Length = 0 Then GoTo InvdErrHndlr
                                foundRow("locId") = LocRows(0).Item("locId")
                            End If
                            foundRow("extraData") = ""
                            soTable.Rows.Add(foundRow)
                        End If

                    End If

                    ' The abort check runs once for each invoice line that has been processed.
                    If Not statFrm.Visible Then
                        UserAbort()
                        GoTo EndInvoices
                    End If

InvdErrHndlr:
                    ' Fetch returning False ends the invoice loop, and control falls through to
                    ' EndInvoices.
                    If mOEINVD.Fetch(False) Then GoTo fetchInvoices
                End If
EndInvoices:

                If readTypes.Contains(readSalesInvoiceTypes.estimates) Then
                    Dim oeordhFieldSet As Array
                    Dim oeordhFieldSet2 As Array

                    ' The two one-element lists link the header and detail views to each other
                    ' through Compose. This must be done before either view is browsed.
                    oeordhFieldSet = CreateAccpacCmpList(6)
                    oeordhFieldSet2 = CreateAccpacCmpList(1)

                    whereclause = "TYPE = 4"

                    ' The detail filter repeats the invoice date and location rules but reads only
                    ' ordered lines. The header filter only selects TYPE = 4.
                    Dim whereclause2 As String = String.Format("LINETYPE = 1 AND EXPDATE >= {0} AND EXPDATE <= {1}", fromDate.ToString("yyyyMMdd"), toDate.ToString("yyyyMMdd"))
                    If Not salesLoc Is Nothing AndAlso salesLoc.Length > 0 Then
                        Dim locAry() As String = salesLoc.Split("|"c)
                        If locAry.Length = 1 Then
                            whereclause2 &= String.Format(" AND LOCATION = ""{0}""", locAry(0))
                        Else
                            Dim locFilter As String = ""
                            For Each theLoc As String In locAry
                                If locFilter.Length > 0 Then locFilter &= " OR "
                                locFilter &= String.Format("LOCATION = ""{0}""", theLoc)
                            Next
                            whereclause2 &= String.Format(" AND ({0})", locFilter)
                        End If
                    End If

                    OpenView(mOEORDH, "OE0520", True)
                    OpenView(mOEORDD, "OE0500", True)

                    oeordhFieldSet(0) = mOEORDD
                    oeordhFieldSet2(0) = mOEORDH

                    mOEORDH.Compose(oeordhFieldSet)
                    mOEORDD.Compose(oeordhFieldSet2)

                    mOEORDH.GoTop()

                    'Browse/Filter data
                    mOEORDH.Browse(whereclause, True)
                    ' Jumps to the first header Fetch, in the same way as the invoice loop.
                    GoTo EndMwBrws
fetchMw:
                    Dim somsgArgs(0) As String
                    Dim Keys(2) As Object
                    somsgArgs(0) = mOEORDH.Fields.FieldByName("ORDNUMBER").Value

                    statFrm.UpdateStatus(MIUtils.MessageReplace(rmLocal, "readingSOsstatus", somsgArgs), 0)

                    'submit another browse for estimates the line item level
                    mOEORDD.Browse(whereclause2, True)
                    GoTo EndDtlBrws
fetchDtl:
                    ' Estimates use the ordered quantity, not the shipped quantity, and are scaled
                    ' the same way as invoice lines.
                    Dim qordout As Decimal = mOEORDD.Fields.FieldByName("QTYORDERED").Value * mOEORDD.Fields.FieldByName("UNITCONV").Value
                    Dim itemNumber As String = mOEORDD.Fields.FieldByName("ITEM").Value
                    Dim whereclause3 As String = String.Format("sales = '{0}'", CStr(JoinItemRef(mOEORDD.Fields.FieldByName("UNFMTITEM").Value, mOEORDD.Fields.FieldByName("ITEM").Value)).Replace("'", "''"))

                    'select itemid from miitem where sales = 'xxx'
                    ' add to datarow
                    itemRows = mimisrcecomp.DS.Tables("MIITEM").Select(whereclause3)
                    If itemRows.Length > 0 Then
                        Dim itemid As String = itemRows(0).Item("itemId")
                        Dim soqty As Decimal = qordout * qScale

                        'get row  --(check soId too, do not know if that makes things slower
                        Dim foundRow As DataRow

                        Keys(0) = somsgArgs(0)
                        Keys(1) = mOEORDD.Fields.FieldByName("DETAILNUM").Value
                        Keys(2) = itemid
                        foundRow = soTable.Rows.Find(Keys)
                        'update row
                        If Not foundRow Is Nothing Then
                            foundRow("qOrd") += soqty
                        Else 'add row
                            foundRow = soTable.NewRow
                            foundRow("soId") = somsgArgs(0)
                            foundRow("soLine") = mOEORDD.Fields.FieldByName("DETAILNUM").Value
                            foundRow("itemId") = itemid
                            foundRow("salesId") = itemNumber
                            foundRow("qOrd") = soqty
                            ' Here EXPDATE is stored without OffsetDate, so dateOffset does not
                            ' apply to estimate rows.
                            foundRow("ordDate") = mOEORDD.Fields.FieldByName("EXPDATE").Value
                            If Not locId Is Nothing AndAlso locId.Length > 0 AndAlso locId <> strMAPPED Then
                                foundRow("locId") = locId
                            Else
                                ' lookup LocId
                                Dim whereclause4 As String
                                Dim LocRows() As DataRow
                                whereclause4 = String.Format("icLoc = '{0}'", CStr(mOEORDD.Fields.FieldByName("LOCATION").Value).Replace("'", "''"))
                                LocRows = mimisrcecomp.DS.Tables("MIDLOC").Select(whereclause4)
                                ' When a line's location does not map, its row is dropped and the
                                ' next detail line is fetched.
                                If LocRows.Length = 0 Then GoTo EndDtlBrws
                                foundRow("locId") = LocRows(0).Item("locId")
                            End If
                            foundRow("extraData") = ""
                            soTable.Rows.Add(foundRow)

                        End If

                    End If
EndDtlBrws:
                    'loop until all data is read.
                    If mOEORDD.Fetch(False) Then GoTo fetchDtl
                    ' For estimates, the abort check only runs after all lines of a header have
                    ' been read.
                    If Not statFrm.Visible Then
                        UserAbort()
                        GoTo EndEstimates
                    End If
EndMwBrws:
                    'loop until all data is read.
                    If mOEORDH.Fetch(False) Then GoTo fetchMw
                End If
EndEstimates:

            Catch ex As Exception
                ' An exception stops both loops. Rows already added stay in soTable, and the error
                ' is passed to ReportSAEError.
                ReportSAEError(ex)
            Finally
                If mustLogOff Then LogOff(False)

                ' The status form is closed whether the read ended normally, was aborted or
                ' failed.
                statFrm.Close()
            End Try

        End Using

        ' Runs after the component is disposed, so it shows whatever errTable has gathered,
        ' including errors reported in the Catch block.
        MIShowErrors.CheckForErrors(errTable, "", True, False, "")
    End Sub

End Class
