namespace MCEGoldGUI.Mce.Simplified.TestSetup 
{
    using MCEGoldGUI.Simplified;
    using MCEGoldGUI.Simplified.TestSetup;
    using MCEGoldGUI.Simplified.TestSetup.BelmemexControls;
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    partial class ACStandardTestSetupForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ACStandardTestSetupForm));
            this.simpleLowLimitShutoff1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleLowLimitShutoff();
            this.simplePreTestNote1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimplePreTestNote();
            this.chargeTimeControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.VoltageControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.testFrequencyControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.motorTemperatureControl = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestNumericItem();
            this.simpleTestLocation1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestLocation();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.cboxPerformRTG = new System.Windows.Forms.CheckBox();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.btnSave = new System.Windows.Forms.Button();
            this.btnStart = new System.Windows.Forms.Button();
            this.simpleTestSetup = new System.Windows.Forms.Button();
            this.tsPanel = new System.Windows.Forms.Panel();
            this.flowLayoutPanel1.SuspendLayout();
            this.tsPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // simpleLowLimitShutoff1
            // 
            resources.ApplyResources(this.simpleLowLimitShutoff1, "simpleLowLimitShutoff1");
            this.simpleLowLimitShutoff1.Name = "simpleLowLimitShutoff1";
            // 
            // simplePreTestNote1
            // 
            resources.ApplyResources(this.simplePreTestNote1, "simplePreTestNote1");
            this.simplePreTestNote1.Name = "simplePreTestNote1";
            // 
            // chargeTimeControl
            // 
            resources.ApplyResources(this.chargeTimeControl, "chargeTimeControl");
            this.chargeTimeControl.Name = "chargeTimeControl";
            // 
            // VoltageControl
            // 
            resources.ApplyResources(this.VoltageControl, "VoltageControl");
            this.VoltageControl.Name = "VoltageControl";
            // 
            // testFrequencyControl
            // 
            this.testFrequencyControl.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.testFrequencyControl, "testFrequencyControl");
            this.testFrequencyControl.Name = "testFrequencyControl";
            // 
            // motorTemperatureControl
            // 
            resources.ApplyResources(this.motorTemperatureControl, "motorTemperatureControl");
            this.motorTemperatureControl.Name = "motorTemperatureControl";
            // 
            // simpleTestLocation1
            // 
            resources.ApplyResources(this.simpleTestLocation1, "simpleTestLocation1");
            this.simpleTestLocation1.Name = "simpleTestLocation1";
            // 
            // flowLayoutPanel1
            // 
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.BackColor = System.Drawing.SystemColors.Control;
            this.flowLayoutPanel1.Controls.Add(this.testFrequencyControl);
            this.flowLayoutPanel1.Controls.Add(this.simpleLowLimitShutoff1);
            this.flowLayoutPanel1.Controls.Add(this.VoltageControl);
            this.flowLayoutPanel1.Controls.Add(this.motorTemperatureControl);
            this.flowLayoutPanel1.Controls.Add(this.chargeTimeControl);
            this.flowLayoutPanel1.Controls.Add(this.cboxPerformRTG);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // cboxPerformRTG
            // 
            resources.ApplyResources(this.cboxPerformRTG, "cboxPerformRTG");
            this.cboxPerformRTG.Name = "cboxPerformRTG";
            this.cboxPerformRTG.UseVisualStyleBackColor = true;
            this.cboxPerformRTG.CheckedChanged += new System.EventHandler(this.cboxPerformRTG_CheckedChanged);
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
            // simpleTestSetup
            // 
            resources.ApplyResources(this.simpleTestSetup, "simpleTestSetup");
            this.simpleTestSetup.ImageList = this.imageList1;
            this.simpleTestSetup.Name = "simpleTestSetup";
            this.simpleTestSetup.UseVisualStyleBackColor = true;
            this.simpleTestSetup.Click += new System.EventHandler(this.simpleTestSetup_Click);
            // 
            // tsPanel
            // 
            resources.ApplyResources(this.tsPanel, "tsPanel");
            this.tsPanel.Controls.Add(this.simpleTestLocation1);
            this.tsPanel.Controls.Add(this.flowLayoutPanel1);
            this.tsPanel.Name = "tsPanel";
            // 
            // ACStandardTestSetupForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tsPanel);
            this.Controls.Add(this.simpleTestSetup);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.simplePreTestNote1);
            this.Name = "ACStandardTestSetupForm";
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.tsPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
        private SimpleLowLimitShutoff simpleLowLimitShutoff1;
        private SimplePreTestNote simplePreTestNote1;
        private SimpleTestSetupListItem chargeTimeControl;
        private SimpleTestSetupListItem VoltageControl;
        private SimpleTestLocation simpleTestLocation1;
        private FlowLayoutPanel flowLayoutPanel1;
        private SimpleTestSetupListItem testFrequencyControl;
        private SimpleTestNumericItem motorTemperatureControl;
        private CheckBox cboxPerformRTG;
        private ImageList imageList1;
        private Button btnSave;
        private Button btnStart;
        private Button simpleTestSetup;
        private Panel tsPanel;
    }
}
