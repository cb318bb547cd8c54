namespace MCEGoldGUI.Simplified
{
    partial class SimpleContainer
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
            this.navigationPanel = new System.Windows.Forms.Panel();
            this.btnHome = new System.Windows.Forms.Button();
            this.btnBack = new System.Windows.Forms.Button();
            this.btnExit = new System.Windows.Forms.Button();
            this.btnEmaxTest = new System.Windows.Forms.Button();
            this.btnMceTest = new System.Windows.Forms.Button();
            this.btnTestHistory = new System.Windows.Forms.Button();
            this.btnFaultZone = new System.Windows.Forms.Button();
            this.btnMessageCenter = new System.Windows.Forms.Button();
            this.btnComposeMessage = new System.Windows.Forms.Button();
            this.btnSchedules = new System.Windows.Forms.Button();
            this.assetPanel = new System.Windows.Forms.Panel();
            this.lblAssetName = new System.Windows.Forms.Label();
            this.lblConditionCode = new System.Windows.Forms.Label();
            this.lblNameplate = new System.Windows.Forms.Label();
            this.selectionTestSetupSummary1 = new MCEGoldGUI.UserControls.SelectionTestSetupSummary();
            this.mainPanel = new System.Windows.Forms.Panel();
            this.navigationPanel.SuspendLayout();
            this.assetPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // navigationPanel
            // 
            this.navigationPanel.Controls.Add(this.btnHome);
            this.navigationPanel.Controls.Add(this.btnBack);
            this.navigationPanel.Controls.Add(this.btnExit);
            this.navigationPanel.Controls.Add(this.btnEmaxTest);
            this.navigationPanel.Controls.Add(this.btnMceTest);
            this.navigationPanel.Controls.Add(this.btnTestHistory);
            this.navigationPanel.Controls.Add(this.btnFaultZone);
            this.navigationPanel.Controls.Add(this.btnMessageCenter);
            this.navigationPanel.Controls.Add(this.btnComposeMessage);
            this.navigationPanel.Controls.Add(this.btnSchedules);
            this.navigationPanel.Dock = System.Windows.Forms.DockStyle.Left;
            this.navigationPanel.Location = new System.Drawing.Point(0, 0);
            this.navigationPanel.Name = "navigationPanel";
            this.navigationPanel.Size = new System.Drawing.Size(140, 700);
            this.navigationPanel.TabIndex = 0;
            // 
            // btnHome
            // 
            this.btnHome.Location = new System.Drawing.Point(8, 8);
            this.btnHome.Name = "btnHome";
            this.btnHome.Size = new System.Drawing.Size(124, 52);
            this.btnHome.TabIndex = 0;
            this.btnHome.Text = "Home";
            this.btnHome.UseVisualStyleBackColor = true;
            this.btnHome.Click += new System.EventHandler(this.btnHome_Click);
            // 
            // btnBack
            // 
            this.btnBack.Location = new System.Drawing.Point(8, 68);
            this.btnBack.Name = "btnBack";
            this.btnBack.Size = new System.Drawing.Size(124, 52);
            this.btnBack.TabIndex = 1;
            this.btnBack.Text = "Back";
            this.btnBack.UseVisualStyleBackColor = true;
            this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
            // 
            // btnExit
            // 
            this.btnExit.Location = new System.Drawing.Point(8, 68);
            this.btnExit.Name = "btnExit";
            this.btnExit.Size = new System.Drawing.Size(124, 52);
            this.btnExit.TabIndex = 2;
            this.btnExit.Text = "Exit";
            this.btnExit.UseVisualStyleBackColor = true;
            this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
            // 
            // btnEmaxTest
            // 
            this.btnEmaxTest.Location = new System.Drawing.Point(8, 128);
            this.btnEmaxTest.Name = "btnEmaxTest";
            this.btnEmaxTest.Size = new System.Drawing.Size(124, 52);
            this.btnEmaxTest.TabIndex = 3;
            this.btnEmaxTest.Text = "EMAX Test";
            this.btnEmaxTest.UseVisualStyleBackColor = true;
            this.btnEmaxTest.Click += new System.EventHandler(this.btnEmaxTest_Click);
            // 
            // btnMceTest
            // 
            this.btnMceTest.Location = new System.Drawing.Point(8, 188);
            this.btnMceTest.Name = "btnMceTest";
            this.btnMceTest.Size = new System.Drawing.Size(124, 52);
            this.btnMceTest.TabIndex = 4;
            this.btnMceTest.Text = "MCE Test";
            this.btnMceTest.UseVisualStyleBackColor = true;
            this.btnMceTest.Click += new System.EventHandler(this.btnMceTest_Click);
            // 
            // btnTestHistory
            // 
            this.btnTestHistory.Location = new System.Drawing.Point(8, 248);
            this.btnTestHistory.Name = "btnTestHistory";
            this.btnTestHistory.Size = new System.Drawing.Size(124, 52);
            this.btnTestHistory.TabIndex = 5;
            this.btnTestHistory.Text = "Test History";
            this.btnTestHistory.UseVisualStyleBackColor = true;
            this.btnTestHistory.Click += new System.EventHandler(this.btnTestHistory_Click);
            // 
            // btnFaultZone
            // 
            this.btnFaultZone.Location = new System.Drawing.Point(8, 308);
            this.btnFaultZone.Name = "btnFaultZone";
            this.btnFaultZone.Size = new System.Drawing.Size(124, 52);
            this.btnFaultZone.TabIndex = 6;
            this.btnFaultZone.Text = "Fault Zone";
            this.btnFaultZone.UseVisualStyleBackColor = true;
            this.btnFaultZone.Click += new System.EventHandler(this.btnFaultZone_Click);
            // 
            // btnMessageCenter
            // 
            this.btnMessageCenter.Location = new System.Drawing.Point(8, 368);
            this.btnMessageCenter.Name = "btnMessageCenter";
            this.btnMessageCenter.Size = new System.Drawing.Size(124, 52);
            this.btnMessageCenter.TabIndex = 7;
            this.btnMessageCenter.Text = "Message Center";
            this.btnMessageCenter.UseVisualStyleBackColor = true;
            this.btnMessageCenter.Click += new System.EventHandler(this.btnMessageCenter_Click);
            // 
            // btnComposeMessage
            // 
            this.btnComposeMessage.Location = new System.Drawing.Point(8, 428);
            this.btnComposeMessage.Name = "btnComposeMessage";
            this.btnComposeMessage.Size = new System.Drawing.Size(124, 52);
            this.btnComposeMessage.TabIndex = 8;
            this.btnComposeMessage.Text = "Compose Message";
            this.btnComposeMessage.UseVisualStyleBackColor = true;
            this.btnComposeMessage.Click += new System.EventHandler(this.btnComposeMessage_Click);
            // 
            // btnSchedules
            // 
            this.btnSchedules.Location = new System.Drawing.Point(8, 488);
            this.btnSchedules.Name = "btnSchedules";
            this.btnSchedules.Size = new System.Drawing.Size(124, 52);
            this.btnSchedules.TabIndex = 9;
            this.btnSchedules.Text = "Schedules";
            this.btnSchedules.UseVisualStyleBackColor = true;
            this.btnSchedules.Click += new System.EventHandler(this.btnSchedules_Click);
            // 
            // assetPanel
            // 
            this.assetPanel.Controls.Add(this.lblAssetName);
            this.assetPanel.Controls.Add(this.lblConditionCode);
            this.assetPanel.Controls.Add(this.lblNameplate);
            this.assetPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.assetPanel.Location = new System.Drawing.Point(140, 0);
            this.assetPanel.Name = "assetPanel";
            this.assetPanel.Size = new System.Drawing.Size(860, 60);
            this.assetPanel.TabIndex = 1;
            // 
            // lblAssetName
            // 
            this.lblAssetName.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold);
            this.lblAssetName.Location = new System.Drawing.Point(8, 4);
            this.lblAssetName.Name = "lblAssetName";
            this.lblAssetName.Size = new System.Drawing.Size(520, 28);
            this.lblAssetName.TabIndex = 0;
            // 
            // lblConditionCode
            // 
            this.lblConditionCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lblConditionCode.Location = new System.Drawing.Point(540, 6);
            this.lblConditionCode.Name = "lblConditionCode";
            this.lblConditionCode.Size = new System.Drawing.Size(140, 24);
            this.lblConditionCode.TabIndex = 1;
            this.lblConditionCode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblNameplate
            // 
            this.lblNameplate.Location = new System.Drawing.Point(8, 36);
            this.lblNameplate.Name = "lblNameplate";
            this.lblNameplate.Size = new System.Drawing.Size(672, 20);
            this.lblNameplate.TabIndex = 2;
            // 
            // selectionTestSetupSummary1
            // 
            this.selectionTestSetupSummary1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.selectionTestSetupSummary1.Name = "selectionTestSetupSummary1";
            this.selectionTestSetupSummary1.TabIndex = 2;
            // 
            // mainPanel
            // 
            this.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mainPanel.Location = new System.Drawing.Point(140, 60);
            this.mainPanel.Name = "mainPanel";
            this.mainPanel.Size = new System.Drawing.Size(860, 540);
            this.mainPanel.TabIndex = 3;
            // 
            // SimpleContainer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1000, 700);
            this.Controls.Add(this.mainPanel);
            this.Controls.Add(this.selectionTestSetupSummary1);
            this.Controls.Add(this.assetPanel);
            this.Controls.Add(this.navigationPanel);
            this.Name = "SimpleContainer";
            this.Text = "MCEGold";
            this.navigationPanel.ResumeLayout(false);
            this.assetPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel navigationPanel;
        private System.Windows.Forms.Button btnHome;
        private System.Windows.Forms.Button btnBack;
        private System.Windows.Forms.Button btnExit;
        private System.Windows.Forms.Button btnEmaxTest;
        private System.Windows.Forms.Button btnMceTest;
        private System.Windows.Forms.Button btnTestHistory;
        private System.Windows.Forms.Button btnFaultZone;
        private System.Windows.Forms.Button btnMessageCenter;
        private System.Windows.Forms.Button btnComposeMessage;
        private System.Windows.Forms.Button btnSchedules;
        private System.Windows.Forms.Panel assetPanel;
        private System.Windows.Forms.Label lblAssetName;
        private System.Windows.Forms.Label lblConditionCode;
        private System.Windows.Forms.Label lblNameplate;
        private MCEGoldGUI.UserControls.SelectionTestSetupSummary selectionTestSetupSummary1;
        private System.Windows.Forms.Panel mainPanel;
    }
}
