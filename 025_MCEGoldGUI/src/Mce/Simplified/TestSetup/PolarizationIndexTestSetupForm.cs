/*
 * Binds a polarization index setup to a form that shows its test voltage, low limit shutoff, test
 * location and pre-test note, and turns the Start and Save buttons into RunTestRequested and
 * SaveTestSetupRequested events for the host. Fields are set before controls are built and bound.
 * RefreshTestSetup loads new data into the same setup object and rebinds. A settings button opens
 * a second instance over the same setup inside a modal display.
 */
using MCEGoldGUI.Simplified;
using MCEGoldGUI.Simplified.TestSetup.BelmemexControls;
using MCEGoldGUI.Emax.Simplified.TestSetup.Forms;
using BelteDor.Messaging;
using ZenroLin;
using ZenroLin.Mce.Test;
using ZenroLin.Messaging;
using ZenroLin.Simplified;
using System;
using System.Windows.Forms;

namespace MCEGoldGUI.Mce.Simplified.TestSetup
{
    public partial class PolarizationIndexTestSetupForm : Form, ITestSetupView, IFormStackable
    {
        #region --- member constructors ---

        private ITestSetup testSetup;
        private MessagesBL messaging;

        public PolarizationIndexTestSetupForm(ITestSetup _testSetup, MessagesBL _messaging) : base()
        {

            testSetup = _testSetup;
            messaging = _messaging;
            // The designer controls must exist before InitializeGui binds them to the setup and
            // messaging fields assigned just above.
            InitializeComponent();
            InitializeGui();
        }

        /// <summary>
        /// The PI setup binds its test voltage and low limit shutoff (PITestSetup), the test location
        /// and the pre-test note.
        /// </summary>
        private void InitializeGui()
        {
            // Each control gets the field by ref, and the list item is also told which setup item
            // it edits.
            VoltageControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.Voltage);

            simpleLowLimitShutoff1.InitializeControl(ref testSetup);

            simpleTestLocation1.InitializeControl(ref testSetup);

            simplePreTestNote1.InitializeControl(messaging, testSetup);
        }

        #endregion ---- member constructors ---

        public event EventHandler<ITestSetup> RunTestRequested;
        public event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;

        public void CloseFormStackable()
        {
            Close();
        }

        #region --- event handlers ---

        private void btnSaveSetup_Click(object sender, EventArgs e)
        {
            saveTestSetup();
        }

        public void saveTestSetup()
        {
            if (SaveTestSetupRequested != null)
            {
                SaveTestSetupRequested(this, new SaveTestSetupRequestedArgs(TestSetup, null));
            }
        }

        private void btnStart_Click(object sender, EventArgs e)
        {
            if (RunTestRequested != null)
            {
                RunTestRequested(this, testSetup);
            }
            else
            {
                // With no subscriber, the click only writes a log line and no test starts.
                Debug.Info("RunTestRequested was null");
            }
        }

        #endregion --- event handlers ---

        public void RefreshTestSetup(ITestSetup testSetup)
        {
            // The parameter hides the field. The existing setup object is kept and only reloaded
            // from the given setup's data set, then every control is rebound to show the new
            // values.
            this.testSetup.ResetTestSetupDataSet(testSetup.TestSetupDS);
            InitializeGui();
        }

        #region --- ITestSetupView Implementation ----

        public PreTestNote Note
        {
            get { return simplePreTestNote1.Note; }
            set { simplePreTestNote1.Refresh(); }
        }

        public ITestSetup TestSetup
        {
            get { return testSetup; }
            set { testSetup = value; }
        }
        #endregion ---- ITestSetupView Implementation ---

        private void simpleTestSetup_Click(object sender, EventArgs e)
        {
            PolarizationIndexTestSetupForm form = new PolarizationIndexTestSetupForm(testSetup, messaging);
            // These assignments copy the current delegate lists, so handlers added to this form
            // afterwards are not seen by the copy.
            form.RunTestRequested = RunTestRequested;
            form.SaveTestSetupRequested = SaveTestSetupRequested;

            SimpleTestSetupDisplay display = new SimpleTestSetupDisplay(form);
            display.ShowDialog();
            display.Dispose();
            form.Dispose();
        }
    }
}
