/*
 * Serves the api/Mobile routes: one endpoint reports the server version, the minimum supported app
 * version and compatibility with the caller's X-App-Version header, and two endpoints push a
 * notification to one user's devices or to every registered device. Each push request builds a
 * fresh data layer and FirebaseMessagingManager, accepts a session token or else an X-API key, and
 * decodes the base64 UTF-8 message and title from the route. It then sends to each device token
 * and stamps that token's lastNotification row in mobile_fcm_tokens. UpdateLastMobileNotification
 * reads its connection string from dataLayer, so a push endpoint must assign that field before
 * calling it.
 */
#pragma warning disable MVC1005
using System;
using System.Collections.Concurrent;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Web.Http;
using FCMHandler;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using ProcessLayerAPI.Models;
using PDL;
using ProcessLayerAPI;

namespace ProcessLayerAPI.Controllers
{
    [RoutePrefix("api/Mobile")]
    public partial class MobileController : ApiController
    {
        /// <summary>
        /// Static, so all requests share it; each push request replaces it with a new instance
        /// before sending.
        /// </summary>
        private static FirebaseMessagingManager? messagingManager;
        /// <summary>
        /// Dynamic, so connectToken is resolved only at run time; while this is null,
        /// UpdateLastMobileNotification throws inside its try and returns an "Error..." string.
        /// </summary>
        private dynamic? dataLayer;

        // 8 MB cap on the main log.
        private const long LogMaxBytes = 8L * 1024 * 1024;

        /// <summary>
        /// Default and upper bound for the number of historian points.
        /// </summary>
        private const int HISTORIAN_MAX_POINTS_DEFAULT = 1500;
        private const int HISTORIAN_MAX_POINTS_CEILING = 5000;
        private const int HISTORIAN_RAW_HOURS_MAX = 720;          // 30 days
        private const double HISTORIAN_GAP_SENTINEL = -99999.0;
        private const int HISTORIAN_ALL_HOURS_DEFAULT = 87600;    // ~10 years
        private const int HISTORIAN_ALL_HOURS_CAP = 175200;       // ~20 years
        private const int HISTORIAN_DEFAULT_KPI_ID = 2;
        private const string HISTORIAN_DEFAULT_RANGE = "1M";
        private const string HISTORIAN_KPI_RESOURCE_SUFFIX = "historian_kpis.json";

        // Cached KPI catalog.
        private static JObject? _historianCatalog;

        /// <summary>
        /// Computed once, when the class's static fields are initialised, and then reused for every
        /// version response.
        /// </summary>
        public static readonly string SERVER_VERSION = ResolveServerVersion();
        /// <summary>
        /// Returned as minSupportedVersion, next to the result of IsVersionCompatible for the
        /// caller's version.
        /// </summary>
        public static readonly string MIN_SUPPORTED_APP_VERSION = "3.0.4";

        // Resolve a location for the mobile controller log.
        // Order: App_Data/<log>, then %TEMP% via Path.GetTempPath(),
        // then c:/misc/ as a last-resort absolute path.
        private static string ResolveLogFilePath()
        {
            // Each step that throws or yields nothing falls through to the next location, so some
            // path is always returned.
            try
            {
                // An empty result is treated the same as an exception and falls through to the
                // temp folder.
                string appData = System.Web.Hosting.HostingEnvironment.MapPath("~/App_Data");
                if (!string.IsNullOrEmpty(appData))
                    return Path.Combine(appData, "mobile_controller_log.txt");
            }
            catch { }
            // The fixed absolute path is used only if reading the temp path throws.
            try { return Path.Combine(Path.GetTempPath(), "mobile_controller_log.txt"); }
            catch { return "c:/misc/mobile_controller_log.txt"; }
        }

        /// <summary>
        /// Needs no authentication and only reads request headers.
        /// </summary>
        [Route("version")]
        [HttpGet]
        public HttpResponseMessage GetVersionInfo()
        {
            try
            {
                // Null when the header is absent; the three helpers receive that null as it is.
                var requestVersion = HttpContext.Current.Request.Headers["X-App-Version"];

                // Every helper runs before the response is built, so an exception from any of them
                // gives the generic 500 reply.
                var versionInfo = new
                {
                    serverVersion = SERVER_VERSION,
                    minSupportedVersion = MIN_SUPPORTED_APP_VERSION,
                    requestedAppVersion = requestVersion,
                    isCompatible = IsVersionCompatible(requestVersion),
                    appIsNewerThanServer = IsAppNewerThanServer(requestVersion),
                    features = GetAvailableFeatures(requestVersion)
                };

                return Request.CreateResponse(HttpStatusCode.OK, versionInfo);
            }
            catch (Exception ex)
            {
                LogToFile("Error in version endpoint: " + ex.ToString());
                // The client gets only fixed text; the exception detail goes to the log.
                return Request.CreateResponse(HttpStatusCode.InternalServerError, "Error getting version info");
            }
        }

