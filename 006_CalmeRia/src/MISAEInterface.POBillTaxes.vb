Option Strict Off
Option Explicit On

Imports IxviLor.ClientGlobals
Imports Toolkit
Imports Infragistics.Win
Imports IxviLor.NetControlLibrary

Partial Public Class MISAEInterface
	Inherits MIAccountingInterface

    ''' <summary>
    ''' Returns True only when a class-type-2 record for the authority, axis and class exists and is
    ''' read; a missing record or any exception gives False, and mTXCLASS stays on the record for
    ''' the caller to inspect.
    ''' </summary>
    Private Function ReadAccpacTXCLASS(ByVal authId As String, ByVal classid As Integer, ByVal classAxis As Integer) As Boolean

        ReadAccpacTXCLASS = False
        Try
            If mTXCLASS Is Nothing Then OpenView(mTXCLASS, "TX0001", True)
            mTXCLASS.Init()
            mTXCLASS.Fields.FieldByName("AUTHORITY").SetValue(authId, False)
            mTXCLASS.Fields.FieldByName("CLASSTYPE").SetValue(2, False) ' MI uses class type 2 to store tax classes
            mTXCLASS.Fields.FieldByName("CLASSAXIS").SetValue(classAxis, False)
            mTXCLASS.Fields.FieldByName("CLASS").SetValue(classid, False)
            If mTXCLASS.Exists Then
                ReadAccpacTXCLASS = mTXCLASS.Read(False)
            End If
        Catch ex As Exception
            ReportSAEError(ex)
        End Try
    End Function

    Private Sub CopyPOHTaxes(ByVal drPOH As DataRow, ByVal vendorName As String, ByVal dec As Integer)

        If CBool(MIConfigManager.Options.Item("poTaxSw")) AndAlso _
           MICompareEqual(drPOH.Item("suplId"), vendorName) AndAlso _
           MICompareEqual(drPOH.Item("taxGrp"), mAPIBH.Fields.FieldByName("CODETAXGRP").Value) Then
            ' Field IDs come from the first field of each five-field group and the loop adds i, so
            ' slots 2 to 5 must have consecutive IDs.
            Dim i As Integer, taxCode As Object, taxClassID As Integer, taxIncl As Boolean, baseTax As Decimal, taxFld As Integer = mAPIBH.Fields.FieldByName("TAXCLASS1").ID, _
                isFld As Integer = mAPIBH.Fields.FieldByName("SWTAXINCL1").ID, bfFld As Integer = mAPIBH.Fields.FieldByName("BASETAX1").ID
            For i = 0 To 4
                Dim enabled As Boolean = True
                taxCode = drPOH.Item("taxCode" & (i + 1).ToString)
                If Not IsDBNull(taxCode) AndAlso CStr(taxCode).Trim.Length > 0 Then
                    taxClassID = drPOH.Item("taxClass" & (i + 1).ToString)
                    taxIncl = CBool(drPOH.Item("taxIncl" & (i + 1).ToString))
                    baseTax = CDec(drPOH.Item("taxBase" & (i + 1).ToString))
                    ' If the class cannot be read, enabled stays True and only the class ID is
                    ' written.
                    If ReadAccpacTXCLASS(CStr(taxCode), taxClassID, drPOH.Item("classAxis")) Then ' check for the exempt flag here then initialize the tax information
                        enabled = mTXCLASS.Fields.FieldByName("EXEMPT").Value
                    End If
                Else
                    ' A null or blank code writes class 0 and leaves the included flag and base
                    ' untouched.
                    taxClassID = 0
                    taxIncl = False
                    baseTax = 0
                End If
                mAPIBH.Fields.FieldByID(taxFld + i).SetValue(taxClassID, True)
                ' The included flag and base are written only when the class was read and its
                ' EXEMPT value is false; Math.Round rounds halves to even, so 2.345 at dec 2 gives
                ' 2.34.
                If Not enabled Then
                    mAPIBH.Fields.FieldByID(isFld + i).SetValue(taxIncl, True)
                    mAPIBH.Fields.FieldByID(bfFld + i).SetValue(System.Math.Round(baseTax, dec), True)
                End If
            Next
        End If
    End Sub


    ' copy the taxes from the POD and POH to Accpac
    Private Sub CopyPODTaxes(ByVal drPOH As DataRow, ByVal vendorName As String, ByVal drProc As DataRow, ByVal dec As Integer)

        If CBool(MIConfigManager.Options.Item("poTaxSw")) AndAlso _
           MICompareEqual(drPOH.Item("suplId"), vendorName) AndAlso _
           MICompareEqual(drPOH.Item("taxGrp"), mAPIBH.Fields.FieldByName("CODETAXGRP").Value) Then
            Dim dr As DataRow = Nothing
            Dim relations As DataRelationCollection = drPOH.Table.ChildRelations
            Dim relation As DataRelation
            For Each relation In relations
                If relation.ChildTable.TableName.Equals("MIPOD") Then
                    ' Find assumes the MIPOD key is pohId, pohRev, podId in that order; no match
                    ' leaves dr Nothing and nothing is copied.
                    dr = relation.ChildTable.Rows.Find(New Object() {drPOH.Item("pohId"), drPOH.Item("pohRev"), drProc.Item("podId")})
                    Exit For
                End If
            Next
            If Not dr Is Nothing Then
                Dim i As Integer, defTax As Object, acpcTax As Object, taxClassID As Integer, acpTaxClassID As Integer, taxIncl As Boolean, acpTaxIncl As Object, taxRate As Decimal, baceTax As Decimal, _
                    taxFld As Integer = mAPIBD.Fields.FieldByName("TAXCLASS1").ID, isFld As Integer = mAPIBD.Fields.FieldByName("SWTAXINCL1").ID, bfFld As Integer = mAPIBD.Fields.FieldByName("BASETAX1").ID, rtFld As Integer = mAPIBD.Fields.FieldByName("RATETAX1").ID

                For i = 0 To 4
                    Dim calcTaxFlag As Boolean = True
                    defTax = dr.Item("taxCode" & (i + 1).ToString)
                    ' The header's code and class only decide acpTaxIncl; the detail line's own
                    ' values are written.
                    acpcTax = drPOH.Item("taxCode" & (i + 1).ToString)
                    If Not IsDBNull(defTax) AndAlso CStr(defTax).Trim.Length > 0 Then
                        taxClassID = dr.Item("taxClass" & (i + 1).ToString)
                        If Not IsDBNull(drPOH.Item("taxClass" & (i + 1).ToString)) Then acpTaxClassID = drPOH.Item("taxClass" & (i + 1).ToString) Else acpTaxClassID = 0
                        taxIncl = CBool(dr.Item("taxIncl" & (i + 1).ToString))
                        taxRate = CDec(dr.Item("taxRate" & (i + 1).ToString))
                        baceTax = CDec(dr.Item("taxBase" & (i + 1).ToString))
                        ' Prorates the base to the received quantity: taxBase 100, ordered 10,
                        ' qtyPOUnits 4 gives 40. Without a positive quantity the absolute source
                        ' amount is used, so -25 gives 25; ordered of zero keeps the full base.
                        If dr.Item("ordered") <> 0D Then
                            If drProc.Item("qtyPOUnits") > 0D Then
                                baceTax = baceTax * (System.Math.Abs(drProc.Item("qtyPOUnits")) / dr.Item("ordered"))
                            Else
                                baceTax = System.Math.Abs(drProc.Item("srcAmount"))
                            End If
                        End If
                        acpTaxIncl = False
                        ' Must run before the next read, which reuses mTXCLASS and replaces this
                        ' record.
                        If Not IsDBNull(acpcTax) AndAlso Not IsDBNull(drPOH.Item("taxClass" & (i + 1).ToString)) AndAlso ReadAccpacTXCLASS(CStr(acpcTax), acpTaxClassID, drPOH.Item("classAxis")) Then
                            acpTaxIncl = mTXCLASS.Fields.FieldByName("Exempt").Value
                        End If
                        If ReadAccpacTXCLASS(CStr(defTax), taxClassID, dr.Item("classAxis")) Then
                            ' A true header Exempt value leaves calcTaxFlag True, so only the
                            ' class is written for this slot.
                            If CBool(acpTaxIncl) Then
                                calcTaxFlag = True
                            Else
                                calcTaxFlag = mTXCLASS.Fields.FieldByName("EXEMPT").Value
                            End If
                        End If
                    Else
                        taxClassID = 0
                        taxIncl = False
                        baceTax = 0
                        taxRate = 0
                    End If
                    mAPIBD.Fields.FieldByID(taxFld + i).SetValue(taxClassID, True)
                    If Not calcTaxFlag Then
                        mAPIBD.Fields.FieldByID(isFld + i).SetValue(taxIncl, True)
                        mAPIBD.Fields.FieldByID(bfFld + i).SetValue(System.Math.Round(baceTax, dec), True)
                        ' The rate is rounded to five places whatever dec is.
                        mAPIBD.Fields.FieldByID(rtFld + i).SetValue(System.Math.Round(taxRate, 5), True)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' A positive quantity always means invoice; otherwise the rounded source amount decides, so
    ''' 0.004 at dec 2 is neither invoice nor credit note.
    ''' </summary>
    Private Function IsInvoice(ByVal dr As DataRow, ByVal dec As Integer) As Boolean

        If Not (dr.Item("qtyPOUnits") > 0) Then
            Return System.Math.Round(dr.Item("srcAmount"), dec) > 0
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' A negative quantity always means credit note; otherwise the source amount must stay negative
    ''' after rounding to dec places.
    ''' </summary>
    Private Function IsCreditNote(ByVal dr As DataRow, ByVal dec As Integer) As Boolean

        If Not (dr.Item("qtyPOUnits") < 0) Then
            Return System.Math.Round(dr.Item("srcAmount"), dec) < 0
        Else
            Return True
        End If
    End Function

End Class
