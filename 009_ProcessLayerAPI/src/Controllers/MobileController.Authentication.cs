/*
 * Handles mobile signin through three routes. SecureAuth decrypts one credential blob, finds the
 * agent by logon and compares the decoded stored password. OAuthTokenExchange validates an access
 * token issued elsewhere and maps its identity to one agent. Both successful paths end the same
 * way: a self-contained session token, a refresh token issued through MobileRefreshTokens on the
 * still-open connection, and a body from BuildSessionBody. GetAuthConfig tells the client which of
 * the two paths to use, and it reports native sign-in when configuration cannot be read. Each
 * handler assigns the shared dataLayer field before taking its connection string.
 */
using ProcessLayerAPI.Models;
using ProcessLayerAPI.Utils;
using System;
using System.Data.SqlClient;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using System.Web.Http;

namespace ProcessLayerAPI.Controllers
{
    public partial class MobileController : ApiController
    {
        /// <summary>
        /// Mobile signin. The client sends a single encrypted "user|pass"
        /// blob (see EncryptionHelper). The password column is itself an
        /// encoded XML blob whose decoded form is compared against the
        /// incoming password.
        /// </summary>
        [Route("secure-auth")]
        [HttpPost]
        public HttpResponseMessage SecureAuth([FromBody] LoginRequest request)
        {
            // This runs before the try block, so an exception thrown here does not become the 500
            // response built in the catch below.
            dataLayer = webUI.getComponentRef("pdo");
            try
            {
                // A null body or an empty blob is rejected with 400 before any decryption is
                // attempted.
                if (request == null || string.IsNullOrEmpty(request.EncryptedCredentials))
                {
                    return Request.CreateResponse(HttpStatusCode.BadRequest, "Invalid request");
                }

                string decryptedCredentials = EncryptionHelper.Decrypt(request.EncryptedCredentials);
                // The decrypted text must hold exactly one '|'. For example, "alice|secret" gives
                // two parts and goes on; "alice" gives one part, and "a|b|c" gives three, so both
                // get the 400 below.
                string[] parts = decryptedCredentials.Split('|');

                if (parts.Length != 2)
                {
                    return Request.CreateResponse(HttpStatusCode.BadRequest, "Invalid credentials format");
                }

                string username = parts[0];
                string password = parts[1];

                // The using block closes the connection on every return inside it, including after
                // the refresh token has been issued on it.
                using (SqlConnection connection = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    LogToFile("accessed connection (secure auth)");
                    connection.Open();

                    // The two tables are joined on agent_uuid. Only rows whose rstat_type_code is
                    // '1' can match, and the logon is bound as a parameter rather than
                    // concatenated into the SQL.
                    string query = @"SELECT agent.name AS name, belmemex_agent.password AS password, agent.agent_uuid AS agent_uuid 
                                    FROM agent 
                                    INNER JOIN BelmeMex_agent ON agent.agent_uuid  = BelmeMex_agent.agent_uuid  
                                    WHERE belmemex_agent.rstat_type_code = '1' AND belmemex_agent.logon = @username";

                    using (SqlCommand command = new SqlCommand(query, connection))
                    {
                        command.Parameters.AddWithValue("@username", username);
                        LogToFile("going to SQL query (secure auth)" + username);

                        string name = null;
                        string agentUuid = null;
                        bool authFlag = false;

                        using (SqlDataReader reader = command.ExecuteReader())
                        {
                            // No rows means the logon is unknown; authFlag stays false and the
                            // request falls through to "Login fail".
                            if (reader.HasRows)
                            {
                                // Only the first returned row is read and checked.
                                reader.Read();
                                // The image column gives the stored Base64 text as its bytes.
                                string encodedXML = reader["password"] is byte[] stored ? System.Text.Encoding.ASCII.GetString(stored) : reader["password"].ToString();
                                name = reader["name"].ToString();
                                agentUuid = reader["agent_uuid"].ToString();

                                string decodedXML = "";
                                // If the stored text is not valid Base64, this throws
                                // FormatException, which the outer catch turns into a 500 rather
                                // than "Login fail".
                                byte[] bytes = Convert.FromBase64String(encodedXML);
                                // decodedXML starts empty and is filled through the ref argument;
                                // the comparison below uses whatever it holds afterward.
                                belmemex.util.General.getEncodedXMLFile(bytes, ref decodedXML);

                                // This is C# string equality, which is ordinal and case-sensitive.
                                if (password == decodedXML)
                                {
                                    authFlag = true;
                                }
                            }
                        }

                        // The reader has been disposed by this point, so the same connection is
                        // free for the call to MobileRefreshTokens.Issue.
                        if (authFlag)
                        {
                            string token = createSelfContainedSessionToken(name, agentUuid);

                            // Refresh tokens are a separate, server-held
                            // credential.
                            Guid parsedAgentUuid; Guid? agentGuid = Guid.TryParse(agentUuid, out parsedAgentUuid) ? parsedAgentUuid : (Guid?)null;
                            // agentGuid is null when the agent_uuid text does not parse as a Guid,
                            // and Issue then receives null in place of the agent id.
                            string refreshToken = MobileRefreshTokens.Issue(connection,
                                name, agentGuid, MobileAuthConfig.RefreshIdleDays);

                            return Request.CreateResponse(HttpStatusCode.OK,
                                BuildSessionBody(token, refreshToken, agentUuid, name));
                        }
                     }
                }

                // An unknown logon and a wrong password both reach this line and get the same 400
                // "Login fail" response.
                return Request.CreateResponse(HttpStatusCode.BadRequest, "Login fail");
            }
            catch (Exception ex)
            {
                LogToFile($"Error in secure auth: {ex.ToString()}");
                // Any exception from decryption, SQL, decoding or token issuance ends here with a
                // 500 carrying the exception message.
                return Request.CreateErrorResponse(HttpStatusCode.InternalServerError, $"Error during authentication: {ex.Message}");
            }
        }


