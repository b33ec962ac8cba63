/*
 * Wraps the Azure Resource Manager REST interface, the Kudu endpoints of a web app and the public
 * retail price feed behind one class whose methods return ClientResult values instead of throwing.
 * Create builds the client, and Initialize signs in through an MSAL public client with a
 * disk-backed token cache. It then either reuses a cached account whose subscription already holds
 * tagged resources or shows a selection dialog on an STA thread. Every ARM call builds its path
 * from Subscription, attaches Token as a bearer header and goes through one shared HttpClient.
 * Operations answered with 202 are polled by GetAsyncStatus, and Kudu calls use Basic credentials
 * taken once from the publish profile. Resources created here carry an InstallationId tag holding
 * SessionId, which is how GetBackupLocation and RestoreSession find them again.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Dynamic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Resources;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Claims;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Linq;
using Microsoft.Identity.Client;
using Microsoft.Identity.Client.Extensions.Msal;
using IxviLor.Arm.Client.Entities;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using UiRequiredExceptionClassification = Microsoft.Identity.Client.UiRequiredExceptionClassification;

namespace IxviLor.Arm.Client
{
    /// <summary>
    /// Azure Resource Manager client
    /// </summary>
    public class ArmClient : IDisposable
    {
        #region fields

        /// <summary>
        /// One HttpClient serves every request. Relative paths resolve against the apiBase address
        /// given at construction, while absolute URIs such as the Kudu URLs and the retail price
        /// URL bypass that base. Only Dispose disposes it.
        /// </summary>
        private readonly HttpClient _httpClient;
        /// <summary>
        /// Looks up localized message templates by key from the assembly's embedded resources. When
        /// a key is missing, GetString returns null, so every call site supplies an inline fallback
        /// template such as "{0}, {1}" with the same argument order.
        /// </summary>
        private readonly ResourceManager _resourceManager;
        /// <summary>
        /// Stays null until BuildApplication runs, and it is built only once. ResetTokenCache and
        /// SignOut check for null, so they can be called before any sign-in without throwing.
        /// </summary>
        private IPublicClientApplication _publicClientApplication;
        /// <summary>
        /// Holds the base64 "user:password" credential for Kudu Basic auth. A successful
        /// GetKuduToken call fills it, and later calls for the same resource group and app name
        /// return it without another publish-profile request.
        /// </summary>
        private string _kuduToken;
        /// <summary>
        /// Resource group and app name that _kuduToken was taken for.
        /// </summary>
        private string _kuduTokenAppKey;

        /// <summary>
        /// Format template whose {0} is the web app name, which becomes the first label of the scm
        /// host name. GetFile and PutFile append a relative path after the trailing slash to
        /// address a file on the app.
        /// </summary>
        private const string KuduVfsUrl = "https://{0}.scm.azurewebsites.net/api/vfs/";
        /// <summary>
        /// Format template whose {0} is the web app name. isAsync=true lets the deployment answer
        /// before it finishes, which is why DeployWebApp handles a 202 answer by polling.
        /// </summary>
        private const string KuduZipDeployUrl = "https://{0}.scm.azurewebsites.net/api/zipdeploy?isAsync=true&clean=false";

        #endregion

        #region properties

        /// <summary>
        /// Subscription
        /// </summary>
        public Subscription Subscription { get; internal set; }

        /// <summary>
        /// IP address of client machine
        /// </summary>
        public string ClientIPAddress { get; internal set; }

        /// <summary>
        /// Id of current session
        /// </summary>
        public string SessionId { get; internal set; }

        /// <summary>
        /// Access token
        /// </summary>
        public string Token { get; internal set; }

        #endregion

        #region constructors

        /// <summary>
        /// Only Create calls this, passing the apiBase setting as the base address. The MSAL
        /// application is not built here, so Initialize must run before any authenticated call, or
        /// those calls will see a null application.
        /// </summary>
        internal ArmClient(Uri baseAddress)
        {
            _httpClient = new HttpClient() { BaseAddress = baseAddress };
            _resourceManager = new ResourceManager("IxviLor.Arm.Client.Properties.Resources", typeof(ArmClient).Assembly);
        }

        #endregion

        #region methods

        #region private methods

        /// <summary>
        /// Authenticate
        /// </summary>
        /// <param name="scopes"></param>
        /// <param name="tenantId"></param>
        /// <param name="account"></param>
        /// <returns></returns>
        internal async Task<ClientResult<AuthenticationResult>> Authenticate(IEnumerable<string> scopes, string tenantId = "common",
            IAccount account = null)
        {
            // Tries the persisted token cache first and turns to an interactive prompt only when
            // MSAL reports that user interaction is needed. Every other exception becomes a failed
            // result carrying its message, so callers never have to catch.
            try
            {
                // scopes is turned into an array again in each branch, so a lazily built sequence
                // is evaluated once per attempt rather than once overall.
                return ClientResult.Ok(await AuthenticateSilent(scopes.ToArray(), tenantId, account).ConfigureAwait(false));
            }
            catch (MsalUiRequiredException ex)
            {
                try
                {
                    // Only two classifications lead to a prompt. Any other reason MSAL gives for
                    // needing UI falls through to the failed result after the switch.
                    switch (ex.Classification)
                    {
                        case UiRequiredExceptionClassification.ConsentRequired:
                            // When consent is missing, the same account and tenant are kept and
                            // the consent screen is forced, so the user grants the scopes without
                            // choosing an account again.
                            return ClientResult.Ok(await _publicClientApplication.AcquireTokenInteractive(scopes.ToArray())
                                                                      .WithPrompt(Prompt.Consent).WithTenantId(tenantId)
                                                                      .WithAccount(account).ExecuteAsync().ConfigureAwait(false));
                        case UiRequiredExceptionClassification.AcquireTokenSilentFailed:
                            // When the silent call failed outright, no account is passed and the
                            // prompt asks the user to pick one, with the token issued for
                            // tenantId.
                            return ClientResult.Ok(await _publicClientApplication.AcquireTokenInteractive(scopes.ToArray())
                                                                      .WithPrompt(Prompt.SelectAccount).WithTenantId(tenantId).ExecuteAsync().ConfigureAwait(false));
                    }

                    // Reached for UI-required classifications the switch does not handle; the
                    // original exception message is returned.
                    return ClientResult.Fail<AuthenticationResult>(ex.Message);
                }
                catch (MsalException msalEx)
                {
                    // Errors raised by the interactive attempt are reported with their own message
                    // rather than with the message of the earlier UI-required exception.
                    return ClientResult.Fail<AuthenticationResult>(msalEx.Message);
                }
            }
            catch (Exception ex)
            {
                // Any other failure of the silent attempt, for example a network error or a null
                // scopes argument, is returned as a failed result rather than thrown.
                return ClientResult.Fail<AuthenticationResult>(ex.Message);
            }
        }

        /// <summary>
        /// Authenticate silent
        /// </summary>
        /// <param name="scopes"></param>
        /// <param name="tenantId"></param>
        /// <param name="account"></param>
        /// <returns></returns>
        private async Task<AuthenticationResult> AuthenticateSilent(IEnumerable<string> scopes, string tenantId = "common",
            IAccount account = null)
        {
            // With no account given, the first account in the cache is used. If the cache is
            // empty, account stays null and the silent call below fails, leaving the caller to
            // handle that failure.
            account = account ?? (await _publicClientApplication.GetAccountsAsync().ConfigureAwait(false)).FirstOrDefault();
            // tenantId chooses which tenant the token is issued for, so one cached account can get
            // tokens for several tenants. RestoreSession relies on this to try each of its tenant
            // profiles in turn.
            return await _publicClientApplication.AcquireTokenSilent(scopes.ToArray(), account).WithTenantId(tenantId)
                                                 .ExecuteAsync().ConfigureAwait(false);
        }

        /// <summary>
        /// Build application
        /// </summary>
        /// <param name="clientId"></param>
        /// <param name="authorityUri"></param>
        /// <param name="redirectUri"></param>
        /// <param name="cacheDirectory"></param>
        /// <returns></returns>
        private async Task BuildApplication(string clientId, string authorityUri, string redirectUri, string cacheDirectory)
        {
            // This guard makes repeated calls reuse the first application and cache registration.
            // Arguments passed to later calls are therefore ignored.
            if (_publicClientApplication == null)
            {
                // The authority is set for the "common" tenant with validation on. Specific
                // tenants are applied per request through WithTenantId in Authenticate and
                // AuthenticateSilent.
                _publicClientApplication = PublicClientApplicationBuilder.Create(clientId).WithAuthority(authorityUri, "common", true)
                    .WithRedirectUri(redirectUri).Build();

                // The token cache file is named after clientId and lives in cacheDirectory. Cached
                // accounts therefore survive a restart, which is what lets Initialize restore an
                // earlier session.
                var storageCreationProperties = new StorageCreationPropertiesBuilder(clientId, cacheDirectory).Build();
                var msalCacheHelper = await MsalCacheHelper.CreateAsync(storageCreationProperties);
                // Registering the helper on the user token cache routes cache reads and writes
                // through the file. Without this step the cache would live only in memory for the
                // life of the process.
                msalCacheHelper.RegisterCache(_publicClientApplication.UserTokenCache);
            }
        }

        #endregion

        #region create methods

        /// <summary>
        /// Create an app service plan
        /// </summary>
        /// <param name="location"></param>
        /// <param name="resourceGroupName"></param>
        /// <param name="appServicePlanName"></param>
        /// <param name="sku"></param>
        /// <returns></returns>
        public async Task<ClientResult<AppServicePlan>> CreateAppServicePlan(string location, string resourceGroupName,
            string appServicePlanName, Sku sku = null)
        {
            // PUTs the plan definition, and the response status picks the path. A 200 returns the
            // plan parsed from the body, a 202 is polled until the operation ends, and anything
            // else becomes a failure that names the plan.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Put,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{resourceGroupName}/providers/Microsoft.Web/serverfarms/{
                                               appServicePlanName}?api-version=2022-03-01"))
                {
                    // Token is read at call time, so a token set after construction, for example
                    // by RestoreSession, is used without rebuilding the client.
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    // A null sku is still serialized as a property of the body. The CreatedBy and
                    // InstallationId tags mark the plan as belonging to this session, because
                    // SessionId is the value that GetBackupLocation and RestoreSession later
                    // filter on.
                    var requestBody = new
                                      {
                                          Location = location,
                                          Sku = sku,
                                          Tags = new
                                                 {
                                                     CreatedBy = "IxviLor",
                                                     InstallationId = SessionId
                                                 }
                                      };
                    request.Content = new StringContent(JsonConvert.SerializeObject(requestBody), Encoding.UTF8, "application/json");
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.Accepted:
                                // The Azure-AsyncOperation URL is preferred over Location as the
                                // address to poll. GetValues throws when neither header is
                                // present, and the catch below reports that as a plan creation
                                // error.
                                var locations = response.Headers.TryGetValues("Azure-AsyncOperation", out var azureAsyncOperationLocations)
                                                    ? azureAsyncOperationLocations
                                                    : response.Headers.GetValues("Location");

                                // Retry-After gives the first wait in seconds: a header of "10"
                                // delays 10000 ms before the first status request. A missing
                                // Retry-After header also throws and lands in the catch.
                                return await GetAsyncStatus<AppServicePlan>(locations.FirstOrDefault(),
                                                              Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault())).ConfigureAwait(false);

                            case System.Net.HttpStatusCode.OK:
                                // A 200 answer means the plan was written synchronously, and the
                                // body is the plan resource itself.
                                return ClientResult.Ok(JsonConvert.DeserializeObject<AppServicePlan>(
                                                           await response.Content.ReadAsStringAsync().ConfigureAwait(false)));

                            default:
                                // The body is read directly as Error here, not through the
                                // DefaultErrorResponse wrapper the other methods use. An empty
                                // body deserializes to null, and then the HTTP reason phrase is
                                // reported instead.
                                var error = JsonConvert.DeserializeObject<Error>(await response.Content.ReadAsStringAsync().ConfigureAwait(false));
                                return ClientResult.Fail<AppServicePlan>(string.Format(_resourceManager.GetString("CreateAppServicePlanError") ?? "{0}, {1}",
                                                                                       appServicePlanName, error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Network errors, missing headers and JSON parse errors all end here with the same
                // template as an HTTP failure, so callers see one message shape.
                return ClientResult.Fail<AppServicePlan>(string.Format(_resourceManager.GetString("CreateAppServicePlanError") ?? "{0}, {1}",
                                                                       appServicePlanName, ex.Message));
            }
        }

        /// <summary>
        /// Create file share
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="storageAccountName"></param>
        /// <param name="shareName"></param>
        /// <returns></returns>
        public async Task<ClientResult> CreateFileShare(string resourceGroupName, string storageAccountName, string shareName)
        {
            // Creates or updates a share under the account's default file service. Both 200 and
            // 201 count as success, so a share that already exists does not fail the call.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Put,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{resourceGroupName}/providers/Microsoft.Storage/storageAccounts/{
                                               storageAccountName}/fileServices/default/shares/{shareName}?api-version=2022-09-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    // Metadata is a dictionary, so its keys are written exactly as CreatedBy and
                    // InstallationId. GetBackupLocation finds the share by matching the
                    // InstallationId pair, so renaming this key breaks the backup lookup.
                    var requestBody = new
                                      {
                                          Properties = new
                                                       {
                                                           Metadata = new Dictionary<string, string>
                                                                      {
                                                                          { "CreatedBy", "IxviLor" },
                                                                          {"InstallationId", SessionId}
                                                                      }
                                                       }
                                      };
                    request.Content = new StringContent(JObject.FromObject(requestBody).ToString(), Encoding.UTF8, "application/json");
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK || response.StatusCode == System.Net.HttpStatusCode.Created)
                        {
                            return ClientResult.Ok();
                        }

                        // Errors are read from the ARM wrapper object. The null-conditional chain
                        // yields null for an empty body, and the reason phrase is then used
                        // instead.
                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                               ?.Error;
                        return ClientResult.Fail(string.Format(_resourceManager.GetString("CreateFileShareError") ?? "{0}, {1}", shareName,
                                                               error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions, including a null Subscription while the path is built, are returned
                // with the share name rather than thrown.
                return ClientResult.Fail(string.Format(_resourceManager.GetString("CreateFileShareError") ?? "{0}, {1}", shareName, ex.Message));
            }
        }

        /// <summary>
        /// Create a resource group
        /// </summary>
        /// <param name="location"></param>
        /// <param name="resourceGroupName"></param>
        /// <returns></returns>
        public async Task<ClientResult> CreateResourceGroup(string location, string resourceGroupName)
        {
            // Both 200 and 201 count as success, so calling this for a group that already exists
            // is not reported as an error. No polling is done: the group is usable once this
            // returns Ok.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Put,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{resourceGroupName}?api-version=2021-04-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    // The group carries the same CreatedBy and InstallationId tags as every other
                    // resource this client creates.
                    var requestBody = new
                                      {
                                          Location = location,
                                          Tags = new
                                                 {
                                                     CreatedBy = "IxviLor",
                                                     InstallationId = SessionId
                                                 }
                                      };
                    request.Content = new StringContent(JObject.FromObject(requestBody).ToString(), Encoding.UTF8, "application/json");
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK || response.StatusCode == System.Net.HttpStatusCode.Created)
                        {
                            return ClientResult.Ok();
                        }

                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                               ?.Error;
                        // The template takes the group name first and the message second, matching
                        // the fallback "{0}, {1}".
                        return ClientResult.Fail(string.Format(_resourceManager.GetString("CreateResourceGroupError") ?? "{0}, {1}", resourceGroupName,
                                                               error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("CreateResourceGroupError") ?? "{0}, {1}", resourceGroupName, ex.Message));
            }
        }

        /// <summary>
        /// Create sql server
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="sqlServerName"></param>
        /// <param name="location"></param>
        /// <param name="administratorLogin"></param>
        /// <param name="administratorLoginPassword"></param>
        /// <returns></returns>
        public async Task<ClientResult> CreateSqlServer(string resourceGroupName, string sqlServerName, string location,
            string administratorLogin, SecureString administratorLoginPassword)
        {
            // length is captured before the copy. It sizes both the placeholder string and the
            // zero buffer used in finally, so both cover exactly the password's characters.
            var length = administratorLoginPassword.Length;
            var sourceStringPointer = IntPtr.Zero;
            // A string of length NUL characters serves as a writable buffer. Its characters are
            // overwritten in place below, so the password ends up in a managed string that this
            // method can wipe afterwards.
            var insecureString = new string('\0', length);
            // Pinning stops the garbage collector from moving the string, so the raw address stays
            // valid for the writes below and for the zeroing in finally.
            var insecureStringHandler = GCHandle.Alloc(insecureString, GCHandleType.Pinned);
            var insecureStringPointer = insecureStringHandler.AddrOfPinnedObject();

            try
            {
                // SecureStringToBSTR produces an unmanaged UTF-16 copy of the password. Each
                // character takes two bytes, hence the i * 2 offsets in the loop.
                sourceStringPointer = Marshal.SecureStringToBSTR(administratorLoginPassword);
                for (int i = 0; i < administratorLoginPassword.Length; i++)
                {
                    // Each 16-bit character is copied from the BSTR into the pinned string. For a
                    // three-character password, the offsets 0, 2 and 4 are read and written.
                    var c = Marshal.ReadInt16(sourceStringPointer, i * 2);
                    Marshal.WriteInt16(insecureStringPointer, i * 2, c);
                }
                using (var request =
                    new HttpRequestMessage(HttpMethod.Put,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{resourceGroupName}/providers/Microsoft.Sql/servers/{
                                               sqlServerName}?api-version=2021-11-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    // administratorLogin and the copied password become the server's admin
                    // credentials. Public network access and restricted outbound network access
                    // are both requested as Enabled, and the usual session tags are attached.
                    var requestBody = new
                                      {
                                          Location = location,
                                          Properties = new
                                                       {
                                                           AdministratorLogin = administratorLogin,
                                                           AdministratorLoginPassword = insecureString,
                                                           PublicNetworkAccess = "Enabled",
                                                           RestrictOutboundNetworkAccess = "Enabled"
                                                       },
                                          Tags = new
                                                 {
                                                     CreatedBy = "IxviLor",
                                                     InstallationId = SessionId
                                                 }
                                      };

                    request.Content = new StringContent(JObject.FromObject(requestBody).ToString(), Encoding.UTF8, "application/json");
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        // Both 200 and 201 are immediate success. A 202 is polled until the server
                        // is provisioned, and any other status is read as an ARM error.
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.OK:
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.Created:
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.Accepted:
                                var locations = response.Headers.TryGetValues("Azure-AsyncOperation", out var azureAsyncOperationLocations)
                                                    ? azureAsyncOperationLocations
                                                    : response.Headers.GetValues("Location");
                                // Polling waits the number of seconds given by Retry-After before
                                // each status request, so this call can take minutes to return.
                                return await GetAsyncStatus<object>(locations.FirstOrDefault(),
                                                                 Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault())).ConfigureAwait(false);

                            default:
                                var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                       ?.Error;
                                // The server name is placed in the message so the user can tell
                                // which creation failed.
                                return ClientResult.Fail(string.Format(_resourceManager.GetString("CreateSqlServerError") ?? "{0}, {1}", sqlServerName,
                                                                       error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, including a missing Location or Retry-After header, is turned
                // into a failure here before finally wipes the password copies.
                return ClientResult.Fail(string.Format(_resourceManager.GetString("CreateSqlServerError") ?? "{0}, {1}", sqlServerName, ex.Message));
            }
            finally
            {
                // Writes length * 2 zero bytes over the pinned string before unpinning it, then
                // ZeroFreeBSTR clears and frees the unmanaged copy. Finally runs on every path,
                // including the returns inside the using blocks, after the awaited request
                // completes.
                Marshal.Copy(new byte[length * 2], 0, insecureStringPointer, length * 2);
                insecureStringHandler.Free();
                Marshal.ZeroFreeBSTR(sourceStringPointer);
            }
        }

        /// <summary>
        /// Create sql server firewall rule
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="sqlServerName"></param>
        /// <param name="firewallRuleName"></param>
        /// <param name="startIpAddress"></param>
        /// <param name="endIpAddress"></param>
        /// <returns></returns>
        public async Task<ClientResult> CreateSqlServerFirewallRule(string resourceGroupName, string sqlServerName, string firewallRuleName,
            string startIpAddress, string endIpAddress)
        {
            // One rule admits the range from startIpAddress to endIpAddress. Passing the same
            // address for both admits a single client address.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Put,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{resourceGroupName}/providers/Microsoft.Sql/servers/{
                                               sqlServerName}/firewallRules/{firewallRuleName}?api-version=2021-11-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    // The body repeats the rule name from the path and carries only the two
                    // addresses.
                    var requestBody = new
                                      {
                                          Name = firewallRuleName,
                                          Properties = new
                                                       {
                                                           StartIpAddress = startIpAddress,
                                                           EndIpAddress = endIpAddress
                                                       }
                                      };
                    request.Content = new StringContent(JObject.FromObject(requestBody).ToString(), Encoding.UTF8, "application/json");
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        // Both 200 and 201 count as success, so writing an existing rule again
                        // updates it without an error.
                        if (response.StatusCode == System.Net.HttpStatusCode.OK || response.StatusCode == System.Net.HttpStatusCode.Created)
                        {
                            return ClientResult.Ok();
                        }

                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                               ?.Error;
                        // This template takes three values in the order rule name, server name,
                        // message, matching the three-slot fallback.
                        return ClientResult.Fail(string.Format(_resourceManager.GetString("CreateSqlServerFirewallRuleError") ?? "{0}, {1}, {2}",
                                                               firewallRuleName, sqlServerName, error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("CreateSqlServerFirewallRuleError") ?? "{0}, {1}, {2}", firewallRuleName,
                                                       sqlServerName, ex.Message));
            }
        }

        /// <summary>
        /// Create storage account
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="location"></param>
        /// <param name="accountName"></param>
        /// <param name="skuName"></param>
        /// <param name="kind"></param>
        /// <param name="accessTier"></param>
        /// <returns></returns>
        public async Task<ClientResult> CreateStorageAccount(string resourceGroupName, string location, string accountName, string skuName, string kind,
            string accessTier)
        {
            // Only 200 and 202 lead to success: 200 returns at once, and 202 is polled until the
            // account is provisioned.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Put,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{resourceGroupName}/providers/Microsoft.Storage/storageAccounts/{
                                               accountName}?api-version=2022-09-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    // skuName is nested as Sku.Name, while kind and accessTier pass through as
                    // given. HTTPS-only traffic is always requested, and the session tags are
                    // attached.
                    var requestBody = new
                                      {
                                          Location = location,
                                          Sku = new
                                                {
                                                    Name = skuName
                                                },
                                          Kind = kind,
                                          Properties = new
                                                       {
                                                           AccessTier = accessTier,
                                                           SupportsHttpsTrafficOnly = true
                                                       },
                                          Tags = new
                                                 {
                                                     CreatedBy = "IxviLor",
                                                     InstallationId = SessionId
                                                 }
                                      };
                    request.Content = new StringContent(JObject.FromObject(requestBody).ToString(), Encoding.UTF8, "application/json");
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.OK:
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.Accepted:
                                var locations = response.Headers.TryGetValues("Azure-AsyncOperation", out var azureAsyncOperationLocations)
                                                    ? azureAsyncOperationLocations
                                                    : response.Headers.GetValues("Location");
                                // The status URL and first wait come from the response headers
                                // exactly as in the other create methods.
                                return await GetAsyncStatus<object>(locations.FirstOrDefault(),
                                                                 Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault())).ConfigureAwait(false);

                            default:
                                var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                       ?.Error;
                                // Other statuses are read as an ARM error, and the account name is
                                // placed in the message.
                                return ClientResult.Fail(string.Format(_resourceManager.GetString("CreateStorageAccountError") ?? "{0}, {1}", accountName,
                                                                       error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("CreateStorageAccountError") ?? "{0}, {1}", accountName, ex.Message));
            }
        }

        /// <summary>
        /// Create web app
        /// </summary>
        /// <param name="location"></param>
        /// <param name="resourceGroupName"></param>
        /// <param name="appServicePlanName"></param>
        /// <param name="webAppName"></param>
        /// <param name="externalIpAddress"></param>
        /// <returns></returns>
        public async Task<ClientResult<Site>> CreateWebApp(string location, string resourceGroupName, string appServicePlanName, string webAppName,
            string externalIpAddress)
        {
            // Creates the site on the named plan. A 200 returns the Site from the body, a 202 is
            // polled and its final status document is parsed as Site, and anything else fails with
            // the app name.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Put,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{resourceGroupName}/providers/Microsoft.Web/sites/{
                                               webAppName}?api-version=2022-03-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    // ServerFarmId is built from the same subscription and resource group as the
                    // site, so the plan must already exist in that group, as created by
                    // CreateAppServicePlan.
                    var requestBody = new
                                      {
                                          Location = location,
                                          Properties = new
                                                       {
                                                           Name = webAppName,
                                                           HttpsOnly = true,
                                                           SiteConfig = new
                                                                        {
                                                                            IPSecurityRestrictions = new[]
                                                                                                     {
                                                                                                         new
                                                                                                         {
                                                                                                             // A single allow rule at priority 50 admits
                                                                                                             // externalIpAddress. With
                                                                                                             // ScmIpSecurityRestrictionsUseMain set, the scm host
                                                                                                             // that DeployWebApp, GetFile and PutFile call
                                                                                                             // follows the same rule.
                                                                                                             IPAddress = externalIpAddress,
                                                                                                             Action = "Allow",
                                                                                                             Priority = 50,
                                                                                                             Name = "Allow Rule"
                                                                                                         }
                                                                                                     },
                                                                            ScmIpSecurityRestrictionsUseMain = true,
                                                                            Metadata = new[]
                                                                                       {
                                                                                           new
                                                                                           {
                                                                                               // The CURRENT_STACK metadata, NetFrameworkVersion
                                                                                               // v4.0 and PhpVersion OFF set the site up for a .NET
                                                                                               // Framework stack. AlwaysOn is off.
                                                                                               Name = "CURRENT_STACK",
                                                                                               Value = "dotnet"
                                                                                           }
                                                                                       },
                                                                            PhpVersion = "OFF",
                                                                            NetFrameworkVersion = "v4.0",
                                                                            AlwaysOn = false
                                                                        },
                                                           ServerFarmId =
                                                               $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{resourceGroupName}/providers/Microsoft.Web/serverfarms/{
                                                                   appServicePlanName}"
                                                       },
                                          Tags = new
                                                 {
                                                     CreatedBy = "IxviLor",
                                                     InstallationId = SessionId
                                                 }
                                      };
                    request.Content = new StringContent(JObject.FromObject(requestBody).ToString(), Encoding.UTF8, "application/json");
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.Accepted:
                                // The polling address and first wait are taken from the headers; a
                                // missing header throws into the catch below.
                                var locations = response.Headers.TryGetValues("Azure-AsyncOperation", out var azureAsyncOperationLocations)
                                                    ? azureAsyncOperationLocations
                                                    : response.Headers.GetValues("Location");

                                return await GetAsyncStatus<Site>(locations.FirstOrDefault(),
                                                                 Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault())).ConfigureAwait(false);

                            case System.Net.HttpStatusCode.OK:
                                return ClientResult.Ok(JsonConvert.DeserializeObject<Site>(
                                                           await response.Content.ReadAsStringAsync().ConfigureAwait(false)));

                            default:
                                // As in CreateAppServicePlan, the body is read as Error directly,
                                // and an empty body falls back to the reason phrase.
                                var error = JsonConvert.DeserializeObject<Error>(await response.Content.ReadAsStringAsync().ConfigureAwait(false));
                                return ClientResult.Fail<Site>(string.Format(_resourceManager.GetString("CreateAppServiceError") ?? "{0}, {1}",
                                                                             webAppName, error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The fallback template puts the app name first and the exception message second.
                return ClientResult.Fail<Site>(string.Format(_resourceManager.GetString("CreateAppServiceError") ?? "{0}, {1}", webAppName, ex.Message));
            }
        }

        #endregion

        #region delete methods

        /// <summary>
        /// Delete an app service plan
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="appServicePlanName"></param>
        /// <returns></returns>
        public async Task<ClientResult> DeleteAppServicePlan(string resourceGroupName, string appServicePlanName)
        {
            // The delete is treated as synchronous: only 200 and 204 count as success, and no
            // status URL is followed.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Delete,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{resourceGroupName}/providers/Microsoft.Web/serverfarms/{
                                               appServicePlanName}?api-version=2022-03-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK || response.StatusCode == System.Net.HttpStatusCode.NoContent)
                        {
                            return ClientResult.Ok();
                        }

                        // The body is read as Error directly. An empty body gives null, so the
                        // reason phrase is reported instead.
                        var error = JsonConvert.DeserializeObject<Error>(await response.Content.ReadAsStringAsync().ConfigureAwait(false));
                        return ClientResult.Fail<Site>(string.Format(_resourceManager.GetString("DeleteAppServicePlanError") ?? "{0}, {1}",
                                                                     appServicePlanName, error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are reported with the plan name through the same template as HTTP
                // failures.
                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteAppServicePlanError") ?? "{0}, {1}", appServicePlanName, ex.Message));
            }
        }

        /// <summary>
        /// Delete an azure resource
        /// https://docs.microsoft.com/en-us/rest/api/resources/resources/delete
        /// </summary>
        /// <param name="resourceId"></param>
        /// <param name="resourceName"></param>
        /// <returns></returns>
        public async Task<ClientResult> DeleteResource(string resourceId, string resourceName)
        {
            // resourceId must be a full ARM id beginning with /subscriptions. It is used as the
            // path unchanged, so it resolves against the base address, and one fixed api-version
            // is sent for every resource type.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Delete, $"{resourceId}?api-version=2022-09-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.OK:
                                // Both 200 and 204 mean the resource is gone, and 202 is polled
                                // until the deletion ends.
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.NoContent:
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.Accepted:
                                var locations = response.Headers.TryGetValues("Azure-AsyncOperation", out var azureAsyncOperationLocations)
                                                    ? azureAsyncOperationLocations
                                                    : response.Headers.GetValues("Location");
                                return await GetAsyncStatus<object>(locations.FirstOrDefault(),
                                                                 Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault())).ConfigureAwait(false);

                            default:
                                var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                       ?.Error;
                                // resourceName is used only in the message, so a readable name can
                                // be shown even though the id alone selects the resource.
                                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteResourceError") ?? "{0}, {1}", resourceName,
                                                                       error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {                
                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteResourceError") ?? "{0}, {1}",resourceName, ex.Message));
            }
        }

        /// <summary>
        /// Delete a resource group
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="retryOnAccepted"></param>
        /// <returns></returns>
        public async Task<ClientResult> DeleteResourceGroup(string resourceGroupName, bool retryOnAccepted = true)
        {
            // Deletes the whole group. The retryOnAccepted flag decides whether a 202 answer is
            // polled or returned at once.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Delete,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourcegroups/{resourceGroupName}?api-version=2021-04-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.OK:
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.Accepted:
                                // With retryOnAccepted false, the method returns as soon as ARM
                                // accepts the deletion, so the group may still exist when the
                                // caller continues. With true, it polls until the deletion ends.
                                if (!retryOnAccepted)
                                {
                                    return ClientResult.Ok();
                                }

                                var locations = response.Headers.TryGetValues("Azure-AsyncOperation", out var azureAsyncOperationLocations)
                                                    ? azureAsyncOperationLocations
                                                    : response.Headers.GetValues("Location");
                                // Polling uses the bearer Token current at the first status
                                // request.
                                return await GetAsyncStatus<object>(locations.FirstOrDefault(),
                                                                 Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault())).ConfigureAwait(false);

                            default:
                                var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                       ?.Error;
                                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteResourceGroupError") ?? "{0}, {1}", resourceGroupName,
                                                                       error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteResourceGroupError") ?? "{0}, {1}", resourceGroupName,
                                                       ex.Message));
            }
        }

        /// <summary>
        /// Delete Sql Server
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="sqlServerName"></param>
        /// <returns></returns>
        public async Task<ClientResult> DeleteSqlServer(string resourceGroupName, string sqlServerName)
        {
            // A 200 or 204 is immediate success, and a 202 is polled until the server is removed.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Delete,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourcegroups/{resourceGroupName}/providers/Microsoft.Sql/servers/{
                                               sqlServerName}?api-version=2021-11-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.OK:
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.Accepted:
                                var locations = response.Headers.TryGetValues("Azure-AsyncOperation", out var azureAsyncOperationLocations)
                                                    ? azureAsyncOperationLocations
                                                    : response.Headers.GetValues("Location");
                                return await GetAsyncStatus<object>(locations.FirstOrDefault(),
                                                                 Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault())).ConfigureAwait(false);

                            case System.Net.HttpStatusCode.NoContent:
                                // A 204 returns success with the reason phrase as the result's
                                // message, so callers can tell it apart from a 200.
                                return ClientResult.Ok(response.ReasonPhrase);

                            default:
                                var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                       ?.Error;
                                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteSqlServerError") ?? "{0}, {1}", sqlServerName,
                                                                       error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteSqlServerError") ?? "{0}, {1}", sqlServerName, ex.Message));
            }
        }

        /// <summary>
        /// Delete sql server database
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="sqlServerName"></param>
        /// <param name="databaseName"></param>
        /// <returns></returns>
        public async Task<ClientResult> DeleteSqlServerDatabase(string resourceGroupName, string sqlServerName, string databaseName)
        {
            // Same status handling as DeleteSqlServer, with the database addressed under its
            // server.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Delete,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourcegroups/{resourceGroupName}/providers/Microsoft.Sql/servers/{
                                               sqlServerName}/databases/{databaseName}?api-version=2021-11-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.OK:
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.Accepted:
                                var locations = response.Headers.TryGetValues("Azure-AsyncOperation", out var azureAsyncOperationLocations)
                                                    ? azureAsyncOperationLocations
                                                    : response.Headers.GetValues("Location");
                                return await GetAsyncStatus<object>(locations.FirstOrDefault(),
                                                                 Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault())).ConfigureAwait(false);

                            case System.Net.HttpStatusCode.NoContent:
                                // A 204 returns success carrying the reason phrase, like the
                                // server delete.
                                return ClientResult.Ok(response.ReasonPhrase);

                            default:
                                var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                       ?.Error;
                                // The message template takes the server name, then the database
                                // name, then the error text.
                                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteSqlServerDatabaseError") ?? "{0}, {1}, {2}", sqlServerName,
                                                                       databaseName, error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteSqlServerDatabaseError") ?? "{0}, {1}, {2}", sqlServerName,
                                                       databaseName, ex.Message));
            }
        }

        /// <summary>
        /// Delete storage account
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="accountName"></param>
        /// <returns></returns>
        public async Task<ClientResult> DeleteStorageAccount(string resourceGroupName, string accountName)
        {
            // Only 200 and 204 count as success. No status URL is followed, so the deletion is
            // treated as synchronous.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Delete,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourcegroups/{resourceGroupName}/providers/Microsoft.Storage/storageAccounts/{
                                               accountName}?api-version=2022-09-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.OK:
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.NoContent:
                                // A 204 returns success with the reason phrase as its message.
                                return ClientResult.Ok(response.ReasonPhrase);

                            default:
                                var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                       ?.Error;
                                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteStorageAccountError") ?? "{0}, {1}", accountName,
                                                                       error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteStorageAccountError") ?? "{0}, {1}", accountName, ex.Message));
            }
        }

        /// <summary>
        /// Delete web app
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="webAppName"></param>
        /// <returns></returns>
        public async Task<ClientResult> DeleteWebApp(string resourceGroupName, string webAppName)
        {
            // Accepts 200, 204 and 404 as success. Any other status is read as an ARM error with
            // the app name.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Delete,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourcegroups/{resourceGroupName}/providers/Microsoft.Web/sites/{
                                               webAppName}?api-version=2022-03-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.OK:
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.NoContent:
                                return ClientResult.Ok();

                            case System.Net.HttpStatusCode.NotFound:
                                // A 404 counts as success, so deleting an app that is already gone
                                // does not fail the caller.
                                return ClientResult.Ok();

                            default:
                                var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                       ?.Error;
                                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteWebAppError") ?? "{0}, {1}", webAppName,
                                                                       error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeleteWebAppError") ?? "{0}, {1}", webAppName, ex.Message));
            }
        }

        /// <summary>
        /// Deploy web app
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="webAppName"></param>
        /// <param name="deploymentPackagePath"></param>
        /// <returns></returns>
        public async Task<ClientResult> DeployWebApp(string resourceGroupName, string webAppName, string deploymentPackagePath)
        {
            // Gets Kudu credentials, streams the package file to the zip deploy endpoint and, when
            // the deployment runs asynchronously, polls the returned status URL with the same
            // Basic header until it ends.
            try
            {
                // Get kudu credentials
                var kuduCredentials = await GetKuduToken(resourceGroupName, webAppName).ConfigureAwait(false);
                // A credential failure stops the deployment before the package file is opened.
                if (kuduCredentials.Failure)
                {
                    return ClientResult.Fail(string.Format(_resourceManager.GetString("DeployWebAppError") ?? "{0}, {1}", webAppName,
                                                           kuduCredentials.Error));
                }

                // Deploy package
                using (var deploymentPackageStream = File.OpenRead(deploymentPackagePath))
                {
                    // The package stream stays open until the response arrives, because its using
                    // block encloses the send.
                    using (var request = new HttpRequestMessage(HttpMethod.Post, string.Format(KuduZipDeployUrl, webAppName)))
                    {
                        // The same header object is passed on for polling, so status requests
                        // carry the Kudu credential rather than the ARM bearer token.
                        var authorizationHeader = new AuthenticationHeaderValue("Basic", kuduCredentials.Value);
                        request.Headers.Authorization = authorizationHeader;
                        request.Content = new StreamContent(deploymentPackageStream);
                        using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                        {
                            switch (response.StatusCode)
                            {
                                case System.Net.HttpStatusCode.OK:
                                    return ClientResult.Ok();

                                case System.Net.HttpStatusCode.Accepted:
                                    var locations = response.Headers.TryGetValues("Azure-AsyncOperation", out var azureAsyncOperationLocations)
                                                        ? azureAsyncOperationLocations
                                                        : response.Headers.GetValues("Location");
                                    // Polling ends only when the status URL reports a final state
                                    // or an unexpected HTTP status.
                                    return await GetAsyncStatus<object>(locations.FirstOrDefault(),
                                                                     Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault()),
                                                                     authorizationHeader)
                                               .ConfigureAwait(false);

                                default:
                                    // Kudu error bodies are not parsed; only the reason phrase is
                                    // reported with the app name.
                                    return ClientResult.Fail(string.Format(_resourceManager.GetString("DeployWebAppError") ?? "{0}, {1}", webAppName,
                                                                           response.ReasonPhrase));
                            }
                        }
                    }
                }
            }
            catch (TaskCanceledException)
            {
                // HttpClient reports a timeout as TaskCanceledException, so a slow upload or poll
                // gets the DeploymentCanceledError message with the app name instead of the
                // general template.
                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeploymentCanceledError") ?? "{0}", webAppName));
            }
            catch (Exception ex)
            {
                // Any other exception, such as a missing package file, is reported with the app
                // name.
                return ClientResult.Fail(string.Format(_resourceManager.GetString("DeployWebAppError") ?? "{0}, {1}", webAppName, ex.Message));
            }
        }

        #endregion

        #region get methods

        /// <summary>
        /// Get backup location
        /// </summary>
        /// <param name="installationId"></param>
        /// <returns></returns>
        public async Task<ClientResult<BackupLocation>> GetBackupLocation(string installationId)
        {
            // Get resources that contain a tag name 'InstallationId' with value equal to the installId
            var resourcesResult = await GetResources(filter: $"tagName eq 'InstallationId' and tagValue eq '{installationId}'");
            // This method has no try block of its own. Failures returned by the calls it makes are
            // passed on, but exceptions from its own steps reach the caller.
            if (resourcesResult.Failure)
            {
                return ClientResult.Fail<BackupLocation>(resourcesResult.Error);
            }

            // The first storage account carrying the tag is chosen, and other tagged resources are
            // ignored.
            var storageAccountResource = resourcesResult.Value.FirstOrDefault(r => r.Type == "Microsoft.Storage/storageAccounts");
            if (storageAccountResource == null)
            {
                return ClientResult.Fail<BackupLocation>(_resourceManager.GetString("NoInstallationStorageAccount"));
            }

            // Extracts the resource group from the id. For
            // "/subscriptions/s1/resourceGroups/rg1/providers/Microsoft.Storage/storageAccounts/acc1",
            // group 1 is "rg1". The match is case-sensitive, so an id spelled with lowercase
            // resourcegroups ends in NoBackupLocation.
            var resourceGroupRegex = Regex.Match(storageAccountResource.Id, "resourceGroups/(.*)/providers");
            if (resourceGroupRegex.Success)
            {
                // The keys are fetched before the shares, so a key failure is reported even if no
                // share would have matched.
                var storageAccountKeysResult = await GetStorageAccountKeys(resourceGroupRegex.Groups[1].Value, storageAccountResource.Name);
                if (storageAccountKeysResult.Failure)
                {
                    return ClientResult.Fail<BackupLocation>(storageAccountKeysResult.Error);
                }

                // expand=metadata makes the listing include each share's metadata, which the match
                // below needs.
                var fileSharesResult = await GetFileShares(resourceGroupRegex.Groups[1].Value, storageAccountResource.Name, expand: "metadata");
                if (fileSharesResult.Failure)
                {
                    return ClientResult.Fail<BackupLocation>(fileSharesResult.Error);
                }

                var installSession = new KeyValuePair<string, string>("InstallationId", installationId);
                // Matches the exact InstallationId pair that CreateFileShare writes, so only a
                // share created in that installation's session qualifies.
                var fileShare = fileSharesResult.Value.FirstOrDefault(fs => fs.Properties.Metadata.Contains(installSession));
                if (fileShare == null)
                {
                    return ClientResult.Fail<BackupLocation>(string.Format(_resourceManager.GetString("NoFileShares") ?? "{0}", storageAccountResource.Name));
                }
                
                // KeyValue takes the first key in the returned list.
                return ClientResult.Ok(new BackupLocation()
                                       {
                                           StorageAccountName = storageAccountResource.Name,
                                           KeyValue = storageAccountKeysResult.Value[0].Value,
                                           FileShareName = fileShare.Name
                                       });

            }

            // Reached only when the id does not contain the resourceGroups/.../providers pattern.
            return ClientResult.Fail<BackupLocation>(_resourceManager.GetString("NoBackupLocation"));
        }

        /// <summary>
        /// Get file shares
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="accountName"></param>
        /// <param name="filter"></param>
        /// <param name="expand"></param>
        /// <param name="maxPageSize"></param>
        /// <returns></returns>
        public async Task<ClientResult<IList<FileShareItem>>> GetFileShares(string resourceGroupName, string accountName, string filter = "",
            string expand = "", int? maxPageSize = null)
        {
            // All three query parameters are always sent. With the defaults, the URI ends in
            // $filter=&$expand=&$maxpagesize= because a null int interpolates as empty text, and
            // filter and expand are inserted as given.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Get,
                                           $"/subscriptions/{
                                               Subscription.SubscriptionId
                                           }/resourceGroups/{resourceGroupName}/providers/Microsoft.Storage/storageAccounts/{accountName}/fileServices/default/shares?api-version=2022-09-01&$filter={
                                               filter}&$expand={expand}&$maxpagesize={maxPageSize}"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        // A 200 returns the Value list, which is null if the body is empty. Other
                        // statuses report only the reason phrase, because no error body is parsed
                        // here.
                        return response.StatusCode == System.Net.HttpStatusCode.OK
                                   ? ClientResult.Ok(
                                                     JsonConvert.DeserializeObject<FileShareItems>(
                                                                                                   await response.Content.ReadAsStringAsync().ConfigureAwait(false))?.Value)
                                   : ClientResult.Fail<IList<FileShareItem>>(string.Format(_resourceManager.GetString("GetFileSharesError") ?? "{0}, {1}",
                                                                                           accountName, response.ReasonPhrase));
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are reported with the account name.
                return ClientResult.Fail<IList<FileShareItem>>(string.Format(_resourceManager.GetString("GetFileSharesError") ?? "{0}, {1}", accountName,
                                                                             ex.Message));
            }
        }

        /// <summary>
        /// Get subscription locations
        /// </summary>
        /// <returns></returns>
        public async Task<ClientResult<IList<Region>>> GetLocations()
        {
            // Lists the regions available to the selected subscription, so Subscription must be
            // set first.
            try
            {
                using (var request = new HttpRequestMessage(HttpMethod.Get,
                                                            $"/subscriptions/{Subscription.SubscriptionId}/locations?api-version=2020-01-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        // Only the Value list is returned. A failure names the subscription id and
                        // the reason phrase.
                        return response.StatusCode == System.Net.HttpStatusCode.OK
                                   ? ClientResult.Ok(JsonConvert.DeserializeObject<Regions>(
                                                                                            await response.Content.ReadAsStringAsync().ConfigureAwait(false))?.Value)
                                   : ClientResult.Fail<IList<Region>>(string.Format(_resourceManager.GetString("GetLocationsError") ?? "{0}, {1}",
                                                                                    Subscription.SubscriptionId, response.ReasonPhrase));
                    }
                }
            }
            catch (Exception ex)
            {
                // The catch builds its message from Subscription again.
                return ClientResult.Fail<IList<Region>>(string.Format(_resourceManager.GetString("GetLocationsError") ?? "{0}, {1}", Subscription.SubscriptionId,
                                                                      ex.Message));
            }
        }

        /// <summary>
        /// Get resources
        /// https://docs.microsoft.com/en-us/rest/api/resources/resources/list
        /// https://docs.microsoft.com/en-us/rest/api/resources/resources/list-by-resource-group
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="filter"></param>
        /// <param name="expand"></param>
        /// <param name="top"></param>
        /// <returns></returns>
        public async Task<ClientResult<IList<Resource>>> GetResources(string resourceGroupName = "", string filter = "", string expand = "", int? top = null)
        {
            try
            {
                // Turns the optional group into a path segment. "" lists
                // /subscriptions/{id}/resources for the whole subscription, and "rg1" lists
                // /subscriptions/{id}/resourceGroups/rg1/resources.
                if (!string.IsNullOrEmpty(resourceGroupName))
                {
                    resourceGroupName = $"/resourceGroups/{resourceGroupName}";
                }

                using (var request =
                    new HttpRequestMessage(HttpMethod.Get,
                                           $"/subscriptions/{Subscription.SubscriptionId}{resourceGroupName}/resources?api-version=2021-04-01&$filter={filter}&$expand={
                                               expand}&$top={top}"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            // A 200 returns Value, which is null for an empty body. Callers such
                            // as RestoreSession call Any on it.
                            return ClientResult.Ok(JsonConvert.DeserializeObject<Resources>(await response.Content.ReadAsStringAsync())?.Value);
                        }

                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                               ?.Error;
                        // The failure message names the subscription, not the resource group.
                        return ClientResult.Fail<IList<Resource>>(string.Format(_resourceManager.GetString("GetResourcesError") ?? "{0}, {1}",
                                                                                Subscription.SubscriptionId, error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<IList<Resource>>(string.Format(_resourceManager.GetString("GetResourcesError") ?? "{0}, {1}", Subscription.SubscriptionId,
                                                                        ex.Message));
            }
        }

        /// <summary>
        /// Get resource groups
        /// https://docs.microsoft.com/en-us/rest/api/resources/resource-groups/list
        /// </summary>
        /// <param name="filter"></param>
        /// <param name="top"></param>
        /// <returns></returns>
        public async Task<ClientResult<IList<ResourceGroup>>> GetResourceGroups(string filter = "", int? top = null)
        {
            // filter and top are interpolated into the query as given, and a null top leaves $top=
            // empty.
            try
            {
                using (var request = new HttpRequestMessage(HttpMethod.Get,
                                                            $"/subscriptions/{
                                                                Subscription.SubscriptionId
                                                            }/resourcegroups?api-version=2021-04-01&$filter={filter}&$top={top}"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            // Returns only the Value list of groups.
                            return ClientResult.Ok(
                                                   JsonConvert.DeserializeObject<ResourceGroups>(
                                                                                                 await response.Content.ReadAsStringAsync().ConfigureAwait(false))?.Value);
                        }

                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                               ?.Error;
                        // Failures name the subscription id and prefer the ARM error message over
                        // the reason phrase.
                        return ClientResult.Fail<IList<ResourceGroup>>(string.Format(_resourceManager.GetString("GetResourceGroupsError") ?? "{0}, {1}",
                                                                                     Subscription.SubscriptionId, error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<IList<ResourceGroup>>(string.Format(_resourceManager.GetString("GetResourceGroupsError") ?? "{0}, {1}", Subscription.SubscriptionId,
                                                                             ex.Message));
            }
        }

        /// <summary>
        /// Get Azure retail prices
        /// </summary>
        /// <param name="filter"></param>
        /// <returns></returns>
        public async Task<ClientResult<RetailPrices>> GetRetailPrices(string filter = "")
        {
            try
            {
                // The absolute URL overrides BaseAddress, and no Authorization header is sent, so
                // this works before sign-in. filter is appended as given.
                using (var response = await _httpClient.GetAsync("https://prices.azure.com/api/retail/prices?$filter=" + filter).ConfigureAwait(false))
                {
                    // A 200 returns the whole RetailPrices object, not only a list.
                    return response.StatusCode == System.Net.HttpStatusCode.OK
                               ? ClientResult.Ok(
                                                 JsonConvert.DeserializeObject<RetailPrices>(
                                                                                             await response.Content.ReadAsStringAsync().ConfigureAwait(false)))
                               : ClientResult.Fail<RetailPrices>(string.Format(_resourceManager.GetString("GetRetailPricesError") ?? "{0}",
                                                                               response.ReasonPhrase));
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<RetailPrices>(string.Format(_resourceManager.GetString("GetRetailPricesError") ?? "{0}", ex.Message));
            }
        }

        /// <summary>
        /// Get server farm skus
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="appServicePlanName"></param>
        /// <returns></returns>
        public async Task<ClientResult<IList<ServerFarmSku>>> GetServerFarmSkus(string resourceGroupName, string appServicePlanName)
        {
            // Lists the SKUs the named plan can move to, with the usual ARM error handling.
            try
            {
                using (var request = new HttpRequestMessage(HttpMethod.Get,
                                                            $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{
                                                                resourceGroupName}/providers/Microsoft.Web/serverfarms/{appServicePlanName}/skus?api-version=2022-03-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            return ClientResult.Ok(
                                                   JsonConvert.DeserializeObject<ServerFarmSkus>(
                                                                                                 await response.Content.ReadAsStringAsync())?.Value);
                        }

                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                               ?.Error;
                        // The plan name is placed in the message.
                        return ClientResult.Fail<IList<ServerFarmSku>>(string.Format(_resourceManager.GetString("GetServerFarmSkusError") ?? "{0}, {1}",appServicePlanName, error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<IList<ServerFarmSku>>(string.Format(_resourceManager.GetString("GetServerFarmSkusError") ?? "{0}, {1}",
                                                                             appServicePlanName, ex.Message));
            }
        }

        /// <summary>
        /// Get storage account keys
        /// https://learn.microsoft.com/en-us/rest/api/storagerp/storage-accounts/list-keys
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="accountName"></param>
        /// <returns></returns>
        public async Task<ClientResult<IList<Key>>> GetStorageAccountKeys(string resourceGroupName, string accountName)
        {
            try
            {
                // listKeys is sent as a POST even though it only reads the keys, and it returns
                // the account's access keys.
                using (var request =
                    new HttpRequestMessage(HttpMethod.Post,
                                           $"/subscriptions/{
                                               Subscription.SubscriptionId
                                           }/resourceGroups/{resourceGroupName}/providers/Microsoft.Storage/storageAccounts/{
                                               accountName}/listKeys?api-version=2022-09-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        // Deserialization is given a SecureStringConverter for the key data. A
                        // failure reports the account name and reason phrase.
                        return response.StatusCode == System.Net.HttpStatusCode.OK
                                   ? ClientResult.Ok(JsonConvert.DeserializeObject<Keys>(
                                                                                         await response.Content.ReadAsStringAsync().ConfigureAwait(false),
                                                                                         new SecureStringConverter())?.Value)
                                   : ClientResult.Fail<IList<Key>>(string.Format(_resourceManager.GetString("GetKeysError") ?? "{0}, {1}", accountName,
                                                                                 response.ReasonPhrase));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<IList<Key>>(string.Format(_resourceManager.GetString("GetKeysError") ?? "{0}, {1}", accountName, ex.Message));
            }
        }

        /// <summary>
        /// Get storage account skus
        /// https://docs.microsoft.com/en-us/rest/api/storagerp/skus/list
        /// </summary>
        /// <returns></returns>
        public async Task<ClientResult<IList<StorageAccountSku>>> GetStorageAccountSkus()
        {
            // Lists storage SKUs at subscription scope, with no resource group needed.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Get,
                                           $"/subscriptions/{Subscription.SubscriptionId}/providers/Microsoft.Storage/skus?api-version=2022-09-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            return ClientResult.Ok(
                                                   JsonConvert.DeserializeObject<StorageAccountSkus>(
                                                                                                     await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                              ?.Value);
                        }
                        // A body that is not the ARM error wrapper, or an empty one, falls back to
                        // the reason phrase.
                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))?.Error;
                        return ClientResult.Fail<IList<StorageAccountSku>>(string.Format(_resourceManager.GetString("GetStorageAccountSkusError") ?? "{0}, {1}", Subscription.SubscriptionId,
                                                                                         error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<IList<StorageAccountSku>>(string.Format(_resourceManager.GetString("GetStorageAccountSkusError") ?? "{0}, {1}",
                                                                                 Subscription.SubscriptionId, ex.Message));
            }
        }

        /// <summary>
        /// Get subscriptions
        /// https://docs.microsoft.com/en-us/rest/api/resources/subscriptions/list
        /// </summary>
        /// <returns></returns>
        public async Task<ClientResult<IList<Subscription>>> GetSubscriptions()
        {
            try
            {
                // Not scoped by Subscription, so it works before a subscription is chosen. Which
                // subscriptions appear depends on the tenant the current Token was issued for.
                using (var request = new HttpRequestMessage(HttpMethod.Get, "/subscriptions/?api-version=2020-01-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        // Returns the Value list. A failure reports only the reason phrase.
                        return response.StatusCode == System.Net.HttpStatusCode.OK
                                   ? ClientResult.Ok(JsonConvert.DeserializeObject<Subscriptions>(
                                                                                                  await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                                ?.Value)
                                   : ClientResult.Fail<IList<Subscription>>(string.Format(_resourceManager.GetString("GetSubscriptionsError") ?? "{0}",
                                                                                          response.ReasonPhrase));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<IList<Subscription>>(string.Format(_resourceManager.GetString("GetSubscriptionsError") ?? "{0}", ex.Message));
            }
        }

        /// <summary>
        /// Get tenants
        /// https://docs.microsoft.com/en-us/rest/api/resources/tenants/list
        /// </summary>
        /// <returns></returns>
        public async Task<ClientResult<IList<TenantIdDescription>>> GetTenants()
        {
            try
            {
                // Lists the tenants visible to the current Token.
                using (var request = new HttpRequestMessage(HttpMethod.Get, "/tenants?api-version=2020-01-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        // Returns the Value list of tenant descriptions; failures carry only the
                        // reason phrase.
                        return response.StatusCode == System.Net.HttpStatusCode.OK
                                   ? ClientResult.Ok(JsonConvert.DeserializeObject<TenantListResult>(
                                                                                                     await response.Content.ReadAsStringAsync())
                                                                ?.Value)
                                   : ClientResult.Fail<IList<TenantIdDescription>>(string.Format(_resourceManager.GetString("GetTenantsError") ?? "{0}",
                                                                                                response.ReasonPhrase));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<IList<TenantIdDescription>>(string.Format(_resourceManager.GetString("GetTenantsError") ?? "{0}", ex.Message));
            }
        }

        /// <summary>
        /// Initialize client
        /// </summary>
        /// <param name="cacheDirectory"></param>
        /// <param name="withPreviousSession"></param>
        /// <returns></returns>
        private async Task<ArmClient> Initialize(string cacheDirectory, bool withPreviousSession)
        {
            // Initialize 
            await BuildApplication(ConfigurationManager.AppSettings["clientId"], ConfigurationManager.AppSettings["authorityUri"],
                                   ConfigurationManager.AppSettings["redirectUri"], cacheDirectory).ConfigureAwait(false);

            // Check previous session
            if (withPreviousSession)
            {
                // The scopes setting is a comma-separated list. "a, b" becomes "a" and "b" after
                // trimming, and a missing setting throws.
                var scopes = ConfigurationManager.AppSettings["scopes"].Split(',').Select(s => s.Trim());
                // Takes the last cached account, whereas AuthenticateSilent defaults to the first
                // one.
                var account = (await _publicClientApplication.GetAccountsAsync().ConfigureAwait(false)).LastOrDefault();
                // Success returns at once, so neither the cache reset nor the dialog below runs.
                if (await RestoreSession(scopes, account).ConfigureAwait(false))
                {
                    return this;
                }
            }

            // If no previous session then reset the token cache
            await ResetTokenCache().ConfigureAwait(false);

            // Show connection dialog on a new thread
            var dialogThread = new Thread(() =>
                                          {
                                              // The form is given this client. Whatever it sets on
                                              // the client is what the check on Subscription sees
                                              // after it closes.
                                              using (var form = new SubscriptionForm(this))
                                              {
                                                  form.ShowDialog();
                                              }
                                          });

            // Windows Forms dialogs need a single-threaded apartment, and the calling thread may
            // not be one, so a dedicated STA thread is created.
            dialogThread.SetApartmentState(ApartmentState.STA);
            dialogThread.Start();
            // Join blocks the calling thread until the dialog closes, so Initialize cannot
            // complete before the user has finished with the form.
            dialogThread.Join();

            // If the dialog closes without a subscription set, the client is unusable for ARM
            // paths, so creation fails with an exception instead of a result.
            if (Subscription == null)
            {
                throw new InvalidOperationException(_resourceManager.GetString("NullArmClient"));
            }

            return this;
        }

        #endregion

        #region misc methods

        /// <summary>
        /// Check that a name is available
        /// https://docs.microsoft.com/en-us/rest/api/sql/check-name-availability/servers
        /// https://docs.microsoft.com/en-us/rest/api/appservice/check-name-availability
        /// </summary>
        /// <param name="name"></param>
        /// <param name="resourceType"></param>
        /// <returns></returns>
        public async Task<ClientResult<bool>> IsNameAvailable(string name, ResourceType resourceType)
        {
            // Builds the check URI for the chosen provider and POSTs the name with its full type.
            // A name that is taken is still a successful result.
            try
            {
                // The three slots are subscription id, provider namespace and api-version, and
                // they are filled per resource type below.
                var requestUri = "/subscriptions/{0}/providers/{1}/checkNameAvailability?api-version={2}";
                var type = string.Empty;

                // Each provider uses its own api-version and type string, and these must match the
                // provider named in the URI.
                switch (resourceType)
                {
                    case ResourceType.AppService:
                        requestUri = string.Format(requestUri, Subscription.SubscriptionId, "Microsoft.Web", "2022-03-01");
                        type = "Microsoft.Web/sites";
                        break;

                    case ResourceType.SqlServer:
                        requestUri = string.Format(requestUri, Subscription.SubscriptionId, "Microsoft.Sql", "2021-11-01");
                        type = "Microsoft.Sql/servers";
                        break;

                    case ResourceType.StorageAccount:
                        requestUri = string.Format(requestUri, Subscription.SubscriptionId, "Microsoft.Storage", "2022-09-01");
                        type = "Microsoft.Storage/storageAccounts";
                        break;
                }
                using (var request = new HttpRequestMessage(HttpMethod.Post, requestUri))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    // The anonymous member name stays lowercase "name" while Type keeps its
                    // capital, following the C# member names.
                    var requestBody = new
                                      {
                                          name,
                                          Type = type
                                      };
                    request.Content = new StringContent(JObject.FromObject(requestBody).ToString(), Encoding.UTF8, "application/json");
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode != System.Net.HttpStatusCode.OK)
                        {
                            var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                   ?.Error;
                            // The template shows the name tested and the error text.
                            return ClientResult.Fail<bool>(string.Format(_resourceManager.GetString("NameAvailableError") ?? "{0}, {1}", name,
                                                                   error == null ? response.ReasonPhrase : error.Message));
                        }

                        var jObject = JObject.Parse(await response.Content.ReadAsStringAsync().ConfigureAwait(false));
                        // An available name gives Ok(true). A taken name gives Ok(false) carrying
                        // the service's explanation as the message, so callers must check Value,
                        // not only success.
                        return jObject.Value<bool>("available")
                                   ? ClientResult.Ok(true)
                                   : ClientResult.Ok(false, jObject.Value<string>("message"));
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are reported with the name tested.
                return ClientResult.Fail<bool>(string.Format(_resourceManager.GetString("NameAvailableError") ?? "{0}, {1}", name, ex.Message));
            }
        }

        /// <summary>
        /// Register provider
        /// https://docs.microsoft.com/en-us/rest/api/resources/providers/register
        /// </summary>
        /// <param name="resourceProviderNamespace"></param>
        /// <returns></returns>
        public async Task<ClientResult> RegisterResourceProvider(string resourceProviderNamespace)
        {
            // Registers the namespace for the subscription. Only a 200 counts as success.
            try
            {
                using (var request = new HttpRequestMessage(HttpMethod.Post,
                                                      $"/subscriptions/{Subscription.SubscriptionId}/providers/{
                                                          resourceProviderNamespace}/register?api-version=2021-04-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            return ClientResult.Ok();
                        }

                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                               ?.Error;
                        // The failure message names the namespace.
                        return ClientResult.Fail(string.Format(_resourceManager.GetString("RegisterResourceProviderError") ?? "{0}, {1}",
                                                               resourceProviderNamespace, error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("RegisterResourceProviderError") ?? "{0}, {1}", resourceProviderNamespace,
                                                       ex.Message));
            }
        }

        /// <summary>
        /// Reset the token cache
        /// </summary>
        public async Task<ClientResult> ResetTokenCache()
        {
            // Removes every account from the token cache. With no application built yet it does
            // nothing and still reports success.
            try
            {
                if (_publicClientApplication != null)
                {
                    var accounts = await _publicClientApplication.GetAccountsAsync().ConfigureAwait(false);
                    // Each removal also updates the persisted cache file through the registered
                    // helper.
                    foreach (var account in accounts)
                    {
                        await _publicClientApplication.RemoveAsync(account).ConfigureAwait(false);
                    }
                }

                return ClientResult.Ok();
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(ex.Message);
            }
        }

        /// <summary>
        /// Check if a resource group exists
        /// https://docs.microsoft.com/en-us/rest/api/resources/resource-groups/check-existence
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <returns></returns>
        public async Task<ClientResult<bool>> ResourceGroupExists(string resourceGroupName)
        {
            // Uses a HEAD request, so the answer is carried only by the status code.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Head,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourcegroups/{resourceGroupName}?api-version=2021-04-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.NoContent:
                                // A 204 means the group exists; the result is true with a message
                                // naming the group.
                                return ClientResult.Ok(true, string.Format(_resourceManager.GetString("ResourceGroupExists") ?? "{0}", resourceGroupName));

                            case System.Net.HttpStatusCode.NotFound:
                                // A 404 is a normal answer meaning the group does not exist, so it
                                // returns Ok(false) rather than a failure.
                                return ClientResult.Ok(false);

                            default:
                                var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                                       ?.Error;
                                // Any other status is a failure. The template takes only the error
                                // text, not the group name.
                                return ClientResult.Fail<bool>(string.Format(_resourceManager.GetString("ResourceGroupExistsError") ?? "{0}", error == null ? response.ReasonPhrase : error.Message));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<bool>(string.Format(_resourceManager.GetString("ResourceGroupExistsError") ?? "{0}", ex.Message));
            }
        }

        /// <summary>
        /// Restore session
        /// </summary>
        /// <param name="scopes"></param>
        /// <param name="account"></param>
        /// <returns></returns>
        private async Task<bool> RestoreSession(IEnumerable<string> scopes, IAccount account)
        {
            // With no cached account there is nothing to restore, so the caller goes on to the
            // dialog.
            if (account == null)
            {
                return false;
            }

            // OrderBy on a bool puts false first, so non-home tenant profiles are tried before the
            // home tenant.
            foreach (var tenantProfile in account.GetTenantProfiles().OrderBy(tp => tp.IsHomeTenant))
            {
                try
                {
                    var authenticationResult = await AuthenticateSilent(scopes, tenantProfile.TenantId, account).ConfigureAwait(false);
                    // Token is set before GetSubscriptions because that call authenticates with
                    // it.
                    Token = authenticationResult.AccessToken;

                    var subscriptionsResult = await GetSubscriptions().ConfigureAwait(false);
                    if (subscriptionsResult.Failure)
                    {
                        // A tenant whose subscriptions cannot be listed is skipped, and the next
                        // profile is tried.
                        continue;
                    }

                    foreach (var subscription in subscriptionsResult.Value)
                    {
                        // Subscription is assigned before the lookup because GetResources builds
                        // its path from it. If nothing matches, Subscription and Token keep the
                        // last values tried.
                        Subscription = subscription;
                        // The "sid" claim of the token serves as the session id. Resources created
                        // in that session were tagged with it as InstallationId.
                        var sessionId = authenticationResult.ClaimsPrincipal.Claims.FirstOrDefault(c => c.Type == "sid")?.Value;
                        var resourcesResult = await GetResources(filter: $"tagName eq 'InstallationId' and tagValue eq '{sessionId}'").ConfigureAwait(false);
                        // Any exception in this loop is swallowed by the catch below, which moves
                        // on to the next tenant profile.
                        if (resourcesResult.Value?.Any() == true)
                        {
                            // ClientIPAddress and SessionId are set only once a subscription with
                            // tagged resources is found.
                            ClientIPAddress = authenticationResult.ClaimsPrincipal.Claims.FirstOrDefault(c => c.Type == "ipaddr")?.Value;
                            SessionId = sessionId;
                            return true;
                        }
                    }
                }
                catch
                {
                    // Do nothing
                }
            }

            // Reached when no tenant profile yields a subscription holding resources tagged with
            // the session id.
            return false;
        }

        /// <summary>
        /// Sign out
        /// </summary>
        /// <param name="account"></param>
        /// <returns></returns>
        public async Task<ClientResult> SignOut(IAccount account)
        {
            // Clears the client state first, then removes the account from the cache when an
            // application exists.
            try
            {
                // Subscription, ClientIPAddress, SessionId and Token are cleared even if the
                // removal below throws.
                Subscription = null;
                ClientIPAddress = string.Empty;
                SessionId = string.Empty;
                Token = string.Empty;
                if (_publicClientApplication != null)
                {
                    await _publicClientApplication.RemoveAsync(account).ConfigureAwait(false);
                    // The success message names the signed-out user.
                    return ClientResult.Ok(string.Format(_resourceManager.GetString("SignOutOk") ?? "{0}", account.Username));
                }

                // With no application built, there is nothing to remove, and the result is plain
                // success.
                return ClientResult.Ok();
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(ex.Message);
            }
        }

        /// <summary>
        /// Start a web app
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="webAppName"></param>
        /// <returns></returns>
        public async Task<ClientResult> StartWebApp(string resourceGroupName, string webAppName)
        {
            // Only a 200 counts as success, and the start is not polled.
            try
            {
                using (var request = new HttpRequestMessage(HttpMethod.Post,
                                                            $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{
                                                                resourceGroupName}/providers/Microsoft.Web/sites/{webAppName}/start?api-version=2022-03-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            return ClientResult.Ok();
                        }

                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                               ?.Error;
                        // The message names the web app.
                        return ClientResult.Fail(string.Format(_resourceManager.GetString("StartWebAppError") ?? "{0}, {1}", webAppName,
                                                               error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("StartWebAppError") ?? "{0}, {1}", webAppName, ex.Message));
            }
        }

        /// <summary>
        /// Stop a web app
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="webAppName"></param>
        /// <returns></returns>
        public async Task<ClientResult> StopWebApp(string resourceGroupName, string webAppName)
        {
            // Mirrors StartWebApp with the stop action: only a 200 counts as success.
            try
            {
                using (var request = new HttpRequestMessage(HttpMethod.Post,
                                                            $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{
                                                                resourceGroupName}/providers/Microsoft.Web/sites/{webAppName}/stop?api-version=2022-03-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            return ClientResult.Ok();
                        }

                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                               ?.Error;
                        // The message names the web app.
                        return ClientResult.Fail(string.Format(_resourceManager.GetString("StopWebAppError") ?? "{0}, {1}", webAppName,
                                                               error == null ? response.ReasonPhrase : error.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail(string.Format(_resourceManager.GetString("StopWebAppError") ?? "{0}, {1}", webAppName, ex.Message));
            }
        }

        /// <summary>
        /// Get kudu token
        /// https://github.com/projectkudu/kudu/wiki/Deploying-from-a--zip-file-or-url
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="appServiceName"></param>
        /// <returns></returns>
        private async Task<ClientResult<string>> GetKuduToken(string resourceGroupName, string appServiceName)
        {
            // A cached credential is returned at once when it was taken for the same app.
            if (!string.IsNullOrEmpty(_kuduToken) && _kuduTokenAppKey == resourceGroupName + "/" + appServiceName)
            {
                return ClientResult.Ok(_kuduToken);
            }

            // The publish profile holds the deployment user name and password as XML attributes.
            var publishProfileResult = await GetPublishProfile(resourceGroupName, appServiceName).ConfigureAwait(false);
            if (publishProfileResult.Failure)
            {
                return ClientResult.Fail<string>(publishProfileResult.Error);
            }

            try
            {
                // Picks the first publishProfile element whose publishMethod is ZipDeploy. First
                // throws when there is none, and the catch turns that into a failed result.
                var credentials = publishProfileResult.Value
                                                      .Descendants("publishProfile")
                                                      .Where(p => (string)p.Attribute("publishMethod") == "ZipDeploy")
                                                      .Select(p => new
                                                                   {
                                                                       Username = p.Attribute("userName")?.Value,
                                                                       Password = p.Attribute("userPWD")?.Value
                                                                   })
                                                      .First();

                // Builds the Basic credential as base64 of ASCII "user:password". User "u" with
                // password "p" gives "u:p", which encodes to "dTpw", and non-ASCII characters are
                // replaced during encoding.
                _kuduToken = Convert.ToBase64String(Encoding.ASCII.GetBytes(credentials.Username + ":" + credentials.Password));
                _kuduTokenAppKey = resourceGroupName + "/" + appServiceName;

                // Stored in _kuduToken before returning, so later calls skip the publish-profile
                // request.
                return ClientResult.Ok(_kuduToken);
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<string>(ex.Message);
            }
        }

        /// <summary>
        /// Get publish profile
        /// https://docs.microsoft.com/en-us/rest/api/appservice/web-apps/list-publishing-profile-xml-with-secrets
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="appServiceName"></param>
        /// <returns></returns>
        public async Task<ClientResult<XDocument>> GetPublishProfile(string resourceGroupName, string appServiceName)
        {
            // POSTs to publishxml and returns the parsed XML document; error bodies are read as
            // ARM errors.
            try
            {
                using (var request =
                    new HttpRequestMessage(HttpMethod.Post,
                                           $"/subscriptions/{Subscription.SubscriptionId}/resourceGroups/{resourceGroupName}/providers/Microsoft.Web/sites/{
                                               appServiceName}/publishxml?api-version=2022-03-01"))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", Token);
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            // The XML is loaded straight from the response stream while the
                            // response is still open.
                            return ClientResult.Ok(XDocument.Load(await response.Content.ReadAsStreamAsync().ConfigureAwait(false)));
                        }

                        var error = JsonConvert.DeserializeObject<DefaultErrorResponse>(await response.Content.ReadAsStringAsync().ConfigureAwait(false))
                                               ?.Error;
                        // No template is used here, so callers such as GetKuduToken pass on the
                        // raw message.
                        return ClientResult.Fail<XDocument>(error == null ? response.ReasonPhrase : error.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                return ClientResult.Fail<XDocument>(ex.Message);
            }
        }

        /// <summary>
        /// Get status from an async operation
        /// </summary>
        /// <param name="statusUrl"></param>
        /// <param name="waitSeconds"></param>
        /// <param name="authorizationHeader"></param>
        /// <returns></returns>
        private async Task<ClientResult<T>> GetAsyncStatus<T>(string statusUrl, int waitSeconds, AuthenticationHeaderValue authorizationHeader = null)
        {
            // Loops until a case returns. Each pass waits, requests statusUrl, and then either
            // finishes or updates the URL and wait time for the next pass.
            while (true)
            {
                // waitSeconds is in seconds, so a Retry-After of 5 waits 5000 ms. A value of 0
                // polls without delay.
                await Task.Delay(waitSeconds * 1000).ConfigureAwait(false);
                using (var request = new HttpRequestMessage(HttpMethod.Get, statusUrl))
                {
                    // With no header supplied, a bearer header is built once from the Token
                    // current at the first pass and reused on later passes.
                    if (authorizationHeader == null)
                    {
                        authorizationHeader = new AuthenticationHeaderValue("Bearer", Token);
                    }

                    request.Headers.Authorization = authorizationHeader;
                    using (var response = await _httpClient.SendAsync(request).ConfigureAwait(false))
                    {
                        switch (response.StatusCode)
                        {
                            case System.Net.HttpStatusCode.OK:
                                var responseContent = await response.Content.ReadAsStringAsync().ConfigureAwait(false);

                                if (string.IsNullOrEmpty(responseContent))
                                {
                                    // A 200 with an empty body counts as completion with no value.
                                    return ClientResult.Ok<T>(default);
                                }

                                var jObject = JObject.Parse(responseContent);
                                if (string.IsNullOrEmpty(jObject.Value<string>("status")))
                                {
                                    // A 200 body without a status field counts as completion with
                                    // a default value.
                                    return ClientResult.Ok<T>(default);
                                }

                                switch (jObject.Value<string>("status"))
                                {
                                    case "Succeeded":
                                        // The whole status document is deserialized as T, so only
                                        // fields present in that document are filled.
                                        return ClientResult.Ok(JsonConvert.DeserializeObject<T>(responseContent));

                                    case "4":
                                        // The literal status "4" is treated as success with a
                                        // default value.
                                        return ClientResult.Ok<T>(default);

                                    case "InProgress":
                                        // Still running, so the next wait comes from the new
                                        // Retry-After while the same status URL is kept, and a
                                        // missing header throws to the caller.
                                        waitSeconds = Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault());
                                        continue;

                                    case "Failed":
                                        // For Failed, the message is taken from error.message and
                                        // is null if the document lacks it.
                                        return ClientResult.Fail<T>(jObject["error"]?["message"]?.ToString());

                                    case "3":
                                        // The literal status "3" is treated as a failure, with the
                                        // message read from a top-level message field.
                                        return ClientResult.Fail<T>(jObject["message"]?.ToString());

                                    case "Canceled":
                                        return ClientResult.Fail<T>(jObject["error"]?["message"]?.ToString());

                                    default:
                                        // Any other status text becomes the failure message
                                        // itself.
                                        return ClientResult.Fail<T>(jObject.Value<string>("status"));
                                }

                            case System.Net.HttpStatusCode.Accepted:
                                var locations = response.Headers.TryGetValues("Azure-AsyncOperation", out var azureAsyncOperationLocations)
                                                    ? azureAsyncOperationLocations
                                                    : response.Headers.GetValues("Location");
                                // A 202 can point to a new status URL, so both the URL and the
                                // wait are replaced before the next pass.
                                statusUrl = locations.FirstOrDefault();
                                waitSeconds = Convert.ToInt32(response.Headers.GetValues("Retry-After").FirstOrDefault());
                                continue;

                            default:
                                // Any other HTTP status ends polling with the reason phrase.
                                return ClientResult.Fail<T>(response.ReasonPhrase);
                        }
                    }
                }
            }
        }

        #endregion

        #region file management methods

        /// <summary>
        /// Get file
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="webAppName"></param>
        /// <param name="relativeSourcePath"></param>
        /// <returns></returns>
        public async Task<ClientResult<Stream>> GetFile(string resourceGroupName, string webAppName, string relativeSourcePath)
        {
            // The relative path is appended to the Kudu base as given. If the result is not a
            // valid absolute URI, no request is made.
            if (!Uri.TryCreate(string.Format(KuduVfsUrl, webAppName) + relativeSourcePath, UriKind.Absolute, out var requestUri))
            {
                return ClientResult.Fail<Stream>(string.Format(_resourceManager.GetString("InvalidUrlPath") ?? "{0}", relativeSourcePath));
            }

            try
            {
                // Needs the Kudu credential, so the first call for a session fetches the publish
                // profile.
                var kuduCredentials = await GetKuduToken(resourceGroupName, webAppName).ConfigureAwait(false);
                if (kuduCredentials.Failure)
                {
                    return ClientResult.Fail<Stream>(string.Format(_resourceManager.GetString("GetFileError") ?? "{0}, {1}", requestUri.AbsolutePath,
                                                                   kuduCredentials.Error));
                }

                using (var request = new HttpRequestMessage(HttpMethod.Get, requestUri))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Basic", kuduCredentials.Value);
                    // ResponseHeadersRead returns once the headers arrive. On success the response
                    // is not disposed here so the content stream stays readable, and the caller
                    // owns and must dispose the returned stream.
                    var response = await _httpClient.SendAsync(request, HttpCompletionOption.ResponseHeadersRead).ConfigureAwait(false);
                    if (response.StatusCode != System.Net.HttpStatusCode.OK)
                    {
                        using (response)
                        {
                            return ClientResult.Fail<Stream>(string.Format(_resourceManager.GetString("GetFileError") ?? "{0}, {1}", requestUri.AbsolutePath,
                                                                           response.ReasonPhrase));
                        }
                    }
                    // A 200 returns the live content stream.
                    return ClientResult.Ok(await response.Content.ReadAsStreamAsync().ConfigureAwait(false));
                }
            }
            catch (Exception ex)
            {
                // Exceptions return only their message, without the template.
                return ClientResult.Fail<Stream>(ex.Message);
            }
        }

        /// <summary>
        /// Put file
        /// </summary>
        /// <param name="resourceGroupName"></param>
        /// <param name="webAppName"></param>
        /// <param name="fileStream"></param>
        /// <param name="relativeDestinationPath"></param>
        /// <returns></returns>
        public async Task<ClientResult> PutFile(string resourceGroupName, string webAppName, Stream fileStream, string relativeDestinationPath)
        {
            // An invalid path fails before any request or credential lookup.
            if (!Uri.TryCreate(string.Format(KuduVfsUrl, webAppName) + relativeDestinationPath, UriKind.Absolute, out var requestUri))
            {
                return ClientResult.Fail<Stream>(string.Format(_resourceManager.GetString("InvalidUrlPath") ?? "{0}", relativeDestinationPath));
            }

            try
            {
                // Uses the same cached Kudu credential as GetFile and DeployWebApp.
                var kuduCredentials = await GetKuduToken(resourceGroupName, webAppName).ConfigureAwait(false);
                if (kuduCredentials.Failure)
                {
                    return ClientResult.Fail(string.Format(_resourceManager.GetString("PutFileError") ?? "{0}, {1}", requestUri.AbsolutePath,
                                                           kuduCredentials.Error));
                }

                using (var request = new HttpRequestMessage(HttpMethod.Put, requestUri))
                {
                    request.Headers.Authorization = new AuthenticationHeaderValue("Basic", kuduCredentials.Value);
                    // If-Match "*" allows overwriting whatever version of the file exists.
                    request.Headers.Add("If-Match", "*");

                    // This using disposes the caller's stream when the upload ends, so ownership
                    // passes to this method on that path; an invalid path or failed credential
                    // returns before it and leaves the stream open.
                    using (fileStream)
                    {
                        // The stream is rewound so content the caller just wrote is sent from the
                        // start, and a stream that cannot seek throws here.
                        fileStream.Position = 0;
                        request.Content = new StreamContent(fileStream);
                        // The content is sent as raw octet-stream bytes.
                        request.Content.Headers.ContentType = new MediaTypeHeaderValue("application/octet-stream");
                        using (var response =
                            await _httpClient.SendAsync(request, HttpCompletionOption.ResponseHeadersRead).ConfigureAwait(false))
                        {
                            // Both 200 and 204 count as success.
                            switch (response.StatusCode)
                            {
                                case System.Net.HttpStatusCode.OK:
                                    return ClientResult.Ok();

                                case System.Net.HttpStatusCode.NoContent:
                                    return ClientResult.Ok();

                                default:
                                    return ClientResult.Fail(string.Format(_resourceManager.GetString("PutFileError") ?? "{0}, {1}", requestUri.AbsolutePath,
                                                                           response.ReasonPhrase));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions return only their message.
                return ClientResult.Fail(ex.Message);
            }
        }

        #endregion

        #region static factory function

        /// <summary>
        /// Create the Azure Resource Manager client
        /// </summary>
        /// <param name="cacheDirectory"></param>
        /// <param name="withPreviousSession"></param>
        /// <returns></returns>
        public static Task<ArmClient> Create(string cacheDirectory, bool withPreviousSession = true)
        {
            // Reads apiBase from the app settings, and a missing setting makes the Uri constructor
            // throw. Initialize then signs in and either restores a session or shows the dialog,
            // and the returned task faults if no subscription is chosen.
            var armClient = new ArmClient(new Uri(ConfigurationManager.AppSettings["apiBase"]));
            return armClient.Initialize(cacheDirectory, withPreviousSession);
        }

        #endregion

        #endregion

        /// <summary>
        /// Dispose
        /// </summary>
        public void Dispose()
        {
            // Only the HttpClient is disposed. The MSAL application and its cache registration
            // stay in place.
            _httpClient?.Dispose();
        }
    }
}
