/*
 * Keeps the table of Firebase device tokens (mobile_fcm_tokens). One method reads every stored
 * token into a list. A GET endpoint decodes a Base64 token from its route and binds it to a user
 * name, updating the row when the token is already stored and inserting one otherwise. Both
 * methods open their own SqlConnection from the controller's dataLayer connection string. The
 * endpoint writes only after a valid session token or a valid API key; with a session, the user
 * comes from the token.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Http;
using System.Security.Claims;
using System.Security.Cryptography.X509Certificates;
using System.Web;
using System.Web.Http;
using System.Web.Routing;
using System.Security.Principal;
using System.Net.Http.Formatting;
using System.Data.SqlClient;


namespace ProcessLayerAPI.Controllers
{
    public partial class MobileController : ApiController
    {
        /// <summary>
        /// Reads the FirebaseDeviceToken column of every row with no filter, so the list holds all
        /// devices of all users, and an empty table gives an empty list. The connection string
        /// comes from the dataLayer field as it already stands, since this method does not assign
        /// it.
        /// </summary>
        private List<String> GetAllMobileTokens()
        {
            //https://stackoverflow.com/questions/45426476/send-fcm-notification-to-multiple-devices
            List<String> tokenList = new List<String>();
            LogToFile("About to get mobile tokens for user");

            try
            {
                LogToFile("going to connection ");

                using (SqlConnection connection = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    connection.Open();

                    string selectSql = "SELECT * FROM mobile_fcm_tokens";
                    using (SqlCommand command = new SqlCommand(selectSql, connection))
                    {
                        using (SqlDataReader reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // ToString turns a NULL column (DBNull) into an empty string,
                                // which is added like any other token.
                                string thisDeviceToken = reader["FirebaseDeviceToken"].ToString();
                                LogToFile("reading token" + thisDeviceToken);

                                tokenList.Add(thisDeviceToken);
                            }
                        }
                        connection.Close();
                        LogToFile("closed connection");

                    }
                }

            }

            catch (Exception e)
            {

                // The failure is logged and rethrown, so the caller gets the exception rather than
                // a partial list.
                LogToFile("Error getting mobile tokens for user: " + e.ToString());
                throw e;
            }
            return tokenList;
        }

        [System.Web.Http.Route("saveToken/{tokenEncoded}/{user}")]
        [System.Web.Http.HttpGet]
        public HttpResponseMessage saveTokenToDB(string tokenEncoded, string user)
        {

            try
            {
                //first lets check for an api key or session token
                var sessionToken = HttpContext.Current.Request.Headers["Authorization"];
                var apiKey = HttpContext.Current.Request.Headers["X-API"];

                //we want just one or the other
                if (string.IsNullOrEmpty(sessionToken) || !sessionValid(sessionToken))
                {
                    // The API key is only checked when the session header is absent or fails
                    // sessionValid; if both fail, the response is 500 with the text "invalid" and
                    // nothing is written.
                    if (string.IsNullOrEmpty(apiKey) || !apiKeyValid(apiKey))
                    {
                        return this.Request.CreateResponse(HttpStatusCode.InternalServerError, "invalid");
                    }

                }
                else
                {
                    // A session names its user: the device is bound to that user, not to the name in the route.
                    user = (string)new System.IdentityModel.Tokens.Jwt.JwtSecurityTokenHandler().ReadJwtToken(sessionToken).Payload["unique_name"];
                }

                //ok, by this point, we have either a valid session key or a valid api key

                dataLayer = webUI.getComponentRef("pdo");

                //java can't interpret the characters e.g. + / = in base 64
                byte[] data = Convert.FromBase64String(tokenEncoded);
                // The route carries the token as Base64 of its UTF-8 bytes, so "YWJj" becomes
                // "abc"; text that is not valid Base64 throws FormatException, which the catch
                // turns into 400 "Error Token".
                string token = System.Text.Encoding.UTF8.GetString(data);

                using (SqlConnection connection = new SqlConnection(dataLayer.connectToken.ToString()))
                {
                    connection.Open();


                    string selectSql = "SELECT 1 FROM mobile_fcm_tokens WHERE FirebaseDeviceToken = @FBToken";
                    using (SqlCommand command = new SqlCommand(selectSql, connection))
                    {
                        command.Parameters.AddWithValue("@FBToken", token);

                        // ExecuteScalar gives null when no row matches, and Convert.ToInt32(null)
                        // is 0, so a new token takes the insert branch; a stored token gives 1 and
                        // takes the update branch.
                        int exists = Convert.ToInt32(command.ExecuteScalar());

                        if (exists == 1)
                        {
                            // Only UserName changes, so a device that registers under another user
                            // moves to that user rather than gaining a second row.
                            string updateSql = "UPDATE mobile_fcm_tokens SET UserName = @UserName WHERE FirebaseDeviceToken = @FBToken";
                            using (SqlCommand updateCommand = new SqlCommand(updateSql, connection))
                            {
                                updateCommand.Parameters.AddWithValue("@FBToken", token);
                                updateCommand.Parameters.AddWithValue("@UserName", user);


                                updateCommand.ExecuteNonQuery();
                            }
                        }
                        else
                        {
                            string insertSql = "INSERT INTO mobile_fcm_tokens (FirebaseDeviceToken, UserName) VALUES (@FBToken, @UserName)";
                            using (SqlCommand insertCommand = new SqlCommand(insertSql, connection))
                            {
                                insertCommand.Parameters.AddWithValue("@FBToken", token);
                                insertCommand.Parameters.AddWithValue("@UserName", user);
           
                                insertCommand.ExecuteNonQuery();
                            }
                        }
                    }

                    connection.Close();
                }

                return Request.CreateResponse(HttpStatusCode.OK, "token success");



            }

            catch (Exception e)
            {
                // Any exception in the try block, such as a bad Base64 token or a database error,
                // ends here as 400 with fixed text; the details go only to the log.
                LogToFile("Error saving mobile token: " + e.ToString());
                return Request.CreateResponse(HttpStatusCode.BadRequest, "Error Token");
            }
        }
    }
}
