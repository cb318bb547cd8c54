namespace MCEGoldGUI.Emax.Simplified.CurrentForms
{
    partial class DemodTimeDomainNotAvailableForm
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
            this.lblNotAvailable = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // lblNotAvailable
            // 
            this.lblNotAvailable.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblNotAvailable.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F);
            this.lblNotAvailable.Location = new System.Drawing.Point(0, 0);
            this.lblNotAvailable.Name = "lblNotAvailable";
            this.lblNotAvailable.Size = new System.Drawing.Size(800, 450);
            this.lblNotAvailable.TabIndex = 0;
            this.lblNotAvailable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // DemodTimeDomainNotAvailableForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(800, 450);
            this.Controls.Add(this.lblNotAvailable);
            this.Name = "DemodTimeDomainNotAvailableForm";
            this.Text = "Time Domain";
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Label lblNotAvailable;
    }
}
