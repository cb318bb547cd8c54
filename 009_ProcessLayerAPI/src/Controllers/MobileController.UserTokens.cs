/*
 * Reads every Firebase device token stored for one user name from the mobile_fcm_tokens table and
 * returns them as a list of strings. Each stage is written to the log, and any database error is
 * logged and then passed on to the caller.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Net.Http;
using System.Web.Http;
using FCMHandler;
using MiscVb;
using Newtonsoft.Json;

namespace ProcessLayerAPI.Controllers
{
    public partial class MobileController : ApiController
    {
        // This method retrieves mobile tokens for a specific user
        private List<string> GetMobileTokensForUser(string userName)
        {
            // If no rows match the user name, this list is returned empty rather than null.
            var tokens = new List<string>();
            LogToFile("About to get mobile tokens for user");
            try
            {
                LogToFile("going to connection ");
                // The using block disposes the connection even when the query throws.
                using (SqlConnection conn = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    conn.Open();
                    String cmdstring = "SELECT * FROM mobile_fcm_tokens WHERE UserName = @UserName";
                    using (SqlCommand cmd = new SqlCommand(cmdstring, conn))
                    {
                        // The user name goes in as a parameter value, so it is never spliced into
                        // the SQL text.
                        cmd.Parameters.AddWithValue("@UserName", userName);
                        LogToFile("going to SQL query" + userName);
                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // Each row adds one entry, so a token stored twice for the user
                                // appears twice in the result.
                                string token = reader["FirebaseDeviceToken"].ToString();
                                LogToFile("reading token" + token);
                                tokens.Add(token);
                            }
                        }
                        conn.Close();
                        LogToFile("closed connection");
                    }
                }
            }
            catch (Exception ex)
            {
                LogToFile("Error getting mobile tokens for user: " + ex.ToString());
                // A bare throw keeps the original stack trace, so callers see the failure instead
                // of an empty list.
                throw;
            }

            return tokens;
        }
    }
}
