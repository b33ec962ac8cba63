Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports CalmeRia.CalmeRiaGlobals
Imports IxviLor.Client.MIXMLFuncLib
Imports IxviLor.Globals.MIGlobalUtils
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win

Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

#Region "Private declarations"
#End Region

#Region "Utility functions"
    ''' <summary>
    ''' Walks the mask once, with each A, C, D, N, a, c or n taking the next id character, or a
    ''' space once id runs out. Other mask characters are copied as they are, and id characters
    ''' beyond the placeholders are dropped. For example, id "1234" with mask "AA-AAA" gives "12-34
    ''' ".
    ''' </summary>
    Private Function ApplyMask(ByVal id As String, ByVal msk As String) As String
        Dim i As Integer
        Dim t As String = ""
        Dim d As Integer = 0
        For i = 0 To msk.Length - 1
            Select Case msk.Chars(i)
                Case "A"c, "C"c, "D"c, "N"c, "a"c, "c"c, "n"c
                    If d < id.Length Then
                        t += CStr(id.Chars(d))
                        d += 1
                    Else
                        t += " "
                    End If
                Case Else
                    t += CStr(msk.Chars(i))
            End Select
        Next
        ApplyMask = t
    End Function

    ''' <summary>
    ''' True only for type 8 with a positive quantity or type 40 with a negative one; a zero
    ''' quantity never qualifies.
    ''' </summary>
    Private Function CheckNormalTran(ByVal typ As Integer, ByVal qty As Decimal) As Boolean
        CheckNormalTran = (typ = 8 And qty > 0) Or (typ = 40 And qty < 0)
    End Function

    Private Function SetAccpacSLTExpiryDate(ByVal s As String) As Date
        Dim d As Date = ConvertFromISODateString(s)

        ' This is a string comparison made character by character, so "55A" and "56A" take the cap
        ' while "56B" and "61A" do not.
        If msAccpacICVersion <= "56A" Then
            ' Any later year becomes 31 December 2047, and the original month and day are
            ' discarded.
            If d.Year > 2047 Then
                d = New Date(CInt("2047"), CInt("12"), CInt("31"))
            End If
        End If
        Return d
    End Function

    ''' <summary>
    ''' Converts to Double and tests the open interval (-0.0000005, 0.0000005), so 0.0000004 counts
    ''' as zero but 0.0000005 does not.
    ''' </summary>
    Public Function NearZero(ByVal dval As Decimal) As Boolean
        Return CDbl(dval) > -0.0000005 And CDbl(dval) < 0.0000005
    End Function
#End Region

#Region "Conversion control"
    ''' <summary>
    ''' Holds one column mapping: the sbm column name paired with its sae column name, plus a key
    ''' flag, a function key, a flush flag and a version that defaults to an empty string.
    ''' </summary>
    Private Class colCtrl
        Public sbmColumnName As String
        Public saeColumnName As String
        Public bKeyFlag As Boolean
        Public spcFuncKey As String
        Public bFlushEtcFlag As Boolean
        Public sVersion As String

        Public Sub New(ByVal sbmCol As String, ByVal saeCol As String, ByVal bkey As Boolean, ByVal bFlushEtc As Boolean, ByVal kyFun As String, Optional ByVal sver As String = "")
            sbmColumnName = sbmCol
            saeColumnName = saeCol
            bKeyFlag = bkey
            bFlushEtcFlag = bFlushEtc
            spcFuncKey = kyFun
            sVersion = sver
        End Sub
    End Class

    ''' <summary>
    ''' Holds one table conversion: the sbm table, its rotoId and its column mappings. bCmpLnk
    ''' defaults to True and both fk table names default to Nothing, while the constructor never
    ''' sets filter.
    ''' </summary>
    Private Class cvtCtrl
        Public sbmTableName As String
        Public rotoId As String
        Public colMap() As colCtrl
        Public bCmpLnk As Boolean
        Public fkTblNam1 As String
        Public fkTblNam2 As String
        Public filter As String

        Public Sub New(ByVal sbmTbl As String, ByVal roto As String, ByVal cols() As colCtrl, Optional ByVal bCmp As Boolean = True, Optional ByVal fkTbl1 As String = Nothing, Optional ByVal fkTbl2 As String = Nothing)
            sbmTableName = sbmTbl
            rotoId = roto
            colMap = cols
            bCmpLnk = bCmp
            fkTblNam1 = fkTbl1
            fkTblNam2 = fkTbl2
        End Sub
    End Class
#End Region

#Region "Enumerations"
    Private Enum DBLinkFlags As Integer
        ReadWrite = 0
        ''' <summary>
        ''' The brackets let the keyword ReadOnly serve as a member name.
        ''' </summary>
        [ReadOnly] = 1
        ReadUncommited = 2
        ReadWriteShared = 3
        ReadOnlyShared = 4
    End Enum

    Private Enum DBLinkType As Integer
        System = 0
        Company = 1
    End Enum

    Private Enum GLSrcTypes As Integer
        GLSRC_COST_ADJUST = 0
        GLSRC_CONSOLIDATED = 1
        GLSRC_IC_TRANSFER = 2
        GLSRC_MO_TRANSFER = 3
        GLSRC_PI_TRANSFER = 4
        GLSRC_PO_TRANSFER = 5
        GLSRC_STK_TRANSFER = 6
        GLSRC_SUPPLIER_TRANSFER = 7
        GLSRC_WO_TRANSFER = 8
    End Enum

    Private Enum ICADEDTypes As Integer
        QTY_INCREASE = 1
        QTY_DECREASE = 2
        COST_INCREASE = 3
        COST_DECREASE = 4
        BOTH_INCREASE = 5
        BOTH_DECREASE = 6
    End Enum

    Private Enum OrganizationType As Integer
        System = 0
        Company = 1
        Combined = 2
    End Enum
#End Region

End Class
