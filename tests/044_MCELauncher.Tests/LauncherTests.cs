/*
 * Runs a scratch copy of the UI install folder's MCELauncher.exe under mono, with its config
 * edited so that AppFileName names a script that records its arguments. It then checks which mode
 * argument the program was started with. Another test calls UpdaterConfigFile.getWebApiUrl by
 * reflection against an encoded Updater.cfg and reads back what it wrote. A third opens the
 * licence form and checks the text it shows.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using Xunit;

namespace MCELauncher.Tests
{
    /// <summary>
    /// Each launcher run gets its own GUID-named temp folder, which StartedWith deletes before
    /// returning.
    /// </summary>
    public class LauncherTests
    {
        /// <summary>
        /// The UI install folder sits three levels above the test assembly's folder and holds the
        /// launcher, its config and the other assemblies.
        /// </summary>
        static readonly string ProgramBin = Path.GetFullPath(Path.Combine(
            Path.GetDirectoryName(new Uri(typeof(LauncherTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "UI"));

        /// <summary>
        /// Runs a copy of MCELauncher.exe (with the program's other assemblies beside it) with no update server
        /// and no Updater.cfg, so it starts the program at once; AppFileName names a shell script standing in
        /// for MCEGold.exe, which writes the arguments it was started with.
        /// </summary>
        static string StartedWith(string launcherArgs, string accountManagerSetting)
        {
            string dir = Path.Combine(Path.GetTempPath(), "MCELauncher.Tests." + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            foreach (string file in Directory.GetFiles(ProgramBin))
            {
                // Only .dll and .exe files are carried over; the launcher is left out of this loop
                // and copied on its own below.
                if ((file.EndsWith(".dll") || file.EndsWith(".exe")) && !file.EndsWith("MCELauncher.exe"))
                    File.Copy(file, Path.Combine(dir, Path.GetFileName(file)));
            }
            File.Copy(Path.Combine(ProgramBin, "MCELauncher.exe"), Path.Combine(dir, "MCELauncher.exe"));
            // Both Replace calls need the exact text of the shipped config; if either does not
            // match, that setting stays as shipped and the test sees a different result.
            string config = File.ReadAllText(Path.Combine(ProgramBin, "MCELauncher.exe.config"))
                .Replace("<add key=\"AppFileName\" value=\"MCEGold.exe\" />", "<add key=\"AppFileName\" value=\"MCEGold.sh\" />")
                .Replace("<add key=\"AccountManager\" value=\"false\" />", "<add key=\"AccountManager\" value=\"" + accountManagerSetting + "\" />");
            File.WriteAllText(Path.Combine(dir, "MCELauncher.exe.config"), config);
            string args = Path.Combine(dir, "args.txt");
            string app = Path.Combine(dir, "MCEGold.sh");
            File.WriteAllText(app, "#!/bin/sh\necho \"$@\" > \"" + args + "\"\n");
            Process.Start("chmod", "+x \"" + app + "\"").WaitForExit();

            // mono is started explicitly, with the launcher path in quotes; launcherArgs is
            // appended raw, so an empty string adds no argument.
            using (Process launcher = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(dir, "MCELauncher.exe") + "\" " + launcherArgs) { UseShellExecute = false }))
            {
                bool ended = launcher.WaitForExit(60000);
                // A launcher that hangs is killed so that it cannot outlive the test, and the
                // assertion then fails.
                if (!ended) launcher.Kill();
                Assert.True(ended, "MCELauncher did not end");
            }
            // The test waits up to 100 × 100 ms = 10 s for the script; if the script never ran,
            // StartedWith returns null.
            for (int i = 0; i < 100 && !File.Exists(args); i++) System.Threading.Thread.Sleep(100);
            string started = File.Exists(args) ? File.ReadAllText(args).Trim() : null;
            Directory.Delete(dir, true);
            return started;
        }

        /// <summary>
        /// A command-line argument wins over the setting ("-am" with false gives -am; "MCEGold"
        /// with true gives MCEGold); with no argument, true gives -am and false gives MCEGold.
        /// </summary>
        [Theory]
        [InlineData("-am", "false", "-am")]
        [InlineData("MCEGold", "true", "MCEGold")]
        [InlineData("", "true", "-am")]
        [InlineData("", "false", "MCEGold")]
        public void StartsMCEGoldInTheModeOfTheCommandLineElseOfTheAccountManagerSetting(string launcherArgs, string accountManagerSetting, string expected)
        {
            Assert.Equal(expected, StartedWith(launcherArgs, accountManagerSetting));
        }

        /// <summary>
        /// The file is written in updater.encoder's encoded form, the form the config reader
        /// decodes; its folder is created first.
        /// </summary>
        static void WriteUpdaterCfg(string path, string xml)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            updater.encoder.WriteEncodedXMLFile(ref xml, path);
        }

        [Fact]
        public void GetWebApiUrlChoosesTheBetaServerForBetaEnterprisesAndWritesTheChoiceBack()
        {
            // UpdaterConfigFile reads <launcher folder>\<RefFileName>\<UpdaterConfig> (App.config: ../Updater/ref/Updater.cfg).
            string cfg = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "Updater", "ref", "Updater.cfg");
            // The type is fetched by name from the launcher's assembly and its static methods are
            // called through reflection with a null target.
            Type configFile = typeof(MCELauncher.Progress).Assembly.GetType("MCELauncher.UpdaterConfigFile");
            MethodInfo getWebApiUrl = configFile.GetMethod("getWebApiUrl");
            // The input spells the table api_server_opptions, lists enterprise 7 as beta, and
            // starts with a server_url on port 1.
            WriteUpdaterCfg(cfg, @"<NewDataSet>
                <api_server_table><server_url>http://127.0.0.1:1/</server_url></api_server_table>
                <api_server_opptions><production>production</production><server_name>http://127.0.0.1:8095/</server_name></api_server_opptions>
                <api_server_opptions><production>beta</production><server_name>http://127.0.0.1:8096/</server_name></api_server_opptions>
                <beta_enterprises><enterprise_id>7</enterprise_id></beta_enterprises>
                <ref_folder_version_table><version>1.0.0.0</version></ref_folder_version_table>
              </NewDataSet>");

            // Enterprise 7 gets the beta server (8096) and 8 the production server (8095); because
            // 8 is asked second, the file ends up holding the production choice.
            Assert.Equal("http://127.0.0.1:8096/", getWebApiUrl.Invoke(null, new object[] { 7 }));
            Assert.Equal("http://127.0.0.1:8095/", getWebApiUrl.Invoke(null, new object[] { 8 }));

            // The file now holds the production choice, under the corrected table name.
            DataSet written = updater.encoder.getEncodedXMLFileWithUnknownEncoding(cfg);
            Assert.Equal("http://127.0.0.1:8095/", written.Tables["api_server_table"].Rows[0]["server_url"]);
            // The written file uses the table name api_server_options, which differs from the
            // spelling in the input.
            Assert.True(written.Tables.Contains("api_server_options"));
            Assert.Equal("1.0.0.0", configFile.GetMethod("getRefFolderVersion").Invoke(null, null));
        }

        [Fact]
        public void TheLicenceAgreementWindowShowsTheShippedAgreement()
        {
            // license\license.rtf ships beside the launcher, where LicenseAgreementForm reads it.
            Assert.True(File.Exists(Path.Combine(ProgramBin, "license", "license.rtf")));
            using (var form = new LicenseAgreement.LicenseAgreementForm())
            {
                // The RichTextBox is found by its control name "licenseTB"; passing true searches
                // the nested child controls too.
                string shown = ((System.Windows.Forms.RichTextBox)form.Controls.Find("licenseTB", true)[0]).Text;
                Assert.StartsWith("MCEGold Software Licence Agreement", shown);
            }
        }
    }
}
