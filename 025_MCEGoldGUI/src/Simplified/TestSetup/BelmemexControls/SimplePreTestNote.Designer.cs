namespace MCEGoldGUI.Simplified.TestSetup.BelmemexControls
{
    partial class SimplePreTestNote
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SimplePreTestNote));
            this.btnViewMessage = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // btnViewMessage
            // 
            resources.ApplyResources(this.btnViewMessage, "btnViewMessage");
            this.btnViewMessage.ImageList = this.imageList1;
            this.btnViewMessage.Name = "btnViewMessage";
            this.toolTip1.SetToolTip(this.btnViewMessage, resources.GetString("btnViewMessage.ToolTip"));
            this.btnViewMessage.UseVisualStyleBackColor = true;
            this.btnViewMessage.Click += new System.EventHandler(this.btnViewMessage_Click);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "message_exists");
            this.imageList1.Images.SetKeyName(1, "add_message");
            this.imageList1.Images.SetKeyName(2, "post_it_note.png");
            this.imageList1.Images.SetKeyName(3, "pret_test_notes.png");
            this.imageList1.Images.SetKeyName(4, "pret_test_notes_exist.png");
            this.imageList1.Images.SetKeyName(5, "pret_test_notes_exist (2).png");
            // 
            // toolTip1
            // 
            this.toolTip1.OwnerDraw = true;
            this.toolTip1.Draw += new System.Windows.Forms.DrawToolTipEventHandler(this.toolTip1_Draw);
            this.toolTip1.Popup += new System.Windows.Forms.PopupEventHandler(this.toolTip1_Popup);
            // 
            // SimplePreTestNote
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnViewMessage);
            this.Name = "SimplePreTestNote";
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnViewMessage;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.ImageList imageList1;
    }
}
