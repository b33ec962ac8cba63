Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MISourceComponent
Imports IxviLor.Client.MIUltraDataGrid
Imports Xunit

''' <summary>
''' The grid column catalogue of the standard tables: column definitions with their captions and
''' formats, finders, unbound columns and the values computed for them, and the source that reads
''' the tables.
''' </summary>
Public Class MIStandardTableDefsTests
    Implements IDisposable

    Public Sub New()
        ' The captions are English (ResENG), picked by Application.CurrentCulture.
        Application.CurrentCulture = New CultureInfo("en-US")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IxviLor.Globals.MISession.setCurrentSession(Nothing)
    End Sub

    <Fact>
    Public Sub CatalogueRegistersEachTableWithColumnsFindersAndStructure()
        Dim defs As New MIStandardTableDefs.MIStandardTableDefs()

        Assert.Equal(28, defs.tablesInOrder.Count)
        Assert.Equal("MIITEM", defs.tablesInOrder(0))
        Assert.Equal("MIMORD", defs.tablesInOrder(27))
        ' ConstructSource picks the structure by the table's position in tablesInOrder.
        For i As Integer = 0 To defs.tablesInOrder.Count - 1
            Assert.Equal(defs.tablesInOrder(i), defs.structureClasses(i).TableName)
        Next

        Dim cols As DataGridCtl() = defs.tableGridColDefs("MIPOD")
        Assert.Equal("Item Type", cols.Single(Function(c) c.ColumnName = "itemId@MIITEM>type").OverrideColHeaderName)
        Assert.Equal("Item Status", cols.Single(Function(c) c.ColumnName = "itemId@MIITEM>status").OverrideColHeaderName)
        Dim ordered As DataGridCtl = cols.Single(Function(c) c.ColumnName = "ordered")
        Assert.Equal("qdec", ordered.DecimalPrecisionFld)
        ' Blank, not Nothing: the API trims it before deciding on a caption.
        Assert.Equal("", ordered.OverrideColHeaderName)
        Assert.True(cols.Single(Function(c) c.ColumnName = "locId").DrillDownSw)

        Dim finder As ClassInfoFinder = defs.tableFinderInfo("MIPOD")("locId")
        Assert.Equal("MIDLOC", finder.FinderDataTable)

        Assert.Equal(miconst.IDS_MICART_N, defs.GetTreeImage("MIPOD"))
        Assert.Equal(0, defs.GetTreeImage("NOSUCH"))
    End Sub

    <Fact>
    Public Sub UnboundPurchaseLineValuesAreComputed()
        Dim defs As New MIStandardTableDefs.MIStandardTableDefs()
        Dim dt As New DataTable("MIPOD")
        For Each name As String In {"cInvoiced", "rate", "poXStk", "cost", "price", "ordered", "received"}
            dt.Columns.Add(name, GetType(Double))
        Next
        dt.Columns.Add("dStatus", GetType(Integer))
        '           cInvoiced rate poXStk cost price ordered received dStatus
        dt.Rows.Add(4, 1.5, 12, 3, 2.5, 120, 48, IxviLor.Globals.gMIPODStatus.ReceivedCosted)
        dt.Rows.Add(0, 1.1, 12, 0, 2.5, 120, 0, IxviLor.Globals.gMIPODStatus.ReceivedCosted)
        dt.Rows.Add(0, 2, 0, 3, 2.5, 10, 4, IxviLor.Globals.gMIPODStatus.OPEN)

        defs.AddUnboundColumnData(dt)

        Assert.Equal("Amount Invoiced", dt.Columns("uInvoicedAmt").Caption)
        Assert.Equal(6.0, CDbl(dt.Rows(0)("uInvoicedAmt")), 6)
        ' A received line uses its cost when positive, else its price; an open line its price.
        Assert.Equal(3 * 12 * 1.5, CDbl(dt.Rows(0)("uPOUnitPrice")), 6)
        Assert.Equal(2.5 * 12 * 1.1, CDbl(dt.Rows(1)("uPOUnitPrice")), 6)
        ' A zero conversion factor counts as 1.
        Assert.Equal(2.5 * 2, CDbl(dt.Rows(2)("uPOUnitPrice")), 6)
        Assert.Equal(6.0, CDbl(dt.Rows(0)("uBalance")), 6)
        Assert.Equal(6.0, CDbl(dt.Rows(2)("uBalance")), 6)

        ' A table with no unbound columns is left as it is.
        Dim items As New DataTable("MIITEM")
        items.Columns.Add("itemId")
        defs.AddUnboundColumnData(items)
        Assert.Equal(1, items.Columns.Count)
    End Sub

    ''' <summary>
    ''' The API's source of standard tables: one read of the options and every catalogued table,
    ''' sent to the application server (an HttpListener here), then the unbound columns added.
    ''' </summary>
    <Fact>
    Public Sub ConstructSourceReadsAllTablesAndUnboundDataIsAdded()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim url As String = String.Format("http://127.0.0.1:{0}/miwebservice/", CType(probe.LocalEndpoint, IPEndPoint).Port)
        probe.Stop()
        Dim session As New IxviLor.Globals.MISession("ACME", "bob", "secret", "ENG", "MILANG", aServerURL:=url)
        session.ClientMAC = "0A0B0C0D0E0F"
        IxviLor.Globals.MISession.setCurrentSession(session)
        Dim defs As New MIStandardTableDefs.MIStandardTableDefs()
        ' Each table read has a key "id" in its definition (the component sorts by it), and the
        ' server answers every table; MIPOD has a line.
        Dim tableDefs As New DataSet("TableDefs")
        Dim answer As New DataSet()
        For Each name As String In {"MIOPTN"}.Concat(defs.tablesInOrder.Cast(Of String))
            Dim def As DataTable = tableDefs.Tables.Add(name)
            def.Columns.Add("COLUMN_NAME")
            def.Columns.Add("TYPE_NAME")
            def.Columns.Add("ATTRIBUTES")
            def.Rows.Add("id", "char", "K")
            def.ExtendedProperties("INDEXES") = "id"
            answer.Tables.Add(name).Columns.Add("id")
        Next
        Dim defsFile As String = Path.GetTempFileName()
        tableDefs.WriteXml(defsFile, XmlWriteMode.WriteSchema)
        IxviLor.TblDefManager.MITblDefManager.LoadFromXML(defsFile)
        File.Delete(defsFile)
        Dim pod As DataTable = answer.Tables("MIPOD")
        pod.Columns.Add("cInvoiced", GetType(Double))
        pod.Columns.Add("rate", GetType(Double))
        pod.Rows.Add("1", 4, 1.5)

        Dim infoXml As Byte()
        Dim src As MISourceComponent
        Using listener As New HttpListener()
            listener.Prefixes.Add(url)
            listener.Start()
            Dim server As Task(Of Byte()) = Task.Run(Function() Serve(listener.GetContext(), answer))
            src = defs.ConstructSource()
            infoXml = server.Result
        End Using

        Dim tables = CType(New XmlSerializer(GetType(InfoTable())).Deserialize(New MemoryStream(infoXml)), InfoTable())
        Assert.Equal("MIOPTN", tables(0).TableName)
        Assert.Equal(defs.tablesInOrder.Cast(Of String), tables.Skip(1).Select(Function(t) t.TableName))
        Assert.Contains("locId@MIDLOC>locName", tables.Single(Function(t) t.TableName = "MIPOD").FKList)

        defs.AddUnboundColumnData(src, "MIPOD")

        Assert.Equal("MIPOD", src.DS.Tables(src.DS.Tables.Count - 1).TableName)
        Assert.Equal(6.0, CDbl(src.DS.Tables("MIPOD").Rows(0)("uInvoicedAmt")), 6)
    End Sub

    ''' <summary>Answers one SOAP read with the DataSet and gives back the read's InfoList.</summary>
    Private Shared Function Serve(ByVal context As HttpListenerContext, ByVal result As DataSet) As Byte()
        Const ns As String = "http://tempuri.org/miwebservice64/MIWebService"
        Dim request As New XmlDocument()
        request.Load(context.Request.InputStream)
        context.Response.ContentType = "text/xml; charset=utf-8"
        Using w As XmlWriter = XmlWriter.Create(context.Response.OutputStream, New XmlWriterSettings With {.Encoding = New Text.UTF8Encoding(False)})
            w.WriteStartElement("soap", "Envelope", "http://schemas.xmlsoap.org/soap/envelope/")
            w.WriteStartElement("soap", "Body", "http://schemas.xmlsoap.org/soap/envelope/")
            w.WriteStartElement("ReadDataResponse", ns)
            w.WriteStartElement("ReadDataResult", ns)
            CType(result, IXmlSerializable).WriteXml(w)
            w.WriteEndDocument()
        End Using
        context.Response.Close()
        Return Convert.FromBase64String(request.SelectSingleNode("//*[local-name()='InfoList']").InnerText)
    End Function

End Class
