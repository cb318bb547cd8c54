namespace MCEGoldGUI.Simplified.TestSetup.BelmemexControls
{
    partial class SimpleTestNumericItem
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SimpleTestNumericItem));
            this.lblPoint = new System.Windows.Forms.Label();
            this.tboxPointValue = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // lblPoint
            // 
            resources.ApplyResources(this.lblPoint, "lblPoint");
            this.lblPoint.Name = "lblPoint";
            // 
            // tboxPointValue
            // 
            resources.ApplyResources(this.tboxPointValue, "tboxPointValue");
            this.tboxPointValue.Name = "tboxPointValue";
            this.tboxPointValue.TextChanged += new System.EventHandler(this.tboxPointValue_TextChanged);
            // 
            // SimpleTestNumericItem
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tboxPointValue);
            this.Controls.Add(this.lblPoint);
            this.Name = "SimpleTestNumericItem";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label lblPoint;
        private System.Windows.Forms.TextBox tboxPointValue;
    }
}
