using belmemex;
using CalreLin;

namespace MCI
{
    partial class VoltageStatusForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                try
                {
                    if (disposing && (components != null))
                    {
                        components.Dispose();
                    }
                }
                finally
                {
                    base.Dispose(disposing);
                }
            }
            else
            {
                base.Dispose(disposing);
            }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(VoltageStatusForm));
            this.ACVoltage = new System.Windows.Forms.Label();
            this.DCVoltage = new System.Windows.Forms.Label();
            this.VoltageStatus = new System.Windows.Forms.Label();
            this.OK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // ACVoltage
            // 
            resources.ApplyResources(this.ACVoltage, "ACVoltage");
            this.ACVoltage.Name = "ACVoltage";
            // 
            // DCVoltage
            // 
            resources.ApplyResources(this.DCVoltage, "DCVoltage");
            this.DCVoltage.Name = "DCVoltage";
            // 
            // VoltageStatus
            // 
            resources.ApplyResources(this.VoltageStatus, "VoltageStatus");
            this.VoltageStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.VoltageStatus.Name = "VoltageStatus";
            // 
            // OK
            // 
            resources.ApplyResources(this.OK, "OK");
            this.OK.Name = "OK";
            this.OK.UseVisualStyleBackColor = true;
            this.OK.Click += new System.EventHandler(this.OK_Click);
            // 
            // VoltageStatusForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.OK);
            this.Controls.Add(this.VoltageStatus);
            this.Controls.Add(this.DCVoltage);
            this.Controls.Add(this.ACVoltage);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "VoltageStatusForm";
            this.TopMost = true;
            this.Load += new System.EventHandler(this.VoltageStatusForm_Load);
            this.ResumeLayout(false);

        }

        #endregion

        unsafe protected CMciVoltageMonitor* m_VoltageMonitor;

        private System.Windows.Forms.Label ACVoltage;
        private System.Windows.Forms.Label DCVoltage;
        private System.Windows.Forms.Label VoltageStatus;
        private System.Windows.Forms.Button OK;
    }
}
