namespace MCEGoldGUI.Simplified.TestSetup
{
    partial class SimpleProbeControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Windows Form Designer generated code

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

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SimpleProbeControl));
            this.cboxProbes = new System.Windows.Forms.ComboBox();
            this.lblProbeSettings = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // cboxProbes
            // 
            resources.ApplyResources(this.cboxProbes, "cboxProbes");
            this.cboxProbes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboxProbes.FormattingEnabled = true;
            this.cboxProbes.Name = "cboxProbes";
            this.cboxProbes.SelectedIndexChanged += new System.EventHandler(this.cboxProbes_SelectedIndexChanged);
            // 
            // lblProbeSettings
            // 
            resources.ApplyResources(this.lblProbeSettings, "lblProbeSettings");
            this.lblProbeSettings.Name = "lblProbeSettings";
            // 
            // SimpleProbeControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.cboxProbes);
            this.Controls.Add(this.lblProbeSettings);
            this.Name = "SimpleProbeControl";
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ComboBox cboxProbes;
        private System.Windows.Forms.Label lblProbeSettings;
        
    }
}
