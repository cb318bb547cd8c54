/*
 * Runs the process layer against its Web API hosted on this machine, rather than against the
 * database directly, and checks what comes back. The constructor copies the built site into a
 * temporary folder and points its settings file at the test database's port and name. It then
 * starts the site's host on a free port, waits for it to listen, and makes it the process-wide
 * default proxy. WebServicesProcessLayer wires a fresh process-layer component to a data layer in
 * web-services mode, and each test seeds rows with _p.Exec and reads them back through it. Dispose
 * undoes the proxy, the host and the folder, in that order.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using Xunit;
using belmemex.util;

namespace ProcessLayer.Tests
{
    /// <summary>
    /// The process layer's calls in web-services mode: the data layer's connection token holds the web-services address
    /// (http://localhost:port/), from which webAPIInterfaces builds the ProcessLayer Web API's address
    /// http://processlayer.localhost:port/. The Web API (009) is the built site (install/ProcessLayerAPI) served by the XSP
    /// stand-in on this machine, its settings (bin/files/mcegold.dbc) pointed at the test's database. The name
    /// processlayer.localhost reaches this machine through the HTTP proxy setting (http_proxy, or system.net's defaultProxy
    /// in the program's .config), which the test sets in the process: Mono's WebRequest.DefaultWebProxy.
    /// </summary>
    [Collection("program")]
    public sealed class WebPathTests : IDisposable
    {
        /// <summary>
        /// Resolved once, relative to the program folder; the constructor copies from this site's
        /// bin folder and root.
        /// </summary>
        static readonly string SiteFolder = Path.GetFullPath(Path.Combine(ProgramComponents.ProgramFolder, "..", "ProcessLayerAPI"));
        readonly ProgramComponents _p;
        /// <summary>
        /// A fresh folder for each test instance, so runs never share a site copy; Dispose deletes
        /// it.
        /// </summary>
        readonly string _root = Path.Combine(Path.GetTempPath(), "processlayer-web-" + Guid.NewGuid().ToString("N"));
        readonly Process _host;
        readonly int _port;
        /// <summary>
        /// Field initializers run before the constructor body, so this holds the proxy from before
        /// the constructor replaces it, and Dispose can put it back.
        /// </summary>
        readonly IWebProxy _proxyBefore = WebRequest.DefaultWebProxy;

        public WebPathTests(ProgramComponents p)
        {
            _p = p;
            string bin = Path.Combine(_root, "bin"), files = Path.Combine(bin, "files");
            Directory.CreateDirectory(files);
            // Only the top-level files of bin, the files of Req, two named XML files and the two
            // root files are copied; any other file the site needs must be added here.
            foreach (string file in Directory.GetFiles(Path.Combine(SiteFolder, "bin")))
                File.Copy(file, Path.Combine(bin, Path.GetFileName(file)));
            Directory.CreateDirectory(Path.Combine(bin, "Req"));
            foreach (string file in Directory.GetFiles(Path.Combine(SiteFolder, "bin", "Req")))
                File.Copy(file, Path.Combine(bin, "Req", Path.GetFileName(file)));
            foreach (string name in new[] { "regFile.xml", "comp_List.xml" })
                File.Copy(Path.Combine(SiteFolder, "bin", "files", name), Path.Combine(files, name));
            foreach (string name in new[] { "Global.asax", "Web.config" })
                File.Copy(Path.Combine(SiteFolder, name), Path.Combine(_root, name));
            var settings = new DataSet();
            // The built site's own settings file is the template, so all other settings keep their
            // built values; the assert stops the test if it cannot be decoded.
            Assert.True(General.GetUnicodeEncodedXMLFile(Path.Combine(SiteFolder, "bin", "files", "mcegold.dbc"), ref settings));
            foreach (string table in new[] { "connectString", "tsd_connect_string" })
            {
                // Only the first row of each of the two connection tables is changed, so the site
                // reaches the database the test seeds.
                settings.Tables[table].Rows[0]["port"] = _p.Port.ToString();
                settings.Tables[table].Rows[0]["database"] = ProgramComponents.Database;
            }
            string xml = settings.GetXml();
            // Written into the copy's files folder, leaving the built site's file as it was.
            Assert.True(General.WriteUnicodeEncodedXmlFile(ref xml, Path.Combine(files, "mcegold.dbc")));

            // Binding to port 0 lets the system pick a free loopback port; the listener stops at
            // once so the host can take that port.
            var probe = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            _port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            // "+": the site answers whatever host name the request names, as XSP does.
            _host = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(bin, "AspNetHost.exe") + "\" --root \"" + _root + "\" --port " + _port + " --address +") { UseShellExecute = false });
            // Polls at most 150 times with 200 ms pauses, about 30 seconds; if the host never
            // listens, the loop just ends and the web calls fail.
            for (int i = 0; i < 150 && !Listening(_port); i++) Thread.Sleep(200);
            // Requests naming any host go to the site's port; with the second argument true, local
            // addresses bypass the proxy and reach the same port directly, because the token names
            // it.
            WebRequest.DefaultWebProxy = new WebProxy("http://127.0.0.1:" + _port + "/", true);
        }

        static bool Listening(int port)
        {
            // A completed connect means the host accepts connections; a refused one raises
            // SocketException and counts as not yet listening.
            try { using (var c = new System.Net.Sockets.TcpClient()) { c.Connect(IPAddress.Loopback, port); return true; } }
            catch (System.Net.Sockets.SocketException) { return false; }
        }

        /// <summary>Component "ProcessLayer" over a data layer that the log-in put in web-services mode.</summary>
        dynamic WebServicesProcessLayer()
        {
            // Switched to web-services mode on the clone, so _p.Pdl stays as the other tests use
            // it.
            dynamic pdl = _p.Pdl.Clone();
            // Only scheme, host and port are given; the process layer builds the Web API address
            // from this URL.
            var token = new ConnectionToken { connectMode = ConnectionToken.connectionType.WebService, URL = "http://localhost:" + _port + "/" };
            pdl.inititializePDO(conn_token: token);
            // A new instance of the fixture component's type, so its references can point at the
            // web-mode data layer without touching the shared component.
            object processLayer = Activator.CreateInstance(((object)_p.ProcessLayer).GetType());
            // Held in object locals because the setters take ref parameters, which need variables
            // rather than expressions.
            object pdo = pdl, ui = _p;
            ((dynamic)processLayer).setPDoRef(ref pdo);
            ((dynamic)processLayer).setUIRef(ref ui);
            ((dynamic)processLayer).setLocation = ProgramComponents.ProgramFolder;
            return processLayer;
        }

        [Fact]
        public void AssetsOnSegment_ComeFromTheWebApi()
        {
            // Site WEB1 keeps these rows apart from the other test's WEB2 rows in the shared
            // database.
            Guid line = Guid.NewGuid(), motor = Guid.NewGuid();
            _p.Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES ('WEB1', @p0, 1)", line);
            _p.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code) VALUES (@p0, 1, 'BELMEMEX', 1, 'WEB1', 'Web motor', 3, 1)", motor);
            _p.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, rstat_type_code, asset_org_site) VALUES (@p0, @p1, '2024-01-01', 1, 'WEB1')", motor, line);

            var onSegment = WebServicesProcessLayer().AssetSeg.getAssetsOnSegment("WEB1", line.ToString());
            // Success 1 is required before the asset list is read; the health level written as 3
            // is expected back as the string HealthScale.
            Assert.Equal(1, (int)onSegment.oMessage.Success);
            var asset = ((System.Collections.IEnumerable)onSegment.oAssetList).Cast<dynamic>().Single();
            Assert.Equal(motor, (Guid)asset.asset_UUID);
            Assert.Equal("Web motor", (string)asset.Tag);
            Assert.Equal("3", (string)asset.oHealthAssessment.oHealthLevelType.HealthScale);
        }

        /// <summary>
        /// The calls that answered 500 or never reached their route in web-services mode, on one motor: the previous
        /// days of a series before an event, the test history between bounds as the program's callers give them (a
        /// date in the culture's form, no source filter), the test set-up with the set-up values and probe row the Add
        /// Asset window writes (its points with their units and list captions), and the fault-zone texts of the motor's
        /// warning template.
        /// </summary>
        [Fact]
        public void PreviousSeries_TestHistory_TestSetup_AndFaultZoneTexts_ComeFromTheWebApi()
        {
            Guid line = Guid.NewGuid(), motor = Guid.NewGuid();
            _p.Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES ('WEB2', @p0, 1)", line);
            // lc_aa_tmp_id 78 ties the motor to the template whose fault-zone text is inserted
            // below.
            _p.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code, lc_aa_tmp_id, lc_aa_local_as) VALUES (@p0, 1, 'BELMEMEX', 1, 'WEB2', 'Web motor', 3, 1, 78, '0')", motor);
            _p.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, rstat_type_code, asset_org_site) VALUES (@p0, @p1, '2024-01-01', 1, 'WEB2')", motor, line);
            _p.Exec("INSERT INTO ts_probe (UUID, probe_id, asset_UUID, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, lc_IsPending) VALUES (@p0, 0, @p1, 'WEB2', 16, 1, 2, 1, 0)", Guid.NewGuid(), motor);
            // The set-up values the window gives it: its type's global set-up (FillOutTSNumData).
            foreach (DataRow row in ((DataSet)_p.Pdl.getTestSetupBelmeMexGlobal("1")).Tables["q_belmemex_ts_data_by_belmemex_global"].Rows)
                _p.Exec("INSERT INTO ts_asset_num_data (UUID, ts_id, asset_UUID, asset_org_site, data_value, rstat_type_code, lc_IsPending) VALUES (@p0, @p1, @p2, 'WEB2', @p3, 1, 0)", Guid.NewGuid(), row["ts_id"], motor, row["data_value"]);
            // Readings are on day one (10), twice on day two (11 and 13) and on day four (20),
            // with none on day three.
            foreach (var (at, value) in new[] { ("2024-06-01 08:00:00", 10.0), ("2024-06-02 08:00:00", 11.0), ("2024-06-02 16:00:00", 13.0), ("2024-06-04 09:00:00", 20.0) })
                _p.Exec("INSERT INTO time_series_data (gmt_event, asset_UUID, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, data_value) VALUES (@p0, @p1, 5, 1, 13, @p2)", at, motor, value);
            foreach (string at in new[] { "2024-03-01 10:00:00", "2024-05-01 10:00:00" })
                _p.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, measurement_source, lc_test_status, test_loc_item_id, rstat_type_code) VALUES (@p0, @p1, 13, 1, 'WEB2', 2, 1, 1, 1, 1)", motor, at);
            _p.Exec("INSERT INTO user_faultzone_rec (user_g_aa_id, faultzone_id, severity_rank, recommendation, rstat_type_code) VALUES (78, 2, '10', 'Test the insulation', 1)");
            dynamic web = WebServicesProcessLayer();

            // Three days before an event at the start of day four: day four's reading comes after
            // the event, day three has none, and day two's 11 and 13 are expected as their mean
            // 12, so two rows remain.
            var series = web.TimeSeries_interface.getPreviousSeriesByDays(motor.ToString(), "5", "1", 3, "2024-06-04T00:00:00", "0", "0");
            // data is Base64 text of UTF-8 XML, and each child of the root gives one day's
            // og_interval and Value.
            var days = System.Xml.Linq.XDocument.Parse(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String((string)series.data))).Root.Elements()
                .Select(e => (DateTime.Parse((string)e.Element("og_interval")), (string)e.Element("Value"))).ToList();
            Assert.Equal(new[] { (new DateTime(2024, 6, 1), "10"), (new DateTime(2024, 6, 2), "12") }, days);

            // The bounds are formatted in the current culture and the source filter is empty; of
            // the two events, only the earlier one lies between the bounds.
            var history = web.TestHistory.getTestHistoryTestEvents("WEB2", motor.ToString(), "1", "13", "1", new DateTime(2024, 2, 1).ToString(), new DateTime(2024, 4, 1).ToString(), "");
            Assert.Equal(new[] { new DateTime(2024, 3, 1, 10, 0, 0) }, ((System.Collections.IEnumerable)history.testEventEntries).Cast<dynamic>().Select(t => DateTime.Parse((string)t.testEventDataVal.gmt_event)));

            var setup = web.TestSetup.getAssetTSSSummary("WEB2", motor.ToString());
            Assert.Equal(1, (int)setup.Message.Success);
            Assert.Equal("16", (string)((System.Collections.IEnumerable)setup.TSProbes).Cast<dynamic>().Single().TSTestType.TestTypeID);
            // Keyed by attribute tag, each value joins the set-up value, unit tag and list caption
            // with bars, so an empty part shows as two adjacent bars.
            var points = ((System.Collections.IEnumerable)setup.TS.oTestSetupAttribute).Cast<dynamic>().ToDictionary(a => (string)a.Tag,
                a => (string)a.TSValueContent.value + "|" + (string)a.TSValueContent.TSUnitType.Tag + "|" + (string)a.TSValueContent.TSUnitType.BELMEMEXTag);
            Assert.Equal("0||Phase to Ground", points["Phase Configuration"]);
            Assert.Equal("40|Degrees C|", points["Ambient Temperature"]);

            // The template 78 row for fault zone 2 is expected as the only recommendation.
            var texts = web.FaultZoneMessage.getFaultZoneMessage("WEB2", motor.ToString(), "1");
            Assert.Equal(1, (int)texts.Success);
            Assert.Equal("2|Test the insulation", string.Join(";", ((System.Collections.IEnumerable)texts.Recommendation).Cast<dynamic>().Select(r => (string)r.FaultZoneId + "|" + (string)r.Recommendation)));
        }

        [Fact]
        public void Login_GivesTheTokenOfTheCredentials()
        {
            // The credential string is passed whole; the expected token is the Base64 SHA-256
            // digest of its ASCII bytes.
            var login = WebServicesProcessLayer().Security.Login("wl;secret");
            string expected;
            using (var sha = System.Security.Cryptography.SHA256.Create())
                expected = Convert.ToBase64String(sha.ComputeHash(System.Text.Encoding.ASCII.GetBytes("wl;secret")));
            Assert.Equal(expected, (string)login.Token);
        }

        public void Dispose()
        {
            // Restored first, so later tests do not send requests to a site that is about to stop.
            WebRequest.DefaultWebProxy = _proxyBefore;
            // An InvalidOperationException from the process checks is ignored, so cleanup still
            // reaches the folder.
            try { if (!_host.HasExited) _host.Kill(); _host.WaitForExit(5000); } catch (InvalidOperationException) { }
            // An IOException, such as a file the host still holds, leaves the folder behind
            // instead of failing the test.
            try { Directory.Delete(_root, true); } catch (IOException) { }
        }
    }
}
