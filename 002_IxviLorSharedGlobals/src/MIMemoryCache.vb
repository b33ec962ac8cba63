Imports System.Runtime.Caching

''' <summary>
''' System.Runtime.Caching.MemoryCache extension class.
''' This class should be used when storing objects in the memory cache to ensure consistency of storing (and retrieving) objects in the cache.
''' All memory cache access (adding items to the cache, retrieving items from the cache, and invalidiating items in the cache) should use the methods within this class.
''' The exception to this rule would be if the System.Runtime.Caching.MemoryCache.Contains() method is to be used.
''' </summary>
Public Class MIMemoryCache

#Region " Constants "
    ''' <summary>
    ''' Companion entries use the main key plus one of these suffixes, so key K gives K[Policy] and
    ''' K[UpdateCacheFilter]. Bulk removal and update tell companions apart by EndsWith, so a main
    ''' key must not end with either suffix.
    ''' </summary>
    Const CacheItemPolicyKeySuffix As String = "[Policy]"
    Const UpdateCacheFilterKeySuffix As String = "[UpdateCacheFilter]"
#End Region

#Region " Get Objects "

    ''' <summary>
    ''' Retrieve an object of any type previously stored in the cache
    ''' </summary>
    Public Shared Function GetObject(Of T)(key As String) As T
        ' A missing key yields Nothing, which CType turns into the default of T (0 for Integer).
        ' An entry of another type throws InvalidCastException.
        Return CType(MemoryCache.Default(key), T)
    End Function

    ''' <summary>
    ''' Retrieve a CacheItemPolicy object previously stored in the cache
    ''' </summary>
    Private Shared Function GetObjectPolicy(key As String) As CacheItemPolicy
        ' Returns the policy saved beside the main entry, or Nothing when none was stored.
        Return GetObject(Of CacheItemPolicy)($"{key}{CacheItemPolicyKeySuffix}")
    End Function

    ''' <summary>
    ''' Retrieve a the filter to use during a cache update previously stored in the cache
    ''' </summary>
    Private Shared Function GetUpdateCacheFilter(key As String) As String
        Return GetObject(Of String)($"{key}{UpdateCacheFilterKeySuffix}")
    End Function

#End Region

