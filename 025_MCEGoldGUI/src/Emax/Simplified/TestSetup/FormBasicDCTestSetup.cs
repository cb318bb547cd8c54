/*
 * Windows Forms view for editing a DC test setup. The constructor binds the probe, DC
 * line-frequency, CT and PT scale, location and pre-test note controls to one ITestSetup. Start
 * and Save only raise RunTestRequested and SaveTestSetupRequested with that setup. The settings
 * button opens a second instance of this form on the same setup inside a modal
 * SimpleTestSetupDisplay.
 */
using ZenroLin;
using BelteDor;
using System;
using System.Windows.Forms;
using ZenroLin.Messaging;


namespace MCEGoldGUI.Emax.Simplified.TestSetup
{
    public partial class FormBasicDCTestSetup : Form, ZenroLin.Simplified.IFormStackable, ITestSetupView
    {
        BelmemexSectionType sectionType;
        public event EventHandler<ITestSetup> RunTestRequested;
        public event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;
        ITestSetup testSetup;
        BelteDor.Messaging.MessagesBL messagingBL;
        /// <summary>
        /// InitializeComponent must run first, because InitializeGui calls the designer-created
        /// controls, which are null until then.
        /// </summary>
        public FormBasicDCTestSetup(ref ITestSetup _testSetup, BelteDor.Messaging.MessagesBL _messaging)
        {
            InitializeComponent();
            testSetup = _testSetup;
            messagingBL = _messaging;
            sectionType = testSetup.AssetSectionType;

            testSetup = _testSetup;
            InitializeGui(testSetup.TestType);


        }
        /// <summary>
        /// Each control gets the testSetup field by ref, so a control may replace the form's setup,
        /// and later calls and events would see the replacement.
        /// </summary>
        private void InitializeGui(BelmemexTestTypes testType)
        {
            probeControl.InitializeControl(ref testSetup, testSetup.TestType);
            lineFrequencyControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.DCLineFrequency);
            CTScaleControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.CTScaleDivisor);
            PTScaleControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.PTScaleDivisor);
            simpleTestLocation1.InitializeControl(ref testSetup);
            simplePreTestNote1.InitializeControl(messagingBL, testSetup);
        }
        public void CloseFormStackable()
        {
            Close();
        }
        private void btnStart_Click(object sender, EventArgs e)
        {
            // With no subscriber the click only writes a debug message, and no test is started.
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
        /// <summary>
        /// Public so callers can request a save without the button; with no subscriber it does
        /// nothing.
        /// </summary>
        public void saveTestSetup()
        {
            if (SaveTestSetupRequested != null)
            {
                SaveTestSetupRequested(this, new SaveTestSetupRequestedArgs(testSetup));
            }
        }


        /// <summary>
        /// Loads the given setup's dataset into the object already held rather than swapping
        /// references, so any child form sharing that object sees the new data; then rebinds the
        /// controls.
        /// </summary>
        public void RefreshTestSetup(ITestSetup testSetup)
        {
            this.testSetup.ResetTestSetupDataSet(testSetup.TestSetupDS);
            InitializeGui(testSetup.TestType);
        }
        public PreTestNote Note { set { this.simplePreTestNote1.Refresh(); } get { return this.simplePreTestNote1.Note; } }
        public ZenroLin.ITestSetup TestSetup
        {
            // Assigning a new setup also rebinds every control to it.
            set { this.testSetup = value; InitializeGui(this.testSetup.TestType); }
            get { return this.testSetup; }
        }
        private void simpleTestSetup_Click(object sender, EventArgs e)
        {
            FormBasicDCTestSetup frm1 = new MCEGoldGUI.Emax.Simplified.TestSetup.FormBasicDCTestSetup(ref testSetup, this.messagingBL);
            // Inside the class the event's delegate can be copied directly, so the child raises
            // run and save requests to this form's subscribers.
            frm1.RunTestRequested = this.RunTestRequested;
            frm1.SaveTestSetupRequested = this.SaveTestSetupRequested;
            using (Emax.Simplified.TestSetup.Forms.SimpleTestSetupDisplay f = new Emax.Simplified.TestSetup.Forms.SimpleTestSetupDisplay(frm1))
            {
                f.ShowDialog();
            }
            // The child form is disposed once the modal display has closed and been disposed.
            frm1.Dispose();
        }
    }

}
