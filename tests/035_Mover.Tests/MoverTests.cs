/*
 * Runs the built Mover.exe as a separate process inside a scratch copy of the updater folder, with
 * a package laid out under Temp/MCEGoldUpdater. It then checks which files ended up in the folder
 * and what arguments reached MCEGoldUpdateManager.exe. The manager is a shell script that writes a
 * marker file, so each test waits for that file after Mover exits. Each folder is deleted only
 * when all assertions pass.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Xunit;

namespace Mover.Tests
{
    /// <summary>
    /// Each test works in its own GUID-named folder under the temp path, so concurrent or repeated
    /// runs never share files.
    /// </summary>
    public class MoverTests
    {
        /// <summary>
        /// The test assembly's location comes from its CodeBase URI converted to a local path;
        /// three levels up from there, install/Updater holds the built Mover.exe and its config.
        /// </summary>
        static readonly string ProgramBin = Path.GetFullPath(Path.Combine(
            Path.GetDirectoryName(new Uri(typeof(MoverTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Updater"));

        /// <summary>
        /// The parent folders are created first, because package files such as ref/Updater.cfg sit
        /// in nested folders.
        /// </summary>
        static void Write(string path, string text)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllText(path, text);
        }

        [Fact]
        public void CopiesThePackageOverItsFolderAndStartsTheUpdateManager()
        {
            // The updater folder as installed: Mover.exe with its shipped config (fromDir Temp, toDir .),
            // and the package the launcher extracted into Temp/<package>/.
            string dir = Path.Combine(Path.GetTempPath(), "Mover.Tests." + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            File.Copy(Path.Combine(ProgramBin, "Mover.exe"), Path.Combine(dir, "Mover.exe"));
            // Mover reads its settings from the config beside it, so the shipped one is copied
            // unchanged.
            File.Copy(Path.Combine(ProgramBin, "Mover.exe.config"), Path.Combine(dir, "Mover.exe.config"));
            string package = Path.Combine(dir, "Temp", "MCEGoldUpdater");
            Write(Path.Combine(package, "Updater.dll"), "new updater");
            Write(Path.Combine(package, "ref", "Updater.cfg"), "new cfg");
            // The package carries a different Mover.exe, but the folder's Mover.exe is later
            // expected to be byte-equal to the built one, so Mover must not overwrite itself.
            Write(Path.Combine(package, "Mover.exe"), "a newer mover");
            // The package's zip is expected not to appear in the folder afterwards.
            Write(Path.Combine(package, "MCEGoldUpdater.zip"), "zip");
            // A stand-in MCEGoldUpdateManager.exe in the package: a shell script, which Mono's
            // Process.Start runs as it is; it writes the arguments it was given.
            string args = Path.Combine(dir, "args.txt");
            string manager = Path.Combine(package, "MCEGoldUpdateManager.exe");
            Write(manager, "#!/bin/sh\necho \"$@\" > \"" + args + "\"\n");
            // The script must be executable before Mover starts it, so the test waits for chmod to
            // finish.
            Process.Start("chmod", "+x \"" + manager + "\"").WaitForExit();

            // The single argument "AccountManager" is expected to reach the manager verbatim.
            using (Process mover = Process.Start(new ProcessStartInfo(Path.Combine(dir, "Mover.exe"), "AccountManager") { UseShellExecute = false }))
            {
                Assert.True(mover.WaitForExit(60000), "Mover did not end");
                Assert.Equal(0, mover.ExitCode);
            }
            // The test polls for up to 200 × 100 ms = 20 s, because the started script may still
            // be running after Mover has exited.
            for (int i = 0; i < 200 && !File.Exists(args); i++) System.Threading.Thread.Sleep(100);

            Assert.Equal("new updater", File.ReadAllText(Path.Combine(dir, "Updater.dll")));
            Assert.Equal("new cfg", File.ReadAllText(Path.Combine(dir, "ref", "Updater.cfg")));
            Assert.False(File.Exists(Path.Combine(dir, "MCEGoldUpdater.zip")));
            Assert.Equal(File.ReadAllBytes(Path.Combine(ProgramBin, "Mover.exe")), File.ReadAllBytes(Path.Combine(dir, "Mover.exe")));
            Assert.Equal("AccountManager", File.ReadAllText(args).Trim());
            Directory.Delete(dir, true);
        }

        [Fact]
        public void StartedWithoutArgumentItStillStartsTheUpdateManager()
        {
            string dir = Path.Combine(Path.GetTempPath(), "Mover.Tests." + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            File.Copy(Path.Combine(ProgramBin, "Mover.exe"), Path.Combine(dir, "Mover.exe"));
            File.Copy(Path.Combine(ProgramBin, "Mover.exe.config"), Path.Combine(dir, "Mover.exe.config"));
            string package = Path.Combine(dir, "Temp", "MCEGoldUpdater");
            Write(Path.Combine(package, "Updater.dll"), "new updater");
            string ran = Path.Combine(dir, "ran.txt");
            string manager = Path.Combine(package, "MCEGoldUpdateManager.exe");
            Write(manager, "#!/bin/sh\necho ran > \"" + ran + "\"\n");
            Process.Start("chmod", "+x \"" + manager + "\"").WaitForExit();

            // With no argument, the test checks only that the manager ran, by way of ran.txt, and
            // that the package file was copied.
            using (Process mover = Process.Start(new ProcessStartInfo(Path.Combine(dir, "Mover.exe")) { UseShellExecute = false }))
            {
                Assert.True(mover.WaitForExit(60000), "Mover did not end");
                Assert.Equal(0, mover.ExitCode);
            }
            for (int i = 0; i < 200 && !File.Exists(ran); i++) System.Threading.Thread.Sleep(100);

            Assert.Equal("new updater", File.ReadAllText(Path.Combine(dir, "Updater.dll")));
            Assert.True(File.Exists(ran), "MCEGoldUpdateManager.exe was not started");
            Directory.Delete(dir, true);
        }
    }
}
