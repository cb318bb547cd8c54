/*
 * Handles two mobile endpoints and the helpers they use. session-refresh trades a refresh token
 * for a new session token and a rotated refresh token. messages/{agentid} returns one page of
 * event messages. The refresh path uses one SQL connection to rotate the token, check that the
 * agent is still active, and revoke every token of an inactive agent. It then builds its reply
 * with BuildSessionBody, which reads the X-App-Version header through RequestHeader. Both
 * endpoints set the shared dataLayer field from the "pdo" component before reading connection
 * strings, and AssetsWithTrendData reads its time-series connection from that same field.
 */
using System;
using System.Net.Http;
using System.Web;
using System.Web.Http;
using ProcessLayerAPI.Models;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Net;
using System.Text;
using System.Linq;

namespace ProcessLayerAPI.Controllers
{
    public partial class MobileController : ApiController
    {

        /// <summary>
        /// Replies with 400 missing_token, 401 refresh_rejected, 401 agent_inactive or 500
        /// internal_error, all in the ErrorResponse shape, or 200 with the session body.
        /// </summary>
        [Route("session-refresh"), HttpPost]
        public HttpResponseMessage SessionRefresh([FromBody] SessionRefreshRequest request)
        {
            try
            {
                // A null body and a blank token are both refused before any database work.
                if (request == null || string.IsNullOrWhiteSpace(request.RefreshToken))
                    return ErrorResponse(HttpStatusCode.BadRequest, "missing_token", "RefreshToken is required.");

                // dataLayer is a controller field, so it is assigned here before its connectToken
                // is read for this request.
                dataLayer = webUI.getComponentRef("pdo");
                string connectionString = dataLayer.connectToken.ToString();

                // Rotation, the active check and any revocation all run on this one open
                // connection.
                using (SqlConnection rotateConn = new SqlConnection(connectionString))
                {
                    rotateConn.Open();
                    // Rotate gets the presented token and the idle-day limit, and reports a
                    // status, the owning agent, the user name and the replacement token.
                    Utils.MobileRefreshTokens.RotateResult rotated =
                        Utils.MobileRefreshTokens.Rotate(rotateConn, request.RefreshToken, Utils.MobileAuthConfig.RefreshIdleDays);

                    if (rotated.Status != Utils.MobileRefreshTokens.RotateStatus.Ok)
                    {
                        // Any status other than Ok means the app must discard its tokens.
                        LogToFile("session-refresh: rejected, status=" + rotated.Status.ToString());
                        // The message tells the app to sign in again, and the refresh_rejected
                        // code separates this case from agent_inactive.
                        return ErrorResponse(HttpStatusCode.Unauthorized, "refresh_rejected", "Your session has ended. Please sign in again.");
                    }

                    // The refresh token was valid, but its owner may no longer be active. An inactive
                    // agent must not quietly get a fresh session, so every token the agent holds is
                    // revoked instead.
                    if (rotated.AgentUuid.HasValue && !IsAgentActive(rotateConn, rotated.AgentUuid.Value))
                    {
                        // The agent UUID goes into the log, so the revocation can be traced to an
                        // account.
                        LogToFile("session-refresh: agent " + rotated.AgentUuid.Value.ToString() + " is no longer active, revoking every token it holds");
                        Utils.MobileRefreshTokens.RevokeAllForAgent(rotateConn, rotated.AgentUuid.Value);
                        return ErrorResponse(HttpStatusCode.Unauthorized, "agent_inactive", "This account is no longer active.");
                    }

                    // A rotated token with no agent UUID still gets a session: the active check is
                    // skipped and agentId is sent as null.
                    string agentId = rotated.AgentUuid.HasValue ? rotated.AgentUuid.Value.ToString() : null;
                    string newSessionToken = createSelfContainedSessionToken(rotated.UserName, agentId);

                    // The rotated refresh token is returned together with the new session token,
                    // so the app must replace both.
                    return Request.CreateResponse(HttpStatusCode.OK, BuildSessionBody(newSessionToken, rotated.NewToken, agentId, rotated.UserName));
                }
            }
            catch (Exception ex)
            {
                // The log gets the full inner-exception chain, while the response carries only the
                // outer exception's type and message.
                LogToFile("session-refresh: unhandled - " + FormatExceptionChain(ex));
                return ErrorResponse(HttpStatusCode.InternalServerError, "internal_error", ex.GetType().Name + ": " + ex.Message);
            }
        }

