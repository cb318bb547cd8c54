namespace MCEGoldGUI.Emax.Simplified.PowerForms {

    partial class PowerFormsContainer {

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PowerFormsContainer));
            this.btnPhasor = new System.Windows.Forms.Button();
            this.btnResults = new System.Windows.Forms.Button();
            this.btnPowerHarmonics = new System.Windows.Forms.Button();
            this.btnPowerFFT = new System.Windows.Forms.Button();
            this.btnInstant = new System.Windows.Forms.Button();
            this.btnVHarmonics = new System.Windows.Forms.Button();
            this.btnVFFT = new System.Windows.Forms.Button();
            this.btnTimeDomain = new System.Windows.Forms.Button();
            this.formContainerPanel = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // btnPhasor
            // 
            resources.ApplyResources(this.btnPhasor, "btnPhasor");
            this.btnPhasor.Name = "btnPhasor";
            this.btnPhasor.UseVisualStyleBackColor = true;
            // 
            // btnResults
            // 
            resources.ApplyResources(this.btnResults, "btnResults");
            this.btnResults.Name = "btnResults";
            this.btnResults.UseVisualStyleBackColor = true;
            // 
            // btnPowerHarmonics
            // 
            resources.ApplyResources(this.btnPowerHarmonics, "btnPowerHarmonics");
            this.btnPowerHarmonics.Name = "btnPowerHarmonics";
            this.btnPowerHarmonics.UseVisualStyleBackColor = true;
            // 
            // btnPowerFFT
            // 
            resources.ApplyResources(this.btnPowerFFT, "btnPowerFFT");
            this.btnPowerFFT.Name = "btnPowerFFT";
            this.btnPowerFFT.UseVisualStyleBackColor = true;
            // 
            // btnInstant
            // 
            resources.ApplyResources(this.btnInstant, "btnInstant");
            this.btnInstant.Name = "btnInstant";
            this.btnInstant.UseVisualStyleBackColor = true;
            // 
            // btnVHarmonics
            // 
            resources.ApplyResources(this.btnVHarmonics, "btnVHarmonics");
            this.btnVHarmonics.Name = "btnVHarmonics";
            this.btnVHarmonics.UseVisualStyleBackColor = true;
            // 
            // btnVFFT
            // 
            resources.ApplyResources(this.btnVFFT, "btnVFFT");
            this.btnVFFT.Name = "btnVFFT";
            this.btnVFFT.UseVisualStyleBackColor = true;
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
            // PowerFormsContainer
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.formContainerPanel);
            this.Controls.Add(this.btnTimeDomain);
            this.Controls.Add(this.btnVFFT);
            this.Controls.Add(this.btnVHarmonics);
            this.Controls.Add(this.btnInstant);
            this.Controls.Add(this.btnPowerFFT);
            this.Controls.Add(this.btnPowerHarmonics);
            this.Controls.Add(this.btnResults);
            this.Controls.Add(this.btnPhasor);
            this.Name = "PowerFormsContainer";
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Button btnPhasor;
        private System.Windows.Forms.Button btnResults;
        private System.Windows.Forms.Button btnPowerHarmonics;
        private System.Windows.Forms.Button btnPowerFFT;
        private System.Windows.Forms.Button btnInstant;
        private System.Windows.Forms.Button btnVHarmonics;
        private System.Windows.Forms.Button btnVFFT;
        private System.Windows.Forms.Button btnTimeDomain;
        private System.Windows.Forms.Panel formContainerPanel;
    }
}
