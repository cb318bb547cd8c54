namespace MCEGoldGUI.Mce.Simplified.TestSetup
{
    using MCEGoldGUI.Simplified;
    using MCEGoldGUI.Simplified.TestSetup.BelmemexControls;
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;

    partial class PolarizationIndexTestSetupForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PolarizationIndexTestSetupForm));
            this.simplePreTestNote1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimplePreTestNote();
            this.simpleLowLimitShutoff1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleLowLimitShutoff();
            this.simpleTestLocation1 = new MCEGoldGUI.Simplified.TestSetup.BelmemexControls.SimpleTestLocation();
            this.VoltageControl = new MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.btnSave = new System.Windows.Forms.Button();
            this.btnStart = new System.Windows.Forms.Button();
            this.tsPanel = new System.Windows.Forms.Panel();
            this.simpleTestSetup = new System.Windows.Forms.Button();
            this.tsPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // simplePreTestNote1
            // 
            resources.ApplyResources(this.simplePreTestNote1, "simplePreTestNote1");
            this.simplePreTestNote1.Name = "simplePreTestNote1";
            // 
            // simpleLowLimitShutoff1
            // 
            resources.ApplyResources(this.simpleLowLimitShutoff1, "simpleLowLimitShutoff1");
            this.simpleLowLimitShutoff1.Name = "simpleLowLimitShutoff1";
            // 
            // simpleTestLocation1
            // 
            resources.ApplyResources(this.simpleTestLocation1, "simpleTestLocation1");
            this.simpleTestLocation1.Name = "simpleTestLocation1";
            // 
            // VoltageControl
            // 
            resources.ApplyResources(this.VoltageControl, "VoltageControl");
            this.VoltageControl.Name = "VoltageControl";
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
            this.tsPanel.Controls.Add(this.VoltageControl);
            this.tsPanel.Controls.Add(this.simpleLowLimitShutoff1);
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
            // PolarizationIndexTestSetupForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.simpleTestSetup);
            this.Controls.Add(this.tsPanel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.simplePreTestNote1);
            this.Name = "PolarizationIndexTestSetupForm";
            this.tsPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
        private SimplePreTestNote simplePreTestNote1;
        private SimpleLowLimitShutoff simpleLowLimitShutoff1;
        private SimpleTestLocation simpleTestLocation1;
        private MCEGoldGUI.Simplified.TestSetup.SimpleTestSetupListItem VoltageControl;
        private ImageList imageList1;
        private Button btnSave;
        private Button btnStart;
        private Panel tsPanel;
        private Button simpleTestSetup;
    }
}
