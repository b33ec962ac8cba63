Option Explicit On

Imports CalmeRia.MIAccountingEntities
Imports ILoader
Imports IxviLor.SharedGlobals
Imports IxviLor.ClientGlobals
Imports ZenveNor.Client

Partial Public Class LorsaNix
	Inherits MIAccountingInterface

#Region "Public Properties"

  ''' <summary>
  ''' Builds an empty table whose columns come from GetFieldsInfo and whose key comes from
  ''' GetPKInfo. Calling it again for a table that already exists only empties its rows and keeps
  ''' the old schema.
  ''' </summary>
  Public Sub CreateDataTable(ByVal tableName As String)
    Dim dt As DataTable
    Dim dc As DataColumn
    Dim fieldsInfo As Hashtable
    Dim alPK As ArrayList
    Dim dcaPK() As DataColumn

    If dataDS.Tables(tableName) IsNot Nothing Then
      dataDS.Tables(tableName).Clear()
      Exit Sub
    End If

    dt = New DataTable(tableName)
    fieldsInfo = Me.GetFieldsInfo(tableName)
    ' Columns are added in Hashtable enumeration order, which need not match the field layout of
    ' the record. A field type not listed below keeps DataColumn's default String type.
    For Each info As SimplyData.Item In fieldsInfo.Values
      dc = New DataColumn(info.name)
      Select Case info.type
        Case "String", "Char" : dc.DataType = GetType(String)
        Case "Long", "Short" : dc.DataType = GetType(Integer)
        Case "Boolean" : dc.DataType = GetType(Boolean)
        Case "Real" : dc.DataType = GetType(Double)
        Case "Date" : dc.DataType = GetType(DateTime)
      End Select
      dt.Columns.Add(dc)
    Next
    alPK = Me.GetPKInfo(tableName)
    ' For a table GetPKInfo does not know, the list is empty, ReDim gives a zero-length array, and
    ' the table gets no primary key.
    ReDim dcaPK(alPK.Count - 1)
    For i As Integer = 0 To alPK.Count - 1
      dcaPK(i) = dt.Columns(alPK(i))
    Next
    dt.PrimaryKey = dcaPK
    dataDS.Tables.Add(dt)
  End Sub

  ''' <summary>
  ''' Reads one record's fields from bytes into a new row, creating the table first if it is
  ''' missing.
  ''' </summary>
  Public Function AddRecordToDS(ByVal tableName As String, ByRef bytes() As Byte, Optional ByVal recordNum As Integer = 0) As DataRow
    If dataDS.Tables(tableName) Is Nothing Then CreateDataTable(tableName)
    Dim dr As DataRow = dataDS.Tables(tableName).NewRow
    Dim fieldsInfo As Hashtable = GetFieldsInfo(tableName)
    Dim iRecordOffset As Integer = 0

    ' bytes can hold several fixed-size records. With a record size of 120, recordNum 3 reads from
    ' offset 360, while zero or a negative number reads from offset 0.
    If recordNum > 0 Then
      iRecordOffset = recordNum * GetRecordSize(tableName)
    End If

    For Each info As SimplyData.Item In fieldsInfo.Values
      dr.Item(info.name) = info.GetValue(bytes, iRecordOffset)
    Next

    ' A row that breaks a table constraint, such as a repeated primary key, is not added, but it
    ' is still returned, detached from the table.
    Try
      dataDS.Tables(tableName).Rows.Add(dr)
    Catch ex As Exception

    End Try

    Return dr

  End Function

  ''' <summary>
  ''' Copies every field of the row back into the record bytes, the reverse of AddRecordToDS. Unlike
  ''' there, no record offset is passed to SetValue.
  ''' </summary>
  Public Sub UpdateRecordFromDS(ByVal tablename As String, ByVal dr As DataRow, ByRef bytes() As Byte)
    Dim fieldsInfo As Hashtable = Me.GetFieldsInfo(tablename)

    For Each info As SimplyData.Item In fieldsInfo.Values
      info.SetValue(bytes, dr.Item(info.name))
    Next
  End Sub

  ''' <summary>
  ''' Maps a table name to its key column names, in key order. The names must match field names from
  ''' GetFieldsInfo so that CreateDataTable can find the columns, and an unknown table name yields
  ''' an empty list.
  ''' </summary>
  Public Function GetPKInfo(ByVal tablename As Object) As ArrayList
      Dim arrList As New ArrayList
      Select Case tablename
          Case "tAccount", "tVendor", "tNxtPIds", "tInvent", "tInvLoc", "tSalOrdr", "tITRec", "tTBStat", "tVenTr", "tVenTrDt", "tProject", "tInvLot", "tCurrncy", "tActRang"
              arrList.Add("lId")
          ' These tables are keyed by lId together with lCompId. Their line tables in the next two
          ' cases key on lJEntId, lCompId and nLineNum.
          Case "tJourEnt", "tJEntLY", "tGJMsc", "tGJMscLY"
              arrList.Add("lId")
              arrList.Add("lCompId")
          Case "tJEntAct", "tJEntLYA"
              arrList.Add("lJEntId")
              arrList.Add("lCompId")
              arrList.Add("nLineNum")
          Case "tJEntTax", "tJEntLYT"
              arrList.Add("lJEntId")
              arrList.Add("lCompId")
              arrList.Add("nLineNum")
          Case "tVenUDF"
              arrList.Add("lVenId")
          Case "tVenTxDt"
              arrList.Add("lVenId")
              arrList.Add("lTaxAuth")
          Case "tActUDF"
              arrList.Add("lActId")
          Case "tInvByLn"
              arrList.Add("lInventId")
              arrList.Add("lInvLocId")
          Case "tInvUDF", "tInvExt", "tInvInfo"
              arrList.Add("lInventId")
          Case "tSOLine"
              arrList.Add("lSOId")
              arrList.Add("nLineNum")
          Case "tInvTxDt"
              arrList.Add("lInvId")
              arrList.Add("lTaxAuth")
          Case "tInvPrc"
              arrList.Add("lInventId")
              arrList.Add("lCurrncyId")
              arrList.Add("lPrcListId")
          Case "tTaxAuth"
              arrList.Add("lId")
              arrList.Add("lFirstRev")
          Case "tITLU"
              arrList.Add("lITRecId")
          Case "tITLULi", "tITRLine"
              arrList.Add("lITRecId")
              arrList.Add("nLineNum")
          Case "tCompShr"
              arrList.Add("lCompId")
          Case "tCompany"
              arrList.Add("lId")
          Case "tPrjUDF"
              arrList.Add("lPrjId")
          ' This is the widest key in the list, with five columns.
          Case "tJEntPrj", "tJEntLYP"
              arrList.Add("lJEntId")
              arrList.Add("nLineNumAc")
              arrList.Add("lCompId")
              arrList.Add("nLineNumPj")
              arrList.Add("lPrjId")
          Case "tITLULiP"
              arrList.Add("lITRecId")
              arrList.Add("nLineNumAc")
              arrList.Add("nLineNumPj")
          Case "tCompOth"
              arrList.Add("lCompId")
          Case "tInvBOM"
              arrList.Add("lInventId")
              arrList.Add("nLineNum")
          Case "tTaxCode"
              arrList.Add("lId")
              arrList.Add("lFirstRev")
          Case "tTxCdDtl"
              arrList.Add("lTaxId")
              arrList.Add("lTaxAuth")
              arrList.Add("lFirstRev")
          Case "tITLULiT"
              arrList.Add("lITRecId")
              arrList.Add("nLineNum")
              arrList.Add("lTaxAuth")
          Case "tITLUToT"
              arrList.Add("lITRecId")
              arrList.Add("lTaxAuth")
          Case "tActFBal"
              arrList.Add("lAcctId")
              arrList.Add("lCurrncyId")
              arrList.Add("lDeptId")
          ' Exchange rates are keyed on currency plus dtDate, so this key includes a DateTime
          ' column.
          Case "tCurrExR"
              arrList.Add("lCurrncyId")
              arrList.Add("dtDate")
      End Select
      Return arrList
  End Function

#End Region

End Class
