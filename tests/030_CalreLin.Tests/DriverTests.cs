/*
 * Runs the tester driver late bound from its installed folder against a simulated tester. Each
 * test creates fresh OnLine or OffLine objects by type name and reads results back through ref
 * arguments and files written to a private temporary folder. The last test points the driver at a
 * disconnected copy of the tester settings through an environment variable and clears that
 * variable afterwards.
 */
using System;
using System.IO;
using System.Reflection;
using Xunit;

namespace CalreLin.Tests
{
    /// <summary>
    /// The driver as its programs use it: Req\MCI.dll loaded by file name, OnLine / OffLine created by type name and called
    /// late bound, against the simulated tester (stubs/McDriver) and its settings in install/UI/Req/McTesterStandIn.xml.
    /// </summary>
    public class DriverTests
    {
        /// <summary>
        /// Goes from the test assembly's own folder up three levels and then into install\UI, the
        /// folder that holds Req\MCI.dll and Req\McTesterStandIn.xml.
        /// </summary>
        public static readonly string ProgramBin =
            Path.GetFullPath(Path.Combine(Path.GetDirectoryName(new Uri(typeof(DriverTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "UI"));

        /// <summary>
        /// Loaded once, when the class is first used, so every test shares the same assembly
        /// instance.
        /// </summary>
        private static readonly Assembly Driver = Assembly.LoadFrom(Path.Combine(ProgramBin, "Req", "MCI.dll"));

        private static dynamic Create(string typeName)
        {
            // Passing true makes a misspelled or missing type name throw at once rather than
            // return null. The dynamic result lets the tests call driver members that this project
            // does not reference.
            return Activator.CreateInstance(Driver.GetType(typeName, true));
        }

        private static string TempFolder()
        {
            // The trailing separator lets the tests append a file name directly, as in folder +
            // "TesterManifest.xml".
            string folder = Path.Combine(Path.GetTempPath(), "mci-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(folder);
            return folder;
        }

        [Fact]
        public void PowerCaptureTakesTheAskedSamplesAtLineFrequencyTimesFactor()
        {
            dynamic online = Create("CalreLin.OnLine");
            short[] raw = null;
            // These are boxed as ValueType so the late-bound call can write values back through
            // ref, and the asserts then unbox them with casts.
            ValueType sampFreq = 0f, quality = (short)0;
            string message = "";

            // The call asks for 1024 samples at 60 Hz with a factor of 64, so the expected sample
            // frequency is 60 × 64 = 3840. The buffer holds six values per sample, which gives a
            // length of 1024 × 6.
            short status = online.CapturePower(1024, 60, 64f, ref raw, ref sampFreq, ref quality, ref message, "", false, false, false, (short)1, "Power");

            Assert.Equal(1, status);
            Assert.Equal(1024 * 6, raw.Length);
            Assert.Equal(3840f, (float)sampFreq);
            Assert.Equal((short)2, (short)quality);
            // V1 repeats every 64 samples (one line cycle) and is not flat.
            Assert.Equal(raw[0 * 6], raw[64 * 6]);
            // Sample 16 lies a quarter of a 64-sample cycle past sample 0, so equal values here
            // would mean a flat signal.
            Assert.NotEqual(raw[0 * 6], raw[16 * 6]);
        }

        [Fact]
        public void StoredCaptureIsReadBackInPracticeMode()
        {
            string folder = TempFolder();
            dynamic online = Create("CalreLin.OnLine");
            // With this flag set, the first capture writes its data file into the folder. The
            // second call sets the ninth argument to true and reads that file back.
            online.SaveSimData = true;
            short[] captured = null, practiced = null;
            ValueType sampFreq = 0f, quality = (short)0;
            string message = "";
            online.CaptureCurrent(512, 50, 32f, ref captured, ref sampFreq, ref quality, ref message, folder, false, false, false, (short)1, "Eccentricity");

            ValueType practiceFreq = 0f, practiceQuality = (short)0;
            short status = online.CaptureCurrent(512, 50, 32f, ref practiced, ref practiceFreq, ref practiceQuality, ref message, folder, true, false, false, (short)1, "Eccentricity");

            Assert.True(File.Exists(folder + "MciSimulateAC_EccentricityData.xml"));
            Assert.Equal(1, status);
            Assert.Equal(captured, practiced);
            // The practice read reports 50 × 32 = 1600, the line frequency times the factor passed
            // to the call.
            Assert.Equal(1600f, (float)practiceFreq);
        }

        [Fact]
        public void ManifestListsEveryModuleWithTheTesterSerial()
        {
            string folder = TempFolder();
            dynamic online = Create("CalreLin.OnLine");
            string message = "";

            short status = online.GetTesterManifest(folder, "TesterManifest", ref message);

            string manifest = File.ReadAllText(folder + "TesterManifest.xml");
            Assert.Equal(1, status);
            Assert.Contains("<szSerialNumberStr>20417</szSerialNumberStr>", manifest);
            // Splitting on "<Module " yields one more piece than there are occurrences, so five
            // module elements are expected.
            Assert.Equal(5, manifest.Split(new[] { "<Module " }, StringSplitOptions.None).Length - 1);
        }

        [Fact]
        public void WithoutATesterNothingAnswers()
        {
            string settings = Path.Combine(TempFolder(), "McTesterStandIn.xml");
            // Copies the installed settings with only the Connected value changed, which leaves
            // the installed file untouched.
            File.WriteAllText(settings, File.ReadAllText(Path.Combine(ProgramBin, "Req", "McTesterStandIn.xml"))
                .Replace("<Connected>true</Connected>", "<Connected>false</Connected>"));
            // Set before the driver objects are created, so the disconnected copy is already in
            // place when they are built.
            Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", settings);
            try
            {
                dynamic offline = Create("CalreLin.OffLine");
                dynamic online = Create("CalreLin.OnLine");
                string serial = "", message = "";
                short[] raw = null;
                ValueType sampFreq = 0f, quality = (short)0;

                Assert.False(offline.GetTesterSerialNumber(ref serial));
                Assert.Equal(0, online.UpdateBatteryStatus(false));
                Assert.Equal(0, online.CaptureCurrent(256, 60, 32f, ref raw, ref sampFreq, ref quality, ref message, "", false));
                Assert.Equal((short)4, (short)quality);
                Assert.Contains("No M-series tester", message);
                Assert.Equal(0, online.EnableTesterUSB(ref message));
            }
            finally
            {
                // Cleared in finally, even if an assert fails, so later tests in the same process
                // do not pick up the disconnected copy.
                Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", null);
            }
        }
    }
}
