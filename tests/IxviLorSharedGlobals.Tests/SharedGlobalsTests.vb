' Tests of IxviLor.SharedGlobals: escaping for SQL, DataTable filters and XML; a MemoryCache
' wrapper keyed by MIMemoryCacheKey that can drop or merge entries by table name; SqlParameter
' arrays converted to MISqlParameter lists and back; and registry values. The cache tests set a
' current MISession around their calls and clear it in Finally, so the session doesn't leak into
' other tests on the same thread.
Imports System.Data.SqlClient
Imports System.Runtime.Caching
Imports IxviLor.Globals
Imports IxviLor.SharedGlobals
Imports Microsoft.Win32
Imports Xunit

Public Class SharedGlobalsTests

    <Fact>
    Public Sub MIEncodingEscapesQuotesAndLikeCharacters()
        Assert.Equal("O''Neil", MIEncoding.SQLEncode("O'Neil"))
        ' With forLikeClause, %, _, [ and the backslash are each escaped with a backslash, while ]
        ' is left alone and the quote is still doubled.
        Assert.Equal("50\%\_x\[a] O''Ne\\", MIEncoding.SQLEncode("50%_x[a] O'Ne\", forLikeClause:=True))
        ' The filter form wraps %, *, [ and ] in brackets instead of using backslashes.
        Assert.Equal("50[%] [[]a[]][*]", MIEncoding.DataSetFilterEncode("50% [a]*"))
        Assert.Equal("a&lt;b&amp;c", MIEncoding.XMLEncode("a<b&c"))
        Assert.Equal("a<b&c", MIEncoding.XMLDecode("a&lt;b&amp;c"))
    End Sub

    <Fact>
    Public Sub MIMemoryCacheStoresAndInvalidatesByTable()
        MISession.setCurrentSession(New MISession("ORG1", "U1", "", "ENG", "MILANG"))
        Try
            ' The two keys differ by command and table name; the tableName is what
            ' RemoveObjectsByTable matches on.
            Dim itemKey = New MIMemoryCacheKey("Load", "SELECT * FROM MIITEM", tableName:="MIITEM").Value
            Dim suplKey = New MIMemoryCacheKey("Load", "SELECT * FROM MISUPL", tableName:="MISUPL").Value
            Dim table As New DataTable("MIITEM")
            ' An update filter is stored with the MIITEM table; removal by table must also leave
            ' no entry under the key with "[UpdateCacheFilter]" appended.
            MIMemoryCache.SetObject(itemKey, table, isAzureServer:=False, updateCacheFilter:="itemId = 'A'")
            MIMemoryCache.SetObject(suplKey, "suppliers")
            Assert.Same(table, MIMemoryCache.GetObject(Of DataTable)(itemKey))

            ' Only the MIITEM entry is removed; the MISUPL string stays cached.
            MIMemoryCache.RemoveObjectsByTable("MIITEM")
            Assert.Null(MIMemoryCache.GetObject(Of DataTable)(itemKey))
            Assert.False(MemoryCache.Default.Contains(itemKey & "[UpdateCacheFilter]"))
            Assert.Equal("suppliers", MIMemoryCache.GetObject(Of String)(suplKey))
            MIMemoryCache.RemoveObject(suplKey)
        Finally
            MISession.setCurrentSession(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub MIMemoryCacheMergesUpdatedRowsIntoACachedTable()
        ' This key has no command text, and its database and user match the session set below.
        Dim key = New MIMemoryCacheKey("Load", tableName:="MIITEM", currentDatabase:="ORG1", currentUserId:="U1").Value
        Dim cached As New DataTable("MIITEM")
        cached.Columns.Add("itemId")
        cached.Columns.Add("descr")
        ' With itemId as primary key, the updated row "A" can match the cached row "A", so Rows(0)
        ' shows the new description instead of the old one.
        cached.PrimaryKey = {cached.Columns(0)}
        cached.Rows.Add("A", "old")
        cached.AcceptChanges()
        MIMemoryCache.SetObject(key, cached, isAzureServer:=False, updateCacheFilter:="itemId = 'A'")
        MISession.setCurrentSession(New MISession("ORG1", "U1", "", "ENG", "MILANG"))
        Try
            ' Clone copies the schema, including the key, but no rows.
            Dim updated = cached.Clone()
            updated.Rows.Add("A", "new")
            MIMemoryCache.UpdateObjectsByTable("MIITEM", updated)
            Assert.Equal("new", MIMemoryCache.GetObject(Of DataTable)(key).Rows(0)("descr"))
            MIMemoryCache.RemoveObject(key)
        Finally
            MISession.setCurrentSession(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub MISqlParameterRoundTripsToSqlParameter()
        Dim tvp As New DataTable()
        tvp.Columns.Add("Id", GetType(Integer))
        tvp.Rows.Add(1)
        tvp.Rows.Add(2)
        Dim params = {New SqlParameter("@name", SqlDbType.NVarChar, 30) With {.Value = "Widget"},
                      New SqlParameter("@ids", SqlDbType.Structured) With {.TypeName = "dbo.IdList", .Value = tvp}}

        ' This is a full round trip: SqlParameter to MISqlParameter list and back to a
        ' SqlParameter array.
        Dim back = ToSqlParameterArray(ToMISqlParameterArrayList(params))

        Assert.Equal("@name", back(0).ParameterName)
        Assert.Equal(SqlDbType.NVarChar, back(0).SqlDbType)
        Assert.Equal(30, back(0).Size)
        Assert.Equal("Widget", back(0).Value)
        Assert.Equal(SqlDbType.Structured, back(1).SqlDbType)
        Assert.Equal("dbo.IdList", back(1).TypeName)
        Dim ids = DirectCast(back(1).Value, DataTable)
        ' The ids are compared as Long through CLng, so the check holds whatever integer type the
        ' column has after the round trip.
        Assert.Equal({1L, 2L}, ids.Rows.Cast(Of DataRow).Select(Function(r) CLng(r("Id"))))
    End Sub

    <Fact>
    Public Sub DataSetFilterEncodeLetsAFilterFindANameWithAQuote()
        Dim names As New DataTable()
        names.Columns.Add("Name")
        names.Rows.Add("O'Neil")
        ' The encoded prefix sits inside the filter's quotes with a % wildcard appended, and it
        ' must still match the name that has a quote.
        Dim found = names.Select("Name LIKE '" & MIEncoding.DataSetFilterEncode("O'N") & "%'")
        Assert.Equal({"O'Neil"}, found.Select(Function(r) CStr(r("Name"))))
    End Sub

    <Fact>
    Public Sub GuidAndBinaryParametersRoundTripAndKeyTheCacheByValue()
        Dim id As Guid = Guid.NewGuid()
        Dim back = ToSqlParameterArray(ToMISqlParameterArrayList({New SqlParameter("@id", SqlDbType.UniqueIdentifier) With {.Value = id}}))
        Assert.Equal(SqlDbType.UniqueIdentifier, back(0).SqlDbType)
        Assert.Equal(id, back(0).Value)

        ' The cache key must depend on the bytes of a binary parameter, not just on its type or
        ' length, so two arrays of equal length give different keys.
        Dim keyOf = Function(bytes As Byte()) New MIMemoryCacheKey("Load", "SELECT * FROM MIDOC WHERE hash = @h", currentDatabase:="ORG1", currentUserId:="U1",
                                                                   commandParameters:={New SqlParameter("@h", bytes)}).Value
        Assert.NotEqual(keyOf({1, 2}), keyOf({3, 4}))
    End Sub

    <Fact>
    Public Sub MIRegistrySetsAKeyOnceAndReportsWhatItChanged()
        Dim key As New MIRegistryKey With {.ParentHive = RegistryHive.CurrentUser, .SubKeyPath = "Software\IxviLorTests\Tls", .KeyName = "SecureProtocols", .KeyValue = &HA80}
        Try
            ' The first set reports Added, an identical repeat NoChange, and a set after the value
            ' changes Updated.
            Assert.Equal(MIRegistry.RegistryKeyModificationResult.Added, MIRegistry.SetRegistryKey(key))
            Assert.Equal(MIRegistry.RegistryKeyModificationResult.NoChange, MIRegistry.SetRegistryKey(key))
            Assert.True(MIRegistry.RegistryKeyValueMatches(key))
            key.KeyValue = &HA00
            Assert.False(MIRegistry.RegistryKeyValueMatches(key))
            Assert.Equal(MIRegistry.RegistryKeyModificationResult.Updated, MIRegistry.SetRegistryKey(key))
        Finally
            ' Passing False means no error if the tree is already gone; the whole test subtree is
            ' removed.
            Registry.CurrentUser.DeleteSubKeyTree("Software\IxviLorTests", False)
        End Try
    End Sub
End Class
