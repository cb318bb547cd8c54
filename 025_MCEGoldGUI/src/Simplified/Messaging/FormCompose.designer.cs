namespace MCEGoldGUI.Simplified.Messaging
{
    partial class FormCompose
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCompose));
            this.testLB = new System.Windows.Forms.Label();
            this.subjectLB = new System.Windows.Forms.Label();
            this.assetSectionLB = new System.Windows.Forms.Label();
            this.assetSectionCB = new System.Windows.Forms.ComboBox();
            this.testCB = new System.Windows.Forms.ComboBox();
            this.subjectTB = new System.Windows.Forms.TextBox();
            this.saveBT = new System.Windows.Forms.Button();
            this.closeBT = new System.Windows.Forms.Button();
            this.attachBT = new System.Windows.Forms.Button();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.attachmentDisplayLB = new System.Windows.Forms.Label();
            this.AttachmentsLB = new System.Windows.Forms.Label();
            this.messageRTB = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // testLB
            // 
            resources.ApplyResources(this.testLB, "testLB");
            this.testLB.Name = "testLB";
            // 
            // subjectLB
            // 
            resources.ApplyResources(this.subjectLB, "subjectLB");
            this.subjectLB.Name = "subjectLB";
            // 
            // assetSectionLB
            // 
            resources.ApplyResources(this.assetSectionLB, "assetSectionLB");
            this.assetSectionLB.Name = "assetSectionLB";
            // 
            // assetSectionCB
            // 
            resources.ApplyResources(this.assetSectionCB, "assetSectionCB");
            this.assetSectionCB.BackColor = System.Drawing.Color.White;
            this.assetSectionCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.assetSectionCB.FormattingEnabled = true;
            this.assetSectionCB.Name = "assetSectionCB";
            this.assetSectionCB.SelectedIndexChanged += new System.EventHandler(this.assetSectionCB_SelectedIndexChanged);
            // 
            // testCB
            // 
            resources.ApplyResources(this.testCB, "testCB");
            this.testCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.testCB.FormattingEnabled = true;
            this.testCB.Name = "testCB";
            // 
            // subjectTB
            // 
            this.subjectTB.AcceptsTab = true;
            resources.ApplyResources(this.subjectTB, "subjectTB");
            this.subjectTB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.subjectTB.Name = "subjectTB";
            // 
            // saveBT
            // 
            resources.ApplyResources(this.saveBT, "saveBT");
            this.saveBT.BackColor = System.Drawing.Color.Gainsboro;
            this.saveBT.FlatAppearance.BorderColor = System.Drawing.Color.Black;
            this.saveBT.Name = "saveBT";
            this.saveBT.UseVisualStyleBackColor = false;
            this.saveBT.Click += new System.EventHandler(this.saveBT_Click);
            // 
            // closeBT
            // 
            resources.ApplyResources(this.closeBT, "closeBT");
            this.closeBT.BackColor = System.Drawing.Color.Gainsboro;
            this.closeBT.FlatAppearance.BorderColor = System.Drawing.Color.Black;
            this.closeBT.Name = "closeBT";
            this.closeBT.UseVisualStyleBackColor = false;
            this.closeBT.Click += new System.EventHandler(this.closeBT_Click);
            // 
            // attachBT
            // 
            this.attachBT.BackColor = System.Drawing.Color.Gainsboro;
            this.attachBT.BackgroundImage = global::MCEGoldGUI.Properties.Resources.attachment;
            resources.ApplyResources(this.attachBT, "attachBT");
            this.attachBT.Name = "attachBT";
            this.toolTip1.SetToolTip(this.attachBT, resources.GetString("attachBT.ToolTip"));
            this.attachBT.UseVisualStyleBackColor = false;
            this.attachBT.Click += new System.EventHandler(this.attachBT_Click);
            // 
            // toolTip1
            // 
            this.toolTip1.AutoPopDelay = 5000;
            this.toolTip1.InitialDelay = 100;
            this.toolTip1.ReshowDelay = 100;
            // 
            // attachmentDisplayLB
            // 
            this.attachmentDisplayLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.attachmentDisplayLB, "attachmentDisplayLB");
            this.attachmentDisplayLB.Name = "attachmentDisplayLB";
            // 
            // AttachmentsLB
            // 
            resources.ApplyResources(this.AttachmentsLB, "AttachmentsLB");
            this.AttachmentsLB.Name = "AttachmentsLB";
            // 
            // messageRTB
            // 
            resources.ApplyResources(this.messageRTB, "messageRTB");
            this.messageRTB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.messageRTB.Name = "messageRTB";
            // 
            // FormCompose
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.messageRTB);
            this.Controls.Add(this.AttachmentsLB);
            this.Controls.Add(this.attachmentDisplayLB);
            this.Controls.Add(this.attachBT);
            this.Controls.Add(this.closeBT);
            this.Controls.Add(this.saveBT);
            this.Controls.Add(this.subjectTB);
            this.Controls.Add(this.testCB);
            this.Controls.Add(this.assetSectionCB);
            this.Controls.Add(this.assetSectionLB);
            this.Controls.Add(this.subjectLB);
            this.Controls.Add(this.testLB);
            this.Name = "FormCompose";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private System.Windows.Forms.Label testLB;
        private System.Windows.Forms.Label subjectLB;
        private System.Windows.Forms.Label assetSectionLB;
        private System.Windows.Forms.ComboBox assetSectionCB;
        private System.Windows.Forms.ComboBox testCB;
        private System.Windows.Forms.TextBox subjectTB;
        private System.Windows.Forms.Button saveBT;
        private System.Windows.Forms.Button closeBT;
        private System.Windows.Forms.Button attachBT;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.Label attachmentDisplayLB;
        private System.Windows.Forms.Label AttachmentsLB;
        private System.Windows.Forms.TextBox messageRTB;
    }
}