        /// <summary>
        /// Which of the given assets have rows in Time_Series_Data. Reports none when the
        /// time-series connection is missing or the lookup fails.
        /// </summary>
        private HashSet<string> AssetsWithTrendData(IEnumerable<string> assetUUIDs)
        {
            // The set is case-insensitive, so a caller checking an upper-case GUID string still
            // matches a value read back from the database.
            HashSet<string> withTrend = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

            // Only valid GUIDs are looked up; anything else would not match Time_Series_Data anyway.
            List<string> uuids = assetUUIDs
                .Where(u => !string.IsNullOrWhiteSpace(u) && IsValidHistorianUUID(u))
                .Distinct(StringComparer.OrdinalIgnoreCase)
                .ToList();

            // When nothing survives filtering, an empty set is returned without opening a
            // connection.
            if (uuids.Count == 0) return withTrend;

            try
            {
                // This reads the shared dataLayer field, so an endpoint must have assigned it
                // before this helper runs.
                string tsConnection = dataLayer._TSDconnectToken.GetSqlAuthenticationConnectionString();
                if (string.IsNullOrWhiteSpace(tsConnection))
                {
                    LogToFile("hasTrendData: no time-series connection configured, reporting none");
                    return withTrend;
                }

                using (SqlConnection conn = new SqlConnection(tsConnection))
                {
                    conn.Open();
                    const int batchSize = 500;   // keeps the IN(...) list well clear of the query size limits
                    // The loop walks the list in slices: for 1,200 UUIDs, i takes the values 0,
                    // 500 and 1000, giving batches of 500, 500 and 200.
                    for (int i = 0; i < uuids.Count; i += batchSize)
                    {
                        List<string> batch = uuids.Skip(i).Take(batchSize).ToList();
                        List<string> paramNames = new List<string>();
                        using (SqlCommand cmd = new SqlCommand())
                        {
                            cmd.Connection = conn;
                            cmd.CommandTimeout = 30;
                            for (int j = 0; j < batch.Count; j++)
                            {
                                // Each batch gets a new command, so parameter names restart at @a0
                                // every time.
                                string p = "@a" + j;
                                paramNames.Add(p);
                                // Values are bound as UniqueIdentifier, so the IN test compares
                                // GUID values rather than text.
                                cmd.Parameters.Add(p, System.Data.SqlDbType.UniqueIdentifier).Value = Guid.Parse(batch[j]);
                            }
                            // Only the generated parameter names are joined into the SQL; the
                            // asset values stay in parameters.
                            cmd.CommandText = "SELECT DISTINCT asset_UUID FROM Time_Series_Data WHERE asset_UUID IN (" + String.Join(",", paramNames) + ")";
                            using (SqlDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read()) withTrend.Add(reader["asset_UUID"].ToString());
                            }
                        }
                    }
                }

                LogToFile("hasTrendData: " + withTrend.Count + " of " + uuids.Count + " assets have trend data");
            }
            catch (Exception ex)
            {
                // Never let this break the assets call - report no trend data instead.
                LogToFile("hasTrendData: lookup failed, reporting none - " + ex.Message);
                // A new empty set is returned, so matches already collected from earlier batches
                // are dropped as well.
                return new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            }

            return withTrend;
        }

        /// <summary>
        /// A request header's value; null when the header is absent.
        /// </summary>
        private string RequestHeader(string name)
        {
            try
            {
                IEnumerable<string> values;
                // Checking Request for null covers calls made without a current HTTP request.
                if (Request != null && Request.Headers.TryGetValues(name, out values))
                {
                    // When the header appears more than once, only its first value is returned.
                    foreach (string value in values) return value;
                }
            }
            catch (Exception)
            {
                // No request or a malformed header - the absence path handles it.
            }
            // This is also reached when the header exists but has no values.
            return null;
        }

        /// <summary>
        /// The token pair every session-granting response shares, with the version handshake
        /// in appApi.
        /// </summary>
        private object BuildSessionBody(string sessionToken, string refreshToken, string agentId, string userName)
        {
            // A missing header stays null here; the compatibility helpers receive that null, and
            // only the echoed appVersion shows "unknown".
            string appVersion = RequestHeader("X-App-Version");
            return new
            {
                sessionToken = sessionToken,
                refreshToken = refreshToken,
                agentId = agentId,
                userName = userName,
                appApi = new
                {
                    serverVersion = SERVER_VERSION,
                    appVersion = appVersion ?? "unknown",
                    compatible = IsVersionCompatible(appVersion),
                    // The other way round from `compatible`: the app is newer than this API.
                    appNewerThanServer = IsAppNewerThanServer(appVersion),
                    // What this server can deliver for the caller's app.
                    availableFeatures = GetAvailableFeatures(appVersion)
                }
            };
        }