#Region " Set Objects "

    ''' <summary>
    ''' Add an object to the memory cache.  Also sets the updateCacheFilter string (if specified) which is used for making consistency updates when updating the underlying data.
    ''' </summary>
    ''' <typeparam name="T">Any object type</typeparam>
    ''' <param name="key">The key to use when setting the item into the cache</param>
    ''' <param name="cacheObject">The object to store in the cache</param>
    ''' <param name="policy">Defaults to 1 minute sliding expiration.  Set this value accordingly if you wish to use something different.</param>
    ''' <param name="updateCacheFilter">When updating the underlying data, set this into the "Where" clause for an UPDATE statement (for the underlying data)</param>
    Public Shared Sub SetObject(Of T)(key As String, cacheObject As T, Optional policy As CacheItemPolicy = Nothing, Optional updateCacheFilter As String = Nothing)
        ' A Nothing key or object stores nothing and raises no error; a value-type T is never
        ' Nothing here.
        If key Is Nothing OrElse cacheObject Is Nothing Then Exit Sub
        ' store the cacheObject and corresponding key
        With MemoryCache.Default
            ' Without a given policy, the one-minute sliding default applies. When a filter is
            ' given, this same policy object is also saved as a companion.
            Dim cPolicy As CacheItemPolicy = If(policy, DefaultPolicy)
            .Set(key, cacheObject, cPolicy)

            ' Set replaces any existing entry under the same key. Without a filter, companions
            ' from an earlier call are left as they were.
            If updateCacheFilter IsNot Nothing Then
                ' if an updateCacheFilter has been specified, store this value (with a slightly different key) as well as the cacheItemPolicy object (used when updating the underlying data)
                .Set($"{key}{UpdateCacheFilterKeySuffix}", updateCacheFilter, DateTime.Now.AddDays(1))
                .Set($"{key}{CacheItemPolicyKeySuffix}", cPolicy, DateTime.Now.AddDays(1))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Convenience method for adding objects to the memory cache when (nearly) all calls are from an azure server. 
    ''' This method automatically adjusts the sliding expiration to handle multiple server calls.
    ''' </summary>
    ''' <typeparam name="T">Any object type</typeparam>
    ''' <param name="key">The key to use when setting the item into the cache</param>
    ''' <param name="cacheObject">The object to store in the cache</param>
    ''' <param name="isAzureServer">True if instantiating this code on an azure server</param>
    ''' <param name="slidingExpirationSeconds">The number of seconds before the object expires from the cache.  Set to 0 for no sliding expiration.</param>
    ''' <param name="updateCacheFilter">When updating the underlying data, set this into the "Where" clause for an UPDATE statement (for the underlying data)</param>
    Public Shared Sub SetObject(Of T)(key As String, cacheObject As T, isAzureServer As Boolean, Optional slidingExpirationSeconds As Integer = 5, Optional updateCacheFilter As String = Nothing)
        ' Follows the same no-op rule as the first overload for a Nothing key or object.
        If key Is Nothing OrElse cacheObject Is Nothing Then Exit Sub

        ' Only positive values are tripled, so 5 becomes 15 seconds on an Azure server while 0
        ' stays 0.
        If slidingExpirationSeconds > 0 Then
            If isAzureServer Then
                ' increase sliding expiration to handle multiple server calls on very small data sets
                slidingExpirationSeconds *= 3
            End If
        End If

        ' create a CacheItemPolicy
        Dim policy As New CacheItemPolicy With {
                .SlidingExpiration = If(slidingExpirationSeconds = 0, ObjectCache.NoSlidingExpiration, TimeSpan.FromSeconds(slidingExpirationSeconds))
            }

        ' Zero maps to NoSlidingExpiration; with no absolute expiration set, the entry stays until
        ' it is removed or evicted. The first overload then stores the filter companions.
        SetObject(key, cacheObject, policy, updateCacheFilter)
    End Sub

#End Region

