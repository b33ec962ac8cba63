/*
 * Tests the AlneDex REST service from the outside and a few of its helpers from the inside.
 * ServiceTests hosts the OWIN Startup on a free loopback port and checks what login, authorization
 * and an STA action send back. PrinterTests runs the whole Program on a background thread, plants
 * a logged-on session in Cache by reflection, and drives the printer and label calls against a TCP
 * listener on port 9100 and a loopback SOAP server that returns the user list. The remaining
 * classes call the private BuildFilter by reflection, check STA scheduling per token, round-trip
 * MMResponse through XML, and compare the date formats ResultsSerializer writes.
 */
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Reflection;
using System.Runtime.Serialization;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Serialization;
using AlneDex.Models;
using AlneDex.Models.Query;
using DordeDex;
using IxviLor.Globals;
using Microsoft.Owin.Hosting;
using Newtonsoft.Json.Linq;
using Xunit;

namespace AlneDex.Tests
{
    public class ServiceTests : IDisposable
    {
        private readonly string url;
        private readonly IDisposable host;
        private readonly HttpClient client = new HttpClient();

        public ServiceTests()
        {
            // xUnit builds a new ServiceTests for each Fact, so each test gets its own host on its
            // own port, and Dispose stops that host.
            url = PrinterTests.FreeUrl();
            host = WebApp.Start<Startup>(url);
        }

        public void Dispose()
        {
            client.Dispose();
            host.Dispose();
        }

        private HttpResponseMessage PostLogin(string json)
        {
            // The url ends in a slash, so appending the route gives a full address; .Result blocks
            // until the response arrives.
            return client.PostAsync(url + "api/Login", new StringContent(json, Encoding.UTF8, "application/json")).Result;
        }

        [Fact]
        public void StartupRoutesALoginWithoutCompanyOrBodyToTheModelCheck()
        {
            // A body without a company gives 400 with "Company" in the text, while an empty body
            // gives 400 that mentions ModelState.
            var response = PostLogin("{\"userName\":\"ADMIN\"}");
            Assert.Equal(HttpStatusCode.BadRequest, response.StatusCode);
            Assert.Contains("Company", response.Content.ReadAsStringAsync().Result);
            response = PostLogin("");
            Assert.Equal(HttpStatusCode.BadRequest, response.StatusCode);
            Assert.Contains("ModelState", response.Content.ReadAsStringAsync().Result);
        }

        [Fact]
        public void ACallWithoutATokenIsNotAuthorized()
        {
            // No Authorization header is sent, so the token check answers 401 before the print
            // controller runs.
            var response = client.GetAsync(url + "api/Print/ListPrinters").Result;
            Assert.Equal(HttpStatusCode.Unauthorized, response.StatusCode);
            // A batch created without an ID asks for a key first, still without a session.
            response = client.PutAsync(url + "api/PI/", new StringContent("{\"Record\":{}}", Encoding.UTF8, "application/json")).Result;
            Assert.Equal(HttpStatusCode.Unauthorized, response.StatusCode);
            Assert.Equal("User is not authorized", (string)JObject.Parse(response.Content.ReadAsStringAsync().Result)["Message"]);
        }

        [Fact]
        public void AnStaActionThatFailsIsNotAnsweredAsSuccess()
        {
            // The assertion is that the failing action's error reaches the caller as 500 rather
            // than a 200 success.
            var request = new HttpRequestMessage(new HttpMethod("PATCH"), url + "process/MIXMOPC") { Content = new StringContent("{\"Operation\":0,\"ProcessRecord\":{\"mohId\":\"MO1\"}}", Encoding.UTF8, "application/json") };
            Assert.Equal(HttpStatusCode.InternalServerError, client.SendAsync(request).Result.StatusCode);
        }
    }

    public class PrinterTests
    {
        /// <summary>
        /// Binding flags for the private instance fields that the printer test sets on objects
        /// built without their constructors.
        /// </summary>
        private const BindingFlags Field = BindingFlags.NonPublic | BindingFlags.Instance;

        internal static string FreeUrl()
        {
            // Binding to port 0 lets the OS pick a free port, which is read back and released at
            // once. The trailing slash is needed because HttpListener prefixes must end in one,
            // and callers append routes to it.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return "http://localhost:" + port + "/";
        }

        /// <summary>
        /// The IxviLor server, played on loopback: every call is answered with the logged-on users,
        /// which is all the session's logon check asks it.
        /// </summary>
        private static HttpListener UserListServer(string url, string user)
        {
            var listener = new HttpListener();
            listener.Prefixes.Add(url);
            listener.Start();
            // Every request gets this one body whatever its path or SOAP action, and its single
            // user "ACME|bob" matches the company and user placed in the session below.
            var body = Encoding.UTF8.GetBytes("<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>" +
                "<GetUserListResponse xmlns=\"http://tempuri.org/miwebservice64/MIWebService\"><GetUserListResult><string>" + user +
                "</string></GetUserListResult></GetUserListResponse></soap:Body></soap:Envelope>");
            Task.Run(() =>
            {
                while (listener.IsListening)
                {
                    // GetContext blocks until a request comes in, and the loop ends once the
                    // listener is closed by the using block.
                    var context = listener.GetContext();
                    context.Response.ContentType = "text/xml; charset=utf-8";
                    context.Response.OutputStream.Write(body, 0, body.Length);
                    context.Response.Close();
                }
            });
            return listener;
        }