        /// <summary>
        /// The route has three segments, which keeps it apart from the two-segment broadcast route.
        /// </summary>
        [Route("pushNotification/{user}/{messageEncoded}/{titleEncoded}")]
        public async Task<HttpResponseMessage> Get(string user, string messageEncoded, string titleEncoded)
        {
            // A failure here is logged and answered with an error response, so no sends are
            // attempted without a data layer or messaging manager.
            try
            {
                // Both fields are reassigned on each request before any send or database update
                // uses them.
                dataLayer = webUI.getComponentRef("pdo"); 
                messagingManager = new FirebaseMessagingManager();
            }
            catch (Exception e)
            {
                LogToFile("Error initialising notification components: " + e.ToString());
                return Request.CreateResponse(System.Net.HttpStatusCode.InternalServerError, "Error sending user notifications");
            }

            try
            {
                // Validate session token
                string sessionToken = HttpContext.Current.Request.Headers["Authorization"];
                string apiKey = HttpContext.Current.Request.Headers["X-API"];
                // The session token is checked first, and the API key is read only when that token
                // is missing or invalid; failing both gives a 500 with "invalid session", not a
                // 401.
                if (string.IsNullOrEmpty(sessionToken) || !sessionValid(sessionToken))
                {
                    // Accept legacy API key
                    if (string.IsNullOrEmpty(apiKey) || !apiKeyValid(apiKey))
                    {
                        return Request.CreateResponse(System.Net.HttpStatusCode.InternalServerError, "invalid session");
                    }
                }

                // Decode message and title
                byte[] messageBytes = Convert.FromBase64String(messageEncoded);
                // Invalid base64 throws a FormatException, which the outer catch turns into a 500
                // before any token is read.
                byte[] titleBytes = Convert.FromBase64String(titleEncoded);
                string message = Encoding.UTF8.GetString(messageBytes);
                string title = Encoding.UTF8.GetString(titleBytes);

                // Get tokens for a specific user
                var tokens = GetMobileTokensForUser(user);

                // Each token is sent and stamped independently, so one failed device neither stops
                // the rest nor changes the response. The endpoint reports an error only when every
                // send failed.
                int sentCount = 0;
                int failedCount = 0;
                foreach (var token in tokens)
                {
                    try
                    {
                        // The database stamp is written only after this send completes without
                        // throwing.
                        await messagingManager.SendFCMMessageAsync(token, title, message);
                        sentCount++;
                        LogToFile("Message sent successfully to token: " + token);

                        try
                        {
                            // Update datetime in the database
                            string updateResult = UpdateLastMobileNotification(token);
                            // Update failures come back as a string starting with "Error" rather
                            // than as an exception, so both this check and the catch are needed.
                            if (updateResult.StartsWith("Error"))
                                LogToFile("Error updating datetime for token " + token + ": " + updateResult);
                            else
                                LogToFile("Updated datetime for token: " + token);
                        }
                        catch (Exception ex)
                        {
                            LogToFile("Error updating datetime for token " + token + ": " + ex.ToString());
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failed send skips the stamp for that token and moves on to the next
                        // token.
                        failedCount++;
                        LogToFile("Error sending message to token " + token + ": " + ex.ToString());
                    }
                }

                // With three tokens where one send succeeds and two fail, the reply is OK; only
                // zero successes with at least one failure gives a 500.
                if (sentCount == 0 && failedCount > 0)
                {
                    LogToFile("No messages were sent.");
                    return Request.CreateResponse(System.Net.HttpStatusCode.InternalServerError, "Error sending user notifications");
                }

                // This line is written after the loop when at least one send succeeded or there
                // were no tokens.
                LogToFile("All messages sent successfully.");
            }
            catch (Exception ex)
            {
                LogToFile("Exception in Get method: " + ex.ToString());
                return Request.CreateResponse(System.Net.HttpStatusCode.InternalServerError, "Error sending user notifications");
            }

            return Request.CreateResponse(System.Net.HttpStatusCode.OK, "Sent user Notifications");
        }

        /// <summary>
        /// Follows the same flow as the per-user endpoint, but takes every registered token from
        /// GetAllMobileTokens and replies with shorter texts.
        /// </summary>
        [Route("pushNotification/{messageEncoded}/{titleEncoded}")]
        [HttpGet]
        public async Task<HttpResponseMessage> pushNotificationAll(string messageEncoded, string titleEncoded)
        {
            
            try
            {
                dataLayer = webUI.getComponentRef("pdo");
                messagingManager = new FirebaseMessagingManager();
            }
            catch (Exception e)
            {
                LogToFile("Error initialising notification components: " + e.ToString());
                return Request.CreateResponse(System.Net.HttpStatusCode.InternalServerError, "Error sending");
            }

            try
            {
                // Validate session token
                string sessionToken = HttpContext.Current.Request.Headers["Authorization"];
                string apiKey = HttpContext.Current.Request.Headers["X-API"];
                // The same order of session-first, then API key, applies to the broadcast.
                if (string.IsNullOrEmpty(sessionToken) || !sessionValid(sessionToken))
                {
                    // Accept legacy API key
                    if (string.IsNullOrEmpty(apiKey) || !apiKeyValid(apiKey))
                    {
                        return Request.CreateResponse(System.Net.HttpStatusCode.InternalServerError, "invalid session");
                    }
                }
                // Decode message and title
                byte[] messageBytes = Convert.FromBase64String(messageEncoded);
                // Invalid base64 in either segment ends the request with a 500 before any token is
                // read.
                byte[] titleBytes = Convert.FromBase64String(titleEncoded);
                string message = Encoding.UTF8.GetString(messageBytes);
                string title = Encoding.UTF8.GetString(titleBytes);
                // Every device returned here receives the same title and message.
                var tokens = GetAllMobileTokens();
                int sentCount = 0;
                int failedCount = 0;
                foreach (var token in tokens)
                {
                    try
                    {
                        // Sends run one after another, each awaited before the next token.
                        await messagingManager.SendFCMMessageAsync(token, title, message);
                        sentCount++;
                        LogToFile("Message sent successfully to token: " + token);

                        try
                        {
                            // Update datetime in the database
                            string updateResult = UpdateLastMobileNotification(token);
                            if (updateResult.StartsWith("Error"))
                                LogToFile("Error updating datetime for token " + token + ": " + updateResult);
                            else
                                LogToFile("Updated datetime for token: " + token);
                        }
                        catch (Exception ex)
                        {
                            LogToFile("Error updating datetime for token " + token + ": " + ex.ToString());
                        }
                    }
                    catch (Exception ex)
                    {
                        failedCount++;
                        LogToFile("Error sending message to token " + token + ": " + ex.ToString());
                    }
                }
                // An empty token list gives 0 sent and 0 failed, so it falls through to the OK
                // reply.
                if (sentCount == 0 && failedCount > 0)
                {
                    LogToFile("No messages were sent.");
                    return Request.CreateResponse(System.Net.HttpStatusCode.InternalServerError, "Error sending");
                }
                LogToFile("All messages sent successfully.");
            }
            catch (Exception ex)
            {
                LogToFile("Exception in Get method: " + ex.ToString());
                return Request.CreateResponse(System.Net.HttpStatusCode.InternalServerError, "Error sending");
            }



            return Request.CreateResponse(System.Net.HttpStatusCode.OK, "Sent All Notifications");
        }

        /// <summary>
        /// Opens its own connection for each call, with the connection string read from
        /// dataLayer.connectToken.
        /// </summary>
        public string UpdateLastMobileNotification(string deviceToken)
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    connection.Open();
                    // The token is passed as a parameter, and every row whose token matches gets
                    // the database server's current time.
                    string sql = "UPDATE [dbo].[mobile_fcm_tokens] SET [lastNotification] = GETDATE() WHERE [FirebaseDeviceToken] = @DeviceToken";
                    using (SqlCommand command = new SqlCommand(sql, connection))
                    {
                        command.Parameters.AddWithValue("@DeviceToken", deviceToken);
                        // The affected-row count is ignored, so a token with no matching row still
                        // reports success.
                        command.ExecuteNonQuery();

                    }
                    connection.Close();
                }
                return "Last mobile notification updated successfully.";
            }
            catch (Exception ex)
            {
                LogToFile("Error updating datetime: " + ex.ToString());
                // Callers check for the "Error" prefix, and the full exception text is appended to
                // it.
                return "Error updating datetime " + ex.ToString();
            }
        }
    }
}
#pragma warning restore MVC1005
