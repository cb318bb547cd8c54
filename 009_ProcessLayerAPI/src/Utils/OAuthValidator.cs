using Microsoft.IdentityModel.Protocols;
using Microsoft.IdentityModel.Protocols.OpenIdConnect;
using Microsoft.IdentityModel.Tokens;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IdentityModel.Tokens.Jwt;
using System.Net.Http;
using System.Security.Claims;
using System.Threading;
using System.Threading.Tasks;

namespace ProcessLayerAPI.Utils
{
    /// <summary>
    /// Validates JWT access tokens against an OIDC discovery document and audience.
    /// </summary>
    public static class OAuthValidator
    {
        // ConfigurationManager caches the discovery document and signing keys and
        // exposes RequestRefresh() to invalidate that cache. One manager per
        // discovery endpoint.
        private static readonly ConcurrentDictionary<string, ConfigurationManager<OpenIdConnectConfiguration>> _configManagers =
            new ConcurrentDictionary<string, ConfigurationManager<OpenIdConnectConfiguration>>(StringComparer.OrdinalIgnoreCase);

        /// <summary>
        /// Five minutes of tolerance on exp and nbf for clock drift between this server and the
        /// identity provider.
        /// </summary>
        private static readonly TimeSpan ClockSkew = TimeSpan.FromMinutes(5);

        // Per-request ceiling on discovery + JWKS retrieval.
        private static readonly TimeSpan DiscoveryTimeout = TimeSpan.FromSeconds(15);
        /// <summary>
        /// Shorter than DiscoveryTimeout, so a single HTTP fetch fails on its own before the
        /// overall 15 s cancellation.
        /// </summary>
        private static readonly TimeSpan HttpFetchTimeout = TimeSpan.FromSeconds(12);

        /// <summary>
        /// Validates the JWT signature, issuer, audience and lifetime against the given OIDC discovery document.
        /// Throws on any verification problem.
        /// </summary>
        public static async Task<ClaimsPrincipal> ValidateTokenAsync(
            string jwtToken, string discoveryEndpoint, string audience,
            Action<string> log = null)
        {
            if (string.IsNullOrWhiteSpace(jwtToken)) throw new ArgumentNullException(nameof(jwtToken));
            if (string.IsNullOrWhiteSpace(discoveryEndpoint)) throw new ArgumentNullException(nameof(discoveryEndpoint));
            if (string.IsNullOrWhiteSpace(audience)) throw new ArgumentNullException(nameof(audience));
            // A no-op logger lets the rest of the method call log without null checks.
            if (log == null) log = _ => { };

            // Read before validation only for logging and the retry message; it is never used to
            // choose a key.
            var tokenKid = PeekKeyId(jwtToken, log);
            // Keys are compared case-insensitively, so endpoints differing only in case share one
            // manager and its cache.
            var configManager = _configManagers.GetOrAdd(discoveryEndpoint, endpoint =>
                new ConfigurationManager<OpenIdConnectConfiguration>(
                    endpoint,
                    new OpenIdConnectConfigurationRetriever(),
                    // An explicit HttpClient so the metadata fetch has a hard ceiling.
                    new HttpDocumentRetriever(new HttpClient { Timeout = HttpFetchTimeout }) { RequireHttps = true }));

            OpenIdConnectConfiguration config = await GetConfigAsync(configManager, log).ConfigureAwait(false);

            var handler = new JwtSecurityTokenHandler();
            try
            {
                // Parameters are rebuilt from config each call, so keys and issuer track the
                // current cached document.
                return handler.ValidateToken(jwtToken, BuildParameters(config, audience), out _);
            }
            catch (SecurityTokenSignatureKeyNotFoundException ex)
            {
                // The token names a key the cached key set does not contain, e.g. after
                // the identity provider rotated its signing keys. Refresh once and
                // re-validate; the retry throws normally if the kid is still unknown.
                log("signing key not found (kid=" + (tokenKid ?? "none") +
                    "), refreshing key set and retrying once: " + ex.Message);
                // RequestRefresh marks the cache stale so the next GetConfigurationAsync fetches
                // keys again; only one retry is made.
                configManager.RequestRefresh();
                config = await GetConfigAsync(configManager, log).ConfigureAwait(false);
                return handler.ValidateToken(jwtToken, BuildParameters(config, audience), out _);
            }
        }

        /// <summary>
        /// Extracts the user identifier from a validated principal. Prefers email,
        /// falling back to other common claim types.
        /// </summary>
        public static string GetUserIdentifier(ClaimsPrincipal principal)
        {
            if (principal == null) throw new ArgumentNullException(nameof(principal));

            // Email, in short or mapped form, is checked first; the ClaimTypes URIs below cover
            // handlers that map the other short names to long forms.
            string[] preferred = new[]
            {
                "email",
                ClaimTypes.Email,
                "unique_name",
                "preferred_username",
                "upn"
            };

            foreach (var type in preferred)
            {
                // A claim type can repeat; take the first non-empty value.
                var value = FirstNonEmpty(principal, type);
                if (value != null) return value;
            }

            // Returns null when none of the claim types holds a non-empty value.
            return FirstNonEmpty(principal, ClaimTypes.Email)
                ?? FirstNonEmpty(principal, ClaimTypes.Upn)
                ?? FirstNonEmpty(principal, ClaimTypes.Name)
                ?? FirstNonEmpty(principal, ClaimTypes.NameIdentifier);
        }