#Region " Remove Objects "

    ''' <summary>
    ''' Remove initially specified object from the memory cache.  Also removes corresponding CacheItemPolicy and updateCacheFilter objects from the cache.
    ''' </summary>
    ''' <param name="key">The key used to store the object originally</param>
    Public Shared Sub RemoveObject(key As String)
        ' Removing an absent key does nothing, so the three calls are harmless when no companions
        ' were stored.
        MemoryCache.Default.Remove(key)
        MemoryCache.Default.Remove($"{key}{CacheItemPolicyKeySuffix}")
        MemoryCache.Default.Remove($"{key}{UpdateCacheFilterKeySuffix}")
    End Sub

    ''' <summary>
    ''' Removes all cached objects created by (cacheKeyed by) the given UserID
    ''' </summary>
    ''' <param name="userID">UserID to remove the data for</param>
    Public Shared Sub RemoveObjectsByUser(userID As String)
        ' The database token always comes from the current session, so only entries of that
        ' session's database are removed. Without a session, the database value is an empty
        ' string.
        If userID IsNot Nothing Then
            Dim session As IxviLor.Globals.MISession = IxviLor.Globals.MISession.getCurrentSession()
            Dim db As String = If(session?.sOrgId, "")

            ' Companion keys are excluded because RemoveObject deletes them together with their
            ' main key. Matching is by substring on the tokens that MIMemoryCacheKey.GetToken
            ' builds.
            Dim kvps = From kvp In MemoryCache.Default Where kvp.Key.Contains(MIMemoryCacheKey.GetToken(MIMemoryCacheKey.TokenType.Database, db, False)) AndAlso kvp.Key.Contains(MIMemoryCacheKey.GetToken(MIMemoryCacheKey.TokenType.UserID, userID, False)) AndAlso Not kvp.Key.EndsWith(CacheItemPolicyKeySuffix) AndAlso Not kvp.Key.EndsWith(UpdateCacheFilterKeySuffix)
            ' The query is lazy, so it is run once into a list, and the removal loop works from
            ' that list.
            Dim keys As List(Of String) = kvps.Select(Function(kvp) kvp.Key).ToList()
            For Each key In keys
                RemoveObject(key)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes all cached objects created by (cacheKeyed by) the given Table and optional UserID 
    ''' </summary>
    ''' <param name="tableName">The database table to clear the cache for</param>
    ''' <param name="removeForAllUsers">If true then clears the cached objects for all users, otherwise only clears the cached object for the current user</param>
    Public Shared Sub RemoveObjectsByTable(tableName As String, Optional removeForAllUsers As Boolean = False)
        ' A Nothing tableName removes nothing. removeForAllUsers drops only the user condition;
        ' the database and table conditions still apply.
        If tableName IsNot Nothing Then
            Dim session As IxviLor.Globals.MISession = IxviLor.Globals.MISession.getCurrentSession()
            Dim db As String = If(session?.sOrgId, "")
            ' Without a session, both the database and the user values are empty strings.
            Dim userID As String = If(session?.sUserId, "")
            Dim kvps = From kvp In MemoryCache.Default
                       Where kvp.Key.Contains(MIMemoryCacheKey.GetToken(MIMemoryCacheKey.TokenType.Database, db, False)) AndAlso
                           (removeForAllUsers OrElse kvp.Key.Contains(MIMemoryCacheKey.GetToken(MIMemoryCacheKey.TokenType.UserID, userID, False))) AndAlso
                           kvp.Key.Contains(MIMemoryCacheKey.GetToken(MIMemoryCacheKey.TokenType.Table, tableName, False)) AndAlso
                           Not kvp.Key.EndsWith(CacheItemPolicyKeySuffix) AndAlso Not kvp.Key.EndsWith(UpdateCacheFilterKeySuffix)
            Dim keys As List(Of String) = kvps.Select(Function(kvp) kvp.Key).ToList()
            For Each key In keys
                RemoveObject(key)
            Next
        End If
    End Sub

#End Region

#Region " Update Objects "

    ''' <summary>
    ''' Update objects in the memory cache based on the associated table and timestamp.
    ''' This should be called immediately after a successful update is made to the type of table specified by the tablename argument.
    ''' Calling this method explicitily a prerequisite for implementing automatic cache updates.
    ''' </summary>
    ''' <param name="tableName">The database table name that was successfully updated</param>
    ''' <param name="updatedDataTable">For many or multiple updated rows.  If an update has been made for a single row, and the name of the column which stores the timestamp (lastmod for example) is known, use another overload.</param>
    ''' <param name="updateForAllUsers">If true then clears the cached objects for all users, otherwise only clears the cached object for the current user</param>
    Public Shared Sub UpdateObjectsByTable(tableName As String, updatedDataTable As DataTable, Optional updateForAllUsers As Boolean = False)
        If tableName Is Nothing Then Exit Sub ' no data was updated so no need to update the cache

        Dim session As IxviLor.Globals.MISession = IxviLor.Globals.MISession.getCurrentSession()
        Dim db As String = If(session?.sOrgId, "")
        Dim userID As String = If(session?.sUserId, "")

        ' Unlike the removal queries, this list keeps companion keys, so the loop can check that
        ' both companions of a main key exist.
        Dim kvps = From kvp In MemoryCache.Default
                   Where kvp.Key.Contains(MIMemoryCacheKey.GetToken(MIMemoryCacheKey.TokenType.Database, db, False)) AndAlso
                       (updateForAllUsers OrElse kvp.Key.Contains(MIMemoryCacheKey.GetToken(MIMemoryCacheKey.TokenType.UserID, userID, False))) AndAlso
                       kvp.Key.Contains(MIMemoryCacheKey.GetToken(MIMemoryCacheKey.TokenType.Table, tableName, False))
        Dim keys As List(Of String) = kvps.Select(Function(kvp) kvp.Key).ToList()

        ' Each main key ends up either merged and stored again or removed, apart from keys whose
        ' entry has already expired.
        For Each key In keys.Where(Function(k) Not k.EndsWith(CacheItemPolicyKeySuffix) AndAlso Not k.EndsWith(UpdateCacheFilterKeySuffix))
            If Not (keys.Contains($"{key}{UpdateCacheFilterKeySuffix}") AndAlso keys.Contains($"{key}{CacheItemPolicyKeySuffix}")) Then
                ' the cacheObject matching this key is either not implemented or does not have a corresponding updateCacheFilter (cannot be updated), so remove it from the cache
                RemoveObject(key)
                Continue For
            End If

            Dim cacheData As Object = GetObject(Of Object)(key)
            ' The entry can expire after the key list was taken. It is then skipped, and its
            ' companions stay until their own expiry.
            If cacheData Is Nothing Then Continue For

            Dim updateCacheFilter As String = GetUpdateCacheFilter(key)
            ' The policy lookup is deferred so that it is skipped when the filter is already
            ' empty, because OrElse stops at the first true test.
            Dim updateCachePolicy As New Lazy(Of CacheItemPolicy)(Function() GetObjectPolicy(key))

            ' make sure the updateCacheFilter and cacheItemPolicy objects were not explicitly set a value of Nothing
            If String.IsNullOrEmpty(updateCacheFilter) OrElse updateCachePolicy.Value Is Nothing Then
                ' the cacheObject cannot be updated (missing updateCacheFilter or cacheItemPolicy) so remove it from the cache
                RemoveObject(key)
                Continue For
            End If

            ' get the updated rows from the updatedDataTable
            Dim updatedRows As New Lazy(Of DataRow())(Function() updatedDataTable.Select(updateCacheFilter))

            ' just because the key begins with the tableName does not imply the cacheData is for the table that was changed (same user has loaded a similarly named dataset or datatable)
            If TypeOf cacheData Is DataTable AndAlso updatedRows.Value.Length > 0 AndAlso updatedRows.Value.Length = DirectCast(cacheData, DataTable).Select(updateCacheFilter).Length Then
                ' merge the updatedDataTable changes into the cacheTable
                Dim cacheTable As DataTable = DirectCast(cacheData, DataTable)
                ' DataTable.Merge matches rows by primary key and overwrites them; without a
                ' primary key, the rows are appended.
                cacheTable.Merge(updatedRows.Value.CopyToDataTable())
                cacheTable.AcceptChanges() ' accept the changes associated with the updatedDataTable and update the cache with an updated copy of the object in the DataSession
                ' No filter is passed here, so the companion entries are not rewritten and keep
                ' their original one-day expiry, while the saved policy is reused for the main
                ' entry.
                SetObject(key, cacheTable, updateCachePolicy.Value)
            ElseIf TypeOf cacheData Is DataSet AndAlso DirectCast(cacheData, DataSet).Tables.Contains(tableName) AndAlso updatedRows.Value.Length > 0 AndAlso updatedRows.Value.Length = DirectCast(cacheData, DataSet).Tables(tableName).Select(updateCacheFilter).Length Then
                ' merge the updatedDataTable changes into the cacheDataSet
                Dim cacheDataSet As DataSet = DirectCast(cacheData, DataSet)
                ' DataSet.Merge with a row array places each row in the DataSet table named like
                ' the row's own table.
                cacheDataSet.Merge(updatedRows.Value)
                cacheDataSet.AcceptChanges() ' accept the changes associated with the updatedDataTable and update the cache with an updated copy of the object in the DataSession
                SetObject(key, cacheDataSet, updateCachePolicy.Value)
            Else
                ' NOTE: at present we only allow datasets or datatables in the cache, but keeping this else code path for future use, in case we allow any object with a defined cacheItemPolicy or updateCacheFilter and a stream in or out
                RemoveObject(key)
            End If
        Next
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' For default values of cache objects.  This may be changed in the future.
    ''' </summary>
    Private Shared ReadOnly Property DefaultPolicy As CacheItemPolicy
        Get
            ' A new instance on every read keeps SetObject callers from sharing one policy object.
            ' The one-minute window restarts each time the entry is accessed.
            Return New CacheItemPolicy With {
                .SlidingExpiration = TimeSpan.FromMinutes(1)
            }
        End Get
    End Property

#End Region

End Class
