' Tests the source component's reads against a SOAP server that the test runs with HttpListener,
' and in process when the session's server URL is [LOCAL]. The constructor writes an MIITEM
' definition to a temp file and loads it into the shared definition manager. NewComponent sets the
' current session, which the component takes its server URL from, and lists MIITEM. Answer reads
' one request, takes the operation name from the SOAP body and returns the given DataSet as that
' operation's result, handing the request back for inspection. Dispose clears the session and
' removes the file, and each test runs on a fresh instance.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml
Imports System.Xml.Serialization
Imports IxviLor.Client.MISourceComponent
Imports Xunit

''' <summary>
''' The component reads MIITEM, either from a SOAP server on this machine (an HttpListener the
''' test starts) or in process from 011's Source ("[LOCAL]").
''' </summary>
Public Class MISourceComponentTests
    Implements IDisposable

    Private Const ServiceNs As String = "http://tempuri.org/miwebservice64/MIWebService"
    ''' <summary>
    ''' Temp file the definitions pass through; each test instance gets its own, and Dispose deletes
    ''' it.
    ''' </summary>
    Private ReadOnly _tableDefs As String = Path.GetTempFileName()

    ''' <summary>MIITEM's definition: its fields, and its indexes (the component sorts by them).</summary>
    Public Sub New()
        Dim defs As New DataSet("TableDefs")
        Dim item As DataTable = defs.Tables.Add("MIITEM")
        item.Columns.Add("COLUMN_NAME", GetType(String))
        item.Columns.Add("TYPE_NAME", GetType(String))
        item.Columns.Add("ATTRIBUTES", GetType(String))
        item.Rows.Add("itemId", "char", "K")
        item.Rows.Add("onHand", "numeric", "")
        item.Rows.Add("lastCount", "datetime", "")
        ' Two indexes separated by '|': itemId alone, then lastCount with itemId; the designer
        ' test picks the second with KeyIndex 1.
        item.ExtendedProperties("INDEXES") = "itemId|lastCount,itemId"
        defs.WriteXml(_tableDefs, XmlWriteMode.WriteSchema)
        ' Loads the definitions into the shared manager, where the designer test expects the
        ' column types and indexes to come from.
        IxviLor.TblDefManager.MITblDefManager.LoadFromXML(_tableDefs)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clears the current session so that a later test cannot pick up this one's.
        IxviLor.Globals.MISession.setCurrentSession(Nothing)
        File.Delete(_tableDefs)
    End Sub

    Private Shared Function UnusedUrl() As String
        ' Port 0 lets the system choose a free loopback port; the probe stops at once, so the port
        ' is free for the test's HttpListener, or left with no listener in the unreachable test.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return String.Format("http://127.0.0.1:{0}/miwebservice/", port)
    End Function

    ''' <summary>A component for the session of user bob in company ACME, listing MIITEM.</summary>
    Private Shared Function NewComponent(ByVal serverUrl As String) As MISourceComponent
        ' The session must be current before the component is used, since the server URL given
        ' here is what the tests expect it to call.
        Dim session As New IxviLor.Globals.MISession("ACME", "bob", "secret", "ENG", "MILANG", aServerURL:=serverUrl)
        session.ClientMAC = "0A0B0C0D0E0F"
        IxviLor.Globals.MISession.setCurrentSession(session)
        Dim component As New MISourceComponent()
        ' A single listed table, MIITEM, with a page size that the remote-read test expects to
        ' find in the request.
        component.ListCollection.Add(New MyStructureClass With {.TableName = "MIITEM", .PageSize = 25})
        Return component
    End Function

    ''' <summary>Answers one SOAP call with the DataSet as the operation's result.</summary>
    Private Shared Function Answer(ByVal context As HttpListenerContext, ByVal result As DataSet) As XmlDocument
        Dim request As New XmlDocument()
        request.Load(context.Request.InputStream)
        ' The operation is the local name of the first element under the SOAP Body, in any
        ' namespace, such as ReadData or ProcessTable.
        Dim operation As String = request.SelectSingleNode("/*/*[local-name()='Body']/*").LocalName
        context.Response.ContentType = "text/xml; charset=utf-8"
        Using w As XmlWriter = XmlWriter.Create(context.Response.OutputStream, New XmlWriterSettings With {.Encoding = New Text.UTF8Encoding(False)})
            w.WriteStartElement("soap", "Envelope", "http://schemas.xmlsoap.org/soap/envelope/")
            w.WriteStartElement("soap", "Body", "http://schemas.xmlsoap.org/soap/envelope/")
            ' Response and Result elements are the operation name plus a suffix, in the service
            ' namespace.
            w.WriteStartElement(operation & "Response", ServiceNs)
            w.WriteStartElement(operation & "Result", ServiceNs)
            ' The DataSet writes its serialized form, schema and data, inside the Result element.
            CType(result, IXmlSerializable).WriteXml(w)
            ' WriteEndDocument closes every element still open, up through the Envelope.
            w.WriteEndDocument()
        End Using
        context.Response.Close()
        ' The parsed request is returned so a test can check what the client sent.
        Return request
    End Function

    <Fact>
    Public Sub RemoteReadSendsTablesAndFillsDS()
        Dim url As String = UnusedUrl()
        Dim items As New DataSet()
        items.Tables.Add("MIITEM").Columns.Add("itemId", GetType(String))
        items.Tables("MIITEM").Rows.Add("WIDGET-1")
        Using listener As New HttpListener()
            listener.Prefixes.Add(url)
            listener.Start()
            ' The server task answers one call and yields the parsed request through its Result.
            Dim server As Task(Of XmlDocument) = Task.Run(Function() Answer(listener.GetContext(), items))
            Dim component As MISourceComponent = NewComponent(url)

            component.CreateDataSet(silent:=True)

            Dim request As XmlDocument = server.Result
            Dim ns As New XmlNamespaceManager(request.NameTable)
            ns.AddNamespace("mi", ServiceNs)
            ' InfoList holds base64 of an XML-serialized InfoTable array; decoding and
            ' deserializing it exposes the table name and page size the component sent.
            Dim infoXml As Byte() = Convert.FromBase64String(request.SelectSingleNode("//mi:ReadData/mi:InfoList", ns).InnerText)
            Dim tables = CType(New XmlSerializer(GetType(InfoTable())).Deserialize(New MemoryStream(infoXml)), InfoTable())
            Assert.Equal("MIITEM", tables.Single().TableName)
            Assert.Equal(25, tables.Single().PageSize)
            Assert.Equal("WIDGET-1", component.DS.Tables("MIITEM").Rows(0)("itemId"))
            ' An empty ErrorTable shows that the read went through.
            Assert.Equal(0, component.ErrorTable.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub UnreachableServerLeavesConnectivityErrorRow()
        ' Nothing listens on the probed port, so the call cannot connect.
        Dim component As MISourceComponent = NewComponent(UnusedUrl())

        component.CreateDataSet(silent:=True)

        ' The test expects code 703 in the first error row, and DS left Nothing rather than an
        ' empty DataSet.
        Assert.Equal(703, component.ErrorTable.Rows(0)("ERRCODE"))
        Assert.Null(component.DS)
    End Sub

    <Fact>
    Public Sub RemoteProcessPutsTheAnswerInProcDSAndDSAndItsErrorsInErrorTable()
        Dim url As String = UnusedUrl()
        Dim reply As New DataSet()
        reply.Tables.Add("MIITEM").Columns.Add("itemId", GetType(String))
        reply.Tables("MIITEM").Rows.Add("WIDGET-2")
        Dim serverError As New IxviLor.Server.MIError()
        ' The server's error object builds an error table, which travels in the reply beside
        ' MIITEM.
        serverError.InsertErrRow(1, "MIITEM", "", "", "Stock is short")
        reply.Tables.Add(serverError.errTable)
        Using listener As New HttpListener()
            listener.Prefixes.Add(url)
            listener.Start()
            Dim server As Task(Of XmlDocument) = Task.Run(Function() Answer(listener.GetContext(), reply))
            Dim component As MISourceComponent = NewComponent(url)
            component.CreateDesignerDS()
            component.DS.Tables("MIITEM").Rows.Add("OLD-1")

            ' With ClearTables True, DS's old row OLD-1 is expected to be replaced, not kept next
            ' to WIDGET-2.
            component.ProcessTable("MIITEM", ClearTables:=True)

            Assert.Equal("ProcessTable", server.Result.SelectSingleNode("/*/*[local-name()='Body']/*").LocalName)
            Assert.Equal("WIDGET-2", component.ProcDS.Tables("MIITEM").Rows(0)("itemId"))
            Assert.Equal({"WIDGET-2"}, component.DS.Tables("MIITEM").Rows.Cast(Of DataRow).Select(Function(r) r("itemId")))
            Assert.Equal("Stock is short", component.ErrorTable.Rows.Cast(Of DataRow).Single()("ERRMSG"))
        End Using
    End Sub

    <Fact>
    Public Sub LocalReadReportsSourcesLoadError()
        ' [LOCAL] as the server URL sends the read to Source in process, not over HTTP.
        Dim component As MISourceComponent = NewComponent("[LOCAL]")

        component.GetFirst("MIITEM")

        ' The user check goes to Source, which looks for the user manager's class in
        ' IxviLor.TblSpecificClasses, the application server's assembly, which is not here.
        Dim errorRow As DataRow = component.ErrorTable.Rows(0)
        Assert.Equal("MIUSERMANAGER", errorRow("TABLE"))
        Assert.Contains("IxviLor.TblSpecificClasses", CStr(errorRow("ERRMSG")))
    End Sub

    <Fact>
    Public Sub DesignerDataSetTakesColumnTypesFromTableDefinitions()
        Dim component As MISourceComponent = NewComponent("[LOCAL]")
        ' KeyIndex 1 selects the second index, lastCount,itemId; KeyOrder False makes each of its
        ' fields descending, giving "lastCount DESC, itemId DESC".
        component.ListCollection(0).KeyIndex = 1
        component.ListCollection(0).KeyOrder = False

        component.CreateDesignerDS()

        Dim columns As DataColumnCollection = component.DS.Tables("MIITEM").Columns
        ' Columns are expected in an order that differs from the definition rows, and typed from
        ' TYPE_NAME: numeric as Decimal, datetime as DateTime.
        Assert.Equal({"itemId", "lastCount", "onHand"}, columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal(GetType(Decimal), columns("onHand").DataType)
        Assert.Equal(GetType(DateTime), columns("lastCount").DataType)
        Assert.Equal("lastCount DESC, itemId DESC", component.DSManager.DataViewSettings("MIITEM").Sort)
    End Sub

End Class
