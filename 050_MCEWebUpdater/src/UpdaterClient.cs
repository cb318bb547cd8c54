using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Net.Http;
using System.Threading.Tasks;

using Entities;
using WebApiModel;

namespace MCEWebUpdater
{
    /// <summary>
    /// The launcher's client of the MCEGold update web API (the URL comes from Updater.cfg). Every route
    /// answers one of the WebApiModel wrappers as JSON; packages come down in checksummed sections.
    /// Calls that fail (no server, no answer) give NetworkSpeed.SERVER_SPEED_NONE, an empty list or null,
    /// so the launcher goes on to start MCEGold.
    /// </summary>
    public partial class UpdaterClient
    {
        /// <summary>The speed class of the link to the server; each value is the section size, in bytes, downloaded at that speed.</summary>
        public enum NetworkSpeed
        {
            SERVER_SPEED_NONE = 0,
            SERVER_SPEED_SLOW = 65536,
            SERVER_SPEED_MEDIUM = 262144,
            SERVER_SPEED_FAST = 1048576
        }

        /// <summary>Bytes of the speed test ServerCheck downloads.</summary>
        private const int SpeedTestSize = 262144;

        /// <summary>Set when a download, extraction or copy of a package failed.</summary>
        public static bool errDownloading = false;

        /// <summary>The server status UpdateAvailable last read for this enterprise: 0 = under maintenance.</summary>
        public int mcegoldServerStatus = 1;

        /// <summary>The maintenance task type UpdateAvailable last read: 1 = maintenance that still lets the last version run.</summary>
        public int mcegoldServerTaskType = 0;

        private HttpClient _client;

        public void InitNetworking(string url)
        {
            _client = new HttpClient();
            _client.Timeout = TimeSpan.FromSeconds(30);
        }

        private HttpClient Client
        {
            get
            {
                if (_client == null)
                {
                    InitNetworking(null);
                }
                return _client;
            }
        }

        private static Uri RouteUri(string url, string route)
        {
            if (!url.EndsWith("/"))
            {
                url += "/";
            }
            return new Uri(new Uri(url), route);
        }

        private async Task<T> GetModelAsync<T>(string url, string route) where T : class
        {
            using (HttpResponseMessage response = await Client.GetAsync(RouteUri(url, route)).ConfigureAwait(false))
            {
                if (!response.IsSuccessStatusCode)
                {
                    return null;
                }
                return await response.Content.ReadAsAsync<T>().ConfigureAwait(false);
            }
        }

        /// <summary>
        /// Times the download of a test block from the server and gives the speed class; NONE when the
        /// server cannot be reached.
        /// </summary>
        public NetworkSpeed ServerCheck(string url)
        {
            if (string.IsNullOrEmpty(url))
            {
                return NetworkSpeed.SERVER_SPEED_NONE;
            }
            try
            {
                Stopwatch watch = Stopwatch.StartNew();
                byte[] block = Client.GetByteArrayAsync(RouteUri(url, "api/ServerCheck/" + SpeedTestSize)).ConfigureAwait(false).GetAwaiter().GetResult();
                watch.Stop();
                if (block.Length != SpeedTestSize)
                {
                    return NetworkSpeed.SERVER_SPEED_NONE;
                }
                double bytesPerSecond = block.Length / Math.Max(watch.Elapsed.TotalSeconds, 0.001);
                if (bytesPerSecond >= (int)NetworkSpeed.SERVER_SPEED_FAST)
                {
                    return NetworkSpeed.SERVER_SPEED_FAST;
                }
                if (bytesPerSecond >= (int)NetworkSpeed.SERVER_SPEED_MEDIUM)
                {
                    return NetworkSpeed.SERVER_SPEED_MEDIUM;
                }
                return NetworkSpeed.SERVER_SPEED_SLOW;
            }
            catch (Exception)
            {
                return NetworkSpeed.SERVER_SPEED_NONE;
            }
        }

        /// <summary>The releases offered to this enterprise; also reads the server status into mcegoldServerStatus and mcegoldServerTaskType.</summary>
        public async Task<List<EnterpriseInfo>> UpdateAvailable(int entId, string url)
        {
            try
            {
                EnterpriseInfoWebApiModel model = await GetModelAsync<EnterpriseInfoWebApiModel>(url, "api/EnterpriseInfo/" + entId + "/Info").ConfigureAwait(false);
                if (model == null)
                {
                    return new List<EnterpriseInfo>();
                }
                if (model.MCEGoldServerStatus != null)
                {
                    mcegoldServerStatus = model.MCEGoldServerStatus.Status;
                    mcegoldServerTaskType = model.MCEGoldServerStatus.TaskTypeId ?? 0;
                }
                return model.EnterpriseInfo ?? new List<EnterpriseInfo>();
            }
            catch (Exception)
            {
                return new List<EnterpriseInfo>();
            }
        }

