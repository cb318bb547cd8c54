/*
 * Serves the mobile site-condition pie chart and provides the session-token, API-key and
 * app-version helpers that the other mobile endpoints use. Each database helper fetches the shared
 * dataLayer field from webUI and opens its own SqlConnection from its connectToken. The pie
 * endpoint first accepts the request through a valid session token in the Authorization header, or
 * failing that a valid X-API key, and only then runs its grouped query. Tokens are produced by
 * MobileSessionTokenGenerator and may be inserted as a new row, swapped into an existing row, or
 * returned without storing. Feature flags are derived from two version comparisons against
 * MIN_SUPPORTED_APP_VERSION and SERVER_VERSION.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Web.Http;
using System.Net;
using System.Net.Http;
using System.Web;

namespace ProcessLayerAPI.Controllers
{
    public partial class MobileController : ApiController
    {
        // Site Health Pie endpoint for mobile 
        [Route("siteCondition/{siteCode}")]
        [HttpGet]
        public HttpResponseMessage GetSiteHealthPie(string siteCode)
        {
            // This sets the shared dataLayer field before anything else, because connectToken
            // below is read from it.
            dataLayer = webUI.getComponentRef("pdo");

            try
            {
                // Check authorization headers
                var sessionKey = HttpContext.Current.Request.Headers["Authorization"];
                // The API key is read up front but only consulted when the session check fails.
                var apiKey = HttpContext.Current.Request.Headers["X-API"];

                // Validate session or API key
                if (string.IsNullOrEmpty(sessionKey) || !sessionValid(sessionKey))
                {
                    // The API key is a fallback: a request passes when either credential
                    // validates, and it is rejected only when the session is missing or invalid
                    // and the key is also missing or invalid.
                    if (string.IsNullOrEmpty(apiKey) || !apiKeyValid(apiKey))
                    {
                        return Request.CreateResponse(HttpStatusCode.InternalServerError, "invalid session");
                    }
                }

                // Create response list
                List<dynamic> response = new List<dynamic>();

                // Create a connection to the database
                using (SqlConnection connection = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    connection.Open();

                    // This counts assets per health level for one site by joining asset to its
                    // segments and the segments to the site. COUNT tallies join rows, so an asset
                    // linked through two segments of the site adds two. Because the joins are
                    // inner joins, levels with no assets, or assets with no matching
                    // health_level_type row, do not appear. Rows come back ordered by
                    // lc_health_level_id.
                    string query = @"
                SELECT
                    asset.lc_health_level_id,
                    health_level_type.belmemex_health_name,
                    health_level_type.lc_color_code,
                    COUNT(asset.UUID) AS AssetCount
                FROM asset
                INNER JOIN health_level_type
                    ON asset.lc_health_level_id = health_level_type.health_lev_type_code
                INNER JOIN asset_on_segment
                    ON asset.UUID = asset_on_segment.asset_UUID
                INNER JOIN segment_on_site
                    ON asset_on_segment.segment_UUID = segment_on_site.segment_UUID
                WHERE segment_on_site.site_code = @site_code
                GROUP BY
                    asset.lc_health_level_id,
                    health_level_type.belmemex_health_name,
                    health_level_type.lc_color_code
                ORDER BY asset.lc_health_level_id
            ";

                    using (SqlCommand command = new SqlCommand(query, connection))
                    {
                        // The site code is passed as a parameter rather than concatenated into the
                        // SQL text.
                        command.Parameters.AddWithValue("@site_code", siteCode);

                        using (SqlDataReader reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // Each row becomes an anonymous object, so the JSON uses these
                                // renamed keys rather than the column names.
                                response.Add(new
                                {
                                    health_level_id = reader["lc_health_level_id"],
                                    health_level_text = reader["belmemex_health_name"],
                                    color_code = reader["lc_color_code"],
                                    asset_count = reader["AssetCount"]
                                });
                            }
                        }
                    }

                    connection.Close();
                }

                // An unknown site or one with no assets still returns 200 with an empty list.
                return Request.CreateResponse(HttpStatusCode.OK, response);
            }
            catch (Exception ex)
            {
                LogToFile("Error retrieving site health pie: " + ex.ToString());
                // The full exception goes to the log, but the client only receives ex.Message.
                return Request.CreateErrorResponse(
                    HttpStatusCode.InternalServerError,
                    "Error retrieving site health pie: " + ex.Message);
            }
        }

        // Generate a secure, random mobile session token
        private string generateMobileSessionToken()
        {
            // Generate a random 24-character string
            var rng = System.Security.Cryptography.RandomNumberGenerator.Create();
            // The alphabet has 62 characters, and every appended character is drawn from it.
            var chars = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789";
            var sb = new System.Text.StringBuilder();
            var buffer = new byte[1];

            // The loop may draw more than 24 bytes, because rejected bytes add nothing to the
            // string.
            while (sb.Length < 24)
            {
                rng.GetBytes(buffer);
                // Since 248 is 62 × 4, bytes 0 to 247 map onto each character exactly four times,
                // and bytes 248 to 255 are discarded. For example, byte 70 gives 70 % 62 = 8,
                // which is 'i'.
                if (buffer[0] < 248)
                {
                    int index = buffer[0] % chars.Length;
                    sb.Append(chars[index]);
                }
            }

            return sb.ToString();
        }

        // Create and save a secure record of the session token (NEW TOKEN GENERATOR VERSION)
        private string createMobileSessionToken(string user, string agentid)
        {
            try
            {
                string tok = "";
                // The connection string comes from the pdo component, which is re-fetched on each
                // call.
                dataLayer = webUI.getComponentRef("pdo");
                using (SqlConnection connection = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    connection.Open();
                    // Each call inserts a new row, so one user and agent pair can build up several
                    // token rows.
                    string query = "INSERT INTO [dbo].[mobile_session_tokens] ([user_name], [agent_uuid], [token], [expiration_timestamp]) VALUES (@user_name, @agent_uuid, @token, @expiration_timestamp)";
                    using (SqlCommand command = new SqlCommand(query, connection))
                    {
                        command.Parameters.AddWithValue("@user_name", user);
                        command.Parameters.AddWithValue("@agent_uuid", agentid);
                        var token_generator = new MobileSessionTokenGenerator();
                        tok = token_generator.GenerateSessionToken(user);
                        command.Parameters.AddWithValue("@token", tok);
                        // The expiry is stored in UTC, computed as the current time plus the
                        // generator's tokenExpirationMinutes.
                        DateTime expiration_timestamp = DateTime.UtcNow.AddMinutes(token_generator.tokenExpirationMinutes);
                        command.Parameters.AddWithValue("@expiration_timestamp", expiration_timestamp);
                        command.ExecuteNonQuery();
                    }
                    connection.Close();
                }

                return tok;
            }
            catch (Exception ex)
            {
                LogToFile("Error saving mobile token: " + ex.ToString());
                // On failure the method returns text made of a fixed prefix plus the exception
                // details, not a token. Callers must check for that prefix to tell the two apart.
                return "mobile-saveToken-ex" + ex.ToString();
            }
        }

        // Save a new token on the existing record (RENEW VERSION)
        private string renewMobileSessionToken(string user, string agentid)
        {
            try
            {
                string tok = "";
                dataLayer = webUI.getComponentRef("pdo");
                using (SqlConnection connection = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    connection.Open();

                    // Replaces the token on the record of this user and agent
                    string query = "UPDATE [dbo].[mobile_session_tokens] SET [token] = @newToken, [updated_at] = GETDATE() WHERE [user_name] = @user_name AND [agent_uuid] = @agent_uuid";

                    // The UPDATE only replaces the token and updated_at for the matching user_name
                    // and agent_uuid, and leaves expiration_timestamp as it was.
                    using (SqlCommand command = new SqlCommand(query, connection))
                    {
                        command.Parameters.AddWithValue("@user_name", user);
                        command.Parameters.AddWithValue("@agent_uuid", agentid);
                        var token_generator = new MobileSessionTokenGenerator();
                        // The new token is generated before the update runs, so it is returned
                        // even when no row matched and nothing was updated.
                        tok = token_generator.GenerateSessionToken(user);
                        command.Parameters.AddWithValue("@newToken", tok);
                        command.ExecuteNonQuery();
                    }
                    connection.Close();

                }

                return tok;
            }
            catch (Exception ex)
            {
                LogToFile("Error saving mobile token: " + ex.ToString());
                // Failures return the same prefixed error text as createMobileSessionToken.
                return "mobile-saveToken-ex" + ex.ToString();
            }

        }

        // Simple version without database (if you don't need to store tokens)
        private string createSelfContainedSessionToken(string user, string agentid)
        {
            try
            {
                // Simply generate a token without storing anything in the database
                var token_generator = new MobileSessionTokenGenerator();
                // Nothing is written to the database here, so the result depends only on what
                // GenerateSessionToken builds from the user name.
                return token_generator.GenerateSessionToken(user);
            }
            catch (Exception ex)
            {
                LogToFile("Error creating self-contained token: " + ex.ToString());
                // On failure the caller receives a fixed marker string instead of a token.
                return "token-generation-error";
            }
        }

        /// <summary>
        /// This returns true only when the key exists in mobile_api_keys. Any exception, including
        /// a failed connection, yields false.
        /// </summary>
        private bool apiKeyValid(string key)
        {
            try
            {
                dataLayer = webUI.getComponentRef("pdo");
                using (SqlConnection connection = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    connection.Open();
                    // The IF EXISTS form always returns exactly one row holding 1 or 0, so the
                    // reader loop below decides on its first row.
                    string query = "IF EXISTS (SELECT 1 FROM mobile_api_keys WHERE [apikey] = @apiKey) SELECT 1 AS [Result] ELSE SELECT 0 AS [Result]";
                    using (SqlCommand command = new SqlCommand(query, connection))
                    {
                        command.Parameters.AddWithValue("@apiKey", key);
                        using (SqlDataReader reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // This converts the single Result column and maps 1 to true and 0
                                // to false.
                                int result = Convert.ToInt32(reader["Result"]);
                                if (result == 1)
                                {
                                    return true;
                                }
                                else
                                {
                                    return false;
                                }
                            }
                        }
                        connection.Close();
                        LogToFile("closed connection");
                    }
                }
            }
            catch (Exception)
            {
                return false;
            }
            return false;
        }

        /// <summary>
        /// This returns null for null or empty input. Otherwise it reads the bytes as UTF-16 and
        /// checks them for a fixed nine-character marker prefix.
        /// </summary>
        public string DecodeDataValue(byte[] bytes)
        {
            if (bytes == null || bytes.Length == 0) return null;

            // Try UTF-16 first
            string text = System.Text.Encoding.Unicode.GetString(bytes);
            // When the UTF-16 text starts with the marker, the marker's nine characters are
            // stripped and the rest is returned.
            if (text.StartsWith("@<('.'<)@"))
            {
                return text.Substring(9);
            }
            else {
                // Without the marker, the same bytes are reinterpreted as ASCII rather than
                // UTF-16.
                return System.Text.Encoding.ASCII.GetString(bytes);
            }

        }

        /// <summary>
        /// Session validity is decided entirely by the static check on MobileSessionTokenGenerator,
        /// with no lookup in this class.
        /// </summary>
        private bool sessionValid(string tok)
        {
            return MobileSessionTokenGenerator.IsTokenValid(tok);
        }

        // Check if app version is compatible with server
        private bool IsVersionCompatible(string appVersion)
        {
            if (string.IsNullOrEmpty(appVersion)) return false;

            try
            {
                // A Version needs two to four numeric parts. Input such as "3" or "1.x" throws,
                // and the catch turns that into false.
                var appVer = new Version(appVersion);
                var minVer = new Version(MIN_SUPPORTED_APP_VERSION);
                // Parts compare numerically, so with a minimum of 2.1, "2.10" passes and "2.0.9"
                // fails. A missing part counts as lower, so "2.1" is below "2.1.0".
                return appVer >= minVer;
            }
            catch
            {
                return false;
            }
        }

        // Check if app is newer than server (shouldn't happen in production)
        private bool IsAppNewerThanServer(string appVersion)
        {
            if (string.IsNullOrEmpty(appVersion)) return false;

            try
            {
                var appVer = new Version(appVersion);
                var serverVer = new Version(SERVER_VERSION);
                // The comparison is strict, so an app version equal to the server version is not
                // treated as newer.
                return appVer > serverVer;
            }
            catch
            {
                return false;
            }
        }

        // Generate feature flags based on version compatibility
        private object GetAvailableFeatures(string appVersion)
        {
            var features = new Dictionary<string, object>();

            // An empty or unparsable version makes both flags false, which puts every feature into
            // the disabled branch.
            bool versionCompatible = IsVersionCompatible(appVersion);
            bool appNewerThanServer = IsAppNewerThanServer(appVersion);

            // Push Notifications
            if (versionCompatible && !appNewerThanServer)
            {
                // Each feature follows the same three cases. It is enabled when compatible and not
                // newer than the server, enabled with awaiting_server_update when compatible but
                // newer, and disabled with a reason otherwise.
                features["push_notifications"] = new
                {
                    is_enabled = true,
                    min_required_version = MIN_SUPPORTED_APP_VERSION
                };
            }
            else if (versionCompatible && appNewerThanServer)
            {
                features["push_notifications"] = new
                {
                    is_enabled = true,
                    min_required_version = MIN_SUPPORTED_APP_VERSION,
                    awaiting_server_update = true
                };
            }
            else
            {
                features["push_notifications"] = new
                {
                    is_enabled = false,
                    min_required_version = MIN_SUPPORTED_APP_VERSION,
                    reason = "App version too old"
                };
            }

            // Alerts (basic alerting system)
            if (versionCompatible && !appNewerThanServer)
            {
                features["alerts"] = new
                {
                    is_enabled = true,
                    min_required_version = MIN_SUPPORTED_APP_VERSION
                };
            }
            else if (versionCompatible && appNewerThanServer)
            {
                features["alerts"] = new
                {
                    is_enabled = true,
                    min_required_version = MIN_SUPPORTED_APP_VERSION,
                    awaiting_server_update = true
                };
            }
            else
            {
                features["alerts"] = new
                {
                    is_enabled = false,
                    min_required_version = MIN_SUPPORTED_APP_VERSION,
                    reason = "App version too old"
                };
            }

            // Site Condition Pie
            if (versionCompatible && !appNewerThanServer)
            {
                features["site_condition"] = new
                {
                    is_enabled = true,
                    min_required_version = MIN_SUPPORTED_APP_VERSION
                };
            }
            else if (versionCompatible && appNewerThanServer)
            {
                features["site_condition"] = new
                {
                    is_enabled = true,
                    min_required_version = MIN_SUPPORTED_APP_VERSION,
                    awaiting_server_update = true
                };
            }
            else
            {
                features["site_condition"] = new
                {
                    is_enabled = false,
                    min_required_version = MIN_SUPPORTED_APP_VERSION,
                    reason = "App version too old"
                };
            }

            // Historian
            if (versionCompatible && !appNewerThanServer)
            {
                // The historian reports HISTORIAN_MIN_APP_VERSION, but whether it is enabled still
                // depends on the MIN_SUPPORTED_APP_VERSION check, like the other features.
                features["historian"] = new
                {
                    is_enabled = true,
                    min_required_version = HISTORIAN_MIN_APP_VERSION
                };
            }
            else if (versionCompatible && appNewerThanServer)
            {
                features["historian"] = new
                {
                    is_enabled = true,
                    min_required_version = HISTORIAN_MIN_APP_VERSION,
                    awaiting_server_update = true
                };
            }
            else
            {
                features["historian"] = new
                {
                    is_enabled = false,
                    min_required_version = HISTORIAN_MIN_APP_VERSION,
                    reason = "App version too old"
                };
            }

            // The dictionary always holds four keys: push_notifications, alerts, site_condition
            // and historian.
            return features;
        }
    }
}