        /// <summary>
        /// Everything the mobile client needs to present and complete signin,
        /// in one anonymous call: how signin is conducted, and the OAuth
        /// client-registration values when it is. Holds no secret.
        ///
        /// Fails OPEN: any configuration the server cannot read resolves to
        /// mode 0 (local sign-in).
        /// </summary>
        [Route("auth-config")]
        [HttpGet]
        public HttpResponseMessage GetAuthConfig()
        {
            // The component lookup sits inside the try block, so even failing to reach the data
            // layer gives the fallback 200 response below.
            try
            {
                dataLayer = webUI.getComponentRef("pdo");
                string connectionString = dataLayer.connectToken.ToString();

                // Load receives a logging callback, so its messages land in the same log with an
                // "auth-config: " prefix.
                MobileAuthConfig cfg = MobileAuthConfig.Load(
                    connectionString, m => LogToFile("auth-config: " + m));

                // mode starts as the configured value and may be lowered to native below, while
                // cfg.AuthMode stays unchanged.
                int mode = cfg.AuthMode;
                object oauth = null;

                // The oauth object is built only in OAuth mode; every other mode returns oauth as
                // null.
                if (cfg.AuthMode == (int)MobileAuthMode.OAuth)
                {
                    if (cfg.HasOAuthSettings)
                    {
                        // scopes is sent as one space-separated string built by ComposeScopes.
                        oauth = new
                        {
                            clientId    = cfg.ClientId,
                            tenantId    = cfg.TenantId,
                            redirectUri = cfg.RedirectUrl,
                            endpoint    = cfg.Endpoint,
                            clientType  = cfg.OAuthVersion,
                            scopes      = ComposeScopes(cfg.Scopes)
                        };
                    }
                    else
                    {
                        LogToFile("auth-config: authentication_mode is 2 but oauth_settings is incomplete (clientId/tenantId/endpoint) - reporting native mode");
                        // OAuth mode without complete settings is reported as native, the same
                        // condition OAuthTokenExchange later uses to refuse an exchange.
                        mode = (int)MobileAuthMode.Native;
                    }
                }

                // Besides the resolved mode, the body carries the static MobileAuthConfig timings
                // and SERVER_VERSION so the client can set up its session rules.
                return Request.CreateResponse(HttpStatusCode.OK, new
                {
                    authenticationMode = mode,
                    oauth              = oauth,
                    diagnostic         = cfg.Diagnostic,
                    requireLocalAuth   = MobileAuthConfig.RequireLocalAuth,
                    sessionMinutes     = MobileAuthConfig.SessionMinutes,
                    refreshIdleDays    = MobileAuthConfig.RefreshIdleDays,
                    revalidateHours    = MobileAuthConfig.RevalidateHours,
                    serverVersion      = SERVER_VERSION
                });
            }
            catch (Exception ex)
            {
                // Signin must still work if this throws.
                LogToFile("auth-config: FAILED before it could read db_info - "
                    + FormatExceptionChain(ex) + Environment.NewLine + ex.StackTrace);

                // The fallback uses fixed values: native mode, no local auth requirement, 30
                // session minutes, 30 refresh idle days and 24 revalidate hours. The diagnostic
                // names the exception type, for example "error:auth_config_threw:SqlException".
                return Request.CreateResponse(HttpStatusCode.OK, new
                {
                    authenticationMode = (int)MobileAuthMode.Native,
                    oauth              = (object)null,
                    diagnostic         = "error:auth_config_threw:" + ex.GetType().Name,
                    requireLocalAuth   = false,
                    sessionMinutes     = 30,
                    refreshIdleDays    = 30,
                    revalidateHours    = 24,
                    serverVersion      = SERVER_VERSION
                });
            }
        }


