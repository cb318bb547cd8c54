/*
 * Exercises UpdaterClient against one UpdateServerFixture shared by every test in the class. The
 * server offers enterprise 7 release 12 for app mode 3, and enterprise 8 is under maintenance with
 * downloads disabled. The tests walk the launcher's sequence: server check, update availability,
 * package info, sectioned download with per-section checksums, and download, extract and
 * overwrite. An unreachable server is stood in for by a loopback port that was just bound and then
 * released. errDownloading is static, so its value is shared by all client instances.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using Entities;
using Xunit;

namespace MCEWebUpdater.Tests
{
    /// <summary>The update client as the launcher (044 Program.cs and Progress.cs) calls it, against the update server stand-in.</summary>
    public class UpdaterClientTests : IClassFixture<UpdateServerFixture>
    {
        readonly UpdateServerFixture _server;

        public UpdaterClientTests(UpdateServerFixture server)
        {
            _server = server;
        }

        /// <summary>
        /// Binding to port 0 lets the OS choose a free port; once the listener stops, nothing in
        /// this test listens on that port.
        /// </summary>
        static string ClosedPortUrl()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return "http://127.0.0.1:" + port + "/";
        }

        [Fact]
        public void ServerCheckGivesASectionSizeOnlyWhenTheServerAnswers()
        {
            var client = new UpdaterClient();
            // InitNetworking is called with the server URL before the first ServerCheck.
            client.InitNetworking(_server.Url);

            Assert.NotEqual(UpdaterClient.NetworkSpeed.SERVER_SPEED_NONE, client.ServerCheck(_server.Url));
            // No server (the launcher then starts MCEGold at once), and no Updater.cfg (no URL).
            Assert.Equal(UpdaterClient.NetworkSpeed.SERVER_SPEED_NONE, client.ServerCheck(ClosedPortUrl()));
            // A null URL, as with no Updater.cfg, gives SERVER_SPEED_NONE rather than an error.
            Assert.Equal(UpdaterClient.NetworkSpeed.SERVER_SPEED_NONE, client.ServerCheck(null));
        }

        [Fact]
        public void UpdateAvailableListsTheEnterprisesReleasesAndReadsTheServerStatus()
        {
            var client = new UpdaterClient();
            List<EnterpriseInfo> offered = client.UpdateAvailable(7, _server.Url).Result;
            EnterpriseInfo release = Assert.Single(offered);
            Assert.Equal(("MCEGOLD", 1, 3, "5.3.1"), (release.ReleaseInfo.BelmeMexProductID, release.EnableDownload, release.ReleaseInfo.AppModeId, release.ReleaseInfo.Version));
            // Enterprise 7's status in the fixture is 1, so a nonzero value shows the status was
            // read from the server.
            Assert.NotEqual(0, client.mcegoldServerStatus);

            // Enterprise 8's server is under maintenance that still lets the last version run.
            var maintenance = new UpdaterClient();
            maintenance.UpdateAvailable(8, _server.Url).Wait();
            // Enterprise 8 is stored with status 0 and task type 1.
            Assert.Equal((0, 1), (maintenance.mcegoldServerStatus, maintenance.mcegoldServerTaskType));

            // An enterprise the server does not know, and no server: nothing offered, status left as running.
            Assert.Empty(new UpdaterClient().UpdateAvailable(99, _server.Url).Result);
            var offline = new UpdaterClient();
            Assert.Empty(offline.UpdateAvailable(7, ClosedPortUrl()).Result);
            // With no server, the status stays at 1, which is therefore a new client's starting
            // value.
            Assert.Equal(1, offline.mcegoldServerStatus);
        }

        [Fact]
        public void GetPackageInfoGivesThePackageOfAReleaseForAnAppMode()
        {
            var client = new UpdaterClient();
            PackageInfo package = client.getPackageInfo(12, 3, _server.Url).Result;

            // Size is the length of the zip file, and CheckSum is generateHashSum over the whole
            // file.
            Assert.Equal(("MCEGold.zip", _server.Package.Length, "5.3.1"), (package.FileName, package.Size, package.ReleaseInfo.Version));
            Assert.Equal(PackageSections.generateHashSum(_server.Package), package.CheckSum);
            // Release 12 has no package for app mode 4, so the result is null.
            Assert.Null(client.getPackageInfo(12, 4, _server.Url).Result);
        }

        [Fact]
        public void RunDownloadSegmentGivesChecksummedSectionsOfThePackage()
        {
            var client = new UpdaterClient();
            var enterprise = new EnterpriseInfo { EntID = 7, ReleaseInfoId = 12 };
            PackageInfo package = client.getPackageInfo(12, 3, _server.Url).Result;
            // The speed value doubles as the section size in bytes, since start advances by
            // (int)speed.
            var speed = UpdaterClient.NetworkSpeed.SERVER_SPEED_SLOW;

            // As Progress.DownloadSegments: from 0 by the section size until the final section.
            var received = new List<byte>();
            // The sections cap of 10 ends the loop if FinalSection is never set; a package of a
            // little over 150000 bytes is expected to arrive in three sections.
            int start = 0, sections = 0;
            PackageSections section;
            do
            {
                section = client.RunDownloadSegment(_server.Url, start, "", enterprise, package, speed, 3);
                Assert.Equal(section.CheckSum, PackageSections.generateHashSum(section.Data));
                // Only ActualLength bytes of Data are kept, so any bytes past the valid length of
                // a section are dropped.
                received.AddRange(section.Data.Take(section.ActualLength));
                start += (int)speed;
                sections++;
            } while (!section.FinalSection && sections < 10);

            Assert.Equal(_server.Package, received.ToArray());
            Assert.Equal(3, sections);

            // Downloads disabled for enterprise 8: a section the checksum test rejects.
            PackageSections refused = client.RunDownloadSegment(_server.Url, 0, "", new EnterpriseInfo { EntID = 8, ReleaseInfoId = 12 }, package, speed, 3);
            Assert.NotEqual(refused.CheckSum, PackageSections.generateHashSum(refused.Data));
        }

        [Fact]
        public void DownloadedPackageIsCheckedUnpackedAndCopiedOverTheFolder()
        {
            // As the launcher's updater update (Program.CheckWebUpdater): temp folder, download, extract, overwrite.
            string dir = Path.Combine(Path.GetTempPath(), "MCEWebUpdater.Tests." + Guid.NewGuid().ToString("N"));
            string temp = Path.Combine(dir, "Temp");
            string target = Path.Combine(dir, "UI");
            var client = new UpdaterClient();
            var enterprise = new EnterpriseInfo { EntID = 7, ReleaseInfoId = 12 };
            PackageInfo package = client.getPackageInfo(12, 3, _server.Url).Result;

            // The following download, and the later truncated-file write, both rely on this temp
            // folder existing after RemoveTempDir.
            client.RemoveTempDir(temp);
            client.RunDownload(_server.Url, temp, enterprise, package, UpdaterClient.NetworkSpeed.SERVER_SPEED_SLOW, 3).Wait();
            // errDownloading is static, so it reflects the most recent download by any client.
            Assert.False(UpdaterClient.errDownloading);
            Assert.True(client.ExtractZipFile(temp, package));
            // The zip entry is MCEGold/Req/MCEGold.exe but the file is expected at
            // UI/Req/MCEGold.exe, so the top MCEGold folder level is dropped, and the zip itself
            // is not copied.
            Assert.True(client.MCEGoldOverwriteFiles(temp, target));

            Assert.Equal(_server.ProgramFile, File.ReadAllBytes(Path.Combine(target, "Req", "MCEGold.exe")));
            Assert.False(File.Exists(Path.Combine(target, "MCEGold.zip")));

            // A package that does not match its checksum is not unpacked.
            client.RemoveTempDir(temp);
            // Only the first 1000 bytes are written, so the file's hash cannot match
            // package.CheckSum.
            File.WriteAllBytes(Path.Combine(temp, package.FileName), _server.Package.Take(1000).ToArray());
            Assert.False(client.ExtractZipFile(temp, package));
            // A failed checksum sets the static errDownloading flag.
            Assert.True(UpdaterClient.errDownloading);
            Directory.Delete(dir, true);
        }
    }
}
