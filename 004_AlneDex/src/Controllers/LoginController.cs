using System;
using System.Collections.Generic;
using System.Dynamic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.NetworkInformation;
using System.Web;
using System.Web.Http;
using AlneDex.Filters;
using AlneDex.Models;
using DordeDex;

namespace AlneDex.Controllers
{
    /// <summary>
    /// Signs a user on to a company and hands back the token that later calls send in the
    /// Authorization header. The token is made from company, user and the caller's MAC address,
    /// the same key StaThreadEnabledHttpActionInvoker builds from a login request.
    /// </summary>
    public class LoginController : BaseMMController
    {
        [UseStaThread]
        [ValidateModelState]
        [Route("api/Login")]
        [HttpPost]
        public HttpResponseMessage Login([FromBody] MMAuthorization cmd)
        {
            if (cmd == null)
            {
                // An empty body binds no model to validate: answer as a missing field is answered.
                ModelState.AddModelError(nameof(cmd), "The request body is required.");
                return Request.CreateErrorResponse(HttpStatusCode.BadRequest, ModelState);
            }
            string mac = getMacByIp(GetIp(Request));
            string token = Helper.GetToken(cmd.Company + "-" + cmd.UserName + "-" + mac);
            try
            {
                Cache.GetCacheInstance().GetSession(token)?.Logoff(true);
                Cache.GetCacheInstance().RemoveSessionFromCache(token);
                var api = new APISession(Helper.GetMMUrl(), cmd.Company, cmd.UserName, cmd.Password ?? "",
                    Helper.GetCompatabilityVersion(), mac, AppDomain.CurrentDomain.BaseDirectory);
                if (!api.Logon(true))
                {
                    string message = api.Errors.Count > 0 ? api.Errors.First().message : "Login Failed";
                    return Response(HttpStatusCode.Unauthorized, message);
                }
                Cache.GetCacheInstance().AddSessionToCache(token, api);
                dynamic result = new ExpandoObject();
                result.Token = token;
                return Response(HttpStatusCode.OK, "Login Successful", new List<ExpandoObject> { result });
            }
            catch (Exception e)
            {
                return Response(HttpStatusCode.Unauthorized, (e.InnerException ?? e).Message);
            }
        }

        /// <summary>The caller's IP address, under IIS or under OWIN self-host.</summary>
        public static string GetIp(HttpRequestMessage request)
        {
            if (request.Properties.ContainsKey("MS_HttpContext"))
                return ((HttpContextBase)request.Properties["MS_HttpContext"]).Request.UserHostAddress;
            return request.GetOwinContext()?.Request.RemoteIpAddress ?? string.Empty;
        }

        /// <summary>
        /// The MAC address for an IP: a network card of this machine that holds it, else the
        /// system's ARP table; empty when neither knows it.
        /// </summary>
        public static string getMacByIp(string ip)
        {
            IPAddress address;
            if (!IPAddress.TryParse(ip ?? "", out address))
                return string.Empty;
            foreach (var nic in NetworkInterface.GetAllNetworkInterfaces())
            {
                if (nic.GetIPProperties().UnicastAddresses.Any(a => a.Address.Equals(address)))
                    return nic.GetPhysicalAddress().ToString();
            }
            const string arpTable = "/proc/net/arp";
            if (File.Exists(arpTable))
            {
                foreach (var line in File.ReadAllLines(arpTable).Skip(1))
                {
                    var fields = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    if (fields.Length > 3 && fields[0] == address.ToString())
                        return fields[3].Replace(":", "").ToUpper();
                }
            }
            return string.Empty;
        }
    }
}
