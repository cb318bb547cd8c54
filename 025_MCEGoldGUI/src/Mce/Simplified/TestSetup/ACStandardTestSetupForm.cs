/*
 * Edits a test setup through bound child controls, and reports user actions as events instead of
 * acting on them. The constructor builds the designer controls, then binds each one to the shared
 * ITestSetup. It shows the frequency control unless the section is Brush or Brush2, and shows the
 * RTG checkbox only for AC or DC standard setups. The RTG checkbox writes straight into the agent
 * preferences and enables the charge-time control. The settings button opens a second instance of
 * this form in a SimpleTestSetupDisplay dialog, sharing the same setup and event subscribers.
 */
using MCEGoldGUI.Simplified;
using MCEGoldGUI.Simplified.TestSetup.BelmemexControls;
using MCEGoldGUI.Emax.Simplified.TestSetup.Forms;
using BelteDor.Messaging;
using ZenroLin;
using ZenroLin.Mce.Test;
using ZenroLin.Messaging;
using ZenroLin.belmemex.emax;
using ZenroLin.Simplified;
using System;
using System.Windows.Forms;

namespace MCEGoldGUI.Mce.Simplified.TestSetup
{
    public partial class ACStandardTestSetupForm : Form, ITestSetupView,IFormStackable
    {
        #region --- member constructors ---

        private ITestSetup testSetup;
        private MessagesBL messagingBL;
        private AgentPreferences prefs;
        /// <summary>
        /// Passed only to the motor temperature control and to the copy made in
        /// simpleTestSetup_Click; it may be null.
        /// </summary>
        private Object sysPrefs;


        public ACStandardTestSetupForm(ITestSetup _testSetup, AgentPreferences preferences, MessagesBL _messaging, object sysPref = null) : base()
        {

            // InitializeComponent must come first, because InitializeGui uses the designer
            // controls, and it needs the fields assigned just below.
            InitializeComponent();
            testSetup = _testSetup;
            messagingBL = _messaging;
            prefs = preferences;
            sysPrefs = sysPref;
            InitializeGui();
        }

        private void InitializeGui()
        {
            // Each control receives testSetup by ref, so every control edits the same setup object
            // that this form raises in its events.
            motorTemperatureControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.MaximumTemperature,sysPrefs);
            testFrequencyControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.Frequency);
            VoltageControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.Voltage);
            chargeTimeControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.DcChargeTime);
            simpleLowLimitShutoff1.InitializeControl(ref testSetup);
            simpleTestLocation1.InitializeControl(ref testSetup);
            simplePreTestNote1.InitializeControl(messagingBL, testSetup);;

            // If the test is a Brush test, hide the test frequency control
            if (testSetup.AssetSectionType == BelmemexSectionType.Brush || testSetup.AssetSectionType == BelmemexSectionType.Brush2)
            {
                testFrequencyControl.Visible = false;
            }
            else
            {
                testFrequencyControl.Visible = true;
            }

            // The RTG option applies only to ACStandardTestSetup and DCStandardTestSetup. Its
            // state comes from the first TestSelection row of the preferences, and the charge-time
            // control is enabled only while RTG is on.
            if (testSetup is ACStandardTestSetup || testSetup is DCStandardTestSetup)
            {
                cboxPerformRTG.Visible = true;
                bool mcePerformRtg = prefs.TestSelection[0].McePerformRtgInStandardTest;
                // Setting Checked to a different value raises CheckedChanged, which writes this
                // same value back to the preferences.
                cboxPerformRTG.Checked = mcePerformRtg;
                chargeTimeControl.Enabled = mcePerformRtg;
            }
            else
            {
                cboxPerformRTG.Visible = false;
            }     
        }

        #endregion ---- member constructors ---


        public void CloseFormStackable()
        {
            Close();
        }

        public event EventHandler<ITestSetup> RunTestRequested;
        public event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;

        #region --- event handlers ---

        private void btnSaveSetup_Click(object sender, EventArgs e)
        {
            saveTestSetup();
        }

        /// <summary>
        /// Public so the save can also be triggered without the button. Nothing happens when no
        /// handler is attached.
        /// </summary>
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
                Debug.Info("RunTestRequested was null");
            }
        }

        #endregion --- event handlers ---
        
        /// <summary>
        /// Keeps this form's own setup object but replaces its data set with the given setup's
        /// data. It then rebinds every control and reapplies the visibility and RTG rules.
        /// </summary>
        public void RefreshTestSetup(ITestSetup testSetup)
        {
            this.testSetup.ResetTestSetupDataSet(testSetup.TestSetupDS);
            InitializeGui();
        }
        
        
        #region --- ITestSetupView implementation ---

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

        #endregion --- ITestSetupView implementation ---

        /// <summary>
        /// Saves the preference first, then sets the charge-time control to match the new check
        /// state.
        /// </summary>
        private void cboxPerformRTG_CheckedChanged(object sender, EventArgs e)
        {
            SaveUserPreferenceToPerformRTG(cboxPerformRTG.Checked);
            chargeTimeControl.Enabled = cboxPerformRTG.Checked;
        }

        private void SaveUserPreferenceToPerformRTG(bool runTest)
        {
            // Only row 0 of TestSelection is read or written, so the preference is a single value
            // shared by every setup shown in this form.
            prefs.TestSelection[0].McePerformRtgInStandardTest = runTest;
            prefs.TestSelection.AcceptChanges();
            Debug.Info(string.Format("User Preferences, TestSelection, Perform RTG changed to: {0}", prefs.TestSelection[0].McePerformRtgInStandardTest));
        }   

        /// <summary>
        /// The copy shares testSetup, so edits made in the dialog are visible here. The event
        /// delegates are copied at click time, so Start and Save in the dialog reach the current
        /// subscribers. Both the dialog and the copy are disposed once the modal dialog closes.
        /// </summary>
        private void simpleTestSetup_Click(object sender, EventArgs e)
        {
            ACStandardTestSetupForm form = new ACStandardTestSetupForm(testSetup, prefs, messagingBL, sysPrefs);
            form.RunTestRequested = RunTestRequested;
            form.SaveTestSetupRequested = SaveTestSetupRequested;

            using (SimpleTestSetupDisplay display = new SimpleTestSetupDisplay(form))
            {
                display.ShowDialog();
            }
            form.Dispose();
        }
    }
}
