namespace MCEGoldGUI.Simplified.TestSetup.BelmemexControls
{
    partial class SimpleTestLocation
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SimpleTestLocation));
            this.cboxTestLocations = new System.Windows.Forms.ComboBox();
            this.lblTestLocation = new System.Windows.Forms.Label();
            this.btnOpenDiagram = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // cboxTestLocations
            // 
            resources.ApplyResources(this.cboxTestLocations, "cboxTestLocations");
            this.cboxTestLocations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboxTestLocations.FormattingEnabled = true;
            this.cboxTestLocations.Name = "cboxTestLocations";
            this.cboxTestLocations.SelectedIndexChanged += new System.EventHandler(this.cboxTestLocations_SelectedIndexChanged);
            // 
            // lblTestLocation
            // 
            resources.ApplyResources(this.lblTestLocation, "lblTestLocation");
            this.lblTestLocation.Name = "lblTestLocation";
            // 
            // btnOpenDiagram
            // 
            resources.ApplyResources(this.btnOpenDiagram, "btnOpenDiagram");
            this.btnOpenDiagram.Name = "btnOpenDiagram";
            this.btnOpenDiagram.UseVisualStyleBackColor = true;
            // 
            // SimpleTestLocation
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnOpenDiagram);
            this.Controls.Add(this.cboxTestLocations);
            this.Controls.Add(this.lblTestLocation);
            this.Name = "SimpleTestLocation";
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.ComboBox cboxTestLocations;
        private System.Windows.Forms.Label lblTestLocation;
        private System.Windows.Forms.Button btnOpenDiagram;
    }
}
