// Stand-in for WSE 3.0's security tokens (Microsoft.Web.Services3.Security.Tokens): the
// UsernameToken of the OASIS WS-Security UsernameToken Profile 1.0, as WebServicesClientProtocol
// writes it into the wsse:Security header.
using System;
using System.Security.Cryptography;
using System.Xml;
using Microsoft.Web.Services3.Design;

namespace Microsoft.Web.Services3.Security.Tokens
{
    /// <summary>How the password travels: not at all, or as plain text.</summary>
    public enum PasswordOption
    {
        SendNone,
        SendPlainText,
    }

    /// <summary>A token that a message carries in its security header.</summary>
    public abstract class SecurityToken
    {
        protected SecurityToken()
        {
            Id = "SecurityToken-" + Guid.NewGuid().ToString("D");
        }

        public string Id { get; private set; }

        /// <summary>The token as an element of the security header.</summary>
        public abstract XmlElement GetXml(XmlDocument document);
    }

    public class UsernameToken : SecurityToken
    {
        private const string UtilityNamespace = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-utility-1.0.xsd";
        private const string ProfileNamespace = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-username-token-profile-1.0";

        private readonly byte[] nonce = new byte[16];

        public UsernameToken(string username, string password, PasswordOption passwordOption)
        {
            Username = username;
            Password = password;
            PasswordOption = passwordOption;
            using (var random = RandomNumberGenerator.Create())
            {
                random.GetBytes(nonce);
            }
            Created = DateTime.UtcNow;
        }

        public string Username { get; private set; }

        public string Password { get; private set; }

        public PasswordOption PasswordOption { get; private set; }

        public DateTime Created { get; private set; }

        /// <summary>
        /// wsse:UsernameToken with Username, the Password in plain text unless the option is
        /// SendNone, Nonce and wsu:Created.
        /// </summary>
        public override XmlElement GetXml(XmlDocument document)
        {
            string wsse = UsernameOverTransportAssertion.SecurityNamespace;
            string created = Created.ToString("yyyy-MM-ddTHH:mm:ssZ");
            XmlElement token = document.CreateElement("wsse", "UsernameToken", wsse);
            XmlAttribute id = document.CreateAttribute("wsu", "Id", UtilityNamespace);
            id.Value = Id;
            token.Attributes.Append(id);
            AppendText(token, "wsse", "Username", wsse, Username);
            if (PasswordOption != PasswordOption.SendNone)
            {
                XmlElement password = AppendText(token, "wsse", "Password", wsse, Password);
                password.SetAttribute("Type", ProfileNamespace + "#PasswordText");
            }
            AppendText(token, "wsse", "Nonce", wsse, Convert.ToBase64String(nonce));
            AppendText(token, "wsu", "Created", UtilityNamespace, created);
            return token;
        }

        private static XmlElement AppendText(XmlElement parent, string prefix, string name, string ns, string text)
        {
            XmlElement element = parent.OwnerDocument.CreateElement(prefix, name, ns);
            element.InnerText = text ?? "";
            parent.AppendChild(element);
            return element;
        }
    }
}
