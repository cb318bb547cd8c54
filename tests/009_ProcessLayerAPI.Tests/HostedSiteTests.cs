using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Text;
using System.Threading;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using SqlServerStandIn;
using Xunit;

namespace ProcessLayerAPI.Tests
{
    /// <summary>
    /// The site served as a web server serves it (Global.asax's start in its own ASP.NET application domain, the
    /// request's headers in HttpContext), by the XSP stand-in stubs/AspNetHost, from a copy of the built site whose
    /// settings point at the test's database (ApiSite) and whose FCM:SendUrl points at the FCM stand-in.
    /// </summary>
    [Collection("site")]
    public sealed class HostedSiteTests : IDisposable
    {
        readonly ApiSite _site;
        readonly string _root;
        readonly Process _host, _fcm;
        readonly int _hostPort, _fcmPort;
        /// <summary>
        /// The two-minute timeout allows for the host starting its ASP.NET application domain on
        /// the first request.
        /// </summary>
        readonly HttpClient _client = new HttpClient { Timeout = TimeSpan.FromMinutes(2) };

        public HostedSiteTests(ApiSite site)
        {
            _site = site;
            _root = Path.Combine(Path.GetTempPath(), "processlayerapi-host-" + Guid.NewGuid().ToString("N"));
            string bin = Path.Combine(_root, "bin");
            Directory.CreateDirectory(bin);
            foreach (string file in Directory.GetFiles(Path.Combine(ApiSite.SiteFolder, "bin")))
                File.Copy(file, Path.Combine(bin, Path.GetFileName(file)));
            CopyFolder(Path.Combine(ApiSite.SiteFolder, "bin", "Req"), Path.Combine(bin, "Req"));
            // The settings files come from ApiSite's root, because there mcegold.dbc already
            // points at the test database.
            CopyFolder(Path.Combine(site.Root, "bin", "files"), Path.Combine(bin, "files"));
            File.Copy(Path.Combine(ApiSite.SiteFolder, "Global.asax"), Path.Combine(_root, "Global.asax"));

            _fcm = StandInProcess.Start("FCM", Path.Combine(StandInProcess.FindRoot(), "out", "Fcm", "Fcm.dll"), "", out _fcmPort);
            File.WriteAllText(Path.Combine(_root, "Web.config"), File.ReadAllText(Path.Combine(ApiSite.SiteFolder, "Web.config"))
                .Replace("http://127.0.0.1:8097/", "http://127.0.0.1:" + _fcmPort + "/"));

            _hostPort = FreePort();
            _host = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(bin, "AspNetHost.exe") + "\" --root \"" + _root + "\" --port " + _hostPort) { UseShellExecute = false });
            // This polls for at most 150 × 200 ms, about 30 seconds. If the host never listens,
            // the loop still ends and the requests that follow fail.
            for (int i = 0; i < 150 && !Listening(_hostPort); i++) Thread.Sleep(200);
            _client.BaseAddress = new Uri("http://127.0.0.1:" + _hostPort + "/");
        }

        /// <summary>
        /// Only the top-level files are copied; subfolders are not.
        /// </summary>
        static void CopyFolder(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string file in Directory.GetFiles(from)) File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
        }

        static int FreePort()
        {
            var probe = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        static bool Listening(int port)
        {
            // A refused connection throws SocketException and counts as not listening. A
            // successful one is closed at once.
            try { using (var c = new System.Net.Sockets.TcpClient()) { c.Connect(IPAddress.Loopback, port); return true; } }
            catch (System.Net.Sockets.SocketException) { return false; }
        }

        /// <summary>
        /// Route segments carry their text as Base64 of its UTF-8 bytes.
        /// </summary>
        static string B64(string text) => Convert.ToBase64String(Encoding.UTF8.GetBytes(text));

        [Fact]
        public void PushNotification_ToAUsersDevices_GoesToFcm_WithAnApiKey_AndIsRefusedWithout()
        {
            // The key and user names differ between tests, because every test class writes to the
            // same ApiSite database.
            _site.Exec("INSERT INTO mobile_api_keys (apikey) VALUES ('key-hosted')");
            _site.Exec("INSERT INTO mobile_fcm_tokens (FirebaseDeviceToken, UserName) VALUES ('device-77', 'hosted1')");
            string route = "api/Mobile/pushNotification/hosted1/" + B64("Motor 7 is in alarm") + "/" + B64("MCEGold alert");

            var refused = new HttpRequestMessage(HttpMethod.Get, route);
            refused.Headers.Add("X-API", "not-a-key");
            // A wrong X-API key comes back as 500, not 401.
            Assert.Equal(HttpStatusCode.InternalServerError, _client.SendAsync(refused).Result.StatusCode);

            var sent = new HttpRequestMessage(HttpMethod.Get, route);
            sent.Headers.Add("X-API", "key-hosted");
            HttpResponseMessage response = _client.SendAsync(sent).Result;
            Assert.Equal(HttpStatusCode.OK, response.StatusCode);

            JArray taken = JArray.Parse(new HttpClient().GetStringAsync("http://127.0.0.1:" + _fcmPort + "/sent").Result);
            JToken push = Assert.Single(taken);
            Assert.Equal("device-77", (string)push["token"]);
            Assert.Equal("MCEGold alert", (string)push["title"]);
            Assert.Equal("Motor 7 is in alarm", (string)push["body"]);
        }

        /// <summary>
        /// A signed-in app registers its device (saveToken with its session token): the device is bound to the session's
        /// user, whatever name the route carries, and that user's pushes reach it.
        /// </summary>
        [Fact]
        public void SaveToken_WithASessionToken_BindsTheDeviceToTheSessionsUser()
        {
            // NewAgent stores the agent's name as the logon plus "-name", which is the name the
            // push below targets.
            MobileSignInTests.NewAgent(_site, "hosted2", "Pass-8");
            _site.Exec("INSERT INTO mobile_api_keys (apikey) VALUES ('key-hosted2')");
            string session = (string)JObject.Parse(_client.PostAsync("api/Mobile/secure-auth", new StringContent(JsonConvert.SerializeObject(
                new { EncryptedCredentials = MobileSignInTests.Seal("hosted2|Pass-8") }), Encoding.UTF8, "application/json")).Result.Content.ReadAsStringAsync().Result)["sessionToken"];

            // The route names "someone-else", yet the push to the session user's name reaches this
            // device. This shows the binding follows the session, not the route.
            var save = new HttpRequestMessage(HttpMethod.Get, "api/Mobile/saveToken/" + B64("device-88") + "/someone-else");
            // TryAddWithoutValidation sends the bare session token, which HttpClient would
            // otherwise reject as an Authorization value without a scheme.
            save.Headers.TryAddWithoutValidation("Authorization", session);
            Assert.Equal(HttpStatusCode.OK, _client.SendAsync(save).Result.StatusCode);

            var push = new HttpRequestMessage(HttpMethod.Get, "api/Mobile/pushNotification/hosted2-name/" + B64("Motor 7 is in alarm") + "/" + B64("MCEGold alert"));
            push.Headers.Add("X-API", "key-hosted2");
            Assert.Equal(HttpStatusCode.OK, _client.SendAsync(push).Result.StatusCode);
            JArray taken = JArray.Parse(new HttpClient().GetStringAsync("http://127.0.0.1:" + _fcmPort + "/sent").Result);
            Assert.Equal("device-88", (string)Assert.Single(taken)["token"]);
        }

        public void Dispose()
        {
            _client.Dispose();
            foreach (Process p in new[] { _host, _fcm })
                try { if (!p.HasExited) p.Kill(); p.WaitForExit(5000); } catch (InvalidOperationException) { }
            // A folder that cannot be deleted yet, for example because a file is still locked, is
            // left in place instead of failing the test.
            try { Directory.Delete(_root, true); } catch (IOException) { }
        }
    }
}
