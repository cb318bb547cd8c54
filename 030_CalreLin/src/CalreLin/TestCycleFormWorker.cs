/*
 * Runs the repeated tester cycle on a background worker and shows each reading on the form. DoWork
 * opens the summary log, then loops until cancelled. Each pass that is not paused logs one Cycle
 * node with the MCE phase-to-phase resistance, the 500 V resistance to ground and output voltage,
 * the switch result and the battery. It sends an update ID through ReportProgress after each step.
 * The progress handler then calls UpdateTestCycleCount, UpdateCycle or UpdateSwitchCycle on the UI
 * thread to read the shared m_ fields the worker has just set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Media;
using System.Threading;
using System.Windows.Forms;

namespace CalreLin
{
    /// <summary>
    /// The repeated tester cycle: each cycle reads the MCE phase-to-phase resistance, steps the RTG supply to 500 V and
    /// reads the resistance to ground and the output voltage, moves the switch, and reads the battery; the results go
    /// to the grid and to FilePath\TestCycleSummary.xml.
    /// </summary>
    public partial class TestCycleForm
    {
        /// <summary>
        /// Passes per reading name, kept across cycles so that the shown Passed and Failed totals
        /// grow; a name seen for the first time starts at 0.
        /// </summary>
        private readonly Dictionary<string, int> m_Passes = new Dictionary<string, int>();
        private bool m_SwitchCycleOk;

        /// <summary>
        /// The counters start at zero so the first cycle shows as #1. The worker flags must be set
        /// before the worker starts, because BackgroundWorker throws on ReportProgress or
        /// CancelAsync when they are off.
        /// </summary>
        public TestCycleForm(OffLine mce, OnLine emax, string filePath)
        {
            StartSound = new SoundPlayer();
            FinishSound = new SoundPlayer();
            InitializeComponent();
            Load += TestCycleForm_Load;
            _Mce = mce;
            _Emax = emax;
            _FilePath = filePath;
            m_TestCycleCount = 0;
            m_McePassed = 0;
            m_RtgPassed = 0;
            m_RtgVoltagePassed = 0;
            m_SwitchPassed = 0;
            m_PhaseToPhaseResistance = 0f;
            m_ResistanceToGround = 0f;
            m_OutputVoltage = 0f;
            TestCycleWorker.WorkerReportsProgress = true;
            TestCycleWorker.WorkerSupportsCancellation = true;
        }

        void TestCycleWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            // The start tick for the elapsed-time display. The timer is started through Invoke
            // because DoWork runs off the UI thread.
            m_ElapsedTime = Environment.TickCount;
            Invoke((MethodInvoker)delegate { TestCycleTimer.Start(); });
            // Adds a trailing separator when it is missing, because the log and switch-test file
            // names are joined to path by concatenation.
            string path = _FilePath.EndsWith(Path.DirectorySeparatorChar.ToString()) || _FilePath.EndsWith("\\") ? _FilePath : _FilePath + Path.DirectorySeparatorChar;
            bool isPractice = false;
            string none = "";
            _Mce.StartLogging(path, "TestCycleSummary");
            try
            {
                while (!TestCycleWorker.CancellationPending)
                {
                    // While the button reads "&Run" the cycles are paused: the loop polls every
                    // 200 ms and neither counts nor logs a cycle.
                    if (RunPause.Text == "&Run") { Thread.Sleep(200); continue; }

                    m_TestCycleCount = (int)m_TestCycleCount + 1;
                    TestCycleWorker.ReportProgress((int)eUpdateID.TestCycleCountID);
                    _Mce.StartLogNode("Cycle");
                    _Mce.LogData("Number", m_TestCycleCount.ToString());

                    if (MceTestCycleOn.Checked)
                    {
                        short unit = 0, phToPh = 1, quality = 0;
                        float scale = 1f, value = 0f;
                        string initialScale = "", actualScale = "", message = "";
                        _Mce.MCEPowerOn(ref unit, ref none, ref isPractice);
                        _Mce.CaptureResPhToPh(0, ref phToPh, ref scale, ref initialScale, ref actualScale, ref value, ref quality, ref none, ref message, ref isPractice);
                        _Mce.MCEPowerOff(isPractice);
                        m_PhaseToPhaseResistance = value;
                        TestCycleWorker.ReportProgress((int)eUpdateID.MceCycleID);
                    }

                    // The RTG step runs every cycle. The outputs come back through the boxed
                    // ValueType refs and are copied into the fields that the progress handler
                    // reads.
                    short port = 0, volts = 500;
                    string hvMessage = "";
                    ValueType hvQuality = (short)0, megOhms = 0f, output = 0f;
                    _Mce.OpenHVCommport(ref port, ref none, ref isPractice, ref hvMessage);
                    _Mce.SetUISONonRamping(ref volts, ref none, ref isPractice);
                    _Mce.ReadResistancePlus(ref hvQuality, ref megOhms, ref output, none, isPractice);
                    // The supply is shorted after the reading and before the HV port is closed.
                    _Mce.SupplyShort(ref none, ref isPractice);
                    _Mce.CloseHVCommport(ref none, false, ref isPractice);
                    m_ResistanceToGround = megOhms;
                    m_OutputVoltage = output;
                    TestCycleWorker.ReportProgress((int)eUpdateID.RtgVoltageID);
                    TestCycleWorker.ReportProgress((int)eUpdateID.RtgCycleID);

                    string switchMessage = "";
                    // Only a return of 1 counts as a pass; any other value is logged and counted
                    // as a fail.
                    m_SwitchCycleOk = _Mce.SwitchMoveTest(path, "SwitchMoveTest", ref switchMessage) == 1;
                    if (m_SwitchCycleOk) m_SwitchPassed = (int)m_SwitchPassed + 1;
                    _Mce.LogData("Switch", m_SwitchCycleOk ? "Pass" : "Fail");
                    TestCycleWorker.ReportProgress((int)eUpdateID.SwitchCycleID);

                    // The battery display is updated only when the capture reports Complete; any
                    // other status leaves it unchanged.
                    if (_Emax.UpdateBatteryStatus(false) == (short)Test.eCaptureStatus.Complete)
                        TestCycleWorker.ReportProgress((int)eUpdateID.BatteryStatusID);
                    _Mce.FinishLogNode("Cycle");
                }
            }
            catch (Exception x)
            {
                // Any exception ends the loop. The original is kept as the inner exception so the
                // UI can show it after the progress report.
                TestCycleException = new Exception(x.Message, x);
                TestCycleWorker.ReportProgress((int)eUpdateID.TestCycleExceptionID);
            }
            // Reached both after cancellation and after an exception. FinishLogging closes any
            // Cycle node left open by an interrupted pass before it writes the summary.
            _Mce.FinishLogging();
            TestCycleWorker.ReportProgress((int)eUpdateID.TestCycleSummaryID);
        }

        void UpdateTestCycleCount()
        {
            TestCycleNumber.Text = "Test Cycle #" + m_TestCycleCount;
        }

        /// <summary>
        /// Shows one reading of a cycle: it passes when it is within the tolerance of the expected value; the passed and
        /// failed counts of that cycle are shown below it and, when logResult, the reading goes to the summary.
        /// </summary>
        void UpdateCycle(string name, int count, ValueType value, TextBox expected, TextBox tolerance, TextBox valueBox,
                         string format, ValueType passed, Label passedLabel, Label failedLabel, bool logResult)
        {
            float reading = Convert.ToSingle(value);
            float expectedValue = float.Parse(expected.Text, CultureInfo.InvariantCulture);
            float toleranceValue = float.Parse(tolerance.Text, CultureInfo.InvariantCulture);
            // A reading passes when its distance from the expected value is at most the tolerance,
            // for example expected 10, tolerance 0.5, reading 10.4 gives 0.4, which passes. The
            // Parse calls throw when the boxes do not hold invariant-culture numbers.
            bool pass = Math.Abs(reading - expectedValue) <= toleranceValue;
            int passes;
            m_Passes.TryGetValue(name, out passes);
            if (pass) passes++;
            m_Passes[name] = passes;
            valueBox.Text = reading.ToString(format, CultureInfo.InvariantCulture);
            passedLabel.Text = passes + " Passed";
            // Failed is the cycle count minus the passes, for example count 5 with 3 passes shows
            // "2 Failed".
            failedLabel.Text = (count - passes) + " Failed";
            if (logResult) { _Mce.LogData(name, valueBox.Text + (pass ? " Pass" : " Fail")); }
        }

        void UpdateSwitchCycle()
        {
            SwitchPassed.Text = m_SwitchPassed + " Passed";
            // Every cycle runs the switch test, so the failures are the cycles minus the switch
            // passes.
            SwitchFailed.Text = ((int)m_TestCycleCount - (int)m_SwitchPassed) + " Failed";
        }

        /// <summary>Writes the tester manifest beside the summary and shows it.</summary>
        void GetTesterManifest_Click(object sender, EventArgs e)
        {
            string message = "";
            string path = _FilePath.EndsWith("\\") || _FilePath.EndsWith("/") ? _FilePath : _FilePath + Path.DirectorySeparatorChar;
            _Emax.GetTesterManifest(path, "TesterManifest", ref message);
            // The browser opens the file the call has just written under path.
            TestCycleBrowser.Url = new Uri(path + "TesterManifest.xml");
        }
    }
}
