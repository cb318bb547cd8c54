/*
 * Edits a step-voltage style setup through three bound controls: low-limit shutoff, test location
 * and pre-test note. Save and Start raise SaveTestSetupRequested and RunTestRequested with the
 * setup, and do nothing else. The settings button shows a second instance of this form in a modal
 * SimpleTestSetupDisplay that shares the same setup and subscribers. RefreshTestSetup reloads the
 * setup's data and rebinds the controls.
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
    public partial class StepVoltageTestSetupForm : Form, ITestSetupView, IFormStackable
    {
        #region --- member constructors ---

        private ITestSetup testSetup;
        private MessagesBL messaging;

        /// <summary>
        /// The fields are assigned before InitializeComponent here; InitializeGui only needs both
        /// to be done before it runs.
        /// </summary>
        public StepVoltageTestSetupForm(ITestSetup _testSetup, MessagesBL _messaging) : base()
        {

            testSetup = _testSetup;
            messaging = _messaging;
            InitializeComponent();
            InitializeGui();
        }

        private void InitializeGui()
        {
            // Each control receives testSetup by ref, so all of them edit the same setup object
            // that the events carry.
            simpleLowLimitShutoff1.InitializeControl(ref testSetup);

            simpleTestLocation1.InitializeControl(ref testSetup);

            simplePreTestNote1.InitializeControl(messaging, testSetup); ;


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
            // No handler attached means the save request is silently dropped. The second argument
            // to SaveTestSetupRequestedArgs is always null from this form.
            if (SaveTestSetupRequested != null)
            {
                SaveTestSetupRequested(this, new SaveTestSetupRequestedArgs(TestSetup, null));
            }
        }

        /// <summary>
        /// Without a RunTestRequested subscriber, the click only logs a message and no test starts.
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

        #endregion --- event handlers ---

        /// <summary>
        /// The form keeps its own setup object and only replaces its data set with the given
        /// setup's data. InitializeGui then rebinds all three controls to the new data.
        /// </summary>
        public void RefreshTestSetup(ITestSetup testSetup)
        {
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
            // The copy shares this form's setup and messaging objects. Copying the delegates means
            // Start and Save in the dialog reach the subscribers attached at click time.
            StepVoltageTestSetupForm form = new StepVoltageTestSetupForm(testSetup, messaging);
            form.RunTestRequested = RunTestRequested;
            form.SaveTestSetupRequested = SaveTestSetupRequested;

            SimpleTestSetupDisplay display = new SimpleTestSetupDisplay(form);
            display.ShowDialog();
            // The dialog is disposed after ShowDialog returns, and then the copied form is
            // disposed.
            display.Dispose();
            form.Dispose();
        }
    }
}
