' Tests the data API's row mapping and the connection's logon check. MapDataRow is driven with
' dynamic records built by Record. The logon check runs against a loopback HTTP listener that
' answers every request with a SOAP user list, so the connection's loggedOn property can be
' watched as the list changes. The connection is created without running its constructor, and its
' private fields are set by reflection.
Imports System.Dynamic
Imports System.Net
Imports System.Reflection
Imports IxviLor.Globals
Imports Xunit

Public Class DordeDexTests

    ''' <summary>
    ''' Builds a dynamic record from alternating key and value arguments, so keys sit at even
    ''' positions and their values follow them.
    ''' </summary>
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
        ' The record names code by its map name Id and the quantity by its column name qty, so
        ' both ways of naming a column are checked; extra matches neither and is skipped.
        MI_IAPI.MapDataRow(dr, Record("Id", "A1", "qty", 3D, "extra", "x"), map, MapFormat.MapOnly, False)
        Assert.Equal("A1", dr("code"))
        Assert.Equal(3D, dr("qty"))
        ' Only MapOnly passes over a key that names no column.
        Assert.Throws(Of ArgumentException)(Sub() MI_IAPI.MapDataRow(dt.NewRow(), Record("extra", "x"), map, MapFormat.ColName, False))
        ' An update may send a read-only column back unchanged, also when it holds no value.
        Dim ro As New Dictionary(Of String, TableColDef) From {{"Id", New TableColDef("code", False, 0, True)}}
        ' Passes as long as no exception is thrown; there is no assertion after it.
        MI_IAPI.MapDataRow(dt.NewRow(), Record("Id", Nothing), ro, MapFormat.MapOnly, True)
    End Sub

    ''' <summary>
    ''' The IxviLor server, played on loopback: every call is answered with the users that listed
    ''' gives, which is all the logon check asks it.
    ''' </summary>
    Private Shared Function UserListServer(url As String, listed As Func(Of String())) As HttpListener
        Dim listener As New HttpListener
        listener.Prefixes.Add(url)
        listener.Start()
        ' Serves requests on a background task for as long as the listener keeps listening;
        ' disposing the listener at the end of the using block stops it.
        Threading.Tasks.Task.Run(Sub()
                                     While listener.IsListening
                                         Dim context As HttpListenerContext = listener.GetContext()
                                         Dim body As Byte() = Text.Encoding.UTF8.GetBytes("<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
                                             "<GetUserListResponse xmlns=""http://tempuri.org/miwebservice64/MIWebService""><GetUserListResult>" &
                                             String.Concat(listed().Select(Function(u) "<string>" & u & "</string>")) &
                                             "</GetUserListResult></GetUserListResponse></soap:Body></soap:Envelope>")
                                         context.Response.ContentType = "text/xml; charset=utf-8"
                                         context.Response.OutputStream.Write(body, 0, body.Length)
                                         context.Response.Close()
                                     End While
                                 End Sub)
        Return listener
    End Function

    <Fact>
    Public Sub AConnectionIsLoggedOnOnlyWhenTheServerListsItsOwnUser()
        ' Binding port 0 lets the operating system pick a free port, which is read and then
        ' released for the HTTP listener to take.
        Dim port As New Sockets.TcpListener(IPAddress.Loopback, 0)
        port.Start()
        Dim url As String = "http://localhost:" & CType(port.LocalEndpoint, IPEndPoint).Port & "/"
        port.Stop()
        Dim listed As String() = {"ACME|bobby"}
        Using server As HttpListener = UserListServer(url, Function() listed)
            Dim field As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
            Dim type As Type = GetType(MI_IAPI).Assembly.GetType("DordeDex.IxviLorConnection")
            Dim connection As Object = Runtime.Serialization.FormatterServices.GetUninitializedObject(type)
            type.GetField("companyname", field).SetValue(connection, "ACME")
            type.GetField("username", field).SetValue(connection, "bob")
            type.GetField("thisSession", field).SetValue(connection, New MISession("ACME", "bob", "secret", "ENG", "MILANG", aServerURL:=url) With {.ClientMAC = "0A0B0C0D0E0F"})
            ' The connection carries its own session, so the process-wide one is cleared.
            MISession.setCurrentSession(Nothing)
            ' Only bobby is on, whose name holds bob's.
            Assert.False(CBool(type.GetProperty("loggedOn").GetValue(connection)))
            ' Adding an entry that matches company and user exactly turns the check true, so it
            ' compares whole entries rather than substrings.
            listed = {"ACME|bobby", "ACME|bob"}
            Assert.True(CBool(type.GetProperty("loggedOn").GetValue(connection)))
        End Using
    End Sub

End Class
