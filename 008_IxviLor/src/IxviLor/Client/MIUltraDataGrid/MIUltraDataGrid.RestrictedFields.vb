Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient

Imports IxviLor.Client.Database.IxviLorDB
Imports IxviLor.Client.Database
Imports N = Infragistics.Win.UltraWinGrid
Imports IxviLor.Client.Repository
Imports Infragistics.Shared

Namespace IxviLor.Client.MIUltraDataGrid
    Partial Public Class MIUltraDataGrid
        Inherits N.UltraGrid

#Region "Member Variables"
#End Region

#Region "Methods"
        ''' <summary>
        ''' Only calls ExcludeColFromChooser, so it decides which names to pass and does not itself
        ''' change any column. Every name is a hard-coded string, so renaming a column in the
        ''' database or DataTable means updating it here as well, or the old name stops matching.
        ''' </summary>
        Private Sub RemoveRestrictedFieldsFromChooser()
            'Purpose: Exclude columns not intended visibility in the Chooser UI
            ExcludeKeyFieldsFromColumnChooser()
            ' These names are passed whatever DataMember holds, so they apply to every table shown
            ' in this grid, after the key fields that ExcludeKeyFieldsFromColumnChooser handles.
            ExcludeColFromChooser("rowVer")
            ExcludeColFromChooser("fldXml")
            ExcludeColFromChooser("apDist")
            ExcludeColFromChooser("PORev")
            ExcludeColFromChooser("xvarPORev")
            ExcludeColFromChooser("bOptimistic")
            ExcludeColFromChooser("segId")
            'exclude PO fields from chooser if the module is not licensed; otherwise the fields will be left in the chooser
            If Not IxviLor.ClientGlobals.MIPermissions.CheckLicense(MIPermissions.SOModule, False, Nothing) Then
                ' Everything in this block is skipped when CheckLicense returns True for the
                ' MIPermissions.SOModule constant, so a licensed install keeps these names in the
                ' chooser unless a later step excludes them.
                ExcludeColFromChooser("pohId")
                ExcludeColFromChooser("xvarPOId")
                ExcludeColFromChooser("poId")
                ' This name is built by joining a column list, an "@", the tMILOGH table constant,
                ' a ">" and xvarPOId, so the text passed depends on the value of
                ' MIDBTables.tMILOGH and must match exactly how that related column is keyed.
                ExcludeColFromChooser("tranDate,userId,entry@" & MIDBTables.tMILOGH & ">xvarPOId")
                ExcludeColFromChooser("poDtl")
                ExcludeColFromChooser("mipodc")
                ExcludeColFromChooser("mipodcSansS")
                ExcludeColFromChooser("CEA")
                ExcludeColFromChooser("suplPref")
                ExcludeColFromChooser("supl_0")
                ExcludeColFromChooser("poUOfM")
                ExcludeColFromChooser("ordLstDate")
                ExcludeColFromChooser("ordLstDt")
                ExcludeColFromChooser("entry")
                ExcludeColFromChooser("podQty")

            End If
            ' DataMember is compared with each table constant in turn, and only the first matching
            ' Case runs. A table with no Case here gets only the shared, license and empty-caption
            ' exclusions.
            Select Case Me.DataMember
                Case MIDBTables.tMIACCT
                    ' acct19 through acct32 are listed one by one, so adding another numbered
                    ' column to this table means adding a matching line here.
                    ExcludeColFromChooser("acct19")
                    ExcludeColFromChooser("acct20")
                    ExcludeColFromChooser("acct21")
                    ExcludeColFromChooser("acct22")
                    ExcludeColFromChooser("acct23")
                    ExcludeColFromChooser("acct24")
                    ExcludeColFromChooser("acct25")
                    ExcludeColFromChooser("acct26")
                    ExcludeColFromChooser("acct27")
                    ExcludeColFromChooser("acct28")
                    ExcludeColFromChooser("acct29")
                    ExcludeColFromChooser("acct30")
                    ExcludeColFromChooser("acct31")
                    ExcludeColFromChooser("acct32")

                ' tMIACSTX, tMIITTX, tMIPOC, tMIPOD, tMIPOH and tMISUPL all exclude classAxis and
                ' tType, so renaming either column means changing each of those cases.
                Case MIDBTables.tMIACSTX
                    ExcludeColFromChooser("classAxis")
                    ExcludeColFromChooser("tType")
                ' tMIBINH and tMIMTBD both exclude xvarICId.
                Case MIDBTables.tMIBINH
                    ExcludeColFromChooser("xvarICId")
                ' Names such as lstUseDate and createDate recur under several tables. Each Case
                ' lists them on its own, so changing one table's list has no effect on another.
                Case MIDBTables.tMIBINQ
                    ExcludeColFromChooser("createDate")
                    ExcludeColFromChooser("lstUseDate")

                ' For tMIBOMD only revId is excluded. The BOM header case below handles its
                ' revision columns separately.
                Case MIDBTables.tMIBOMD
                    ExcludeColFromChooser("revId")

                Case MIDBTables.tMIBOMH
                    ' A related-table name of the form column@table>field, built from the tMIITEM
                    ' constant. The same pattern appears for descr further down this case.
                    ExcludeColFromChooser("bomItem@" & MIDBTables.tMIITEM & ">revId")
                    ExcludeColFromChooser("effStartDate")
                    ExcludeColFromChooser("effEndDate")
                    ExcludeColFromChooser("revDate")

                    ' Both the ...Date and ...Dt spellings are passed, so whichever of the two
                    ' names the bound table carries is covered.
                    ExcludeColFromChooser("effStartDt")
                    ExcludeColFromChooser("effEndDt")
                    ExcludeColFromChooser("revDt")

                    ExcludeColFromChooser("bomRev")
                    ExcludeColFromChooser("revCmnt")
                    ExcludeColFromChooser("isCurrentRev")
                    ExcludeColFromChooser("author")
                    ExcludeColFromChooser("ecoNum")
                    ExcludeColFromChooser("ovride")
                    ' Both the joined bomItem descr name and the plain descr are passed, covering
                    ' the related column and the table's own column.
                    ExcludeColFromChooser("bomItem@" & MIDBTables.tMIITEM & ">descr")
                    ExcludeColFromChooser("descr")
                    ExcludeColFromChooser("ecoDocPath")
                    ExcludeColFromChooser("opCnt")
                ' tMICAL and tMICCD each have a short fixed list with no further conditions.
                Case MIDBTables.tMICAL
                    ExcludeColFromChooser("sCalDate")
                Case MIDBTables.tMICCD
                    ExcludeColFromChooser("cultureId")
                    ExcludeColFromChooser("negDisp")
                    ExcludeColFromChooser("rateOper")
                    ExcludeColFromChooser("symPos")

                ' For tMIDLOC, exclude, glSeg and icLoc are plain column names passed like any
                ' other.
                Case MIDBTables.tMIDLOC
                    ExcludeColFromChooser("exclude")
                    ExcludeColFromChooser("glSeg")
                    ExcludeColFromChooser("icLoc")
                ' tMIGROUP hides shortcuts, permissions and hiddenUI.
                Case MIDBTables.tMIGROUP
                    ExcludeColFromChooser("shortcuts")
                    ExcludeColFromChooser("permissions")
                    ExcludeColFromChooser("hiddenUI")
                ' Here the name is passed as poRev, spelled differently from the shared PORev
                ' above, so both spellings reach ExcludeColFromChooser when this table is shown.
                Case MIDBTables.tMIICST
                    ExcludeColFromChooser("poRev")
                    ExcludeColFromChooser("transDate_dateunbound")

                ' For tMIILOC the iq quantity columns and two dates are excluded, plus the sales
                ' field joined through tMIITEM on itemId.
                Case MIDBTables.tMIILOC
                    ExcludeColFromChooser("iqStk")
                    ExcludeColFromChooser("iqWIP")
                    ExcludeColFromChooser("iqRes")
                    ExcludeColFromChooser("iqOrd")
                    ExcludeColFromChooser("lstPIDate")
                    ExcludeColFromChooser("lstUseDate")
                    ' Joined through itemId, whereas tMIWOD below uses partId with the same table
                    ' constant and field.
                    ExcludeColFromChooser("itemId@" & MIDBTables.tMIITEM & ">sales")
                Case MIDBTables.tMIITEM
                    ' For tMIITEM the tot quantity totals, sales and glacct are excluded, then the
                    ' a0 to a2 period start and end dates.
                    ExcludeColFromChooser("glacct")
                    ExcludeColFromChooser("totIqStk")
                    ExcludeColFromChooser("totIqWip")
                    ExcludeColFromChooser("totIqRes")
                    ExcludeColFromChooser("totIqOrd")
                    ExcludeColFromChooser("sales")

                    'Abstact Periods
                    ExcludeColFromChooser("a0StartDate")
                    ' The period pairs run a0 to a2. A further period column would need its own
                    ' pair of lines.
                    ExcludeColFromChooser("a0EndDate")
                    ExcludeColFromChooser("a1StartDate")
                    ExcludeColFromChooser("a1EndDate")
                    ExcludeColFromChooser("a2StartDate")
                    ExcludeColFromChooser("a2EndDate")

                    ' lstUseDate and lstPIDate are also passed for tMIILOC, so both tables drop
                    ' them.
                    ExcludeColFromChooser("lstUseDate")
                    ExcludeColFromChooser("lstPIDate")
                ' tMIITTX hides the same pair as tMIACSTX.
                Case MIDBTables.tMIITTX
                    ExcludeColFromChooser("classAxis")
                    ExcludeColFromChooser("tType")
                ' segId is already in the shared list above, so for tMIJOBH it is passed a second
                ' time.
                Case MIDBTables.tMIJOBH
                    ExcludeColFromChooser("segId")

                Case MIDBTables.tMILOGH
                    ' tMILOGH and tMILOGD both exclude tranDate_dateunbound, a column name
                    ' separate from any plain tranDate.
                    ExcludeColFromChooser("xvarSOId")
                    ExcludeColFromChooser("tranDate_dateunbound")
                Case MIDBTables.tMILOGD
                    ExcludeColFromChooser("recDate")
                    ExcludeColFromChooser("tranDate_dateunbound")
                Case MIDBTables.tMIMTBD
                    ' qtyAssigned and xvarICId are always excluded for tMIMTBD. The job columns
                    ' below depend on an option.
                    ExcludeColFromChooser("qtyAssigned")
                    ExcludeColFromChooser("xvarICId")

                    If MIPermissions.CheckEnabledOption(MIPermissions.SINGLE_JOB_TRACK_CONTROL) IsNot Nothing Then
                        ' Runs only when CheckEnabledOption returns a non-Nothing value for
                        ' SINGLE_JOB_TRACK_CONTROL, so with that option off the job columns stay
                        ' in the chooser.
                        ExcludeColFromChooser("jobId")
                        ' The jobName field joined from tMIJOBH through jobId is handled along
                        ' with the plain jobId.
                        ExcludeColFromChooser("jobId@" & MIDBTables.tMIJOBH & ">jobName")
                    End If
                Case MIDBTables.tMIMOMD
                    ' Keys off the Name of the top-level form hosting the grid, so renaming that
                    ' form changes which columns are hidden. With no Case Else, any other form
                    ' excludes nothing here.
                    Select Case Me.TopLevelControl.Name
                        Case "MIMODetails"
                            ' overRide is hidden only when the form is named MIMODetails. The same
                            ' grid on any other form keeps it.
                            ExcludeColFromChooser("overRide")
                    End Select
                Case MIDBTables.tMIMOH
                    ExcludeColFromChooser("ordDate")
                    ' These date columns, plus buildSales, oeOrdNo and opCnt, are always hidden
                    ' for tMIMOH. oeOrdNo_unbound depends on _canReadSalesOrders below.
                    ExcludeColFromChooser("startDate")
                    ExcludeColFromChooser("endDate")
                    ExcludeColFromChooser("releaseDate")
                    ExcludeColFromChooser("closeDate")
                    ExcludeColFromChooser("soShipDate")
                    ExcludeColFromChooser("buildSales")
                    ExcludeColFromChooser("oeOrdNo")
                    ExcludeColFromChooser("opCnt")
                    If Not _canReadSalesOrders Then ExcludeColFromChooser("oeOrdNo_unbound")


                ' tMIMOWR hides only pohRev. The same name is also passed for tMIMORD, tMIPOH and
                ' tMISHOPD.
                Case MIDBTables.tMIMOWR
                    ExcludeColFromChooser("pohRev")
                ' tMIMORD hides startISODt along with pohRev.
                Case MIDBTables.tMIMORD
                    ExcludeColFromChooser("startISODt")
                    ExcludeColFromChooser("pohRev")
                ' tMINBTH hides baseDate and startDate. tMINBTD hides tranDate.
                Case MIDBTables.tMINBTH
                    ExcludeColFromChooser("baseDate")
                    ExcludeColFromChooser("startDate")
                Case MIDBTables.tMINBTD
                    ExcludeColFromChooser("tranDate")
                ' tMINEED, tMINEEDD and tMINEEDH each list needNo and uniqItemLoc separately. A
                ' change to those names must be made in all three cases.
                Case MIDBTables.tMINEED
                    ExcludeColFromChooser("needNo")
                    ExcludeColFromChooser("uniqItemLoc")
                    ExcludeColFromChooser("beginDate")
                    ExcludeColFromChooser("endDate")
                Case MIDBTables.tMINEEDD
                    ExcludeColFromChooser("needNo")
                    ExcludeColFromChooser("uniqItemLoc")
                    ExcludeColFromChooser("uniqDay")
                    ' The four ISO date names here are also passed for tMINEEDH, in a different
                    ' order, which does not affect the outcome.
                    ExcludeColFromChooser("pooISODate")
                    ExcludeColFromChooser("mooISODate")
                    ExcludeColFromChooser("wooISODate")
                    ExcludeColFromChooser("reqISODate")

                Case MIDBTables.tMINEEDH
                    ExcludeColFromChooser("needNo")
                    ExcludeColFromChooser("uniqItemLoc")


                    ExcludeColFromChooser("mooISODate")
                    ' minWooDate is the one name in this case that tMINEEDD does not also list.
                    ExcludeColFromChooser("pooISODate")
                    ExcludeColFromChooser("reqISODate")
                    ExcludeColFromChooser("wooISODate")
                    ExcludeColFromChooser("minWooDate")

                ' For tMIPIBD the assigned, recorded and net quantity and WIP columns are excluded
                ' along with dateISO.
                Case MIDBTables.tMIPIBD
                    ExcludeColFromChooser("qtyAssigned")
                    ExcludeColFromChooser("wipAssigned")
                    ExcludeColFromChooser("recQty")
                    ExcludeColFromChooser("recWip")
                    ExcludeColFromChooser("netWip")
                    ExcludeColFromChooser("netQty")
                    ExcludeColFromChooser("dateISO")
                ' tMIPIBH hides selected and showRecorded.
                Case MIDBTables.tMIPIBH
                    ExcludeColFromChooser("selected")
                    ExcludeColFromChooser("showRecorded")
                ' tMIPOC hides both poDate and poDate_dateunbound, as separate column names.
                Case MIDBTables.tMIPOC
                    ExcludeColFromChooser("amtInvoiced")
                    ExcludeColFromChooser("descr")
                    ExcludeColFromChooser("poDate")
                    ExcludeColFromChooser("poDate_dateunbound")
                    ExcludeColFromChooser("tType")
                    ExcludeColFromChooser("classAxis")
                    ExcludeColFromChooser("rateOper")
                    ExcludeColFromChooser("invoiceNo")

                ' The tMIPOD case has three layers: names always excluded, one that depends on the
                ' direct parent's type, then a switch on the top-level form's name.
                Case MIDBTables.tMIPOD

                    'exclude ordered field from chooser unless grid is in the Dashboard
                    ExcludeColFromChooser("initDueDate")
                    ' These due and receipt dates are excluded for every host.
                    ExcludeColFromChooser("realDueDate")
                    ExcludeColFromChooser("promisedDate")
                    ExcludeColFromChooser("lastRecvDate")
                    ExcludeColFromChooser("cInvoiced")
                    ' invoiced is passed here for every host and again under MIPOClose and
                    ' MIPOMain below.
                    ExcludeColFromChooser("invoiced")
                    ' Because Not applies to the whole comparison, ordered is hidden everywhere
                    ' except when the grid's direct Parent has exactly the type name
                    ' IxviLorDashboards.MICustomAlert1Dashboard. Nesting the grid inside another
                    ' container on that dashboard changes Parent, so ordered would then be hidden.
                    If Not Me.Parent.GetType.FullName = "IxviLorDashboards.MICustomAlert1Dashboard" Then
                        ExcludeColFromChooser("ordered")
                    End If
                    ExcludeColFromChooser("received")
                    ExcludeColFromChooser("tType")
                    ExcludeColFromChooser("classAxis")
                    ExcludeColFromChooser("rateOper")
                    ExcludeColFromChooser("idDist")
                    ' The form-name switch adds to the exclusions above and never removes any. A
                    ' form name not listed adds nothing.
                    Select Case Me.TopLevelControl.Name
                        ' MIPOReceive also hides jobId and locId on top of qInvoiced.
                        Case "MIPOReceive"
                            ExcludeColFromChooser("jobId")
                            ExcludeColFromChooser("locId")
                            ExcludeColFromChooser("qInvoiced")
                        ' qInvoiced is excluded for MIPOReceive, MIPOClose, MIExpedite and
                        ' MIPOMain, but not for MIPOInvoice, so only the invoicing form keeps it
                        ' in the chooser.
                        Case "MIPOClose"
                            ExcludeColFromChooser("adCost")
                            ExcludeColFromChooser("closeAddCostSrc")
                            ExcludeColFromChooser("invoiced")
                            ExcludeColFromChooser("qInvoiced")
                        ' MIExpedite adds only qInvoiced.
                        Case "MIExpedite"
                            ExcludeColFromChooser("qInvoiced")
                        ' MIPOInvoice hides the three invoicing source columns instead of
                        ' qInvoiced.
                        Case "MIPOInvoice"
                            ExcludeColFromChooser("invoicedPOUnits")
                            ExcludeColFromChooser("amtToInvoiceSrc")
                            ExcludeColFromChooser("taxAmtToInvoiceSrc")
                        ' MIPOMain hides dStatus, unitWgt, adCost and invoiced, plus qInvoiced.
                        Case "MIPOMain"
                            ExcludeColFromChooser("dStatus")
                            ExcludeColFromChooser("unitWgt")
                            ExcludeColFromChooser("adCost")
                            ExcludeColFromChooser("invoiced")
                            ExcludeColFromChooser("qInvoiced")

                    End Select
                ' tMIPODC hides only poDate, not the _dateunbound variant that tMIPOC also passes.
                Case MIDBTables.tMIPODC
                    ExcludeColFromChooser("poDate")
                ' For tMIPOH the accounting columns, revision, currency-related columns and date
                ' columns are excluded, plus the supplier name joined from tMISUPL.
                Case MIDBTables.tMIPOH
                    ExcludeColFromChooser("apBatch")
                    ExcludeColFromChooser("apEntry")
                    ExcludeColFromChooser("acctId")
                    ExcludeColFromChooser("distId")
                    ExcludeColFromChooser("pohRev")

                    ExcludeColFromChooser("classAxis")
                    ExcludeColFromChooser("dateMatch")
                    ExcludeColFromChooser("rateOp")
                    ExcludeColFromChooser("spread")
                    ExcludeColFromChooser("tType")
                    ExcludeColFromChooser("ordDate")
                    ' prntDate, expDate and rateDate sit alongside ordDate and closeDate in this
                    ' date group.
                    ExcludeColFromChooser("prntDate")
                    ExcludeColFromChooser("expDate")
                    ExcludeColFromChooser("closeDate")
                    ExcludeColFromChooser("rateDate")
                    ' The supplier name is reached through suplId and the tMISUPL constant, so
                    ' this name changes if that constant's value changes.
                    ExcludeColFromChooser("suplId@" & MIDBTables.tMISUPL & ">name")

                ' tMIQSUP hides ordLstDate and basePrice. ordLstDate is also in the unlicensed
                ' block above and in tMISUPL.
                Case MIDBTables.tMIQSUP
                    ExcludeColFromChooser("ordLstDate")
                    ExcludeColFromChooser("basePrice")
                ' tMISCHAUT hides its schedule and ISO date columns and SOId.
                Case MIDBTables.tMISCHAUT
                    ExcludeColFromChooser("schedDate")
                    ExcludeColFromChooser("actISODate")
                    ExcludeColFromChooser("dateISO")
                    ExcludeColFromChooser("topISODate")
                    ExcludeColFromChooser("SOId")
                ' tMISCHID hides schNum together with its start, end, cut-off and initial dates.
                Case MIDBTables.tMISCHID
                    ExcludeColFromChooser("schNum") 'already visible from col header
                    ExcludeColFromChooser("startDate")
                    ExcludeColFromChooser("endDate")
                    ExcludeColFromChooser("exclSalesBefDate")
                    ExcludeColFromChooser("initDate")
                ' As in the BOM header case, both ...Date and ...Dt spellings are passed for the
                ' shortage dates.
                Case MIDBTables.tMISCHITEM
                    ExcludeColFromChooser("firstShortDate")
                    ExcludeColFromChooser("firstShortDt")
                    ExcludeColFromChooser("maxShortDate")
                    ExcludeColFromChooser("maxShortDt")
                ' tMISCHQTY hides only dateISO.
                Case MIDBTables.tMISCHQTY
                    ExcludeColFromChooser("dateISO")
                ' tMISHOPD hides pohRev, rdLineNbr and tranDate.
                Case MIDBTables.tMISHOPD
                    ExcludeColFromChooser("pohRev")
                    ExcludeColFromChooser("rdLineNbr")
                    ExcludeColFromChooser("tranDate")
                ' tMISHOPDP hides its two ISO date-time columns.
                Case MIDBTables.tMISHOPDP
                    ExcludeColFromChooser("dispatchISODt")
                    ExcludeColFromChooser("endISODt")
                ' tMISLND hides rcvdDate. tMISLPRC also passes rcvdDate.
                Case MIDBTables.tMISLND
                    ExcludeColFromChooser("rcvdDate")
                ' tMISLNH passes both expireDate and expireDate_dateunbound, covering both names.
                Case MIDBTables.tMISLNH
                    ExcludeColFromChooser("seqNo")
                    ExcludeColFromChooser("createDate")
                    ExcludeColFromChooser("expireDate")
                    ExcludeColFromChooser("expireDate_dateunbound")
                    ExcludeColFromChooser("lstUseDate")
                ' tMISLPRC hides lot, bin, WIP quantity, type and dates.
                Case MIDBTables.tMISLPRC
                    ExcludeColFromChooser("lotId")
                    ExcludeColFromChooser("binId")
                    ExcludeColFromChooser("qWip")
                    ExcludeColFromChooser("autoCreate")
                    ExcludeColFromChooser("xType")
                    ExcludeColFromChooser("expireDate")
                    ExcludeColFromChooser("rcvdDate")

                ' tMISLTD, tMISLTH and tMISLHIST all pass tranDate_dateunbound.
                Case MIDBTables.tMISLTD
                    ExcludeColFromChooser("tranDate_dateunbound")
                ' xvarPORev is also in the shared list, so for tMISLTH it reaches
                ' ExcludeColFromChooser twice.
                Case MIDBTables.tMISLTH
                    ExcludeColFromChooser("xvarPORev")
                    ExcludeColFromChooser("dcnt")
                    ExcludeColFromChooser("tranDate_dateunbound")
                ' assignedDate, xvarSOId and tranDate_dateunbound are hidden for every host.
                ' xvarSOId_unbound depends on the host below.
                Case MIDBTables.tMISLHIST
                    ExcludeColFromChooser("assignedDate")
                    ExcludeColFromChooser("xvarSOId")
                    ExcludeColFromChooser("tranDate_dateunbound")
                    ' Both conditions must hold: the top-level form is named MISLNumbers and this
                    ' grid instance is named WhereUsedDataGrid. Other grids showing this table
                    ' keep xvarSOId_unbound.
                    If Me.TopLevelControl.Name = "MISLNumbers" AndAlso Me.Name = "WhereUsedDataGrid" Then
                        ExcludeColFromChooser("xvarSOId_unbound")
                    End If
                ' tMISUPL hides account, distribution, email format, class and type columns and
                ' ordLstDate.
                Case MIDBTables.tMISUPL
                    ExcludeColFromChooser("acctId")
                    ExcludeColFromChooser("distId")
                    ExcludeColFromChooser("emailFmt")
                    ExcludeColFromChooser("classAxis")
                    ExcludeColFromChooser("tType")
                    ExcludeColFromChooser("ordLstDate")
                ' tMITOOL hides four tool date columns.
                Case MIDBTables.tMITOOL
                    ExcludeColFromChooser("maintDueDate")
                    ExcludeColFromChooser("exprDate")
                    ExcludeColFromChooser("lstUseDate")
                    ExcludeColFromChooser("recupDate")
                ' tMITXAUTH hides eight tax authority setting columns.
                Case MIDBTables.tMITXAUTH
                    ExcludeColFromChooser("expAcct")
                    ExcludeColFromChooser("expSep")
                    ExcludeColFromChooser("recovAcct")
                    ExcludeColFromChooser("auditLvl")
                    ExcludeColFromChooser("liability")
                    ExcludeColFromChooser("recoverable")
                    ExcludeColFromChooser("taxType")
                    ExcludeColFromChooser("recovRate")
                ' For tMITXGRP the surTax and surAuth columns run 1 to 5, each listed one by one.
                Case MIDBTables.tMITXGRP
                    ExcludeColFromChooser("surTax1")
                    ExcludeColFromChooser("surTax2")
                    ExcludeColFromChooser("surTax3")
                    ExcludeColFromChooser("surTax4")
                    ExcludeColFromChooser("surTax5")
                    ExcludeColFromChooser("surAuth1")
                    ExcludeColFromChooser("surAuth2")
                    ExcludeColFromChooser("surAuth3")
                    ExcludeColFromChooser("surAuth4")
                    ExcludeColFromChooser("surAuth5")
                    ExcludeColFromChooser("calcMethod")
                    ExcludeColFromChooser("transType")
                ' For tMITXRATE only itmRate5 through itmRate10 are excluded, so itmRate columns
                ' numbered below 5 are left to the other steps.
                Case MIDBTables.tMITXRATE
                    ExcludeColFromChooser("itmRate5")
                    ExcludeColFromChooser("itmRate6")
                    ExcludeColFromChooser("itmRate7")
                    ExcludeColFromChooser("itmRate8")
                    ExcludeColFromChooser("itmRate9")
                    ExcludeColFromChooser("itmRate10")
                ' tMIUSER hides account, domain, license, configuration, profile, language,
                ' password and serial number columns.
                Case MIDBTables.tMIUSER
                    ExcludeColFromChooser("acctType")
                    ExcludeColFromChooser("domainName")
                    ExcludeColFromChooser("licenseId")
                    ExcludeColFromChooser("config")
                    ExcludeColFromChooser("uiProfileId")
                    ExcludeColFromChooser("lang")
                    ExcludeColFromChooser("userPwd")
                    ExcludeColFromChooser("SFQSerialNum")
                ' tMIWCSD hides its four ISO time columns.
                Case MIDBTables.tMIWCSD
                    ExcludeColFromChooser("brkStartISOTime")
                    ExcludeColFromChooser("brkStopISOTime")
                    ExcludeColFromChooser("startISOTime")
                    ExcludeColFromChooser("stopISOTime")

                ' For tMIWOD, oeOrdNo_unbound is excluded for every host, unlike tMIMOH and
                ' tMIWOH, which check _canReadSalesOrders first.
                Case MIDBTables.tMIWOD
                    ExcludeColFromChooser("action")
                    ExcludeColFromChooser("qtyToProcess")
                    ExcludeColFromChooser("initStartDate")
                    ExcludeColFromChooser("realStartDate")
                    ExcludeColFromChooser("initEndDate")
                    ExcludeColFromChooser("realEndDate")
                    ExcludeColFromChooser("soShipDate")
                    ExcludeColFromChooser("oeOrdNo")
                    ' Unconditional here, so the sales-order permission has no effect on this
                    ' table.
                    ExcludeColFromChooser("oeOrdNo_unbound")
                    ExcludeColFromChooser("autoQty")
                    ' The sales field joined from tMIITEM through partId.
                    ExcludeColFromChooser("partId@" & MIDBTables.tMIITEM & ">sales")
                    ExcludeColFromChooser("icLoc")

                ' tMIWOH always hides releaseDate and oeOrdNo.
                Case MIDBTables.tMIWOH
                    ExcludeColFromChooser("releaseDate")
                    ExcludeColFromChooser("oeOrdNo")
                    ' oeOrdNo_unbound is excluded only when _canReadSalesOrders is False, so users
                    ' with that permission keep it in the chooser.
                    If Not _canReadSalesOrders Then
                        ExcludeColFromChooser("oeOrdNo_unbound")
                    End If
            End Select
            '==== auto-remove fields that lack a Caption (assume that they shouldn't show up in chooser)
            For Each dc As DataColumn In myTable.Columns
                ' Runs after every other step and walks myTable's DataColumns, not the grid's band
                ' columns, so only columns of that table are checked. A column already excluded
                ' above can be passed again here.
                If dc.Caption = "" Then ExcludeColFromChooser(dc.ColumnName)
            Next

        End Sub
#End Region

    End Class
End Namespace
