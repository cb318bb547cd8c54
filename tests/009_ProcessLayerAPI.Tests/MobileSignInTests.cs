/*
 * Checks the mobile sign-in and token refresh through ApiSite's in-memory client. Each test
 * inserts an agent whose password is stored the way the data layer stores it, then posts
 * credentials sealed the way the app seals them. The sign-in test shows that a password differing
 * only in letter case is refused, and that a valid sign-in returns the agent ID, a session token
 * that passes MobileSessionTokenGenerator's check and a refresh token. The refresh test shows that
 * each refresh issues a new refresh token and that a used or expired one returns 401. NewAgent and
 * Seal are also used by HostedSiteTests.
 */
using System;
using System.Net;
using System.Net.Http;
using System.Security.Cryptography;
using System.Text;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using ProcessLayerAPI.Controllers;
using Xunit;
using belmemex.util;

namespace ProcessLayerAPI.Tests
{
    /// <summary>The mobile app's sign-in (POST api/Mobile/secure-auth) against the agents of the database.</summary>
    [Collection("site")]
    public class MobileSignInTests
    {
        readonly ApiSite _site;
        public MobileSignInTests(ApiSite site) { _site = site; }

        /// <summary>An active agent with its password as the data layer stores it (Base64 of the encoded text).</summary>
        internal static Guid NewAgent(ApiSite site, string logon, string password)
        {
            Guid agent = Guid.NewGuid();
            byte[] encoded = null;
            // The encoder fills encoded from the password. The assert stops the test if encoding
            // reports failure.
            Assert.True(General.WriteEncodedXMLFile(ref password, ref encoded));
            site.Exec("INSERT INTO agent (agent_uuid, name, rstat_type_code) VALUES (@p0, @p1, 1)", agent, logon + "-name");
            // The password column receives the ASCII bytes of the Base64 text of the encoded
            // password.
            site.Exec("INSERT INTO belmemex_agent (agent_uuid, logon, rstat_type_code, password) VALUES (@p0, @p1, 1, @p2)",
                agent, logon, Encoding.ASCII.GetBytes(Convert.ToBase64String(encoded)));
            return agent;
        }

        /// <summary>"user|pass" sealed as the app seals it: IV and AES-256-CBC ciphertext under the SHA-256 of the shared key (none set here).</summary>
        internal static string Seal(string credentials)
        {
            using (Aes aes = Aes.Create())
            using (SHA256 sha = SHA256.Create())
            {
                // The key is the SHA-256 of zero input bytes. That gives 32 bytes, which makes
                // this AES-256 with the default CBC mode and PKCS7 padding.
                aes.Key = sha.ComputeHash(new byte[0]);
                // A new random IV on every call means the same credentials seal to different text
                // each time.
                aes.GenerateIV();
                byte[] plain = Encoding.UTF8.GetBytes(credentials);
                byte[] cipher = aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length);
                // The layout is a 16-byte IV followed by the ciphertext. "mobile1|Secret-42" is 17
                // bytes, which pads to 32, so 48 bytes in all and 64 Base64 characters.
                byte[] sealedData = new byte[16 + cipher.Length];
                aes.IV.CopyTo(sealedData, 0);
                cipher.CopyTo(sealedData, 16);
                return Convert.ToBase64String(sealedData);
            }
        }

        HttpResponseMessage SignIn(string logon, string password) =>
            _site.Client.PostAsync("api/Mobile/secure-auth", new StringContent(
                JsonConvert.SerializeObject(new { EncryptedCredentials = Seal(logon + "|" + password) }), Encoding.UTF8, "application/json")).Result;

        [Fact]
        public void SignIn_WithTheRightPassword_GivesAValidSessionToken_AndAWrongOneIsRefused()
        {
            Guid agent = NewAgent(_site, "mobile1", "Secret-42");

            // This differs from the stored password only in its first letter's case.
            HttpResponseMessage refused = SignIn("mobile1", "secret-42");
            Assert.Equal(HttpStatusCode.BadRequest, refused.StatusCode);
            // The refusal body is a JSON string, so it is deserialized before comparing.
            Assert.Equal("Login fail", JsonConvert.DeserializeObject<string>(refused.Content.ReadAsStringAsync().Result));

            HttpResponseMessage accepted = SignIn("mobile1", "Secret-42");
            Assert.Equal(HttpStatusCode.OK, accepted.StatusCode);
            JObject body = JObject.Parse(accepted.Content.ReadAsStringAsync().Result);
            // The comparison ignores case, so hex digits in either case match.
            Assert.Equal(agent.ToString(), (string)body["agentId"], StringComparer.OrdinalIgnoreCase);
            Assert.True(MobileSessionTokenGenerator.IsTokenValid((string)body["sessionToken"]));
            // Appending a single character is enough to make the token fail validation.
            Assert.False(MobileSessionTokenGenerator.IsTokenValid((string)body["sessionToken"] + "x"));
            Assert.False(string.IsNullOrEmpty((string)body["refreshToken"]));
        }
    

        HttpResponseMessage Refresh(string refreshToken) =>
            _site.Client.PostAsync("api/Mobile/session-refresh", new StringContent(
                JsonConvert.SerializeObject(new { RefreshToken = refreshToken }), Encoding.UTF8, "application/json")).Result;

        [Fact]
        public void SessionRefresh_RotatesTheRefreshToken_AndAnExpiredOrUsedOneEndsTheSession()
        {
            NewAgent(_site, "mobile2", "Pass-2");
            string first = (string)JObject.Parse(SignIn("mobile2", "Pass-2").Content.ReadAsStringAsync().Result)["refreshToken"];

            HttpResponseMessage renewed = Refresh(first);
            Assert.Equal(HttpStatusCode.OK, renewed.StatusCode);
            JObject body = JObject.Parse(renewed.Content.ReadAsStringAsync().Result);
            string second = (string)body["refreshToken"];
            Assert.NotEqual(first, second);
            Assert.True(MobileSessionTokenGenerator.IsTokenValid((string)body["sessionToken"]));

            // The first refresh token was used once already, so using it again is refused.
            Assert.Equal(HttpStatusCode.Unauthorized, Refresh(first).StatusCode);

            // The second token's expiration is set in the past, so refreshing with it is refused
            // as expired.
            _site.Exec("UPDATE mobile_session_tokens SET expiration_timestamp = @p1 WHERE token = @p0", second, new DateTime(2020, 1, 1));
            Assert.Equal(HttpStatusCode.Unauthorized, Refresh(second).StatusCode);
        }
}
}
