using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading.Tasks;
using IxviLor.Arm.Client.Entities;
using Xunit;

namespace IxviLor.Arm.Client.Tests
{
    public class ArmClientTests
    {
        [Fact]
        public async Task VersionFileGivesDeploymentTypeAndVersion()
        {
            // A GUID name keeps parallel runs from sharing the file.
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            // As 017 writes it for a server on an Azure web app.
            File.WriteAllText(file, "<version deploymentType=\"AzureAppService\">6.4.7.0</version>");
            try
            {
                var result = await ServerHelper.GetMiMfgVersion(new Uri(file));

                Assert.True(result.Success, result.Error);
                // The file's deploymentType "AzureAppService" maps to DeploymentType.AzureWebApp.
                Assert.Equal(DeploymentType.AzureWebApp, result.Value.DeploymentType);
                Assert.Equal("6.4.7.0", result.Value.Version);
            }
            finally
            {
                File.Delete(file);
            }

            // The file has been deleted by now, so the same call returns a failed result rather
            // than throwing.
            var missing = await ServerHelper.GetMiMfgVersion(new Uri(file));
            Assert.True(missing.Failure);
            Assert.StartsWith("Could not read the IxviLor Manufacturing version.", missing.Error);
        }

        [Fact]
        public async Task ResourceGroupsAreListedFromTheApiBase()
        {
            // The port is probed free by binding to port 0 and then released for the HttpListener.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var apiBase = $"http://127.0.0.1:{((IPEndPoint)probe.LocalEndpoint).Port}/";
            probe.Stop();
            using (var listener = new HttpListener())
            {
                listener.Prefixes.Add(apiBase);
                listener.Start();
                // Create passes the apiBase setting to this constructor and then signs in; the
                // token that sign-in would store is handed in directly.
                var client = (ArmClient)typeof(ArmClient).GetConstructor(BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { typeof(Uri) }, null)
                                                        .Invoke(new object[] { new Uri(apiBase) });
                typeof(ArmClient).GetProperty("Token").SetValue(client, "token-1");
                typeof(ArmClient).GetProperty("Subscription").SetValue(client, new Subscription { SubscriptionId = "sub-1" });

                // The call is started without awaiting, so its request is in flight while the test
                // waits on the listener; awaiting it first would never complete.
                var pending = client.GetResourceGroups("tagName eq 'CreatedBy'");
                var context = await listener.GetContextAsync();
                var seen = context.Request.Url.PathAndQuery + " " + context.Request.Headers["Authorization"];
                var body = Encoding.UTF8.GetBytes("{\"value\":[{\"id\":\"/subscriptions/sub-1/resourceGroups/rg1\",\"name\":\"rg1\",\"location\":\"eastus\"}]}");
                context.Response.ContentType = "application/json";
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.Close();
                var result = await pending;

                // Worked expectation: the path is lower-case "resourcegroups", api-version is
                // 2021-04-01, the filter's spaces become %20 while its quotes stay, $top is empty,
                // and the header is "Bearer " plus the token.
                Assert.Equal("/subscriptions/sub-1/resourcegroups?api-version=2021-04-01&$filter=tagName%20eq%20'CreatedBy'&$top= Bearer token-1", seen);
                Assert.True(result.Success, result.Error);
                Assert.Equal("rg1", Assert.Single(result.Value).Name);
                Assert.Equal("/subscriptions/sub-1/resourceGroups/rg1", result.Value[0].Id);

                // An ARM error body becomes a failure naming the subscription and the ARM message.
                pending = client.GetResourceGroups();
                context = await listener.GetContextAsync();
                // A 403 with an ARM error body gives a failure that joins the subscription id with
                // the body's message, "No access.".
                context.Response.StatusCode = 403;
                body = Encoding.UTF8.GetBytes("{\"error\":{\"code\":\"AuthorizationFailed\",\"message\":\"No access.\"}}");
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.Close();
                result = await pending;

                Assert.True(result.Failure);
                Assert.Equal("Could not list the resource groups of the subscription sub-1. No access.", result.Error);
            }
        }

        [Fact]
        public async Task AcceptedDeletionPollsItsStatusUntilSucceeded()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var apiBase = $"http://127.0.0.1:{((IPEndPoint)probe.LocalEndpoint).Port}/";
            probe.Stop();
            using (var listener = new HttpListener())
            {
                listener.Prefixes.Add(apiBase);
                listener.Start();
                var client = (ArmClient)typeof(ArmClient).GetConstructor(BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { typeof(Uri) }, null)
                                                        .Invoke(new object[] { new Uri(apiBase) });
                // No token is set here, and the requests are not inspected, so only the polling
                // flow is exercised.
                typeof(ArmClient).GetProperty("Subscription").SetValue(client, new Subscription { SubscriptionId = "sub-1" });

                var pending = client.DeleteSqlServer("rg1", "sql1");
                var context = await listener.GetContextAsync();
                // A 202 with an Azure-AsyncOperation header tells the client to poll that URL, and
                // Retry-After 0 asks for no wait before the first poll.
                context.Response.StatusCode = 202;
                context.Response.AddHeader("Azure-AsyncOperation", apiBase + "operations/op1");
                context.Response.AddHeader("Retry-After", "0");
                context.Response.Close();
                // The second request is that status poll, and its "Succeeded" status ends the
                // polling with success.
                context = await listener.GetContextAsync();
                var body = Encoding.UTF8.GetBytes("{\"id\":\"/subscriptions/sub-1/operations/op1\",\"name\":\"op1\",\"status\":\"Succeeded\"}");
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.Close();
                var result = await pending;

                Assert.True(result.Success, result.Error);
            }
        }
    }
}
