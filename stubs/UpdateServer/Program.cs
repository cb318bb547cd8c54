// Stand-in for the MCEGold update web API (the server the launcher 044 reaches through MCEWebUpdater.UpdaterClient).
// A small HTTP server on this machine that answers the client's routes from files in its data folder, one JSON
// array per server table, named after the entity it holds (rows as in 007_Entities):
//   ReleaseInfo.json          ReleaseId, Version, DbVersion, AppName, BelmeMexProductID, AppModeId
//   EnterpriseInfo.json       EntID, EnterpriseName, ReleaseInfoId, EnableDownload
//   MCEGoldServerStatus.json  EntID, EnterpriseName, Status (0 = maintenance), TaskTypeId
//   PackageInfo.json          AppModeId, ReleaseInfoId, Location (folder under the data folder), FileName, BelmeMexProductID;
//                             Size and CheckSum are those of the package file
//   AutoConfig.json           EntId, EACSetup, GMTLastUpdate ("yyyy-MM-dd HH:mm:ss"), ConfigurationsFile (XML with tables CER, PFX, DBC, CFG)
// A missing file is an empty table. Files are read on every request.
// Routes (GET):
//   api/ServerCheck/{size}                                             size bytes, for the client's speed test
//   api/EnterpriseInfo/{entId}/Info                                    EnterpriseInfoWebApiModel
//   api/PackageInfo/{releaseId}/{appModeId}/Info                       PackageInfoWebApiModel
//   api/PackageSections/{entId}/{releaseId}/{appModeId}/{start}/{length}/Info   PackageSectionsWebApiModel
//   api/AutoConfig/time/{entId}/{appModeId}/{productId}/Info           the GMTLastUpdate string
//   api/AutoConfig/enterpriseID/{entId}/{appModeId}/{productId}/{time}/Info     AutoConfigWebApiModel
// Command line: --port N (default 8095), --address A (default 127.0.0.1), --data DIR (default data beside the program).
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.Json.Nodes;

namespace UpdateServerStandIn
{
    /// <summary>
    /// Serves the update routes over HttpListener, reading its answers from the JSON tables in the
    /// data folder. Main sets the data folder before the listener starts; after that the folder is
    /// only read. Each request is handed to a thread-pool task that runs Answer. Answer splits the
    /// URL path into unescaped segments, and Route picks a handler from the second segment and the
    /// segment count. Each handler rereads the tables it needs and returns JSON nodes, or raw bytes
    /// for the speed test. A null result becomes a 404, and any exception, such as a segment that
    /// is not a number, becomes a 500.
    /// </summary>
    public static class Program
    {
        static string _data;

        public static int Main(string[] args)
        {
            string address = "127.0.0.1";
            int port = 8095;
            _data = Path.Combine(AppContext.BaseDirectory, "data");
            for (int i = 0; i < args.Length - 1; i++)
            {
                if (args[i] == "--port") port = int.Parse(args[++i]);
                else if (args[i] == "--address") address = args[++i];
                else if (args[i] == "--data") _data = Path.GetFullPath(args[++i]);
            }
            Directory.CreateDirectory(_data);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://" + address + ":" + port + "/");
            listener.Start();
            Console.WriteLine("Update server stand-in listening on http://" + address + ":" + port + "/, data " + _data);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                System.Threading.Tasks.Task.Run(() => Answer(context));
            }
        }

        static void Answer(HttpListenerContext context)
        {
            try
            {
                string[] p = context.Request.Url.AbsolutePath.Trim('/').Split('/').Select(Uri.UnescapeDataString).ToArray();
                object answer = Route(p);
                if (answer == null)
                {
                    context.Response.StatusCode = 404;
                }
                else if (answer is byte[] bytes)
                {
                    context.Response.ContentType = "application/octet-stream";
                    context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                }
                else
                {
                    byte[] json = Encoding.UTF8.GetBytes(((JsonNode)answer).ToJsonString());
                    context.Response.ContentType = "application/json; charset=utf-8";
                    context.Response.OutputStream.Write(json, 0, json.Length);
                }
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                context.Response.StatusCode = 500;
            }
            context.Response.Close();
        }

        static object Route(string[] p)
        {
            if (p.Length < 2 || !p[0].Equals("api", StringComparison.OrdinalIgnoreCase)) return null;
            string route = p[1].ToLowerInvariant();
            if (route == "servercheck" && p.Length == 3)
                return new byte[Math.Min(int.Parse(p[2]), 16 * 1024 * 1024)];
            if (route == "enterpriseinfo" && p.Length == 4)
                return EnterpriseInfo(int.Parse(p[2]));
            if (route == "packageinfo" && p.Length == 5)
                return PackageInfo(int.Parse(p[2]), int.Parse(p[3]));
            if (route == "packagesections" && p.Length == 8)
                return PackageSections(int.Parse(p[2]), int.Parse(p[3]), int.Parse(p[4]), int.Parse(p[5]), int.Parse(p[6]));
            if (route == "autoconfig" && p.Length == 7 && p[2].Equals("time", StringComparison.OrdinalIgnoreCase))
            {
                JsonNode row = AutoConfigRow(int.Parse(p[3]));
                return row == null ? null : JsonValue.Create((string)row["GMTLastUpdate"]);
            }
            if (route == "autoconfig" && p.Length == 8 && p[2].Equals("enterpriseID", StringComparison.OrdinalIgnoreCase))
                return AutoConfig(int.Parse(p[3]));
            return null;
        }

