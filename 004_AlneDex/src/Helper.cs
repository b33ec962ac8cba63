using System;
using System.Configuration;
using System.Security.Cryptography;
using System.Text;

namespace AlneDex
{
    public static class Helper
    {
        /// <summary>The session token of a company-user-MAC key: its SHA-256 hash in hex.</summary>
        public static string GetToken(string pKey)
        {
            using (var sha = SHA256.Create())
            {
                return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(pKey))).Replace("-", "");
            }
        }

        /// <summary>The IxviLor application server's web service, from the MMUrl setting.</summary>
        public static string GetMMUrl()
        {
            return ConfigurationManager.AppSettings["MMUrl"];
        }

        /// <summary>The lowest server version this service works with: its own version.</summary>
        public static string GetCompatabilityVersion()
        {
            return typeof(Helper).Assembly.GetName().Version.ToString();
        }
    }
}
