/*
 * Windows Forms view for a drive-input test setup. It binds the probe control (with a fixed
 * DriveInput test type) and list controls for line frequency, phase connection, missing currents,
 * phase sequence and phase angle. It also binds CT and PT scale, location and note controls, all
 * on one ITestSetup. A SelectionChanged handler on the phase-connection control shows or hides the
 * phase-angle control. Run and save are only raised as events, and the settings button opens a
 * second instance on the same setup in a modal SimpleTestSetupDisplay.
 */
using ZenroLin;
using BelteDor;
using System;
using System.Windows.Forms;
using ZenroLin.Messaging;
using MCEGoldGUI.Simplified.TestSetup;


namespace MCEGoldGUI.Emax.Simplified.TestSetup
{
    public partial class FormDriveInputTestSetup : Form, ZenroLin.Simplified.IFormStackable, ITestSetupView
    {
        public event EventHandler<ITestSetup> RunTestRequested;
        public event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;
        ITestSetup testSetup;
        BelteDor.Messaging.MessagesBL messagingBL;

        /// <summary>
        /// InitializeComponent must run before InitializeGui, which subscribes to and binds the
        /// designer-created controls.
        /// </summary>
        public FormDriveInputTestSetup(ref ITestSetup _testSetup, BelteDor.Messaging.MessagesBL _messaging)
        {
            InitializeComponent();
            testSetup = _testSetup;
            messagingBL = _messaging;
            InitializeGui();


        }
        public void CloseFormStackable()
        {
            Close();
        }
        /// <summary>
        /// InitializeGui also runs from RefreshTestSetup, so the handler is removed before it is
        /// added. Repeated refreshes therefore leave exactly one subscription.
        /// </summary>
        private void InitializeGui()
        {
            phaseConfigControl.SelectionChanged -= DisplayPhaseAngle;
            // The handler is attached before phaseConfigControl is bound. If binding raises
            // SelectionChanged, the phase-angle visibility is already updated on first display.
            phaseConfigControl.SelectionChanged += DisplayPhaseAngle;
            // Unlike the other setup forms, the probe type is fixed to DriveInput instead of being
            // read from the setup.
            probeControl.InitializeControl(ref testSetup, BelmemexTestTypes.DriveInput);
            lineFrequencyControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.LineFrequency);
            phaseConfigControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PhaseConnection);
            missingCurrentsControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.MissingCurrents);
            phaseSequenceControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PhaseSequence);
            phaseAngleControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PhaseAngle);
            CTScaleControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.CTScaleDivisor);
            PTScaleControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.PTScaleDivisor);
            simpleTestLocation1.InitializeControl(ref testSetup);

            simplePreTestNote1.InitializeControl(messagingBL, testSetup);
        }

        /// <summary>
        /// Handles selections only from the PhaseConnection list. A ListValue of 2 hides the
        /// phase-angle control, and any other value, for example 1, shows it again. Selections from
        /// other lists leave its visibility unchanged.
        /// </summary>
        private void DisplayPhaseAngle(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (e.TestListItem.ListId == BelmemexTestSetupListItem.PhaseConnection)
                {
                    if (e.TestListItem.ListValue == 2)

                    {
                        phaseAngleControl.Visible = false;
                    }
                    else
                    {
                        phaseAngleControl.Visible = true;
                    }
                }
            }
            catch (Exception ex) { Debug.DisplayError(ex); }
        }

        private void button1_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnStart_Click(object sender, EventArgs e)
        {
            // If no one subscribes, the click only writes a debug message, and no test is started.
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
        /// Keeps the same setup object and reloads its dataset from the argument, then re-runs the
        /// full binding, including the handler re-subscription.
        /// </summary>
        public void RefreshTestSetup(ITestSetup testSetup)
        {
            this.testSetup.ResetTestSetupDataSet(testSetup.TestSetupDS);
            InitializeGui();
        }

        public PreTestNote Note { set { this.simplePreTestNote1.Refresh(); } get { return this.simplePreTestNote1.Note; } }
        public ZenroLin.ITestSetup TestSetup
        {
            // Only replaces the field; the controls are not rebound until InitializeGui runs
            // again.
            set { this.testSetup = value; }
            get { return this.testSetup; }
        }
        private void simpleTestSetup_Click(object sender, EventArgs e)
        {
            FormDriveInputTestSetup frm1 = new MCEGoldGUI.Emax.Simplified.TestSetup.FormDriveInputTestSetup(ref testSetup, this.messagingBL);
            // Copying the delegates lets the child raise run and save requests to this form's
            // subscribers; the child also shares the setup through the ref field.
            frm1.RunTestRequested = this.RunTestRequested;
            frm1.SaveTestSetupRequested = this.SaveTestSetupRequested;
            Emax.Simplified.TestSetup.Forms.SimpleTestSetupDisplay f = new Emax.Simplified.TestSetup.Forms.SimpleTestSetupDisplay(frm1);
            f.ShowDialog();
            // The display and then the child form are disposed after ShowDialog returns.
            f.Dispose();
            frm1.Dispose();
        }
    }

}
