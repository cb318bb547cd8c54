namespace MCEGoldGUI.Simplified.TestSetup.BelmemexControls
{
    partial class SimpleMtap2Voltage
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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SimpleMtap2Voltage));
            this.cboxUseMtap2Voltage = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // cboxUseMtap2Voltage
            // 
            resources.ApplyResources(this.cboxUseMtap2Voltage, "cboxUseMtap2Voltage");
            this.cboxUseMtap2Voltage.Name = "cboxUseMtap2Voltage";
            this.cboxUseMtap2Voltage.UseVisualStyleBackColor = true;
            this.cboxUseMtap2Voltage.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
            // 
            // SimpleMtap2Voltage
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.cboxUseMtap2Voltage);
            this.Name = "SimpleMtap2Voltage";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.CheckBox cboxUseMtap2Voltage;

    }
}