        private static string FirstNonEmpty(ClaimsPrincipal principal, string claimType)
        {
            foreach (var claim in principal.FindAll(claimType))
            {
                if (!string.IsNullOrWhiteSpace(claim.Value))
                {
                    return claim.Value.Trim();
                }
            }

            return null;
        }

        // Turns "the OIDC document could not be fetched" into a typed, bounded failure.
        // A timeout and a fetch failure become DiscoveryUnavailableException; an
        // assembly load failure found in the exception chain becomes
        // DependencyMissingException.
        private static async Task<OpenIdConnectConfiguration> GetConfigAsync(
            ConfigurationManager<OpenIdConnectConfiguration> configManager, Action<string> log)
        {
            using (var cts = new CancellationTokenSource(DiscoveryTimeout))
            {
                try
                {
                    var config = await configManager.GetConfigurationAsync(cts.Token).ConfigureAwait(false);
                    log("discovery ok: issuer=" + config.Issuer +
                        " keys=" + (config.SigningKeys == null ? 0 : config.SigningKeys.Count));
                    return config;
                }
                catch (OperationCanceledException)
                {
                    // Distinguishes our own timeout from a cancellation raised by something else.
                    if (cts.IsCancellationRequested)
                    {
                        throw new DiscoveryUnavailableException(
                            "Timed out after " + DiscoveryTimeout.TotalSeconds +
                            "s fetching the OIDC discovery document.");
                    }
                    throw; // cancelled elsewhere, not an identity-provider problem
                }
                catch (Exception ex)
                {
                    // Load failures can surface wrapped in retrieval exceptions, so the whole
                    // chain is searched.
                    var loadFailure = FindLoadFailure(ex);
                    if (loadFailure != null)
                    {
                        throw new DependencyMissingException(
                            "An assembly the token validator needs is missing or is the wrong version: " +
                            loadFailure.Message +
                            " | This is a deployment problem, not a network one: check that" +
                            " the bindingRedirect entries in Web.config match the DLL versions" +
                            " actually in bin (IdentityModel needs System.Memory, System.Text.Json" +
                            " and friends redirected).", loadFailure);
                    }
                    throw new DiscoveryUnavailableException(
                        "Could not fetch the OIDC discovery document: " + ex.Message, ex);
                }
            }
        }

        private static TokenValidationParameters BuildParameters(OpenIdConnectConfiguration config, string audience)
        {
            // Accept the audience both with and without the api:// prefix.
            var audiences = new List<string> { audience };
            if (!audience.StartsWith("api://", StringComparison.OrdinalIgnoreCase))
                audiences.Add("api://" + audience);
            else
                audiences.Add(audience.Substring("api://".Length));

            // An empty issuer list leaves no issuer to accept while ValidateIssuer is true.
            var issuers = new List<string>();
            if (!string.IsNullOrWhiteSpace(config.Issuer))
            {
                var trimmed = config.Issuer.TrimEnd('/');
                issuers.Add(config.Issuer);
                issuers.Add(trimmed);
                if (!trimmed.EndsWith("/v2.0", StringComparison.OrdinalIgnoreCase))
                    issuers.Add(trimmed + "/v2.0");
            }

            return new TokenValidationParameters
            {
                ValidateIssuer = true,
                ValidIssuers = issuers,

                ValidateAudience = true,
                ValidAudiences = audiences,

                ValidateLifetime = true,
                RequireExpirationTime = true,
                ClockSkew = ClockSkew,

                ValidateIssuerSigningKey = true,
                IssuerSigningKeys = config.SigningKeys
            };
        }

        // Returns the first exception in the chain (up to 8 levels, including
        // aggregated inner exceptions) that reports an assembly that could not be loaded.
        private static Exception FindLoadFailure(Exception ex)
        {
            int depth = 0;
            // The depth limit of 8 bounds the walk per chain; AggregateException branches recurse,
            // each with its own limit.
            for (var current = ex; current != null && depth < 8; current = current.InnerException, depth++)
            {
                if (current is System.IO.FileNotFoundException ||
                    current is System.IO.FileLoadException ||
                    current is TypeLoadException ||
                    current is BadImageFormatException)
                {
                    return current;
                }
                if (current is AggregateException ag)
                {
                    foreach (var inner in ag.InnerExceptions)
                    {
                        var found = FindLoadFailure(inner);
                        if (found != null) return found;
                    }
                }
            }
            return null;
        }

        // Logs what the token looked like (algorithm, kid, audience, expiry) and
        // returns its kid, which identifies the signing key the token wants.
        private static string PeekKeyId(string jwtToken, Action<string> log)
        {
            try
            {
                // ReadJwtToken only decodes; it checks no signature.
                var parsed = new JwtSecurityTokenHandler().ReadJwtToken(jwtToken);
                log("token: alg=" + parsed.Header.Alg +
                    " kid=" + parsed.Header.Kid +
                    " aud=" + string.Join(",", parsed.Audiences) +
                    " exp=" + (parsed.Payload.Exp.HasValue ? parsed.Payload.Exp.Value.ToString() : "none") +
                    " serverUtc=" + DateTimeOffset.UtcNow.ToUnixTimeSeconds());
                return parsed.Header.Kid;
            }
            catch (Exception ex)
            {
                log("token could not be pre-parsed for diagnostics: " + ex.Message);
                // A token that cannot be parsed here is still passed on to full validation, which
                // reports the real error.
                return null;
            }
        }
    }
}
