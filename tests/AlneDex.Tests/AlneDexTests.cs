using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.Owin.Hosting;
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
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            url = "http://localhost:" + ((IPEndPoint)listener.LocalEndpoint).Port + "/";
            listener.Stop();
            host = WebApp.Start<Startup>(url);
        }

        public void Dispose()
        {
            client.Dispose();
            host.Dispose();
        }

        private HttpResponseMessage PostLogin(string json)
        {
            return client.PostAsync(url + "api/Login", new StringContent(json, Encoding.UTF8, "application/json")).Result;
        }

        [Fact]
        public void StartupRoutesALoginWithoutCompanyToTheModelCheck()
        {
            var response = PostLogin("{\"userName\":\"ADMIN\"}");
            Assert.Equal(HttpStatusCode.BadRequest, response.StatusCode);
            Assert.Contains("Company", response.Content.ReadAsStringAsync().Result);
        }

        [Fact]
        public void LoginAgainstAnUnreachableServerIsRefused()
        {
            var response = PostLogin("{\"company\":\"DEMO\",\"userName\":\"ADMIN\",\"password\":\"x\"}");
            Assert.Equal(HttpStatusCode.Unauthorized, response.StatusCode);
            Assert.DoesNotContain("Token", response.Content.ReadAsStringAsync().Result);
        }

        [Fact]
        public void ACallWithoutATokenIsNotAuthorized()
        {
            var response = client.GetAsync(url + "api/Print/ListPrinters").Result;
            Assert.Equal(HttpStatusCode.Unauthorized, response.StatusCode);
        }
    }

    public class SchedulingAndSerializationTests
    {
        [Fact]
        public void EachTokenRunsOnItsOwnStaThread()
        {
            Func<Thread> current = () => Thread.CurrentThread;
            Thread a1 = Task.Factory.StartNewSta(current, "token-a").Result;
            Thread a2 = Task.Factory.StartNewSta(() => Thread.CurrentThread, "token-a").Result;
            Thread b = Task.Factory.StartNewSta(() => Thread.CurrentThread, "token-b").Result;
            Assert.Same(a1, a2);
            Assert.NotSame(a1, b);
            Assert.Equal(ApartmentState.STA, b.GetApartmentState());
        }

        [Fact]
        public void DatesFollowTheSerializationOptions()
        {
            IDictionary<string, object> record = new ExpandoObject();
            record["When"] = new DateTime(2024, 5, 1, 8, 30, 0);
            var iso = new ResultsSerializer(new SerializationOptions { DefaultDateTimeKind = DateTimeKind.Utc }).Serialize((ExpandoObject)record);
            Assert.Equal("{\"When\":\"2024-05-01T08:30:00.0000000Z\"}", iso);
            var plain = new ResultsSerializer(new SerializationOptions { SerializeISO8601 = false }).Serialize((ExpandoObject)record);
            Assert.Contains("\\/Date(", plain);
        }
    }
}