        /// <summary>The package of a release for an app mode (with its release), or null.</summary>
        public async Task<PackageInfo> getPackageInfo(int releaseId, int appMode, string url)
        {
            try
            {
                PackageInfoWebApiModel model = await GetModelAsync<PackageInfoWebApiModel>(url, "api/PackageInfo/" + releaseId + "/" + appMode + "/Info").ConfigureAwait(false);
                if (model == null || model.PackageInfo == null || model.PackageInfo.Count == 0)
                {
                    return null;
                }
                return model.PackageInfo[0];
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// One section of the package, from byte start, as long as the speed class allows. A failed request
        /// gives a section without data or checksum, which the caller's checksum test rejects.
        /// </summary>
        public PackageSections RunDownloadSegment(string url, int start, string temp, EnterpriseInfo entInfo, PackageInfo packInfo, NetworkSpeed speed, int appMode)
        {
            try
            {
                string route = "api/PackageSections/" + entInfo.EntID + "/" + packInfo.ReleaseInfoId + "/" + appMode + "/" + start + "/" + (int)speed + "/Info";
                PackageSectionsWebApiModel model = GetModelAsync<PackageSectionsWebApiModel>(url, route).ConfigureAwait(false).GetAwaiter().GetResult();
                if (model != null && model.PackageSections != null && model.PackageSections.Data != null)
                {
                    return model.PackageSections;
                }
            }
            catch (Exception)
            {
            }
            return new PackageSections { StartingIndex = start, LengthRequested = (int)speed, Data = new byte[0], errorValue = "No section received" };
        }

        /// <summary>
        /// Downloads the whole package into temp\FileName section by section, checking each section's
        /// checksum; sets errDownloading when a section fails.
        /// </summary>
        public Task RunDownload(string url, string temp, EnterpriseInfo entInfo, PackageInfo packInfo, NetworkSpeed speed, int appMode)
        {
            return Task.Run(() =>
            {
                errDownloading = false;
                Directory.CreateDirectory(temp);
                string filePath = Path.Combine(temp, packInfo.FileName);
                using (FileStream file = new FileStream(filePath, FileMode.Create, FileAccess.Write))
                {
                    int start = 0;
                    while (true)
                    {
                        PackageSections section = RunDownloadSegment(url, start, temp, entInfo, packInfo, speed, appMode);
                        if (section.CheckSum == null || PackageSections.generateHashSum(section.Data) != section.CheckSum)
                        {
                            errDownloading = true;
                            return;
                        }
                        file.Write(section.Data, 0, section.ActualLength);
                        if (section.FinalSection)
                        {
                            return;
                        }
                        start += section.ActualLength;
                    }
                }
            });
        }

        /// <summary>
        /// Checks the downloaded temp\FileName against the package's size and checksum and unpacks it into
        /// temp; false (and errDownloading) when it does not match or cannot be unpacked.
        /// </summary>
        public bool ExtractZipFile(string temp, PackageInfo packInfo)
        {
            try
            {
                string zipPath = Path.Combine(temp, packInfo.FileName);
                byte[] package = File.ReadAllBytes(zipPath);
                if (package.Length != packInfo.Size || PackageSections.generateHashSum(package) != packInfo.CheckSum)
                {
                    errDownloading = true;
                    return false;
                }
                ZipFile.ExtractToDirectory(zipPath, temp);
                return true;
            }
            catch (Exception)
            {
                errDownloading = true;
                return false;
            }
        }

        /// <summary>
        /// Copies the unpacked package (the first folder under from) over the folder to, keeping its
        /// folder tree and leaving the zip behind.
        /// </summary>
        public bool MCEGoldOverwriteFiles(string from, string to)
        {
            try
            {
                string packageRoot = Path.GetFullPath(Directory.GetDirectories(from)[0]);
                foreach (string file in Directory.GetFiles(packageRoot, "*", SearchOption.AllDirectories))
                {
                    if (file.EndsWith(".zip", StringComparison.OrdinalIgnoreCase))
                    {
                        continue;
                    }
                    string target = Path.Combine(to, file.Substring(packageRoot.Length + 1));
                    Directory.CreateDirectory(Path.GetDirectoryName(target));
                    File.Copy(file, target, true);
                }
                return true;
            }
            catch (Exception)
            {
                errDownloading = true;
                return false;
            }
        }

        /// <summary>The time ("yyyy-MM-dd HH:mm:ss") the enterprise's auto configuration was last changed on the server, or "".</summary>
        public async Task<string> GetAutoConfigurationUpdateTime(int entId, string appMode, string productId, string url)
        {
            try
            {
                using (HttpResponseMessage response = await Client.GetAsync(RouteUri(url, "api/AutoConfig/time/" + entId + "/" + appMode + "/" + productId + "/Info")).ConfigureAwait(false))
                {
                    if (!response.IsSuccessStatusCode)
                    {
                        return "";
                    }
                    return (await response.Content.ReadAsStringAsync().ConfigureAwait(false)).Trim('"');
                }
            }
            catch (Exception)
            {
                return "";
            }
        }

        /// <summary>The enterprise's auto configuration (certificates, dbc and cfg files), or null.</summary>
        public async Task<AutoConfigWebApiModel> GetAutoConfiguration(int entId, string appMode, string productId, string url)
        {
            try
            {
                string currentTime = DateTime.Now.ToUniversalTime().ToString("yyyy-MM-dd HH.mm.ss");
                AutoConfigWebApiModel model = await GetModelAsync<AutoConfigWebApiModel>(url, "api/AutoConfig/enterpriseID/" + entId + "/" + appMode + "/" + productId + "/" + Uri.EscapeDataString(currentTime) + "/Info").ConfigureAwait(false);
                if (model == null || model.autoConfig == null)
                {
                    return null;
                }
                return model;
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
