Imports System.Dynamic
Imports Xunit

Public Class DordeDexTests

    Private Shared Function Record(ParamArray pairs As Object()) As ExpandoObject
        Dim e As New ExpandoObject
        Dim d As IDictionary(Of String, Object) = e
        For i As Integer = 0 To pairs.Length - 1 Step 2
            d(CStr(pairs(i))) = pairs(i + 1)
        Next
        Return e
    End Function

    <Fact>
    Public Sub MapOnlyFillsMappedColumnsByMapNameOrColumnAndSkipsUnknownKeys()
        Dim dt As New DataTable("T")
        dt.Columns.Add("code", GetType(String))
        dt.Columns.Add("qty", GetType(Decimal))
        Dim map As New Dictionary(Of String, TableColDef) From {{"Id", New TableColDef("code")}, {"Quantity", New TableColDef("qty")}}
        Dim dr As DataRow = dt.NewRow()
        MI_IAPI.MapDataRow(dr, Record("Id", "A1", "qty", 3D, "extra", "x"), map, MapFormat.MapOnly, False)
        Assert.Equal("A1", dr("code"))
        Assert.Equal(3D, dr("qty"))
        ' Only MapOnly passes over a key that names no column.
        Assert.Throws(Of ArgumentException)(Sub() MI_IAPI.MapDataRow(dt.NewRow(), Record("extra", "x"), map, MapFormat.ColName, False))
        ' An update may send a read-only column back unchanged, also when it holds no value.
        Dim ro As New Dictionary(Of String, TableColDef) From {{"Id", New TableColDef("code", False, 0, True)}}
        MI_IAPI.MapDataRow(dt.NewRow(), Record("Id", Nothing), ro, MapFormat.MapOnly, True)
    End Sub

End Class
