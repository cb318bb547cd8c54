namespace MCEGoldGUI.Emax.Simplified.TestSetup.Forms
{
    partial class InRushTestSetupForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(InRushTestSetupForm));
            this.simpleMtap2Voltage1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleMtap2Voltage();
            this.simpleTestLocation1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestLocation();
            this.simplePreTestNote1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimplePreTestNote();
            this.PTScaleControl = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem();
            this.CTScaleControl = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem();
            this.captureLengthControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.triggerChannelControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.triggerTypeControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.captureTypeControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.probeControl = new MCEGoldGUI.Simplified.TestSetup.SimpleProbeControl();
            this.lineFrequencyControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.missingCurrentsControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.phaseConfigControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.preTriggerLengthControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.triggerFactorControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.btnSave = new System.Windows.Forms.Button();
            this.btnStart = new System.Windows.Forms.Button();
            this.tsPanel = new System.Windows.Forms.Panel();
            this.simpleTestSetup = new System.Windows.Forms.Button();
            this.tsPanel.SuspendLayout();
            this.SuspendLayout();

            resources.ApplyResources(this.simpleMtap2Voltage1, "simpleMtap2Voltage1");
            this.simpleMtap2Voltage1.Name = "simpleMtap2Voltage1";

            resources.ApplyResources(this.simpleTestLocation1, "simpleTestLocation1");
            this.simpleTestLocation1.Name = "simpleTestLocation1";

            resources.ApplyResources(this.simplePreTestNote1, "simplePreTestNote1");
            this.simplePreTestNote1.Name = "simplePreTestNote1";

            resources.ApplyResources(this.PTScaleControl, "PTScaleControl");
            this.PTScaleControl.Name = "PTScaleControl";

            resources.ApplyResources(this.CTScaleControl, "CTScaleControl");
            this.CTScaleControl.Name = "CTScaleControl";

            resources.ApplyResources(this.captureLengthControl, "captureLengthControl");
            this.captureLengthControl.Name = "captureLengthControl";

            resources.ApplyResources(this.triggerChannelControl, "triggerChannelControl");
            this.triggerChannelControl.Name = "triggerChannelControl";

            resources.ApplyResources(this.triggerTypeControl, "triggerTypeControl");
            this.triggerTypeControl.Name = "triggerTypeControl";

            resources.ApplyResources(this.captureTypeControl, "captureTypeControl");
            this.captureTypeControl.Name = "captureTypeControl";

            resources.ApplyResources(this.probeControl, "probeControl");
            this.probeControl.Name = "probeControl";

            resources.ApplyResources(this.lineFrequencyControl, "lineFrequencyControl");
            this.lineFrequencyControl.Name = "lineFrequencyControl";

            resources.ApplyResources(this.missingCurrentsControl, "missingCurrentsControl");
            this.missingCurrentsControl.Name = "missingCurrentsControl";

            resources.ApplyResources(this.phaseConfigControl, "phaseConfigControl");
            this.phaseConfigControl.Name = "phaseConfigControl";

            resources.ApplyResources(this.preTriggerLengthControl, "preTriggerLengthControl");
            this.preTriggerLengthControl.Name = "preTriggerLengthControl";

            resources.ApplyResources(this.triggerFactorControl, "triggerFactorControl");
            this.triggerFactorControl.Name = "triggerFactorControl";

            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "save_64.png");
            this.imageList1.Images.SetKeyName(1, "testselection_64.png");
            this.imageList1.Images.SetKeyName(2, "settings_64.png");

            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.ImageList = this.imageList1;
            this.btnSave.Name = "btnSave";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSaveSetup_Click);

            resources.ApplyResources(this.btnStart, "btnStart");
            this.btnStart.ImageList = this.imageList1;
            this.btnStart.Name = "btnStart";
            this.btnStart.UseVisualStyleBackColor = true;
            this.btnStart.Click += new System.EventHandler(this.btnStart_Click);

            this.tsPanel.Controls.Add(this.simpleTestLocation1);
            this.tsPanel.Controls.Add(this.phaseConfigControl);
            this.tsPanel.Controls.Add(this.missingCurrentsControl);
            this.tsPanel.Controls.Add(this.triggerFactorControl);
            this.tsPanel.Controls.Add(this.lineFrequencyControl);
            this.tsPanel.Controls.Add(this.preTriggerLengthControl);
            this.tsPanel.Controls.Add(this.probeControl);
            this.tsPanel.Controls.Add(this.simpleMtap2Voltage1);
            this.tsPanel.Controls.Add(this.captureTypeControl);
            this.tsPanel.Controls.Add(this.triggerTypeControl);
            this.tsPanel.Controls.Add(this.triggerChannelControl);
            this.tsPanel.Controls.Add(this.PTScaleControl);
            this.tsPanel.Controls.Add(this.captureLengthControl);
            this.tsPanel.Controls.Add(this.CTScaleControl);
            resources.ApplyResources(this.tsPanel, "tsPanel");
            this.tsPanel.Name = "tsPanel";

            resources.ApplyResources(this.simpleTestSetup, "simpleTestSetup");
            this.simpleTestSetup.ImageList = this.imageList1;
            this.simpleTestSetup.Name = "simpleTestSetup";
            this.simpleTestSetup.UseVisualStyleBackColor = true;
            this.simpleTestSetup.Click += new System.EventHandler(this.simpleTestSetup_Click);

            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tsPanel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.simplePreTestNote1);
            this.Controls.Add(this.simpleTestSetup);
            this.Name = "InRushTestSetupForm";
            this.tsPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private MCEGoldGUI.Simplified.TestSetup.SimpleProbeControl probeControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem lineFrequencyControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem missingCurrentsControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem phaseConfigControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem captureTypeControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem triggerTypeControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem triggerChannelControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem captureLengthControl;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem CTScaleControl;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem PTScaleControl;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimplePreTestNote simplePreTestNote1;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestLocation simpleTestLocation1;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleMtap2Voltage simpleMtap2Voltage1;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem preTriggerLengthControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem triggerFactorControl;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnStart;
        private System.Windows.Forms.Panel tsPanel;
        private System.Windows.Forms.Button simpleTestSetup;
    }
}
