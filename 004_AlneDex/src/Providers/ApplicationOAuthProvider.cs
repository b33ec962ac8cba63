/*
 * OWIN OAuth server hooks for the resource owner password flow. GrantResourceOwnerCredentials
 * checks the user name and password through ApplicationUserManager. On success it issues a bearer
 * ticket and signs in a cookie identity. TokenEndpoint then copies the ticket properties, such as
 * userName, into the token response. The two validate methods decide which clients and redirect
 * URIs are accepted.
 */
using System;
using System.Collections.Generic;
using System.Security.Claims;
using System.Threading.Tasks;
using Microsoft.AspNet.Identity;
using Microsoft.AspNet.Identity.Owin;
using Microsoft.Owin.Security;
using Microsoft.Owin.Security.Cookies;
using Microsoft.Owin.Security.OAuth;
using AlneDex.Models;

namespace AlneDex.Providers
{
    public class ApplicationOAuthProvider : OAuthAuthorizationServerProvider
    {
        private readonly string _publicClientId;

        public ApplicationOAuthProvider(string publicClientId)
        {
            if (publicClientId == null)
            {
                throw new ArgumentNullException(nameof(publicClientId));
            }

            _publicClientId = publicClientId;
        }

        public override async Task GrantResourceOwnerCredentials(OAuthGrantResourceOwnerCredentialsContext context)
        {
            var userManager = context.OwinContext.GetUserManager<ApplicationUserManager>();

            ApplicationUser user = await userManager.FindAsync(context.UserName, context.Password);

            if (user == null)
            {
                // invalid_grant is the OAuth error code for bad credentials. No ticket or cookie
                // is issued.
                context.SetError("invalid_grant", "The user name or password is incorrect.");
                return;
            }

            // Both identities come from the same user and differ only in authentication type: one
            // serves the bearer token, the other the cookie sign-in.
            ClaimsIdentity oAuthIdentity = await user.GenerateUserIdentityAsync(userManager,
               OAuthDefaults.AuthenticationType);
            ClaimsIdentity cookiesIdentity = await user.GenerateUserIdentityAsync(userManager,
                CookieAuthenticationDefaults.AuthenticationType);

            AuthenticationProperties properties = CreateProperties(user.UserName);
            AuthenticationTicket ticket = new AuthenticationTicket(oAuthIdentity, properties);
            context.Validated(ticket);
            context.Request.Context.Authentication.SignIn(cookiesIdentity);
        }

        public override Task TokenEndpoint(OAuthTokenEndpointContext context)
        {
            foreach (KeyValuePair<string, string> property in context.Properties.Dictionary)
            {
                // Every ticket property, including the userName from CreateProperties, becomes an
                // extra field next to access_token in the token JSON.
                context.AdditionalResponseParameters.Add(property.Key, property.Value);
            }

            return Task.FromResult<object>(null);
        }

        public override Task ValidateClientAuthentication(OAuthValidateClientAuthenticationContext context)
        {
            // Resource owner password credentials does not provide a client ID.
            if (context.ClientId == null)
            {
                // Requests that send a client ID are left unvalidated here.
                context.Validated();
            }

            return Task.FromResult<object>(null);
        }

        public override Task ValidateClientRedirectUri(OAuthValidateClientRedirectUriContext context)
        {
            if (context.ClientId == _publicClientId)
            {
                // Builds the site root from the request URI. For example, a request to /api/x
                // yields that host's root with a trailing slash, and only an exact match is
                // accepted.
                var expectedRootUri = new Uri(context.Request.Uri, "/");

                if (expectedRootUri.AbsoluteUri == context.RedirectUri)
                {
                    context.Validated();
                }
            }

            return Task.FromResult<object>(null);
        }

        public static AuthenticationProperties CreateProperties(string userName)
        {
            // The ticket properties start with just the user name, which TokenEndpoint later
            // returns to the client.
            IDictionary<string, string> data = new Dictionary<string, string>
            {
                 {
                     "userName", userName
                 }
            };
            return new AuthenticationProperties(data);
        }
    }
}
