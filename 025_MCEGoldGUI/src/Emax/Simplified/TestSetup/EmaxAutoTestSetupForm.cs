/*
 * Binds a set of setup controls to one shared ITestSetup object and passes Start and Save presses
 * to the subscribers of RunTestRequested and SaveTestSetupRequested. The constructor builds the
 * controls and then binds them through InitializeGui. The same rebinding runs when the TestSetup
 * property is replaced or when RefreshTestSetup loads new data into the existing setup. Choosing a
 * phase connection shows or hides the phase-angle control. The settings button opens a second
 * instance of this form over the same setup in a modal window, and that instance shares the
 * current event subscribers.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using MCEGoldGUI.Simplified.TestSetup;
using MCEGoldGUI.Simplified.TestSetup.BelmemexControls;
using ZenroLin;
using ZenroLin.AssetManager;
using ZenroLin.Messaging;
using ZenroLin.Simplified;
using BelteDor.Messaging;

namespace MCEGoldGUI.Emax.Simplified.TestSetup
{
    public class EmaxAutoTestSetupForm : Form, IFormStackable, ITestSetupView
    {
        /// <summary>
        /// Every child control is handed this reference in InitializeGui, so assigning a new object
        /// here without calling InitializeGui again would leave the controls editing the old one.
        /// </summary>
        private ITestSetup testSetup;
        private MessagesBL messagingBL;
        private SimpleTestSetupListItem phaseConfigControl;
        private SimpleTestSetupListItem missingCurrentsControl;
        private SimpleTestSetupListItem phaseSequenceControl;
        private SimpleTestSetupListItem lineFrequencyControl;
        private SimpleTestSetupListItem phaseAngleControl;
        private SimpleProbeControl probeControl;
        private SimpleTestNumericItem CTScaleControl;
        private SimpleTestNumericItem PTScaleControl;
        private SimplePreTestNote simplePreTestNote1;
        private SimpleTestLocation simpleTestLocation1;
        private SimpleMtap2Voltage simpleMtap2Voltage1;
        private ImageList imageList1;
        private Button btnSave;
        private Button btnStart;
        private Panel tsPanel;
        private Button simpleTestSetup;
        private IContainer components = null;

        public event EventHandler<ITestSetup> RunTestRequested;
        public event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;

        /// <summary>
        /// The field stores a copy of the reference, so reassigning the caller's variable later
        /// does not reach this form. InitializeComponent must run first because InitializeGui uses
        /// the controls it creates.
        /// </summary>
        public EmaxAutoTestSetupForm(ref ITestSetup _testSetup, MessagesBL _messaging)
        {
            InitializeComponent();
            this.testSetup = _testSetup;
            messagingBL = _messaging;
            InitializeGui();
        }

        public void CloseFormStackable()
        {
            this.Close();
        }

        private void InitializeGui()
        {
            // InitializeGui runs again from RefreshTestSetup and from the TestSetup setter.
            // Removing the handler before adding it keeps exactly one subscription, so
            // DisplayPhaseAngle runs once per selection.
            this.phaseConfigControl.SelectionChanged -= new EventHandler<MCEGoldGUI.Simplified.TestSetup.SelectionChangedEventArgs>(DisplayPhaseAngle);
            this.phaseConfigControl.SelectionChanged += new EventHandler<MCEGoldGUI.Simplified.TestSetup.SelectionChangedEventArgs>(DisplayPhaseAngle);           
            // The probe control is keyed by the setup's own TestType, while the list and numeric
            // controls are keyed by a fixed item id.
            this.probeControl.InitializeControl(ref this.testSetup, this.testSetup.TestType);
            this.lineFrequencyControl.InitializeControl(ref this.testSetup, BelmemexTestSetupListItem.LineFrequency);
            this.phaseConfigControl.InitializeControl(ref this.testSetup, BelmemexTestSetupListItem.PhaseConnections);
            this.missingCurrentsControl.InitializeControl(ref this.testSetup, BelmemexTestSetupListItem.MissingCh);
            this.phaseSequenceControl.InitializeControl(ref this.testSetup, BelmemexTestSetupListItem.PhaseSequence);
            this.phaseAngleControl.InitializeControl(ref this.testSetup, BelmemexTestSetupListItem.PhaseAngle);
            this.CTScaleControl.InitializeControl(ref this.testSetup, BelmemexTestSetupNumericItem.CTScale, null);
            this.PTScaleControl.InitializeControl(ref this.testSetup, BelmemexTestSetupNumericItem.PTScale, null);
            this.simpleTestLocation1.InitializeControl(ref this.testSetup);
            this.simplePreTestNote1.InitializeControl(this.messagingBL, this.testSetup);
            this.simpleMtap2Voltage1.InitializeControl(ref testSetup);

        }

        private void DisplayPhaseAngle(object sender, MCEGoldGUI.Simplified.TestSetup.SelectionChangedEventArgs e)
        {
            try
            {
                // Selection events for any other list id leave the phase-angle visibility
                // unchanged.
                if (e.TestListItem.ListId == BelmemexTestSetupListItem.PhaseConnections)
                {
                    // A ListValue of exactly 2 hides the phase-angle control, and every other
                    // value shows it again.
                    if (e.TestListItem.ListValue == 2d)
                    {
                        this.phaseAngleControl.Visible = false;
                    }
                    else
                    {
                        this.phaseAngleControl.Visible = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures, such as a null TestListItem, are reported here instead of propagating
                // into the control that raised the event.
                Util.Debug.DisplayError(ex, "");
            }
        }

        private void button1_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void btnStart_Click(object sender, EventArgs e)
        {
            // If nothing has subscribed, pressing Start only writes a log line and no test is
            // requested.
            if (RunTestRequested != null)
            {
                RunTestRequested(this, this.testSetup);
            }
            else
            {
                Util.Debug.Info("RunTestRequested was null");
            }
        }

        private void btnSaveSetup_Click(object sender, EventArgs e)
        {
            this.saveTestSetup();
        }

        /// <summary>
        /// Public so a container can save without a button press. With no subscriber the call does
        /// nothing. The note sent with the setup is read from simplePreTestNote1 at the moment of
        /// the call.
        /// </summary>
        public void saveTestSetup()
        {         
            if (SaveTestSetupRequested != null)
            {
                SaveTestSetupRequested(this, new SaveTestSetupRequestedArgs(testSetup, this.simplePreTestNote1.Note));
            }
        }

        public void RefreshTestSetup(ITestSetup testSetup)
        {
            // Only the data set inside the existing object is replaced, not the reference, so the
            // caller and the child controls keep working with the same instance. The controls are
            // then rebound to show the new data.
            this.testSetup.ResetTestSetupDataSet(testSetup.TestSetupDS);
            InitializeGui();
        }

        public PreTestNote Note
        {
            get => this.simplePreTestNote1.Note;
            set => this.simplePreTestNote1.Refresh();
        }

        public ITestSetup TestSetup
        {
            get => this.testSetup;
            // Replacing the reference rebinds every child control to the new setup.
            set
            {
                this.testSetup = value;
                InitializeGui();
            }
        }

        private void simpleTestSetup_Click(object sender, EventArgs e)
        {
            var emaxTestSetupForm = new EmaxAutoTestSetupForm(ref this.testSetup, this.messagingBL);
            // Inside the same class, event fields of another instance can be assigned directly.
            // This copies the current subscriber lists, so the nested form raises the same
            // callbacks, but handlers added to this form later are not passed on.
            emaxTestSetupForm.RunTestRequested = this.RunTestRequested;
            emaxTestSetupForm.SaveTestSetupRequested = this.SaveTestSetupRequested;
            var simplifiedGui = new Forms.SimpleTestSetupDisplay(emaxTestSetupForm);
            // ShowDialog blocks until the user closes the display. Both the display and the nested
            // form are then disposed, because a modally shown form is not disposed automatically
            // when it closes.
            simplifiedGui.ShowDialog();
            simplifiedGui.Dispose();
            emaxTestSetupForm.Dispose();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EmaxAutoTestSetupForm));
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.btnSave = new System.Windows.Forms.Button();
            this.btnStart = new System.Windows.Forms.Button();
            this.tsPanel = new System.Windows.Forms.Panel();
            this.simpleTestLocation1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestLocation();
            this.phaseConfigControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.missingCurrentsControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.simpleMtap2Voltage1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleMtap2Voltage();
            this.phaseSequenceControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.lineFrequencyControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.phaseAngleControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.PTScaleControl = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem();
            this.probeControl = new MCEGoldGUI.Simplified.TestSetup.SimpleProbeControl();
            this.CTScaleControl = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem();
            this.simpleTestSetup = new System.Windows.Forms.Button();
            this.simplePreTestNote1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimplePreTestNote();
            this.tsPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "save_64.png");
            this.imageList1.Images.SetKeyName(1, "testselection_64.png");
            this.imageList1.Images.SetKeyName(2, "settings_64.png");
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.ImageList = this.imageList1;
            this.btnSave.Name = "btnSave";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSaveSetup_Click);
            // 
            // btnStart
            // 
            resources.ApplyResources(this.btnStart, "btnStart");
            this.btnStart.ImageList = this.imageList1;
            this.btnStart.Name = "btnStart";
            this.btnStart.UseVisualStyleBackColor = true;
            this.btnStart.Click += new System.EventHandler(this.btnStart_Click);
            // 
            // tsPanel
            // 
            this.tsPanel.Controls.Add(this.simpleTestLocation1);
            this.tsPanel.Controls.Add(this.phaseConfigControl);
            this.tsPanel.Controls.Add(this.missingCurrentsControl);
            this.tsPanel.Controls.Add(this.simpleMtap2Voltage1);
            this.tsPanel.Controls.Add(this.phaseSequenceControl);
            this.tsPanel.Controls.Add(this.lineFrequencyControl);
            this.tsPanel.Controls.Add(this.phaseAngleControl);
            this.tsPanel.Controls.Add(this.PTScaleControl);
            this.tsPanel.Controls.Add(this.probeControl);
            this.tsPanel.Controls.Add(this.CTScaleControl);
            resources.ApplyResources(this.tsPanel, "tsPanel");
            this.tsPanel.Name = "tsPanel";
            // 
            // simpleTestLocation1
            // 
            resources.ApplyResources(this.simpleTestLocation1, "simpleTestLocation1");
            this.simpleTestLocation1.Name = "simpleTestLocation1";
            // 
            // phaseConfigControl
            // 
            resources.ApplyResources(this.phaseConfigControl, "phaseConfigControl");
            this.phaseConfigControl.Name = "phaseConfigControl";
            // 
            // missingCurrentsControl
            // 
            resources.ApplyResources(this.missingCurrentsControl, "missingCurrentsControl");
            this.missingCurrentsControl.Name = "missingCurrentsControl";
            // 
            // simpleMtap2Voltage1
            // 
            resources.ApplyResources(this.simpleMtap2Voltage1, "simpleMtap2Voltage1");
            this.simpleMtap2Voltage1.Name = "simpleMtap2Voltage1";
            // 
            // phaseSequenceControl
            // 
            resources.ApplyResources(this.phaseSequenceControl, "phaseSequenceControl");
            this.phaseSequenceControl.Name = "phaseSequenceControl";
            // 
            // lineFrequencyControl
            // 
            resources.ApplyResources(this.lineFrequencyControl, "lineFrequencyControl");
            this.lineFrequencyControl.Name = "lineFrequencyControl";
            // 
            // phaseAngleControl
            // 
            resources.ApplyResources(this.phaseAngleControl, "phaseAngleControl");
            this.phaseAngleControl.Name = "phaseAngleControl";
            // 
            // PTScaleControl
            // 
            resources.ApplyResources(this.PTScaleControl, "PTScaleControl");
            this.PTScaleControl.Name = "PTScaleControl";
            // 
            // probeControl
            // 
            resources.ApplyResources(this.probeControl, "probeControl");
            this.probeControl.Name = "probeControl";
            // 
            // CTScaleControl
            // 
            resources.ApplyResources(this.CTScaleControl, "CTScaleControl");
            this.CTScaleControl.Name = "CTScaleControl";
            // 
            // simpleTestSetup
            // 
            resources.ApplyResources(this.simpleTestSetup, "simpleTestSetup");
            this.simpleTestSetup.ImageList = this.imageList1;
            this.simpleTestSetup.Name = "simpleTestSetup";
            this.simpleTestSetup.UseVisualStyleBackColor = true;
            this.simpleTestSetup.Click += new System.EventHandler(this.simpleTestSetup_Click);
            // 
            // simplePreTestNote1
            // 
            resources.ApplyResources(this.simplePreTestNote1, "simplePreTestNote1");
            this.simplePreTestNote1.Name = "simplePreTestNote1";
            // 
            // EmaxAutoTestSetupForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tsPanel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.simplePreTestNote1);
            this.Controls.Add(this.simpleTestSetup);
            this.Name = "EmaxAutoTestSetupForm";
            this.tsPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
