/*
 * Lets the user edit a DC inrush test setup held in one shared ITestSetup object. The constructor
 * builds the designer controls, stores the setup and messaging objects, then InitializeGui binds
 * each control to the setup. Changing the trigger type shows or hides the pre-trigger length and
 * trigger factor items. The Start and Save buttons raise events that carry the setup to outside
 * subscribers. The settings button shows a second instance of this form as a modal dialog, sharing
 * the setup and the subscribers.
 */
using System;
using System.Windows.Forms;

using ZenroLin;
using ZenroLin.Simplified;
using ZenroLin.Messaging;

using BelteDor;
using BelteDor.Messaging;
using ZenroLin.Emax;
using MCEGoldGUI.Simplified.TestSetup;
using MCEGoldGUI.Simplified.TestSetup.BelmemexControls;

namespace MCEGoldGUI.Emax.Simplified.TestSetup.Forms
{
    public partial class DCInRushTestSetupForm : Form, IFormStackable, ITestSetupView
    {
        #region Declarations

        /// <summary>
        /// All controls are bound to this object. A form opened from simpleTestSetup_Click gets the
        /// same reference, and RefreshTestSetup updates its data in place.
        /// </summary>
        private ITestSetup testSetup;
        private MessagesBL messagingBL;

        #endregion

        #region Events

        /// <summary>
        /// Raised by the Start button with the current setup. A nested form copies this delegate,
        /// so the same handlers receive its requests too.
        /// </summary>
        public event EventHandler<ITestSetup> RunTestRequested;
        public event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;

        #endregion

        #region Constructors

        public DCInRushTestSetupForm(ref ITestSetup _testSetup, MessagesBL _messaging)
        {
            InitializeComponent();
            testSetup = _testSetup;
            messagingBL = _messaging;

            // Must run after InitializeComponent, because it binds controls that the designer code
            // creates.
            InitializeGui();
        }

        #endregion

        #region Interface Members

        public PreTestNote Note
        {
            // The note is read from the pre-test note control, which InitializeGui binds to the
            // messaging object and the setup.
            get { return simplePreTestNote1.Note; }
            set { simplePreTestNote1.Refresh(); }
        }

        public void CloseFormStackable()
        {
            this.Close();
        }

        #endregion

        #region Private Helper Methods

        private void InitializeGui()
        {
            // Removing the handler before adding it keeps a single subscription when InitializeGui
            // runs again from RefreshTestSetup. The handler is attached before the trigger type
            // control is bound below.
            triggerTypeControl.SelectionChanged -= new EventHandler<SelectionChangedEventArgs>(TriggerTypeSelectionChanged);
            triggerTypeControl.SelectionChanged += new EventHandler<SelectionChangedEventArgs>(TriggerTypeSelectionChanged);

            probeControl.InitializeControl(ref testSetup, BelmemexTestTypes.DCInrushTest);
            lineFrequencyControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.DCLineFreq);

            triggerTypeControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.TriggerType);
            triggerFactorControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.TrendingTriggerSet);
            triggerChannelControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.DCTriggerChannel);
            captureLengthControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.CaptureLength);
            CTScaleControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.CTScale, null);

            simpleTestLocation1.InitializeControl(ref testSetup);
            simplePreTestNote1.InitializeControl(messagingBL, testSetup);

        }

        private void button1_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void TriggerTypeSelectionChanged(object sender, SelectionChangedEventArgs e)
        {

            try
            {
                // Only trigger-type events are handled. Trigger type 0 hides the pre-trigger
                // length and trigger factor items, and any other value shows them.
                // preTriggerLengthControl is bound only here, not in InitializeGui.
                if (e.TestListItem.ListId == BelmemexTestSetupListItem.TriggerType)
                {
                    if (e.TestListItem.ListValue == 0)
                    {
                        preTriggerLengthControl.Visible = false;
                        triggerFactorControl.Visible = false;
                    }
                    else
                    {
                        preTriggerLengthControl.Visible = true;
                        triggerFactorControl.Visible = true;
                    }
                    preTriggerLengthControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PreTriggerLength);

                }
            }
            catch (Exception ex)
            {
                // The error is displayed and then rethrown to the control that raised the event.
                Debug.DisplayError(ex, "");
                throw;
            }

        }

        #region Save Controls

        private void btnStart_Click(object sender, EventArgs e)
        {
            // With no subscriber, the click only writes a log entry.
            if (RunTestRequested != null)
            {
                RunTestRequested(this, this.testSetup);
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
                // The second argument is passed as null. With no subscriber, nothing happens.
                SaveTestSetupRequested(this, new SaveTestSetupRequestedArgs(this.testSetup, null));
            }
        }
        #endregion

        #endregion

        public void RefreshTestSetup(ITestSetup testSetup)
        {
            // The parameter shadows the field. The incoming setup's data set is handed to the
            // existing setup object, so the controls keep the same reference, and InitializeGui
            // then rebinds them.
            this.testSetup.ResetTestSetupDataSet(testSetup.TestSetupDS);
            InitializeGui();
        }

        #region Open other forms

        public ITestSetup TestSetup
        {
            get { return testSetup; }
            // Replaces the reference without calling InitializeGui, so the controls are not
            // rebound here, unlike in RefreshTestSetup.
            set { testSetup = value; }
        }

        private void simpleTestSetup_Click(object sender, EventArgs e)
        {
            // Wraps a second instance of this form in SimpleTestSetupDisplay and shows it as a
            // modal dialog. Both objects are disposed once the dialog closes.
            using (DCInRushTestSetupForm form = new DCInRushTestSetupForm(ref testSetup, messagingBL))
            {
                form.RunTestRequested = this.RunTestRequested;
                form.SaveTestSetupRequested = this.SaveTestSetupRequested;
                using (SimpleTestSetupDisplay s = new SimpleTestSetupDisplay(form))
                {
                    s.ShowDialog();
                }
            }

        }
        #endregion
    }
}
