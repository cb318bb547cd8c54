/*
 * Lets the user edit an inrush test setup that is held in a shared ITestSetup object. The
 * constructor builds the designer controls and stores the setup and messaging objects.
 * InitializeGui then binds every list, numeric, probe, location, note and voltage control to that
 * setup. Selection changes on the capture type and trigger type controls show or hide dependent
 * items and rebind the length controls. The Start and Save buttons raise events that carry the
 * setup to subscribers. The settings button opens a second instance of this form modally, and that
 * instance shares the setup and the subscribers.
 */
using System;
using System.Windows.Forms;

using ZenroLin;
using ZenroLin.Simplified;
using ZenroLin.Messaging;

using BelteDor;
using BelteDor.Messaging;
using ZenroLin.Emax;
using ZenroLin.Emax.Test;
using MCEGoldGUI.Simplified.TestSetup;
using MCEGoldGUI.Simplified.TestSetup.BelmemexControls;

namespace MCEGoldGUI.Emax.Simplified.TestSetup.Forms
{
    public partial class InRushTestSetupForm : Form, IFormStackable, ITestSetupView
    {

        #region Declarations

        /// <summary>
        /// Every control is bound to this reference. A nested form receives the same object, and
        /// RefreshTestSetup changes its data in place instead of replacing it.
        /// </summary>
        private ITestSetup testSetup;
        private MessagesBL messagingBL;

        #endregion

        #region Events

        /// <summary>
        /// Raised by the Start button with the current setup. A nested form copies this delegate so
        /// that its requests reach the same handlers.
        /// </summary>
        public event EventHandler<ITestSetup> RunTestRequested;
        public event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;

        #endregion

        #region Constructors

        public InRushTestSetupForm(ref ITestSetup _testSetup, MessagesBL _messaging)
        {
            InitializeComponent();
            testSetup = _testSetup;
            messagingBL = _messaging;

            // Binding needs the controls that InitializeComponent creates, so the order of these
            // calls matters.
            InitializeGui();
        }

        #endregion

        #region Interface Members

        public PreTestNote Note
        {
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
            // Each handler is removed before it is added, so repeated calls from RefreshTestSetup
            // never leave duplicate subscriptions. Both handlers are attached before their
            // controls are bound below.
            captureTypeControl.SelectionChanged -= new EventHandler<SelectionChangedEventArgs>(DisplaySixChannelOptions);
            triggerTypeControl.SelectionChanged -= new EventHandler<SelectionChangedEventArgs>(TriggerTypeSelectionChanged);
            captureTypeControl.SelectionChanged += new EventHandler<SelectionChangedEventArgs>(DisplaySixChannelOptions);
            triggerTypeControl.SelectionChanged += new EventHandler<SelectionChangedEventArgs>(TriggerTypeSelectionChanged);

            lineFrequencyControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.LineFreq);
            phaseConfigControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PhaseConfiguration);
            missingCurrentsControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.MissingCurrent);
            captureTypeControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.CaptureType);

            triggerTypeControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.TriggerType);
            triggerChannelControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.TriggerChannel);
            captureLengthControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.CaptureLength);

            CTScaleControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.CTScale, null);
            PTScaleControl.InitializeControl(ref testSetup, BelmemexTestSetupNumericItem.PTScale, null);

            // Pre-trigger length and trigger factor are bound here and also rebound by the
            // selection handlers when the trigger or capture type changes.
            preTriggerLengthControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PreTriggerLength);
            triggerFactorControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.TrendingTriggerSet);

            simpleTestLocation1.InitializeControl(ref testSetup);
            simplePreTestNote1.InitializeControl(messagingBL, testSetup);
            simpleMtap2Voltage1.InitializeControl(ref testSetup);
            // A DCInRushTestSetup hides the voltage control and binds the probe for the DC inrush
            // test type. Any other setup shows the voltage control and uses the inrush analysis
            // type.
            if (testSetup is DCInRushTestSetup)
            {
                simpleMtap2Voltage1.Visible = false;
                probeControl.InitializeControl(ref testSetup, BelmemexTestTypes.DCInrushTest);
            }
            else
            {
                simpleMtap2Voltage1.Visible = true;
                probeControl.InitializeControl(ref testSetup, BelmemexTestTypes.InRushAnalysisTest);
                simpleMtap2Voltage1.InitializeControl(ref testSetup);
            }
         }

        private void TriggerTypeSelectionChanged(object sender, SelectionChangedEventArgs e)
        {

            try
            {
                // On each trigger-type change, capture length and pre-trigger length are rebound
                // against the setup. Then trigger type 0 hides the pre-trigger length and trigger
                // factor items, and any other value shows them.
                if (e.TestListItem.ListId == BelmemexTestSetupListItem.TriggerType)
                {
                    captureLengthControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.CaptureLength);

                    preTriggerLengthControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PreTriggerLength);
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
                }
            }
            catch (Exception ex)
            {
                // The error is displayed and then rethrown to the raising control.
                Debug.DisplayError(ex, "");
                throw;
            }

        }

        private void DisplaySixChannelOptions(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // Capture type 1 hides phase configuration, missing currents and PT scale, and any
                // other value shows them. Afterwards capture length and pre-trigger length are
                // rebound for the new capture type.
                if (e.TestListItem.ListId == BelmemexTestSetupListItem.CaptureType)
                {
                    if (e.TestListItem.ListValue == 1)
                    {
                        phaseConfigControl.Visible = false;
                        missingCurrentsControl.Visible = false;
                        PTScaleControl.Visible = false;
                    }
                    else
                    { 
                        phaseConfigControl.Visible = true;
                        missingCurrentsControl.Visible = true;
                        PTScaleControl.Visible = true;
                    }
                    captureLengthControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.CaptureLength);
                    preTriggerLengthControl.InitializeControl(ref testSetup, BelmemexTestSetupListItem.PreTriggerLength);
  
                }
            }
            catch (Exception ex)
            {
                // The error is displayed but not rethrown, unlike in TriggerTypeSelectionChanged.
                Debug.DisplayError(ex, "");
            }
        }

        #region Save Controls

        private void button1_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void btnStart_Click(object sender, EventArgs e)
        {
            // With no subscriber, the click only logs a message.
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
                // The second argument is always null here. With no subscriber, the call does
                // nothing.
                SaveTestSetupRequested(this, new SaveTestSetupRequestedArgs(this.testSetup, null));
            }
        }

        #endregion

        #endregion

        public void RefreshTestSetup(ITestSetup testSetup)
        {
            // The parameter shadows the field. The incoming data set goes to the existing setup
            // object's reset method, and InitializeGui then rebinds every control and reapplies
            // the DC-or-analysis branch.
            this.testSetup.ResetTestSetupDataSet(testSetup.TestSetupDS);
            InitializeGui();
        }

        #region Open other forms

        public ITestSetup TestSetup
        {
            get { return testSetup; }
            // Setting this swaps the reference without rebinding the controls, unlike
            // RefreshTestSetup.
            set { testSetup = value; }
        }

        

        private void simpleTestSetup_Click(object sender, EventArgs e)
        {
            // Hosts a second instance of this form in SimpleTestSetupDisplay as a modal dialog. It
            // shares this form's setup object and its Start and Save subscribers, and both objects
            // are disposed when the dialog closes.
            using (InRushTestSetupForm form = new InRushTestSetupForm(ref testSetup, messagingBL))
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
