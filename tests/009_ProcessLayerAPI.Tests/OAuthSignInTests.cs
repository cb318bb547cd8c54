using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using SqlServerStandIn;
using Xunit;

namespace ProcessLayerAPI.Tests
{
    /// <summary>
    /// The mobile app's OAuth sign-in (POST api/Mobile/oauth-token-exchange) on a server whose db_info sets OAuth sign-in
    /// (login_method 2, oauth_settings naming the OIDC stand-in's discovery document): the access token the identity
    /// provider signed is validated against its keys and matched to the agent with its email; a token signed with another
    /// key is refused. The stand-in's certificate is trusted as the machine's users trust it (cert-sync).
    /// </summary>
    [Collection("site")]
    public sealed class OAuthSignInTests : IDisposable
    {
        const string ClientId = "mcegold-mobile";
        readonly ApiSite _site;
        readonly Process _oidc;
        readonly int _port;
        public OAuthSignInTests(ApiSite site)
        {
            _site = site;
            string pem = Path.Combine(StandInProcess.FindRoot(), "out", "Oidc", "oidc.pem");
            _oidc = StandInProcess.Start("OIDC", Path.Combine(StandInProcess.FindRoot(), "out", "Oidc", "Oidc.dll"), "--cert \"" + pem + "\"", out _port);
            // Mono trusts the stand-in's certificate (made once, at its first start) as the machine's users do.
            using (Process sync = Process.Start(new ProcessStartInfo("cert-sync", "--quiet --user \"" + pem + "\"") { UseShellExecute = false }))
                sync.WaitForExit();
        }

        string Discovery => "https://127.0.0.1:" + _port + "/.well-known/openid-configuration";

        /// <summary>The server's sign-in settings as the account manager keeps them in db_info.</summary>
        void OAuthServer()
        {
            string settings = "<NewDataSet><login_method><authentication_mode>2</authentication_mode></login_method>" +
                "<oauth_settings><mcegold_client_id>" + ClientId + "</mcegold_client_id><mcegold_tenant_id>tenant-1</mcegold_tenant_id>" +
                "<mcegold_endpoint>" + Discovery + "</mcegold_endpoint><mcegold_redirect_url>msauth://mcegold</mcegold_redirect_url>" +
                "<mcegold_scopes>User.Read</mcegold_scopes><mcegold_oauth_version>2</mcegold_oauth_version></oauth_settings></NewDataSet>";
            // The row is deleted before it is inserted, so running again on the shared database
            // does not find one already there.
            _site.Exec("DELETE FROM db_info WHERE version_id = 999999");
            // The settings XML is stored as ASCII bytes in data_value.
            _site.Exec("INSERT INTO db_info (version_id, db_version, data_value) VALUES (999999, '1040.0.0', @p0)", Encoding.ASCII.GetBytes(settings));
        }

        string SignInAtTheProvider(string email, string login = "")
        {
            // login stays empty unless a test passes one. The second test passes a login name in
            // addition to the email.
            var form = new FormUrlEncodedContent(new Dictionary<string, string> { ["client_id"] = ClientId, ["username"] = email, ["login"] = login });
            using (var client = new HttpClient())
                return (string)JObject.Parse(client.PostAsync("https://127.0.0.1:" + _port + "/token", form).Result.Content.ReadAsStringAsync().Result)["access_token"];
        }

        HttpResponseMessage Exchange(string accessToken) =>
            _site.Client.PostAsync("api/Mobile/oauth-token-exchange", new StringContent(
                JsonConvert.SerializeObject(new { AccessToken = accessToken }), Encoding.UTF8, "application/json")).Result;

        /// <summary>
        /// Converts Base64 to base64url by dropping the padding and mapping '+' to '-' and '/' to
        /// '_'. For example, bytes FB FF give "+/8=", which becomes "-_8".
        /// </summary>
        static string B64Url(byte[] data) => Convert.ToBase64String(data).TrimEnd('=').Replace('+', '-').Replace('/', '_');

        [Fact]
        public void ProvidersToken_SignsInTheAgentWithItsEmail_AndAForgedOneIsRefused()
        {
            OAuthServer();
            Guid agent = Guid.NewGuid();
            _site.Exec("INSERT INTO agent (agent_uuid, name, rstat_type_code) VALUES (@p0, 'Olive Auth', 1)", agent);
            _site.Exec("INSERT INTO belmemex_agent (agent_uuid, logon, rstat_type_code, email) VALUES (@p0, 'oauth1', 1, 'olive@example.com')", agent);

            JObject config = JObject.Parse(_site.Client.GetAsync("api/Mobile/auth-config").Result.Content.ReadAsStringAsync().Result);
            Assert.Equal(2, (int)config["authenticationMode"]);
            Assert.Equal(Discovery, (string)config["oauth"]["endpoint"]);

            string token = SignInAtTheProvider("olive@example.com");
            HttpResponseMessage accepted = Exchange(token);
            Assert.Equal(HttpStatusCode.OK, accepted.StatusCode);
            JObject body = JObject.Parse(accepted.Content.ReadAsStringAsync().Result);
            Assert.Equal(agent.ToString(), (string)body["agentId"], StringComparer.OrdinalIgnoreCase);
            Assert.Equal("Olive Auth", (string)body["userName"]);

            // The same claims signed with a key the provider does not publish.
            string[] parts = token.Split('.');
            string forged;
            using (RSA other = RSA.Create())
            {
                other.KeySize = 2048;
                // The new signature is RS256 (SHA-256 with PKCS#1 v1.5 padding) over the same
                // "header.claims" text, so the only change is the signing key.
                forged = parts[0] + "." + parts[1] + "." + B64Url(other.SignData(Encoding.ASCII.GetBytes(parts[0] + "." + parts[1]), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1));
            }
            // Validation against the provider's published keys fails, and the exchange returns
            // 401.
            Assert.Equal(HttpStatusCode.Unauthorized, Exchange(forged).StatusCode);
        }

        [Fact]
        public void ProvidersToken_WithALoginNameBesideTheEmail_SignsInTheAgentWithItsEmail()
        {
            OAuthServer();
            Guid agent = Guid.NewGuid();
            _site.Exec("INSERT INTO agent (agent_uuid, name, rstat_type_code) VALUES (@p0, 'Pat Login', 1)", agent);
            _site.Exec("INSERT INTO belmemex_agent (agent_uuid, logon, rstat_type_code, email) VALUES (@p0, 'oauth2', 1, 'pat@example.com')", agent);

            // Even with a login name in the token, the agent is still matched by its email.
            HttpResponseMessage accepted = Exchange(SignInAtTheProvider("pat@example.com", "pat.login"));
            Assert.Equal(HttpStatusCode.OK, accepted.StatusCode);
            Assert.Equal(agent.ToString(), (string)JObject.Parse(accepted.Content.ReadAsStringAsync().Result)["agentId"], StringComparer.OrdinalIgnoreCase);
        }

        public void Dispose()
        {
            // Removing the row keeps OAuth sign-in out of the other tests that share this
            // database.
            _site.Exec("DELETE FROM db_info WHERE version_id = 999999");
            StandInProcess.Stop(_oidc, Path.Combine(Path.GetTempPath(), "oidc-none"));
        }
    }
}
