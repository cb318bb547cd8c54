namespace MCEGoldGUI.Emax.Simplified.CurrentForms {

    partial class CurrentFormsContainer {

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CurrentFormsContainer));
            this.btnSpectrum = new System.Windows.Forms.Button();
            this.btnTimeDomain = new System.Windows.Forms.Button();
            this.formContainerPanel = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // btnSpectrum
            // 
            resources.ApplyResources(this.btnSpectrum, "btnSpectrum");
            this.btnSpectrum.Name = "btnSpectrum";
            this.btnSpectrum.UseVisualStyleBackColor = true;
            // 
            // btnTimeDomain
            // 
            resources.ApplyResources(this.btnTimeDomain, "btnTimeDomain");
            this.btnTimeDomain.Name = "btnTimeDomain";
            this.btnTimeDomain.UseVisualStyleBackColor = true;
            // 
            // formContainerPanel
            // 
            resources.ApplyResources(this.formContainerPanel, "formContainerPanel");
            this.formContainerPanel.BackColor = System.Drawing.SystemColors.ActiveCaption;
            this.formContainerPanel.Name = "formContainerPanel";
            // 
            // CurrentFormsContainer
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.formContainerPanel);
            this.Controls.Add(this.btnTimeDomain);
            this.Controls.Add(this.btnSpectrum);
            this.Name = "CurrentFormsContainer";
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Button btnSpectrum;
        private System.Windows.Forms.Button btnTimeDomain;
        private System.Windows.Forms.Panel formContainerPanel;
    }
}