        /// <summary>
        /// Resolves an email address to the active agent it belongs to.
        ///
        /// An email that matches more than one active agent is REFUSED rather than resolved. The
        /// agent record decides both a person's permissions and which sites they can see, so picking
        /// one of them could put a wrong-permission or wrong-site-visibility session in front of somebody.
        /// </summary>
        private bool LookupAgentByIdentity(SqlConnection connection, string identity, out string agentName, out Guid agentUuid, out string matchedOn, out bool ambiguous)
        {
            // Every out value is given a default first, so a false return leaves agentName and
            // matchedOn null and agentUuid empty.
            agentName = null;
            agentUuid = Guid.Empty;
            matchedOn = null;
            ambiguous = false;

            List<KeyValuePair<Guid, string>> emailMatches = new List<KeyValuePair<Guid, string>>();

            // Exact match on the trimmed email of an active agent.
            using (SqlCommand emailCommand = new SqlCommand(
                "SELECT agent.name AS name, agent.agent_uuid AS agent_uuid " +
                "FROM agent " +
                "INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid " +
                "WHERE BelmeMex_agent.rstat_type_code = 1" +
                "   AND LTRIM(RTRIM(BelmeMex_agent.email)) = LTRIM(RTRIM(@identity))", connection))
            {
                // The value is trimmed both here and in SQL, and the parameter is sized at 320
                // characters.
                emailCommand.Parameters.Add("@identity", System.Data.SqlDbType.NVarChar, 320).Value = identity.Trim();

                using (SqlDataReader reader = emailCommand.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // Rows without an agent_uuid are skipped, so they count neither as a match
                        // nor toward ambiguity.
                        if (reader["agent_uuid"] == DBNull.Value) continue;
                        emailMatches.Add(new KeyValuePair<Guid, string>(
                            (Guid)reader["agent_uuid"],
                            reader["name"] == DBNull.Value ? null : reader["name"].ToString()));
                    }
                }
            }

            // A false return with ambiguous still false means no active agent has this email.
            if (emailMatches.Count == 0) return false;

            // The check counts joined rows, not distinct agents; for example, two matching rows
            // set ambiguous to true and return false, with the out values left at their defaults.
            if (emailMatches.Count > 1)
            {
                ambiguous = true;
                List<string> uuids = new List<string>();
                foreach (KeyValuePair<Guid, string> m in emailMatches) uuids.Add(m.Key.ToString());
                LogToFile("oauth-exchange: AMBIGUOUS identity, " + emailMatches.Count
                    + " active agents share the email " + identity + " (agent_uuid: "
                    + String.Join(", ", uuids.ToArray())
                    + "). Refusing the login: the agent record decides permissions and site "
                    + "visibility, so guessing is not safe. Clear the duplicate email in Account Manager.");
                return false;
            }

