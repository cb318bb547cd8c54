/*
 * The power analysis setup screen. The constructor keeps the test setup and the messaging layer,
 * hooks the phase connection list to the phase angle's visibility, and then binds every control to
 * the kept setup. Start and save raise RunTestRequested and SaveTestSetupRequested with that
 * setup. The settings button opens a second copy of this form over the same setup in
 * SimpleTestSetupDisplay, with the same handlers. RefreshTestSetup resets the kept setup's data
 * set and binds the controls again.
 */
using ZenroLin;
using BelteDor;
using System;
using System.Windows.Forms;
using ZenroLin.Messaging;


namespace MCEGoldGUI.Emax.Simplified.TestSetup
{
    public partial class FormPowerTestSetup : Form, ZenroLin.Simplified.IFormStackable, ITestSetupView
    {
        BelmemexSectionType sectionType;
        public event EventHandler<ITestSetup> RunTestRequested;
        public event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;
        ITestSetup testSetup;
        BelteDor.Messaging.MessagesBL messagingBL;
        /// <summary>
        /// Builds the power analysis setup screen: probe, line frequency, phase connection, missing
        /// currents, phase sequence, phase angle, CT and PT scale (PowerTestSetup), test location and
        /// pre-test note. A phase-to-phase connection hides the phase angle.
        /// </summary>
        public FormPowerTestSetup(ref ITestSetup _testSetup, BelteDor.Messaging.MessagesBL _messaging)
        {
            InitializeComponent();
            testSetup = _testSetup;
            messagingBL = _messaging;
            sectionType = testSetup.AssetSectionType;

            testSetup = _testSetup;
            // Hooked before InitializeGui, so any SelectionChanged the phase connection list
            // raises while it is being bound already sets the phase angle's visibility.
            phaseConfigControl.SelectionChanged += new EventHandler<MCEGoldGUI.Simplified.TestSetup.SelectionChangedEventArgs>(DisplayPhaseAngle);
            InitializeGui(testSetup.TestType);


        }
        /// <summary>
        /// Each control gets the testSetup field by ref, so all of them edit the one setup object.
        /// The probe takes the setup's own TestType.
        /// </summary>
        private void InitializeGui(BelmemexTestTypes testType)
        {
            probeControl.InitializeControl(ref testSetup, testSetup.TestType);
            lineFrequencyControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.LineFrequency);
            phaseConfigControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PhaseConfiguration);
            missingCurrentsControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.MissingCurrents);
            phaseSequenceControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PhaseSequence);
            phaseAngleControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PhaseAngle);
            CTScaleControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.CTScale, null);
            PTScaleControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.PTScale, null);
            simpleTestLocation1.InitializeControl(ref testSetup);
            simplePreTestNote1.InitializeControl(messagingBL, testSetup);
        }
        private void DisplayPhaseAngle(object sender, MCEGoldGUI.Simplified.TestSetup.SelectionChangedEventArgs e)
        {
            if (e.TestListItem.ListId == BelmemexTestSetupListItem.PhaseConfiguration)
            {
                // As on the auto test screen, the list value 2 (phase to phase) hides the phase angle.
                phaseAngleControl.Visible = e.TestListItem.ListValue != 2d;
            }
        }
        public void CloseFormStackable()
        {
            Close();
        }
        private void btnStart_Click(object sender, EventArgs e)
        {
            // With no subscriber, Start only writes a debug line and does not throw.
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
            // With no subscriber, Save does nothing.
            if (SaveTestSetupRequested != null)
            {
                SaveTestSetupRequested(this, new SaveTestSetupRequestedArgs(testSetup));
            }
        }


        public void RefreshTestSetup(ITestSetup testSetup)
        {
            // The kept setup object stays the same, so the controls' references stay valid. Only
            // its data set is reset from the given setup, and then the controls are bound again.
            this.testSetup.ResetTestSetupDataSet(testSetup.TestSetupDS);
            InitializeGui(testSetup.TestType);
        }
        /// <summary>
        /// The setter ignores the assigned value and only refreshes the note control. The getter
        /// returns the control's note.
        /// </summary>
        public PreTestNote Note { set { this.simplePreTestNote1.Refresh(); } get { return this.simplePreTestNote1.Note; } }
        public ZenroLin.ITestSetup TestSetup
        {
            set { this.testSetup = value; }
            get { return this.testSetup; }
        }
        private void simpleTestSetup_Click(object sender, EventArgs e)
        {
            // The new form stores the same setup object, so edits made in the dialog change this
            // form's setup too.
            FormPowerTestSetup frm1 = new MCEGoldGUI.Emax.Simplified.TestSetup.FormPowerTestSetup(ref testSetup, this.messagingBL);
            // Copying the handlers lets Start and Save in the dialog reach this form's listeners.
            frm1.RunTestRequested = this.RunTestRequested;
            frm1.SaveTestSetupRequested = this.SaveTestSetupRequested;
            Emax.Simplified.TestSetup.Forms.SimpleTestSetupDisplay f = new Emax.Simplified.TestSetup.Forms.SimpleTestSetupDisplay(frm1);
            f.ShowDialog();
            // Closing the dialog has already closed the embedded form, and here it is disposed
            // after the dialog.
            f.Dispose();
            frm1.Dispose();
        }
    }

}