        /// <summary>
        /// The service's own start creates the printer database when it is missing; with a session
        /// placed in Cache behind the login gate (the key service refuses every login here), a
        /// printer that answers on port 9100 is added, listed, printed to and removed.
        /// </summary>
        [Fact]
        public void APrinterIsAddedListedAndRemovedInTheDatabaseTheServiceCreates()
        {
            string url = FreeUrl();
            // The background thread keeps Main from blocking the test and from keeping the process
            // alive. The service comes up on its own schedule, which is why the first call below
            // is retried.
            new Thread(() => Program.Main(new[] { url })) { IsBackground = true }.Start();
            // The listener plays the printer. A TcpClient connect succeeds against its backlog
            // even though the test never accepts, so bytes written for printing are simply
            // buffered.
            var printer = new TcpListener(IPAddress.Loopback, 9100);
            printer.Start();
            using (var server = UserListServer(FreeUrl(), "ACME|bob"))
            using (var client = new HttpClient())
            {
                // The connection is built without running its constructor, so no real logon
                // happens, and its private fields are filled in directly.
                var connection = FormatterServices.GetUninitializedObject(typeof(MI_IAPI).Assembly.GetType("DordeDex.IxviLorConnection"));
                connection.GetType().GetField("companyname", Field).SetValue(connection, "ACME");
                connection.GetType().GetField("username", Field).SetValue(connection, "bob");
                connection.GetType().GetField("thisSession", Field).SetValue(connection, new MISession("ACME", "bob", "secret", "ENG", "MILANG", aServerURL: server.Prefixes.First()) { ClientMAC = "0A0B0C0D0E0F" });
                // The session object is also built uninitialized. Its connection field is declared
                // on MI_IAPI, so it is looked up there, and the session is stored under
                // "printer-test", which is sent as the raw Authorization header.
                var api = (APISession)FormatterServices.GetUninitializedObject(typeof(APISession));
                typeof(MI_IAPI).GetField("connection", Field).SetValue(api, connection);
                Cache.GetCacheInstance().AddSessionToCache("printer-test", api);
                client.DefaultRequestHeaders.Add("Authorization", "printer-test");

                HttpResponseMessage added = null;
                // The loop retries while the service is not yet listening. Tries 0 through 49 are
                // caught and wait 200 ms each, about 10 seconds in all, and the exception of try
                // 50 escapes the filter and fails the test.
                for (int i = 0; added == null; i++)
                {
                    try { added = client.PostAsync(url + "api/Print/AddPrinter", new StringContent("{\"Name\":\"Dock\",\"IPAddress\":\"127.0.0.1\"}", Encoding.UTF8, "application/json")).Result; }
                    catch (AggregateException) when (i < 50) { Thread.Sleep(200); }
                }
                Assert.Equal(HttpStatusCode.OK, added.StatusCode);
                var id = (string)JObject.Parse(added.Content.ReadAsStringAsync().Result)["Data"][0]["ID"];
                var listed = JObject.Parse(client.GetStringAsync(url + "api/Print/ListPrinters").Result)["Data"];
                Assert.Contains(listed, p => (string)p["ID"] == id && (string)p["IPAddress"] == "127.0.0.1");
                // A batch with a label that names no printer is not answered as printed, though the labels around it print.
                var label = client.PostAsync(url + "api/Print/AddLabel", new StringContent("{\"Name\":\"Bin\",\"Width\":2,\"Height\":1,\"DPI\":203,\"LabelDefinition\":\"^XA^FDBin^FS^XZ\"}", Encoding.UTF8, "application/json")).Result;
                var labelId = (string)JObject.Parse(label.Content.ReadAsStringAsync().Result)["Data"][0]["ID"];
                var printed = "{\"PrinterId\":\"" + id + "\",\"LabelId\":\"" + labelId + "\",\"Entities\":[]}";
                // The batch has three labels: the good printer, printer "-1", then the good
                // printer again. Its status is checked only after cleanup.
                var batch = client.PostAsync(url + "api/Print/PrintLabels", new StringContent("{\"Labels\":[" + printed + ",{\"PrinterId\":\"-1\",\"LabelId\":\"" + labelId + "\",\"Entities\":[]}," + printed + "]}", Encoding.UTF8, "application/json")).Result;
                client.PostAsync(url + "api/Print/RemoveLabel", new StringContent("{\"ID\":\"" + labelId + "\"}", Encoding.UTF8, "application/json")).Wait();
                var removed = client.PostAsync(url + "api/Print/RemovePrinter", new StringContent("{\"ID\":\"" + id + "\"}", Encoding.UTF8, "application/json")).Result;
                Assert.Equal(HttpStatusCode.OK, removed.StatusCode);
                // This is asserted after the removals so that the printer and label are deleted
                // even if the batch status is wrong.
                Assert.Equal(HttpStatusCode.BadRequest, batch.StatusCode);
            }
            printer.Stop();
        }
    }

