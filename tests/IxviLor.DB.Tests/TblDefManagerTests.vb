Imports IxviLor.TblDefManager
Imports Xunit

''' <summary>The reverse of a field's display (pick-list label, mask) that 018's UnformattedColValue uses.</summary>
Public Class TblDefManagerTests

    <Fact>
    Public Sub PickListLabelsAndMaskedTextGoBackToStoredValues()
        Dim ds As New DataSet("TableDefs")
        Dim t As DataTable = ds.Tables.Add("MIITEM")
        For Each c In {"COLUMN_NAME", "TYPE_NAME", "MASK", "PRESENTS_LIST", "PRESENTS_VALUES"}
            t.Columns.Add(c, GetType(String))
        Next
        t.Rows.Add("track", "smallint", Nothing, """None"",""Lot"",""Serial""", "0,1,2")
        t.Rows.Add("itemId", "char", "AA-999", Nothing, Nothing)
        Dim path As String = IO.Path.GetTempFileName()
        Try
            ds.WriteXml(path, XmlWriteMode.WriteSchema)
            MITblDefManager.LoadFromXML(path)
            Assert.Equal(1, MITblDefManager.GetPresentsValue("MIITEM", "track", "lot"))
            Assert.Equal(2, MITblDefManager.GetPresentsValue("MIITEM", "track", "2"))
            Assert.Null(MITblDefManager.GetPresentsValue("MIITEM", "track", "Bulk"))
            Assert.Equal("AB123", MITblDefManager.GetUnmaskedStringFromFieldMask("MIITEM", "itemId", "AB-123"))
            Assert.Equal("AB12", MITblDefManager.GetUnmaskedStringFromFieldMask("MIITEM", "itemId", "AB12"))
            Assert.Equal("x-1", MITblDefManager.GetUnmaskedStringFromFieldMask("MIITEM", "descr", "x-1"))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

End Class
