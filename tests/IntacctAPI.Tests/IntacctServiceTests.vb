' Checks both halves of the accounting API wrapper without a network. Requests from
' IntacctRequestBuilder are inspected as XML. Hand-written replies go through
' APITransactionResponse.Parse and then IntacctService.GetResult(Of T), which finds the result
' whose controlid matches the given function and parses it into the typed response. GatewayReply
' and Result assemble those replies, so one reply can hold several results that separate GetResult
' calls pick apart. Number tests switch the thread to de-DE, where the decimal separator is a
' comma, and restore the previous culture in Finally.
Imports System.Globalization
Imports System.Threading
Imports System.Xml.Linq
Imports IntacctAPI
Imports Xunit

''' <summary>
''' Requests built by IntacctRequestBuilder and replies parsed through IntacctService.GetResult, as
''' the accounting connector uses them. Nothing is posted: each reply is the text the gateway sends.
''' </summary>
Public Class IntacctServiceTests

    ''' <summary>
    ''' Its ControlID is written into each request's control block, so tests compare against it
    ''' rather than a fixed value.
    ''' </summary>
    Private ReadOnly _control As New ControlAuthentication("sender", "senderKey")
    ''' <summary>
    ''' Only GetResult is used from the service; nothing here sends a request.
    ''' </summary>
    Private ReadOnly _service As New IntacctService(_control, New ClientAuthentication("user", "pw", "company"))

    ''' <summary>A committed reply holding the given results, read as Commit reads it.</summary>
    Private Shared Function GatewayReply(ParamArray results As XElement()) As APITransactionResponse
        ' Both the control and authentication statuses are success, so Parse takes the reply as
        ' accepted; all results go into one operation, as given.
        Dim doc = <?xml version="1.0" encoding="UTF-8"?>
                  <response>
                      <control><status>success</status><controlid>ctl</controlid></control>
                      <operation>
                          <authentication><status>success</status></authentication>
                          <%= results %>
                      </operation>
                  </response>
        Dim response As New APITransactionResponse
        ' The document is turned into text and parsed again, so Parse sees it as it would arrive
        ' from the gateway rather than as a literal tree.
        response.Parse(XDocument.Parse(doc.ToString()), "")
        Return response
    End Function

    ''' <summary>
    ''' The controlid copied from func is what GetResult looks for; a reply lacking it fails, as the
    ''' unknown control id test shows.
    ''' </summary>
    Private Shared Function Result(func As IIntacctFunction, data As XElement) As XElement
        Return <result><status>success</status><controlid><%= func.GetControlID() %></controlid><%= data %></result>
    End Function

    <Fact>
    Public Sub RequestHoldsControlLoginAndFunction()
        Dim func As New GetLocationList("warehouseid", "name")
        Dim builder As New IntacctRequestBuilder
        builder.AddFunction(func)

        Dim request = XDocument.Parse(builder.CreateRequest(_control, New ClientAuthentication("user", "pw", "company")).ToString())

        Dim control = request.<request>.<control>.Single()
        ' The control children are compared in order: sender id, key, control id, "false" and
        ' "2.1". Without a session the version is 2.1; with one it becomes 3.0, as the next test
        ' checks.
        Assert.Equal({"sender", "senderKey", _control.ControlID, "false", "2.1"}, control.Elements().Select(Function(e) e.Value))
        Dim login = request.<request>.<operation>.<authentication>.<login>.Single()
        ' The password is the second constructor argument but is compared last here.
        Assert.Equal({"user", "company", "pw"}, {login.<userid>.Value, login.<companyid>.Value, login.<password>.Value})
        Dim functionXml = request.<request>.<operation>.<content>.<function>.Single()
        Assert.Equal(func.GetControlID(), functionXml.@controlid)
        Assert.Equal("warehouse", functionXml.<get_list>.@object)
        Assert.Equal({"warehouseid", "name"}, functionXml...<field>.Select(Function(f) f.Value))
    End Sub

    <Fact>
    Public Sub SessionRequestGroupsTransactionAndSetsTheSessionLocation()
        Dim builder As New IntacctRequestBuilder
        ' Reads SODOCUMENT records 7 and 9 with the DOCNO and STATE fields. Added before
        ' BeginTransaction, it lands in its own operation.
        Dim read As New ReadSOTransaction({"7", "9"}, "DOCNO", "STATE")
        builder.AddFunction(read)
        builder.BeginTransaction()
        ' The project names location L1, but the request carries the session's L2.
        builder.AddFunction(New CreateProject(New Project("J1", "", Project.ProjectCategories.Contract) With {.LocationID = "L1"}))
        builder.AddFunction(New CreateJournal(New Journal("Title", "SYM")))
        builder.EndTransaction()

        Dim session As New APISession With {.SessionID = "S1", .LocationID = "L2"}
        ' With a session, every operation authenticates by session id, and no login element is
        ' written.
        Dim request = builder.CreateRequest(_control, New ClientAuthentication("user", "pw", "company"), session)

        Assert.Equal("3.0", request...<dtdversion>.Value)
        Dim operations = request.<request>.<operation>.ToList()
        Assert.Equal(2, operations.Count)
        Assert.All(operations, Sub(op) Assert.Equal("S1", op.<authentication>.<sessionid>.Value))
        Assert.Empty(request...<login>)
        ' The first operation, outside the transaction, has no transaction attribute at all. The
        ' second has transaction="true" and one content element for each of the two functions
        ' added between BeginTransaction and EndTransaction.
        Assert.Null(operations(0).@transaction)
        ' Joining the read's children gives object, keys and fields in that order: SODOCUMENT, 7,9
        ' and DOCNO,STATE.
        Assert.Equal("SODOCUMENT|7,9|DOCNO,STATE", String.Join("|", operations(0)...<read>.Elements().Select(Function(e) e.Value)))
        Assert.Equal("true", operations(1).@transaction)
        Assert.Equal(2, operations(1).<content>.Count())
        Assert.Equal("L2", operations(1)...<create_project>.<locationid>.Value)
        Assert.Equal("J1", operations(1)...<create_project>.<name>.Value)
    End Sub

    <Fact>
    Public Sub GLEntriesKeepTheirSideWhenTheRequestIsBuiltAgain()
        ' Amounts are signed: -125 is written as credit 125 and +125 as debit 125. The second
        ' build shows GetFunction leaves the entries' signs as they were.
        Dim trns As New CreateGLTransaction
        trns.GLEntries.Add(New GLEntry With {.Amount = -125, .AccountNumber = "4000"})
        trns.GLEntries.Add(New GLEntry With {.Amount = 125, .AccountNumber = "1200"})
        For attempt = 1 To 2
            Assert.Equal({"credit:125", "debit:125"}, trns.GetFunction()...<glentry>.Select(Function(e) $"{e.<trtype>.Value}:{e.<amount>.Value}"))
        Next
    End Sub

    <Fact>
    Public Sub LoginWithBothLocationAndClientIsRefused()
        Dim builder As New IntacctRequestBuilder
        builder.AddFunction(New GetAPISession("E1"))
        ' A location E1 and a client C1 together make CreateRequest throw. Assert.Throws(Of
        ' Exception) accepts only that exact type, not a subclass.
        Dim ex = Assert.Throws(Of Exception)(Function() builder.CreateRequest(_control, New ClientAuthentication("user", "pw", "company", "E1", "C1")))
        Assert.Contains("location ID and client ID", ex.Message)
    End Sub

    <Fact>
    Public Sub ApiSessionIsAskedForAndRead()
        Dim func As New GetAPISession("E1")
        Dim builder As New IntacctRequestBuilder
        builder.AddFunction(func)
        ' A location alone is accepted, and the getAPISession element carries the location given
        ' to GetAPISession.
        Assert.Equal("E1", builder.CreateRequest(_control, New ClientAuthentication("user", "pw", "company", "E1"))...<getAPISession>.<locationid>.Value)

        Dim session = CType(_service.GetResult(Of GetAPISessionResponse)(GatewayReply(Result(func,
            <data><api><sessionid>S9</sessionid><endpoint>https://api.example/ia/xml/xmlgw.phtml</endpoint><locationid>E1</locationid></api></data>)), func), GetAPISessionResponse)
        ' Session id, endpoint and location id come straight from the api element of the data.
        Assert.Equal({"S9", "https://api.example/ia/xml/xmlgw.phtml", "E1"}, {session.SessionID, session.EndpointURL, session.LocationID})
    End Sub

    <Fact>
    Public Sub ListReplyIsParsedIntoLocations()
        Dim func As New GetLocationList()
        Dim resp = CType(_service.GetResult(Of LocationListResponse)(GatewayReply(Result(func,
            <data listtype="warehouse" count="2">
                <warehouse><warehouseid>W2</warehouseid><name>Main</name><status>active</status></warehouse>
                <warehouse><warehouseid>W1</warehouseid><name>Annex</name><status>inactive</status></warehouse>
            </data>)), func), LocationListResponse)

        Assert.False(resp.HasError)
        ' The reply lists W2 then W1, yet W1 comes first, so locations are ordered by Id; Active
        ' is True only for status active.
        Assert.Equal({"W1:Annex:False", "W2:Main:True"}, resp.Locations.Select(Function(l) $"{l.Id}:{l.Name}:{l.Active}"))
    End Sub

    <Fact>
    Public Sub DueDatesMissingTheirDayFallOnTheMonthsLastDay()
        Dim bills As New GetPOBillList()
        Dim purchases As New GetPOTransactionList()
        Dim sales As New GetSOTransactionList()
        ' One reply holds three results, and each GetResult picks its own by control id.
        Dim reply = GatewayReply(Result(bills, <data listtype="bill" count="2">
                                                   <bill><billno>B1</billno><datedue><year>2024</year><month>2</month><day></day></datedue></bill>
                                                   <bill><billno>B2</billno><datedue><year>2024</year></datedue></bill>
                                               </data>),
                                 Result(purchases, <data><potransaction><datedue><year>2023</year><month>4</month></datedue></potransaction></data>),
                                 Result(sales, <data><sotransaction><datedue><year>2023</year><month>6</month></datedue></sotransaction></data>))
        ' Missing date parts fall to the last day. B1 has February 2024 with an empty day, giving
        ' the 29th of a leap year. B2 has only a year, giving 31 December. April and June 2023
        ' both give the 30th.
        Assert.Equal({New Date(2024, 2, 29), New Date(2024, 12, 31)}, CType(_service.GetResult(Of POBillListResponse)(reply, bills), POBillListResponse).Bills.Select(Function(b) b.Due))
        Assert.Equal(New Date(2023, 4, 30), CType(_service.GetResult(Of POTransactionListResponse)(reply, purchases), POTransactionListResponse).Transactions.Single().Due)
        Assert.Equal(New Date(2023, 6, 30), CType(_service.GetResult(Of SOTransactionListResponse)(reply, sales), SOTransactionListResponse).Transactions.Single().Due)
    End Sub

    <Fact>
    Public Sub ReadRepliesFillOrdersAndItems()
        Dim read As New ReadSOTransaction({"7"})
        Dim items As New ReadObjectByQuery("ITEM", "", "ITEMID")
        Dim reply = GatewayReply(
            Result(read, <data count="1"><SODOCUMENT>
                             <RECORDNO>7</RECORDNO><DOCNO>1001</DOCNO><DOCID>Sales Order-1001</DOCID><PONUMBER>PO5</PONUMBER>
                             <DOCPARID>Sales Order</DOCPARID><STATE>Pending</STATE><CUSTVENDID>C1</CUSTVENDID>
                             <WHENCREATED>2024-03-05</WHENCREATED><WHENDUE>2024-04-05</WHENDUE>
                             <SODOCUMENTENTRIES><sodocumententry>
                                 <RECORDNO>70</RECORDNO><ITEMID>A</ITEMID><ITEMDESC>Widget</ITEMDESC><WAREHOUSE><LOCATION_NO>W1</LOCATION_NO></WAREHOUSE>
                                 <QUANTITY>10</QUANTITY><QTY_CONVERTED>4</QTY_CONVERTED><UNIT>Each</UNIT><LINE_NO>1</LINE_NO>
                             </sodocumententry></SODOCUMENTENTRIES>
                         </SODOCUMENT></data>),
            Result(items, <data count="1" totalcount="3" numremaining="2"><item>
                              <RECORDNO>12</RECORDNO><ITEMID>A</ITEMID><NAME>Widget</NAME><ITEMTYPE>Stockable Kit</ITEMTYPE>
                              <COST_METHOD>Standard</COST_METHOD><STANDARD_COST>2.5</STANDARD_COST><UOM.INVUOMDETAIL.UNIT>Each</UOM.INVUOMDETAIL.UNIT>
                              <ENABLE_LOT_CATEGORY>true</ENABLE_LOT_CATEGORY>
                          </item></data>))

        Dim orders = CType(_service.GetResult(Of ReadSOTransactionResponse)(reply, read), ReadSOTransactionResponse)
        Assert.Equal(1, orders.Count)
        Dim order = orders.Transactions.Single()
        ' Record, ID, FullId, Reference, Type, State and CustomerId come from RECORDNO, DOCNO,
        ' DOCID, PONUMBER, DOCPARID, STATE and CUSTVENDID. Due comes from WHENDUE, not
        ' WHENCREATED.
        Assert.Equal({"7", "1001", "Sales Order-1001", "PO5", "Sales Order", "Pending", "C1"}, {order.Record, order.ID, order.FullId, order.Reference, order.Type, order.State, order.CustomerId})
        Assert.Equal(New Date(2024, 4, 5), order.Due)
        Dim line = order.Items.Single()
        ' The line's Location is read from the nested WAREHOUSE/LOCATION_NO, and QuantityConverted
        ' from QTY_CONVERTED, kept apart from QUANTITY.
        Assert.Equal({"70", "A", "Widget", "W1", "Each", "1"}, {line.Record, line.ID, line.Description, line.Location, line.Unit, line.Line})
        Assert.Equal({10D, 4D}, {line.Quantity, line.QuantityConverted})

        Dim itemResp = CType(_service.GetResult(Of ReadItemsByQueryResponse)(reply, items), ReadItemsByQueryResponse)
        ' NumberRemaining is the data element's numremaining of 2, not its totalcount 3 or count
        ' 1.
        Assert.Equal(2, itemResp.NumberRemaining)
        Dim item = itemResp.Items.Single()
        Assert.Equal({"12", "A", "Widget", "Each"}, {item.RecordNo, item.ID, item.Name, item.Unit})
        ' ITEMTYPE "Stockable Kit" maps to Stockable_Kit, and with COST_METHOD Standard the cost
        ' is STANDARD_COST 2.5. ENABLE_LOT_CATEGORY true sets LotTracked; SerialTracked stays
        ' False with no element for it.
        Assert.Equal(Item.ItemType.Stockable_Kit, item.Type)
        Assert.Equal(2.5D, item.Cost)
        Assert.True(item.LotTracked)
        Assert.False(item.SerialTracked)
    End Sub

    <Fact>
    Public Sub ItemsTakeTheCostOfTheirCostMethod()
        Dim byName As New ReadItemsByName({"A", "L"})
        Dim byQuery As New ReadObjectByQuery("ITEM", "", "ITEMID")
        ' Both rows carry a standard cost of 9 and an average cost of 2.5, so the expected cost
        ' shows which one each method picks: Average takes 2.5, and LIFO takes neither, giving 0.
        ' The same rows go through the name and query readers, which must agree.
        Dim rows = {<ITEM><ITEMID>A</ITEMID><COST_METHOD>Average</COST_METHOD><STANDARD_COST>9</STANDARD_COST><AVERAGE_COST>2.5</AVERAGE_COST></ITEM>,
                    <ITEM><ITEMID>L</ITEMID><COST_METHOD>LIFO</COST_METHOD><STANDARD_COST>9</STANDARD_COST><AVERAGE_COST>2.5</AVERAGE_COST></ITEM>}
        Dim reply = GatewayReply(Result(byName, <data count="2"><%= rows %></data>), Result(byQuery, <data count="2"><%= rows %></data>))

        Dim expected = {"A:Average:2.5", "L:LIFO:0"}
        ' Cost is formatted with the invariant culture so the expected text does not depend on the
        ' machine's settings.
        Assert.Equal(expected, CType(_service.GetResult(Of ReadItemsByNameResponse)(reply, byName), ReadItemsByNameResponse).ItemsList.Select(Function(i) $"{i.ID}:{i.CostMethod}:{i.Cost.ToString(CultureInfo.InvariantCulture)}"))
        Assert.Equal(expected, CType(_service.GetResult(Of ReadItemsByQueryResponse)(reply, byQuery), ReadItemsByQueryResponse).Items.Select(Function(i) $"{i.ID}:{i.CostMethod}:{i.Cost.ToString(CultureInfo.InvariantCulture)}"))
    End Sub

    <Fact>
    Public Sub ItemListIsReadWithAPeriodWhateverTheCulture()
        Dim saved = Thread.CurrentThread.CurrentCulture
        ' Under de-DE, 2.5 is written 2,5, so reading the reply's periods with the current culture
        ' would misread them.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim func As New GetItemList()
            Dim items = CType(_service.GetResult(Of ItemListResponse)(GatewayReply(Result(func,
                <data listtype="item" count="2">
                    <icitem><itemid>B</itemid><costmethod>Standard</costmethod></icitem>
                    <icitem><itemid>A</itemid><costmethod>Standard</costmethod><standardcost>2.5</standardcost>
                        <whslineitems><whslineitem><whsid>W1</whsid><stdcost>1.25</stdcost><reorder>0.5</reorder></whslineitem></whslineitems>
                        <complineitems><complineitem><componentkey>B</componentkey><quantity>1.5</quantity></complineitem></complineitems>
                    </icitem>
                </data>)), func), ItemListResponse).Items
            ' A comes before B though the reply lists B first; B has no standardcost and gets 0.
            Assert.Equal({"A:2.5", "B:0"}, items.Select(Function(i) $"{i.ID}:{i.Cost.ToString(CultureInfo.InvariantCulture)}"))
            ' The warehouse line's stdcost and reorder, and the component's quantity, are read as
            ' 1.25, 0.5 and 1.5.
            Assert.Equal({1.25D, 0.5D, 1.5D}, {items(0).Locations.Single().StandardCost, items(0).Locations.Single().ReorderPoint, items(0).Components.Single().Quantity})
        Finally
            ' Restoring the culture keeps the change from reaching other tests run on this thread.
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub CommittedReplyGivesEachFunctionItsOwnOutcome()
        Dim createOk As New CreateJournal(New Journal("Title", "SYM"))
        Dim createBad As New CreateVendor(New Vendor With {.Id = "V1"})
        ' The first result succeeds with no data element; the second fails with one error.
        Dim reply = GatewayReply(Result(createOk, Nothing),
            <result><status>failure</status><controlid><%= createBad.GetControlID() %></controlid>
                <errormessage><error><errorno>BL01001973</errorno><description>Bad field</description>
                    <description2>Name &amp;amp; &amp;lt;id&amp;gt; is required.</description2><correction>Supply a name</correction></error></errormessage>
            </result>)

        ' A failed function does not mark the whole reply as in error; each outcome is seen only
        ' through its own GetResult.
        Assert.False(reply.HasError)
        Assert.True(CType(_service.GetResult(Of CreateObjectResponse)(reply, createOk), CreateObjectResponse).Success)
        Dim bad = CType(_service.GetResult(Of CreateObjectResponse)(reply, createBad), CreateObjectResponse)
        Assert.False(bad.Success)
        Assert.Equal("BL01001973", bad.Errors.Single().Number)
        ' The literal &amp;amp; puts the text &amp; in the element, yet the message shows &, so
        ' entities in the text are decoded once more. The line reads description, colon,
        ' description2, " - ", correction and a period, ended by CrLf.
        Assert.Equal("Bad field: Name & <id> is required. - Supply a name." & vbCrLf, bad.GetErrorString())
    End Sub

    <Fact>
    Public Sub ErrorsLackingAPartAreStillRead()
        Dim func As New CreateVendor(New Vendor With {.Id = "V1"})
        Dim reply = GatewayReply(
            <result><status>failure</status><controlid><%= func.GetControlID() %></controlid>
                <errormessage><error><errorno>BL01</errorno><description>Bad field</description></error>
                    <error><errorno>BL02</errorno><description2>Name is required</description2></error></errormessage>
            </result>)
        ' An error with only a description, or only a description2, still gives its own line, each
        ' closed with a period and CrLf.
        Assert.Equal("Bad field." & vbCrLf & "Name is required." & vbCrLf, CType(_service.GetResult(Of CreateObjectResponse)(reply, func), CreateObjectResponse).GetErrorString())

        Dim expired = XDocument.Parse(
            <response><control><status>success</status><controlid>ctl</controlid></control>
                <operation><authentication><status>failure</status></authentication>
                    <errormessage><error><errorno>XL03000006</errorno><description2>Invalid session</description2></error></errormessage>
                </operation></response>.ToString())
        ' A failed authentication with error XL03000006 makes Parse itself throw, even with no
        ' description or correction element present.
        Assert.Throws(Of InvalidSessionException)(Sub() Call New APITransactionResponse().Parse(expired, ""))
    End Sub

    <Fact>
    Public Sub ExpiredSessionAndUnknownControlIdAreRaised()
        Dim func As New GetLocationList()
        Dim expired = XDocument.Parse(
            <response><control><status>success</status><controlid>ctl</controlid></control>
                <operation><authentication><status>failure</status></authentication>
                    <errormessage><error><errorno>XL03000006</errorno><description></description>
                        <description2>Invalid session</description2><correction></correction></error></errormessage>
                </operation></response>.ToString())
        Dim reply As New APITransactionResponse
        ' Parse throws, yet the reply it was filling already reports HasError, and asking it for
        ' any result raises the same exception again.
        Assert.Throws(Of InvalidSessionException)(Sub() reply.Parse(expired, ""))
        Assert.True(reply.HasError)
        Assert.Throws(Of InvalidSessionException)(Function() _service.GetResult(Of LocationListResponse)(reply, func))

        ' A reply with no results has no matching controlid, which gives a plain Exception whose
        ' message names the function's control id.
        Dim ex = Assert.Throws(Of Exception)(Function() _service.GetResult(Of LocationListResponse)(GatewayReply(), func))
        Assert.StartsWith("An exception occurred while parsing Intacct response. Unable to locate control ID: " & func.GetControlID(), ex.Message)
    End Sub

    <Fact>
    Public Sub NumbersAreWrittenWithAPeriodWhateverTheCulture()
        Dim saved = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim create As New CreateItem(New Item("A", "Widget", Item.ItemType.Inventory, 1234.5) With {.BasePrice = 9.75D})
            ' Standard cost and base price come out as 1234.5 and 9.75 despite de-DE's comma.
            Assert.Equal({"1234.5", "9.75"}, {create.GetFunction().<standard_cost>.Value, create.GetFunction().<base_price>.Value})
            ' The negative amount is written without its sign, as in the credit and debit test
            ' above.
            Assert.Equal("125.5", New GLEntry With {.Amount = -125.5}.GetFunction().<amount>.Value)
            Dim line As New ICTransactionItem("A", "W1", 2.5, 1D, "kg")
            line.AddItemDetails(1.5, "LOT1", Nothing)
            ' The line quantity 2.5 and the detail's 1.5 are both written with a period.
            Assert.Equal({"2.5", "1.5"}, line.GetFunction()...<quantity>.Select(Function(q) q.Value))
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub
End Class