            // Only a single matching row reaches this point, and its UUID and name become the
            // result.
            agentUuid = emailMatches[0].Key;
            agentName = emailMatches[0].Value;
            matchedOn = "email";
            return true;
        }

        /// <summary>
        /// True while the agent still has an active BelmeMex_agent row.
        /// </summary>
        private bool IsAgentActive(SqlConnection connection, Guid agentUuid)
        {
            using (SqlCommand check = new SqlCommand(
                "SELECT COUNT(*) FROM BelmeMex_agent WHERE agent_uuid = @agentUuid AND rstat_type_code = 1", connection))
            {
                check.Parameters.Add("@agentUuid", System.Data.SqlDbType.UniqueIdentifier).Value = agentUuid;
                // A null or DBNull scalar is treated as zero, which means not active.
                object count = check.ExecuteScalar();
                return count != null && count != DBNull.Value && Convert.ToInt32(count) > 0;
            }
        }

        private HttpResponseMessage ErrorResponse(HttpStatusCode status, string error, string message)
        {
            // Every error reply shares the body shape { error, message }.
            return Request.CreateResponse(status, new { error = error, message = message });
        }

        private static string FormatExceptionChain(Exception ex)
        {
            StringBuilder sb = new StringBuilder();
            int depth = 0;
            // At most six levels are written; for an exception nested eight deep, the last two are
            // left out.
            for (Exception cur = ex; cur != null && depth < 6; cur = cur.InnerException, depth++)
            {
                if (depth > 0) sb.Append(" => ");
                sb.Append(cur.GetType().FullName).Append(": ").Append(cur.Message);
                WebException webEx = cur as WebException;
                if (webEx != null)
                {
                    // For a WebException, the transport status is added, plus the numeric HTTP
                    // code when the response is an HttpWebResponse.
                    sb.Append(" [status=").Append(webEx.Status);
                    HttpWebResponse resp = webEx.Response as HttpWebResponse;
                    if (resp != null) sb.Append(" http=").Append((int)resp.StatusCode);
                    sb.Append("]");
                }
            }
            return sb.ToString();
        }
        
        /// <summary>
        /// page and pageSize default to 1 and 20, and excludeTitle is optional.
        /// </summary>
        [Route("messages/{agentid}"), HttpGet]
        public HttpResponseMessage GetAlertMessages(string agentid, int page = 1, int pageSize = 20, string excludeTitle = null)
        {

            // The shared dataLayer is set before the try block, so the connection string below
            // comes from the "pdo" component.
            dataLayer = webUI.getComponentRef("pdo");

            try
            {
                // Access needs either a valid session in Authorization or a valid X-API key; the
                // key is checked only when the session is missing or invalid.
                string authToken = HttpContext.Current.Request.Headers["Authorization"];
                string apiKey = HttpContext.Current.Request.Headers["X-API"];
                //Session is valid
                if (string.IsNullOrEmpty(authToken) || !sessionValid(authToken))
                {
                    //API key
                    if (string.IsNullOrEmpty(apiKey) || !apiKeyValid(apiKey))
                    {
                        return Request.CreateResponse(HttpStatusCode.InternalServerError, "invalid session");
                    }
                }
                List<EventMessageDto> messages = new List<EventMessageDto>();

                using (SqlConnection conn = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    conn.Open();
                    // Rows are numbered newest first by gmt_event after the type and title filters
                    // run, so an excluded title never uses up a place on the page.
                    string sql = @"
                SELECT *
                FROM (
                    SELECT 
                        *,
                        ROW_NUMBER() OVER (ORDER BY gmt_event DESC) AS RowNum
                    FROM event_message
                    WHERE event_message_type_id IN (
                        SELECT belmemex_event_type_id
                        FROM ref_BelmeMex_event_type
                        WHERE belmemex_event_type_id IS NOT NULL
                    )
                    " + (string.IsNullOrEmpty(excludeTitle) ? "" : "AND title != @excludeTitle") + @"
                ) AS Paginated
                WHERE Paginated.RowNum BETWEEN @startRow AND @endRow";
                    using (SqlCommand cmd = new SqlCommand(sql, conn))
                    {
                        // For example, page 3 with pageSize 20 gives startRow 41 and endRow 60.
                        int startRow = ((page - 1) * pageSize) + 1;
                        int endRow = page * pageSize;
                        cmd.Parameters.AddWithValue("@startRow", startRow);
                        cmd.Parameters.AddWithValue("@endRow", endRow);
                        if (!string.IsNullOrEmpty(excludeTitle))
                        {
                            // The parameter is added only when the matching AND clause was put
                            // into the SQL text.
                            cmd.Parameters.AddWithValue("@excludeTitle", excludeTitle);
                        }
                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                string title = reader["title"].ToString();
                                // data_value is read as raw bytes and turned into the Message text
                                // by DecodeDataValue.
                                byte[] dataValue = (byte[])reader["data_value"];
                                string gmtEvent = reader["gmt_event"].ToString();
                                string decodedDataValue = DecodeDataValue(dataValue);
                                messages.Add(new EventMessageDto
                                {
                                    Title = title,
                                    Message = decodedDataValue,
                                    GmtEvent = gmtEvent
                                }) ;
                            }
                        }
                    }
                }

                // A page past the last row still returns 200 with an empty list.
                return Request.CreateResponse(HttpStatusCode.OK, messages);
            }
            catch (Exception ex)
            {
                return Request.CreateErrorResponse(HttpStatusCode.InternalServerError, "Error retrieving messages: " + ex.Message);
            }
        }

      
        
    }
}
