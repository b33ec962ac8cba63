// Stand-in for Web Services Enhancements 3.0 (Microsoft.Web.Services3), which no registry serves.
// WebServicesClientProtocol is System.Web.Services' SoapHttpClientProtocol that, on every call,
// adds to the SOAP message the headers its policy asks for: the client credential (a
// UsernameToken) as a WS-Security header, and the WS-Addressing action headers. Only the members
// that 010's proxy and MISourceComponent use.
using System.Collections.ObjectModel;
using System.Web.Services.Protocols;
using System.Xml;
using Microsoft.Web.Services3.Design;
using Microsoft.Web.Services3.Security.Tokens;

namespace Microsoft.Web.Services3
{
    /// <summary>A SOAP client whose calls carry the security headers of its policy.</summary>
    public class WebServicesClientProtocol : SoapHttpClientProtocol
    {
        private SecurityToken clientCredential;
        private Policy policy;

        /// <summary>The token that identifies the client on the following calls.</summary>
        public void SetClientCredential<TSecurityToken>(TSecurityToken clientToken) where TSecurityToken : SecurityToken
        {
            clientCredential = clientToken;
        }

        /// <summary>The policy whose assertions decide the headers of the following calls.</summary>
        public void SetPolicy(Policy policy)
        {
            this.policy = policy;
        }

        internal SecurityToken ClientCredential
        {
            get { return clientCredential; }
        }

        /// <summary>
        /// Called by the base class as it starts to write a request; the policy's headers are added
        /// to the message here, and the base class writes them into soap:Header.
        /// </summary>
        protected override XmlWriter GetWriterForMessage(SoapClientMessage message, int bufferSize)
        {
            if (policy != null)
            {
                var document = new XmlDocument();
                foreach (PolicyAssertion assertion in policy.Assertions)
                {
                    foreach (XmlElement header in assertion.CreateHeaders(this, message, document))
                    {
                        message.Headers.Add(new SoapUnknownHeader { Element = header });
                    }
                }
            }
            return base.GetWriterForMessage(message, bufferSize);
        }
    }

    /// <summary>The SOAP context of a message (held by callers; no member of it is used).</summary>
    public class SoapContext
    {
    }
}

namespace Microsoft.Web.Services3.Design
{
    /// <summary>The assertions that apply to a client's messages.</summary>
    public class Policy
    {
        private readonly Collection<PolicyAssertion> assertions = new Collection<PolicyAssertion>();

        public Collection<PolicyAssertion> Assertions
        {
            get { return assertions; }
        }
    }

    /// <summary>One requirement of a policy; it yields the SOAP headers that meet it.</summary>
    public abstract class PolicyAssertion
    {
        internal abstract XmlElement[] CreateHeaders(WebServicesClientProtocol client, SoapClientMessage message, XmlDocument document);
    }

    /// <summary>The client's UsernameToken goes in a WS-Security header (the transport protects it).</summary>
    public class UsernameOverTransportAssertion : PolicyAssertion
    {
        internal const string SecurityNamespace = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd";

        internal override XmlElement[] CreateHeaders(WebServicesClientProtocol client, SoapClientMessage message, XmlDocument document)
        {
            var token = client.ClientCredential as UsernameToken;
            if (token == null)
            {
                throw new System.InvalidOperationException("The policy requires a UsernameToken as the client credential.");
            }
            string envelopeNamespace = client.SoapVersion == SoapProtocolVersion.Soap12
                ? "http://www.w3.org/2003/05/soap-envelope"
                : "http://schemas.xmlsoap.org/soap/envelope/";
            XmlElement security = document.CreateElement("wsse", "Security", SecurityNamespace);
            XmlAttribute mustUnderstand = document.CreateAttribute("soap", "mustUnderstand", envelopeNamespace);
            mustUnderstand.Value = "1";
            security.Attributes.Append(mustUnderstand);
            security.AppendChild(token.GetXml(document));
            return new[] { security };
        }
    }

    /// <summary>Each message names its action, its id, its reply address and its destination (WS-Addressing).</summary>
    public class RequireActionHeaderAssertion : PolicyAssertion
    {
        private const string AddressingNamespace = "http://schemas.xmlsoap.org/ws/2004/08/addressing";

        internal override XmlElement[] CreateHeaders(WebServicesClientProtocol client, SoapClientMessage message, XmlDocument document)
        {
            XmlElement replyTo = Create(document, "ReplyTo", null);
            replyTo.AppendChild(Create(document, "Address", AddressingNamespace + "/role/anonymous"));
            return new[]
            {
                Create(document, "Action", message.Action),
                Create(document, "MessageID", "urn:uuid:" + System.Guid.NewGuid().ToString("D")),
                replyTo,
                Create(document, "To", message.Url),
            };
        }

        private static XmlElement Create(XmlDocument document, string name, string text)
        {
            XmlElement element = document.CreateElement("wsa", name, AddressingNamespace);
            if (text != null)
            {
                element.InnerText = text;
            }
            return element;
        }
    }
}