        static JsonArray Table(string name)
        {
            string file = Path.Combine(_data, name + ".json");
            return File.Exists(file) ? (JsonArray)JsonNode.Parse(File.ReadAllText(file)) : new JsonArray();
        }

        static int Int(JsonNode node) => node == null ? 0 : node.GetValue<int>();

        static JsonObject Message(bool success, string text) =>
            new JsonObject { ["Success"] = success ? 1 : 0, ["MessageCode"] = success ? 0 : 1, ["MessageText"] = text };

        static JsonNode Release(int releaseId) =>
            Table("ReleaseInfo").FirstOrDefault(r => Int(r["ReleaseId"]) == releaseId)?.DeepClone();

        static JsonObject EnterpriseInfo(int entId)
        {
            var list = new JsonArray();
            foreach (JsonNode row in Table("EnterpriseInfo").Where(r => Int(r["EntID"]) == entId))
            {
                JsonNode copy = row.DeepClone();
                copy["ReleaseInfo"] = Release(Int(row["ReleaseInfoId"]));
                list.Add(copy);
            }
            JsonNode status = Table("MCEGoldServerStatus").FirstOrDefault(r => Int(r["EntID"]) == entId)?.DeepClone();
            return new JsonObject { ["EnterpriseInfo"] = list, ["MCEGoldServerStatus"] = status, ["APIMessage"] = Message(list.Count > 0, list.Count + " releases") };
        }

        static JsonNode PackageRow(int releaseId, int appModeId) =>
            Table("PackageInfo").FirstOrDefault(r => Int(r["ReleaseInfoId"]) == releaseId && Int(r["AppModeId"]) == appModeId);

        static string PackagePath(JsonNode row) =>
            Path.Combine(_data, (string)row["Location"] ?? "", (string)row["FileName"]);

        static string HashSum(byte[] data) => Convert.ToBase64String(SHA1.HashData(data));

        static JsonObject PackageInfo(int releaseId, int appModeId)
        {
            var list = new JsonArray();
            JsonNode row = PackageRow(releaseId, appModeId);
            if (row != null && File.Exists(PackagePath(row)))
            {
                byte[] package = File.ReadAllBytes(PackagePath(row));
                JsonNode copy = row.DeepClone();
                copy["Size"] = package.Length;
                copy["CheckSum"] = HashSum(package);
                copy["ReleaseInfo"] = Release(releaseId);
                list.Add(copy);
            }
            return new JsonObject { ["PackageInfo"] = list, ["APIMessage"] = Message(list.Count > 0, list.Count > 0 ? "OK" : "No package") };
        }

        static JsonObject PackageSections(int entId, int releaseId, int appModeId, int start, int length)
        {
            JsonNode row = PackageRow(releaseId, appModeId);
            JsonNode enterprise = Table("EnterpriseInfo").FirstOrDefault(r => Int(r["EntID"]) == entId && Int(r["ReleaseInfoId"]) == releaseId);
            if (row == null || enterprise == null || Int(enterprise["EnableDownload"]) != 1 || !File.Exists(PackagePath(row)))
                return new JsonObject { ["PackageSections"] = null, ["APIMessage"] = Message(false, "No download for this enterprise") };
            byte[] package = File.ReadAllBytes(PackagePath(row));
            int from = Math.Min(Math.Max(start, 0), package.Length);
            int count = Math.Min(Math.Max(length, 0), package.Length - from);
            byte[] data = new byte[count];
            Array.Copy(package, from, data, 0, count);
            var section = new JsonObject
            {
                ["AppModeId"] = appModeId,
                ["ReleaseInfoId"] = releaseId,
                ["StartingIndex"] = from,
                ["LengthRequested"] = length,
                ["ActualLength"] = count,
                ["Data"] = Convert.ToBase64String(data),
                ["CheckSum"] = HashSum(data),
                ["ValidData"] = true,
                ["FinalSection"] = from + count >= package.Length,
                ["EnableDownload"] = true,
            };
            return new JsonObject { ["PackageSections"] = section, ["APIMessage"] = Message(true, "OK") };
        }

        static JsonNode AutoConfigRow(int entId) =>
            Table("AutoConfig").FirstOrDefault(r => Int(r["EntId"]) == entId);

        static JsonObject AutoConfig(int entId)
        {
            JsonNode row = AutoConfigRow(entId);
            if (row == null)
                return new JsonObject { ["autoConfig"] = null, ["APIMessage"] = Message(false, "No auto configuration") };
            byte[] configurations = File.ReadAllBytes(Path.Combine(_data, (string)row["ConfigurationsFile"]));
            var autoConfig = new JsonObject
            {
                ["EntId"] = entId,
                ["EACSetup"] = row["EACSetup"]?.GetValue<bool>() ?? false,
                ["Configurations"] = Convert.ToBase64String(configurations),
                ["GMTLastUpdate"] = (string)row["GMTLastUpdate"],
            };
            return new JsonObject { ["autoConfig"] = autoConfig, ["APIMessage"] = Message(true, "OK") };
        }
    }
}
