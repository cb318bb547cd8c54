using System;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using SqlServerStandIn;

namespace MCEWebUpdater.Tests
{
    /// <summary>
    /// Starts the update web API stand-in (out/UpdateServer/UpdateServer.dll) on a free port over a data folder
    /// holding: enterprise 7 offered MCEGold release 12 (app mode 3, downloads enabled) and enterprise 8 whose
    /// server is under maintenance (task type 1) with downloads disabled; the package MCEGold.zip for release 12.
    /// </summary>
    public sealed class UpdateServerFixture : IDisposable
    {
        public readonly string Url;
        public readonly string Data;
        public readonly byte[] Package;
        public readonly byte[] ProgramFile;
        readonly Process _process;

        public UpdateServerFixture()
        {
            string root = StandInProcess.FindRoot();
            string dll = Path.Combine(root, "out", "UpdateServer", "UpdateServer.dll");

            Data = Path.Combine(Path.GetTempPath(), "updateserver-tests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(Data, "packages"));
            File.WriteAllText(Path.Combine(Data, "ReleaseInfo.json"),
                @"[ { ""ReleaseId"": 12, ""Version"": ""5.3.1"", ""AppName"": ""MCEGold"", ""BelmeMexProductID"": ""MCEGOLD"", ""AppModeId"": 3 } ]");
            File.WriteAllText(Path.Combine(Data, "EnterpriseInfo.json"),
                @"[ { ""EntID"": 7, ""EnterpriseName"": ""Plant"", ""ReleaseInfoId"": 12, ""EnableDownload"": 1 },
                    { ""EntID"": 8, ""EnterpriseName"": ""Mill"", ""ReleaseInfoId"": 12, ""EnableDownload"": 0 } ]");
            File.WriteAllText(Path.Combine(Data, "MCEGoldServerStatus.json"),
                @"[ { ""EntID"": 7, ""Status"": 1 }, { ""EntID"": 8, ""Status"": 0, ""TaskTypeId"": 1 } ]");
            File.WriteAllText(Path.Combine(Data, "PackageInfo.json"),
                @"[ { ""AppModeId"": 3, ""ReleaseInfoId"": 12, ""Location"": ""packages"", ""FileName"": ""MCEGold.zip"", ""BelmeMexProductID"": ""MCEGOLD"" } ]");

            // A package of several download sections: random bytes do not compress.
            ProgramFile = new byte[150000];
            new Random(44).NextBytes(ProgramFile);
            string zip = Path.Combine(Data, "packages", "MCEGold.zip");
            using (ZipArchive archive = ZipFile.Open(zip, ZipArchiveMode.Create))
            using (Stream entry = archive.CreateEntry("MCEGold/Req/MCEGold.exe").Open())
                entry.Write(ProgramFile, 0, ProgramFile.Length);
            Package = File.ReadAllBytes(zip);

            _process = StandInProcess.Start("update server", dll, "--data \"" + Data + "\"", out int port);
            Url = "http://127.0.0.1:" + port + "/";
        }

        public void Dispose() => StandInProcess.Stop(_process, Data);
    }
}
