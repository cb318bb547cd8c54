namespace MCEGoldGUI.Emax.Simplified.TestSetup
{
    partial class FormPowerTestSetup
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPowerTestSetup));
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.btnSave = new System.Windows.Forms.Button();
            this.btnStart = new System.Windows.Forms.Button();
            this.tsPanel = new System.Windows.Forms.Panel();
            this.simpleTestSetup = new System.Windows.Forms.Button();
            this.simpleTestLocation1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestLocation();
            this.probeControl = new MCEGoldGUI.Simplified.TestSetup.SimpleProbeControl();
            this.lineFrequencyControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.CTScaleControl = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem();
            this.phaseConfigControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.missingCurrentsControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.phaseSequenceControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.phaseAngleControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.PTScaleControl = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem();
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
            this.tsPanel.Controls.Add(this.probeControl);
            this.tsPanel.Controls.Add(this.lineFrequencyControl);
            this.tsPanel.Controls.Add(this.CTScaleControl);
            this.tsPanel.Controls.Add(this.phaseConfigControl);
            this.tsPanel.Controls.Add(this.missingCurrentsControl);
            this.tsPanel.Controls.Add(this.phaseSequenceControl);
            this.tsPanel.Controls.Add(this.phaseAngleControl);
            this.tsPanel.Controls.Add(this.PTScaleControl);
            resources.ApplyResources(this.tsPanel, "tsPanel");
            this.tsPanel.Name = "tsPanel";
            // 
            // simpleTestSetup
            // 
            resources.ApplyResources(this.simpleTestSetup, "simpleTestSetup");
            this.simpleTestSetup.ImageList = this.imageList1;
            this.simpleTestSetup.Name = "simpleTestSetup";
            this.simpleTestSetup.UseVisualStyleBackColor = true;
            this.simpleTestSetup.Click += new System.EventHandler(this.simpleTestSetup_Click);
            // 
            // simpleTestLocation1
            // 
            resources.ApplyResources(this.simpleTestLocation1, "simpleTestLocation1");
            this.simpleTestLocation1.Name = "simpleTestLocation1";
            // 
            // probeControl
            // 
            resources.ApplyResources(this.probeControl, "probeControl");
            this.probeControl.Name = "probeControl";
            // 
            // lineFrequencyControl
            // 
            resources.ApplyResources(this.lineFrequencyControl, "lineFrequencyControl");
            this.lineFrequencyControl.Name = "lineFrequencyControl";
            // 
            // CTScaleControl
            // 
            resources.ApplyResources(this.CTScaleControl, "CTScaleControl");
            this.CTScaleControl.Name = "CTScaleControl";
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
            // phaseSequenceControl
            // 
            resources.ApplyResources(this.phaseSequenceControl, "phaseSequenceControl");
            this.phaseSequenceControl.Name = "phaseSequenceControl";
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
            // simplePreTestNote1
            // 
            resources.ApplyResources(this.simplePreTestNote1, "simplePreTestNote1");
            this.simplePreTestNote1.Name = "simplePreTestNote1";
            // 
            // FormPowerTestSetup
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tsPanel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.simplePreTestNote1);
            this.Controls.Add(this.simpleTestSetup);
            this.Name = "FormPowerTestSetup";
            this.tsPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private MCEGoldGUI.Simplified.TestSetup.SimpleProbeControl probeControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem lineFrequencyControl;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem CTScaleControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem phaseConfigControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem missingCurrentsControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem phaseSequenceControl;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem phaseAngleControl;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem PTScaleControl;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimplePreTestNote simplePreTestNote1;
        private MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestLocation simpleTestLocation1;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnStart;
        private System.Windows.Forms.Panel tsPanel;
        private System.Windows.Forms.Button simpleTestSetup;
    }
}
