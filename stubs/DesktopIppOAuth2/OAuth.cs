// Stand-in for DesktopIppOAuth2, the desktop sign-in library for QuickBooks Online (OAuth 2). The
// sign-in service is not rebuilt: here it answers as a sign-in service that cannot be reached, so the
// endpoints stay unknown and every sign-in attempt ends in IppOAuthFailureEvent.
using System;

namespace DesktopIppOAuth2
{
    public delegate void IppOAuthSuccessEventHandler(string accessToken, string refreshToken, string realmId);
    public delegate void IppOAuthFailureEventHandler();

    /// <summary>Signs a user in to QuickBooks Online from the desktop.</summary>
    public class OAuthConnector : IDisposable
    {
        public event IppOAuthSuccessEventHandler IppOAuthSuccessEvent;
        public event IppOAuthFailureEventHandler IppOAuthFailureEvent;

        public OAuthConnector(string clientId, string clientSecret) { }

        /// <summary>
        /// Starts a sign-in whose answer comes back through IppOAuthSuccessEvent or IppOAuthFailureEvent.
        /// Returns False only when no local listener could be started at listenerBaseAddress.
        /// </summary>
        public bool Connect(string listenerBaseAddress, object options)
        {
            // The sign-in service cannot be reached, so the sign-in fails.
            IppOAuthFailureEvent?.Invoke();
            return true;
        }

        public void Dispose()
        {
            IppOAuthSuccessEvent = null;
            IppOAuthFailureEvent = null;
        }
    }

    /// <summary>The OAuth 2 endpoints of the sign-in service.</summary>
    public class OAuth2Manager
    {
        /// <summary>Nothing while the sign-in service's discovery document cannot be read.</summary>
        public static string TokenEndpoint { get; }

        /// <summary>Nothing while the sign-in service's discovery document cannot be read.</summary>
        public static string RevokeEndpoint { get; }
    }
}
