/*
 * Windows Forms view for a basic test setup. It binds the probe, line-frequency, CT scale,
 * location and pre-test note controls to one ITestSetup. Run and save are raised as events, and
 * the settings button shows a second instance on the same setup in a modal SimpleTestSetupDisplay.
 * Unlike the DC form, it has no PT scale control and uses the general LineFrequency list item.
 */
using ZenroLin;
using BelteDor;
using System;
using System.Windows.Forms;
using ZenroLin.Messaging;


namespace MCEGoldGUI.Emax.Simplified.TestSetup
{
    public partial class FormBasicTestSetup : Form, ZenroLin.Simplified.IFormStackable, ITestSetupView
    {
        BelmemexSectionType sectionType;
        public event EventHandler<ITestSetup> RunTestRequested;
        public event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;
        ITestSetup testSetup;
        BelteDor.Messaging.MessagesBL messagingBL;
        /// <summary>
        /// InitializeComponent has to precede InitializeGui so the controls exist before they are
        /// bound.
        /// </summary>
        public FormBasicTestSetup(ref ITestSetup _testSetup, BelteDor.Messaging.MessagesBL _messaging)
        {
            InitializeComponent();
            testSetup = _testSetup;
            messagingBL = _messaging;
            sectionType = testSetup.AssetSectionType;

            testSetup = _testSetup;
            InitializeGui(testSetup.TestType);


        }
        /// <summary>
        /// Controls receive the testSetup field by ref, so any of them may replace the form's
        /// setup.
        /// </summary>
        private void InitializeGui(BelmemexTestTypes testType)
        {
            probeControl.InitializeControl(ref testSetup, testSetup.TestType);
            lineFrequencyControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.LineFrequency);
            CTScaleControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.CTScaleDivisor);
            simpleTestLocation1.InitializeControl(ref testSetup);
            simplePreTestNote1.InitializeControl(messagingBL, testSetup);
        }
        public void CloseFormStackable()
        {
            Close();
        }
        /// <summary>
        /// Without a subscriber the click is only logged, and nothing runs.
        /// </summary>
        private void btnStart_Click(object sender, EventArgs e)
        {
            if (RunTestRequested != null)
            {
                RunTestRequested(this, testSetup);
            }
            else
            {
                Debug.Info("RunTestRequested was null");
            }
        }

        private void btnSaveSetup_Click(object sender, EventArgs e)
        {
            saveTestSetup();
        }
        public void saveTestSetup()
        {
            if (SaveTestSetupRequested != null)
            {
                SaveTestSetupRequested(this, new SaveTestSetupRequestedArgs(testSetup));
            }
        }


        /// <summary>
        /// Reuses the held setup object and reloads its dataset from the argument, then rebinds the
        /// controls against it.
        /// </summary>
        public void RefreshTestSetup(ITestSetup testSetup)
        {
            this.testSetup.ResetTestSetupDataSet(testSetup.TestSetupDS);
            InitializeGui(testSetup.TestType);
        }
        public PreTestNote Note { set { this.simplePreTestNote1.Refresh(); } get { return this.simplePreTestNote1.Note; } }
        public ZenroLin.ITestSetup TestSetup
        {
            // Only swaps the field; InitializeGui is not called, so the controls are not rebound
            // to the new object here.
            set { this.testSetup = value; }
            get { return this.testSetup; }
        }
        private void simpleTestSetup_Click(object sender, EventArgs e)
        {
            // The child shares this form's setup through the ref field and copies both event
            // delegates, so its run and save requests reach the same handlers; the nested using
            // blocks dispose both forms after the dialog closes.
            using (FormBasicTestSetup frm1 = new MCEGoldGUI.Emax.Simplified.TestSetup.FormBasicTestSetup(ref testSetup, this.messagingBL))
            {
            frm1.RunTestRequested = this.RunTestRequested;
            frm1.SaveTestSetupRequested = this.SaveTestSetupRequested;
            using (Emax.Simplified.TestSetup.Forms.SimpleTestSetupDisplay f = new Emax.Simplified.TestSetup.Forms.SimpleTestSetupDisplay(frm1))
            {
                f.ShowDialog();
            }
            }
        }
    }

}