    public class QueryFilterTests
    {
        private static string BuildFilter(params SubQuery[] filters)
        {
            // The array is wrapped in an object[]; passing it bare would make Invoke take each
            // SubQuery as a separate argument, because of array covariance.
            return (string)typeof(AlneDex.Controllers.BaseMMController).GetMethod("BuildFilter", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { filters });
        }

        [Fact]
        public void AnInFilterQuotesEachValueOfTheList()
        {
            // Worked case: "A100,B200" splits on the comma and each value gets its own quotes,
            // giving ('A100','B200').
            Assert.Equal("itemId IN ('A100','B200')", BuildFilter(new SubQuery { Field = "itemId", SearchType = SearchType.IN, SearchString = "A100,B200" }));
            // An apostrophe inside a value is doubled, so O'NEIL becomes 'O''NEIL'.
            Assert.Equal("descr IN ('O''NEIL','SMITH')", BuildFilter(new SubQuery { Field = "descr", SearchType = SearchType.IN, SearchString = "O'NEIL,SMITH" }));
            // The list as a quoted, bracketed list still reads as the same values.
            Assert.Equal("descr IN ('O''NEIL','A, B')", BuildFilter(new SubQuery { Field = "descr", SearchType = SearchType.IN, SearchString = "('O''NEIL', 'A, B')" }));
        }
    }

    public class SchedulingAndSerializationTests
    {
        [Fact]
        public void EachTokenRunsOnItsOwnStaThread()
        {
            // The first call passes a stored delegate and the others pass fresh lambdas, so the
            // shared thread depends only on the token string: both "token-a" calls land on one
            // thread, and "token-b" gets another, which is in the STA apartment.
            Func<Thread> current = () => Thread.CurrentThread;
            Thread a1 = Task.Factory.StartNewSta(current, "token-a").Result;
            Thread a2 = Task.Factory.StartNewSta(() => Thread.CurrentThread, "token-a").Result;
            Thread b = Task.Factory.StartNewSta(() => Thread.CurrentThread, "token-b").Result;
            Assert.Same(a1, a2);
            Assert.NotSame(a1, b);
            Assert.Equal(ApartmentState.STA, b.GetApartmentState());
        }

        [Fact]
        public void AConnectorResponseReadsBackThroughItsXml()
        {
            // The record has a nested expando and a null member, and the second record is empty,
            // so the round trip covers nesting, null and an empty record.
            dynamic first = new SerializableExpandoObject();
            first.TransactionLogRange = new SerializableExpandoObject();
            first.TransactionLogRange.Start = 7;
            first.UserId = null;
            var xml = new XmlSerializer(typeof(MMResponse));
            var text = new StringWriter();
            xml.Serialize(text, new MMResponse(HttpStatusCode.OK, "Done", new List<SerializableExpandoObject> { first, new SerializableExpandoObject() }));
            var read = (MMResponse)xml.Deserialize(new StringReader(text.ToString()));
            Assert.Equal(2, read.Data.Count);
            Assert.Null(read.Data[0]["UserId"]);
            // Assert.Equal here compares as objects, so the value must come back as a boxed int 7;
            // a long or string 7 would not be equal.
            Assert.Equal(7, ((IDictionary<string, object>)read.Data[0]["TransactionLogRange"])["Start"]);
            // The result is serialized again to check that a deserialized response can itself be
            // written out.
            xml.Serialize(new StringWriter(), read);
        }

        [Fact]
        public void DatesFollowTheSerializationOptions()
        {
            IDictionary<string, object> record = new ExpandoObject();
            // The DateTime has an unspecified kind.
            record["When"] = new DateTime(2024, 5, 1, 8, 30, 0);
            var iso = new ResultsSerializer(new SerializationOptions { DefaultDateTimeKind = DateTimeKind.Utc }).Serialize((ExpandoObject)record);
            // With DefaultDateTimeKind set to Utc, the unspecified time is written as UTC without
            // any shift: 08:30 stays 08:30, with seven fraction digits and a Z suffix.
            Assert.Equal("{\"When\":\"2024-05-01T08:30:00.0000000Z\"}", iso);
            var plain = new ResultsSerializer(new SerializationOptions { SerializeISO8601 = false }).Serialize((ExpandoObject)record);
            // With ISO 8601 turned off, the date is written in the \/Date(...)\/ form; the doubled
            // backslash is the C# escape for the one in the JSON text.
            Assert.Contains("\\/Date(", plain);
        }
    }
}