        /// <summary>
        /// The configured scopes, without duplicates, plus the OIDC scopes
        /// openid, profile and offline_access.
        /// </summary>
        private static string ComposeScopes(string configuredScopes)
        {
            // A list rather than a set keeps scopes in the order they first appear.
            System.Collections.Generic.List<string> scopes = new System.Collections.Generic.List<string>();

            if (!string.IsNullOrWhiteSpace(configuredScopes))
            {
                // Space, comma and semicolon all separate scopes. For example, "api.read,
                // files;api.read" gives "api.read files openid profile offline_access".
                string[] parts = configuredScopes.Split(new[] { ' ', ',', ';' }, StringSplitOptions.RemoveEmptyEntries);
                foreach (string p in parts)
                {
                    string trimmed = p.Trim();
                    // Contains is case-sensitive, so "OpenID" and "openid" would both be kept.
                    if (trimmed.Length > 0 && !scopes.Contains(trimmed)) scopes.Add(trimmed);
                }
            }

            // The three OIDC scopes are added at the end, each only if it is not already present.
            foreach (string required in new[] { "openid", "profile", "offline_access" })
            {
                if (!scopes.Contains(required)) scopes.Add(required);
            }

            return string.Join(" ", scopes);
        }


        /// <summary>
        /// Signin for a client that has already completed OAuth itself.
        ///
        /// The token is validated, and the identity it carries is matched
        /// against an active agent.
        /// </summary>
        [Route("oauth-token-exchange")]
        [HttpPost]
        public async Task<HttpResponseMessage> OAuthTokenExchange([FromBody] OAuthTokenRequest request)
        {
            try
            {
                // A missing or whitespace token gets a 400 before any configuration or database
                // access.
                if (request == null || string.IsNullOrWhiteSpace(request.AccessToken))
                    return ErrorResponse(HttpStatusCode.BadRequest, "missing_token", "AccessToken is required.");

                dataLayer = webUI.getComponentRef("pdo");
                string connectionString = dataLayer.connectToken.ToString();
                MobileAuthConfig cfg = MobileAuthConfig.Load(connectionString,
                    m => LogToFile("oauth-exchange: " + m));

                // Exchange is refused unless the server is in OAuth mode and has complete
                // settings, which matches what GetAuthConfig reports to the client.
                if (cfg.AuthMode != (int)MobileAuthMode.OAuth || !cfg.HasOAuthSettings)
                {
                    LogToFile("oauth-exchange: rejected, authMode=" + cfg.AuthMode + " oauthConfigured=" + cfg.HasOAuthSettings);
                    return ErrorResponse(HttpStatusCode.BadRequest, "oauth_not_enabled",
                        "This server is not configured for OAuth login.");
                }

                // Validate the token against the configured endpoint and
                // client id.
                System.Security.Claims.ClaimsPrincipal principal;
                try
                {
                    // Validation uses the configured endpoint and client id. Exceptions of types
                    // not caught below reach the outer catch and become a 500.
                    principal = await OAuthValidator.ValidateTokenAsync(
                        request.AccessToken, cfg.Endpoint, cfg.ClientId,
                        m => LogToFile("oauth-exchange [validator]: " + m))
                        .ConfigureAwait(false);
                }
                catch (DependencyMissingException ex)
                {
                    LogToFile("oauth-exchange: DEPENDENCY MISSING - " + FormatExceptionChain(ex));
                    // The numeric cast yields status 421, which sets a deployment problem apart
                    // from the token and account failures handled elsewhere.
                    return ErrorResponse((HttpStatusCode)421, "server_dependency_missing",
                        "The server is missing an assembly needed to verify the sign-in. "
                        + "This is a deployment problem: check the Web.config bindingRedirect "
                        + "versions against the DLLs in bin. Detail: " + ex.Message);
                }
                catch (DiscoveryUnavailableException ex)
                {
                    // The identity provider could not be reached, and signin
                    // is refused rather than waved through.
                    LogToFile("oauth-exchange: discovery unavailable - " + FormatExceptionChain(ex));
                    // The numeric cast yields status 424, which sets an unreachable identity
                    // provider apart from a rejected token.
                    return ErrorResponse((HttpStatusCode)424, "discovery_unavailable",
                        "Could not reach the identity provider to verify the sign-in. Detail: " + ex.Message);
                }
                catch (Microsoft.IdentityModel.Tokens.SecurityTokenArgumentException ex)
                {
                    LogToFile("oauth-exchange: token malformed - " + FormatExceptionChain(ex));
                    // A malformed token gets a 400, while the catch below handles tokens that
                    // parse but fail validation and gives a 401.
                    return ErrorResponse(HttpStatusCode.BadRequest, "token_malformed",
                        "The sign-in token was not a well-formed JWT.");
                }
                catch (Microsoft.IdentityModel.Tokens.SecurityTokenException ex)
                {
                    // Signature did not verify, the issuer or audience was wrong,
                    // or the token has expired.
                    LogToFile("oauth-exchange: token rejected - " + FormatExceptionChain(ex));
                    return ErrorResponse(HttpStatusCode.Unauthorized, "token_invalid",
                        "The sign-in could not be verified.");
                }

                string identity = OAuthValidator.GetUserIdentifier(principal);
                // Without an identifier there is nothing to match against agents, so the request
                // stops before any database work.
                if (string.IsNullOrWhiteSpace(identity))
                {
                    LogToFile("oauth-exchange: token carried no usable identity claim");
                    return ErrorResponse(HttpStatusCode.BadRequest, "missing_identity_claim",
                        "The sign-in did not include an email address.");
                }

                // --- agent resolution ---------------------------------------
                using (SqlConnection connection = new SqlConnection(connectionString))
                {
                    connection.Open();

                    string agentName; string matchedOn; System.Guid agentUuid; bool ambiguous;
                    // A false result is either no matching agent or more than one; the ambiguous
                    // flag tells the two apart.
                    if (!LookupAgentByIdentity(connection, identity, out agentName, out agentUuid, out matchedOn, out ambiguous))
                    {
                        // Ambiguity gets a 409 rather than a 401, so it can be told apart from an
                        // address that matches no account.
                        if (ambiguous)
                        {
                            // More than one MCEGold account claims this address -
                            // denied so an administrator removes the duplicate
                            // rather than one of them signing in.
                            return ErrorResponse(HttpStatusCode.Conflict, "agent_ambiguous",
                                "More than one MCEGold account uses the address " + identity
                                + ". An administrator must remove the duplicate before this account can sign in.");
                        }

                        LogToFile("oauth-exchange: no active agent has the email " + identity);
                        // No match gets a 401 that names the identity which failed to match.
                        return ErrorResponse(HttpStatusCode.Unauthorized, "agent_not_found",
                            "No MCEGold account is linked to " + identity
                            + ". The account must have this address set as its email address to sign in with Microsoft.");
                    }

                    // matchedOn records which field of the agent matched the identity, for tracing
                    // in the log.
                    LogToFile("oauth-exchange: matched agent " + agentUuid.ToString() + " on " + matchedOn);

                    // Subject = agent name, falling back to the identity; the
                    // row's Guid goes in the Uuid claim.
                    string subject = string.IsNullOrWhiteSpace(agentName) ? identity : agentName;

                    // The session token gets the same inputs as in SecureAuth: a subject name and
                    // the agent Guid as text.
                    string sessionToken = createSelfContainedSessionToken(subject, agentUuid.ToString());

                    // Unlike SecureAuth, the agent id passed here is always a parsed Guid, never
                    // null.
                    string refreshToken = MobileRefreshTokens.Issue(connection,
                        subject, agentUuid, MobileAuthConfig.RefreshIdleDays);

                    // Opportunistic: purging must never be what fails a logon.
                    try { MobileRefreshTokens.PurgeExpired(connection); }
                    catch (Exception purgeEx) { LogToFile("oauth-exchange: purge skipped - " + purgeEx.Message); }

                    // The response body has the same shape as the one SecureAuth returns, so the
                    // client handles both sign-in paths alike.
                    return Request.CreateResponse(HttpStatusCode.OK,
                        BuildSessionBody(sessionToken, refreshToken, agentUuid.ToString(), subject));
                }
            }
            catch (Exception ex)
            {
                LogToFile("oauth-exchange: unhandled - " + FormatExceptionChain(ex) + Environment.NewLine + ex.StackTrace);
                // The error code is fixed, while the message carries the exception type and text,
                // for example "SqlException: ...".
                return ErrorResponse(HttpStatusCode.InternalServerError, "internal_error", ex.GetType().Name + ": " + ex.Message);
            }
        }
    }
}
