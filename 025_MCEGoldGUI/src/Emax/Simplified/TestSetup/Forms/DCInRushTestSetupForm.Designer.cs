namespace MCEGoldGUI.Emax.Simplified.TestSetup.Forms
{
    partial class DCInRushTestSetupForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DCInRushTestSetupForm));
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.triggerTypeControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.triggerChannelControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.captureLengthControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.preTriggerLengthControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.btnStart = new System.Windows.Forms.Button();
            this.simpleTestSetup = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.tsPanel = new System.Windows.Forms.Panel();
            this.simpleTestLocation1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestLocation();
            this.lineFrequencyControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.probeControl = new MCEGoldGUI.Simplified.TestSetup.SimpleProbeControl();
            this.CTScaleControl = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem();
            this.triggerFactorControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.simplePreTestNote1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimplePreTestNote();
            this.flowLayoutPanel1.SuspendLayout();
            this.tsPanel.SuspendLayout();
            this.SuspendLayout();

            this.flowLayoutPanel1.Controls.Add(this.triggerTypeControl);
            this.flowLayoutPanel1.Controls.Add(this.triggerChannelControl);
            this.flowLayoutPanel1.Controls.Add(this.captureLengthControl);
            this.flowLayoutPanel1.Controls.Add(this.preTriggerLengthControl);
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";

            resources.ApplyResources(this.triggerTypeControl, "triggerTypeControl");
            this.triggerTypeControl.Name = "triggerTypeControl";

            resources.ApplyResources(this.triggerChannelControl, "triggerChannelControl");
            this.triggerChannelControl.Name = "triggerChannelControl";

            resources.ApplyResources(this.captureLengthControl, "captureLengthControl");
            this.captureLengthControl.Name = "captureLengthControl";

            resources.ApplyResources(this.preTriggerLengthControl, "preTriggerLengthControl");
            this.preTriggerLengthControl.Name = "preTriggerLengthControl";

            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "save_64.png");
            this.imageList1.Images.SetKeyName(1, "testselection_64.png");
            this.imageList1.Images.SetKeyName(2, "settings_64.png");

            resources.ApplyResources(this.btnStart, "btnStart");
            this.btnStart.ImageList = this.imageList1;
            this.btnStart.Name = "btnStart";
            this.btnStart.UseVisualStyleBackColor = true;
            this.btnStart.Click += new System.EventHandler(this.btnStart_Click);

            resources.ApplyResources(this.simpleTestSetup, "simpleTestSetup");
            this.simpleTestSetup.ImageList = this.imageList1;
            this.simpleTestSetup.Name = "simpleTestSetup";
            this.simpleTestSetup.UseVisualStyleBackColor = true;
            this.simpleTestSetup.Click += new System.EventHandler(this.simpleTestSetup_Click);

            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.ImageList = this.imageList1;
            this.btnSave.Name = "btnSave";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSaveSetup_Click);

            this.tsPanel.Controls.Add(this.simpleTestLocation1);
            this.tsPanel.Controls.Add(this.lineFrequencyControl);
            this.tsPanel.Controls.Add(this.probeControl);
            this.tsPanel.Controls.Add(this.CTScaleControl);
            this.tsPanel.Controls.Add(this.flowLayoutPanel1);
            this.tsPanel.Controls.Add(this.triggerFactorControl);
            resources.ApplyResources(this.tsPanel, "tsPanel");
            this.tsPanel.Name = "tsPanel";

            resources.ApplyResources(this.simpleTestLocation1, "simpleTestLocation1");
            this.simpleTestLocation1.Name = "simpleTestLocation1";

            resources.ApplyResources(this.lineFrequencyControl, "lineFrequencyControl");
            this.lineFrequencyControl.Name = "lineFrequencyControl";

            resources.ApplyResources(this.probeControl, "probeControl");
            this.probeControl.Name = "probeControl";

            resources.ApplyResources(this.CTScaleControl, "CTScaleControl");
            this.CTScaleControl.Name = "CTScaleControl";

            resources.ApplyResources(this.triggerFactorControl, "triggerFactorControl");
            this.triggerFactorControl.Name = "triggerFactorControl";

            resources.ApplyResources(this.simplePreTestNote1, "simplePreTestNote1");
            this.simplePreTestNote1.Name = "simplePreTestNote1";

            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tsPanel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.simplePreTestNote1);
            this.Controls.Add(this.simpleTestSetup);
            this.Name = "DCInRushTestSetupForm";
            this.flowLayoutPanel1.ResumeLayout(false);
            this.tsPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private MCEGoldGUI.Simplified.TestSetup.SimpleProbeControl probeControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem lineFrequencyControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem triggerTypeControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem triggerChannelControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem captureLengthControl;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem CTScaleControl;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimplePreTestNote simplePreTestNote1;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestLocation simpleTestLocation1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem triggerFactorControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem preTriggerLengthControl;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.Button btnStart;
        private System.Windows.Forms.Button simpleTestSetup;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Panel tsPanel;
    }
}
