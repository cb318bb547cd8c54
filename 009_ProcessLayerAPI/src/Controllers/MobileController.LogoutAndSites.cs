/*
 * Serves three mobile endpoints on the partial MobileController. Logout deletes the caller's
 * session and Firebase device token rows. Secure logout revokes a refresh token through
 * MobileRefreshTokens.Revoke and then deletes the device token row. Site listing accepts a valid
 * session token or an API key, then returns the active sites that have assets. Each action first
 * sets the shared dataLayer field from webUI.getComponentRef("pdo"), because every SQL connection
 * is built from its connectToken.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Http;
using System.Web.Http;
using System.Data.SqlClient;
using System.Web;
using ProcessLayerAPI.Models;
using Microsoft.IdentityModel.Protocols;
using Microsoft.IdentityModel.Protocols.OpenIdConnect;
using Microsoft.IdentityModel.Tokens;
using System.IdentityModel.Tokens.Jwt;
using System.Data.SqlTypes;
using PDL;
using Newtonsoft.Json;
using ProcessLayerAPI.Utils;


namespace ProcessLayerAPI.Controllers
{
    public partial class MobileController : ApiController
    {
        /// <summary>
        /// Reads the Authorization header as the session token and the Token header as the Firebase
        /// device token, then deletes the rows matching both.
        /// </summary>
        [Route("logout")]
        [HttpGet]
        public HttpResponseMessage logoutSession()
        {
            string sessionToken;
            string fcmToken;

            dataLayer = webUI.getComponentRef("pdo");

            try
            {
                 sessionToken= HttpContext.Current.Request.Headers["Authorization"];
                 fcmToken = HttpContext.Current.Request.Headers["Token"];

                using (SqlConnection conn = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    LogToFile("accessed connection");

                    conn.Open();

  
                    // Both DELETE statements run as one batch through a single ExecuteNonQuery. A
                    // token that matches no row deletes nothing and raises no error.
                    string deleteQuery = @"DELETE FROM [dbo].[mobile_session_tokens] WHERE [token] = @sessToken; DELETE FROM [dbo].[mobile_fcm_tokens] WHERE [FirebaseDeviceToken] = @fcmToken;";

                    using (SqlCommand cmd = new SqlCommand(deleteQuery, conn))
                    {
                        cmd.Parameters.AddWithValue("@sessToken", (object)sessionToken);
                        cmd.Parameters.AddWithValue("@fcmToken", (object)fcmToken);

                       
                       
                        LogToFile("going to SQL query to remove session");
                        cmd.ExecuteNonQuery();

                        return Request.CreateResponse(HttpStatusCode.BadRequest, "session removed");
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, including a failed connection open, is returned to the client as
                // a 500 carrying the exception message.
                return Request.CreateErrorResponse(HttpStatusCode.InternalServerError, "Error during session: " + ex.Message);
            }
        }


        /// <summary>
        /// Secure logout: removes the FCM device token and revokes the long-lived
        /// refresh token. Expects headers: Token (FCM device token), X-Refresh-Token.
        /// </summary>
        [Route("secure-logout")]
        [HttpPost]
        public HttpResponseMessage SecureLogout()
        {
            dataLayer = webUI.getComponentRef("pdo");

            try
            {
                string accessToken = HttpContext.Current.Request.Headers["Token"];
                string refreshToken = HttpContext.Current.Request.Headers["X-Refresh-Token"];
                // Records a failed revocation so that the device token is still removed in step 2,
                // and the failure is reported only after that step runs.
                bool revokeFailed = false;

                // 1) revoke the refresh token first (it can still authenticate)
                if (!String.IsNullOrWhiteSpace(refreshToken))
                {
                    try
                    {
                        dataLayer = webUI.getComponentRef("pdo");
                   
                        using (SqlConnection conn = new SqlConnection(dataLayer.connectToken.ToString()))
                        {
                            conn.Open();
                            // Revoke returns the number of rows affected, and that count is only
                            // logged. Zero revoked rows, such as for an unknown token, is not
                            // treated as a failure.
                            int revoked = MobileRefreshTokens.Revoke(conn, refreshToken);
                            LogToFile("secure-logout: revoked " + revoked + " refresh token row(s)");
                        }
                    }
                    catch (Exception ex)
                    {
                        // The exception is caught here rather than in the outer handler so that
                        // step 2 still runs.
                        LogToFile("secure-logout: could not revoke refresh token - " + ex.Message);
                        revokeFailed = true;
                    }
                }

                // 2) remove the FCM device registration
                if (!String.IsNullOrEmpty(accessToken))
                {
                    using (SqlConnection conn = new SqlConnection(dataLayer.connectToken.ToString()))
                    {
                        LogToFile("accessed connection for secure logout");

                        conn.Open();

                        string deleteQuery = @"DELETE FROM [dbo].[mobile_fcm_tokens] WHERE [FirebaseDeviceToken] = @fcmToken;";

                        using (SqlCommand cmd = new SqlCommand(deleteQuery, conn))
                        {
                            cmd.Parameters.AddWithValue("@fcmToken", (object)accessToken);
                            LogToFile("going to SQL query to remove FCM token");
                            cmd.ExecuteNonQuery();
                        }
                        conn.Close();
                        LogToFile("closed connection (secure logout)");
                    }
                }

                // A revocation failure yields a 500 even when the device token delete succeeded.
                // If both headers are missing, neither step runs and the method still returns OK.
                if (revokeFailed)
                {
                    return Request.CreateErrorResponse(HttpStatusCode.InternalServerError, "Error during logout: refresh token could not be revoked");
                }

                return Request.CreateResponse(HttpStatusCode.OK, "logout successful");
            }
            catch (Exception ex)
            {
                LogToFile("Error in secure logout: " + ex.ToString());
                return Request.CreateErrorResponse(HttpStatusCode.InternalServerError, "Error during logout: " + ex.Message);
            }
        }

        /// <summary>
        /// Access is granted if either check passes. An empty Authorization header with a valid
        /// X-API key proceeds. An invalid session with a missing or invalid key is rejected before
        /// any query runs.
        /// </summary>
        [Route("getSites")]
        [HttpGet]
        public HttpResponseMessage GetSites()
        {
            dataLayer = webUI.getComponentRef("pdo");

            try
            {
                string sessionToken = HttpContext.Current.Request.Headers["Authorization"];
                string apiKey = HttpContext.Current.Request.Headers["X-API"];

                if (string.IsNullOrEmpty(sessionToken) || !sessionValid(sessionToken))
                {
                    if (string.IsNullOrEmpty(apiKey) || !apiKeyValid(apiKey))
                    {
                        return Request.CreateResponse(HttpStatusCode.InternalServerError, "invalid session");
                    }
                }

                List<object> sites = new List<object>();

                using (SqlConnection conn = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    conn.Open();

                    // Keeps sites whose rstat_type_code is 1 and that have at least one segment
                    // linked to an existing asset row. EXISTS keeps each site to a single row,
                    // whether its segments hold one asset or fifty.
                    string query = @"
                SELECT site.site_code, site.user_tag_ident
                FROM site
                WHERE site.rstat_type_code = 1
                  AND EXISTS (
                    SELECT 1
                    FROM segment_on_site
                    INNER JOIN asset_on_segment
                      ON segment_on_site.segment_UUID = asset_on_segment.segment_UUID
                    INNER JOIN asset
                      ON asset_on_segment.asset_UUID = asset.UUID
                    WHERE segment_on_site.site_code = site.site_code
                  )";

                    using (SqlCommand cmd = new SqlCommand(query, conn))
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // Each row becomes an anonymous object serialized with siteCode and
                            // siteName keys. ToString on a database NULL yields an empty string
                            // rather than throwing.
                            sites.Add(new
                            {
                                siteCode = reader["site_code"].ToString(),
                                siteName = reader["user_tag_ident"].ToString()
                            });
                        }
                    }

                    conn.Close();
                }

                // When no sites match, the response is still OK with an empty array.
                return Request.CreateResponse(HttpStatusCode.OK, sites);
            }
            catch (Exception ex)
            {
                // The log receives the full exception with its stack trace, while the client
                // receives only the message.
                LogToFile("Error retrieving sites: " + ex.ToString());
                return Request.CreateErrorResponse(HttpStatusCode.InternalServerError, "Error retrieving sites: " + ex.Message);
            }
        }
    }
}
