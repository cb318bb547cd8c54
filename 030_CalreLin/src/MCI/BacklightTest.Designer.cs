namespace MCI
{
    partial class BacklightTest
    {
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button Pass;
        private System.Windows.Forms.Button Fail;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox TestNotes;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.Button RunButton;
        private System.Windows.Forms.Button StopButton;
        private System.ComponentModel.BackgroundWorker backgroundWorker1;
        private System.Windows.Forms.ListBox BacklightCommand;

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                try
                {
                    if (components != null)
                        components.Dispose();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                base.Dispose(false);
            }
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.TestNotes = new System.Windows.Forms.TextBox();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.RunButton = new System.Windows.Forms.Button();
            this.StopButton = new System.Windows.Forms.Button();
            this.backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
            this.BacklightCommand = new System.Windows.Forms.ListBox();
            this.label2 = new System.Windows.Forms.Label();
            this.Pass = new System.Windows.Forms.Button();
            this.Fail = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // TestNotes
            // 
            this.TestNotes.Location = new System.Drawing.Point(191, 52);
            this.TestNotes.Multiline = true;
            this.TestNotes.Name = "TestNotes";
            this.TestNotes.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.TestNotes.Size = new System.Drawing.Size(142, 160);
            this.TestNotes.TabIndex = 5;
            // 
            // timer1
            // 
            this.timer1.Interval = m_TimerInterval;
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // RunButton
            // 
            this.RunButton.Location = new System.Drawing.Point(25, 228);
            this.RunButton.Name = "RunButton";
            this.RunButton.Size = new System.Drawing.Size(66, 31);
            this.RunButton.TabIndex = 2;
            this.RunButton.Text = "&Run";
            this.RunButton.UseVisualStyleBackColor = true;
            this.RunButton.Click += new System.EventHandler(this.RunButton_Click);
            // 
            // StopButton
            // 
            this.StopButton.Location = new System.Drawing.Point(97, 228);
            this.StopButton.Name = "StopButton";
            this.StopButton.Size = new System.Drawing.Size(66, 31);
            this.StopButton.TabIndex = 3;
            this.StopButton.Text = "&Stop";
            this.StopButton.UseVisualStyleBackColor = true;
            this.StopButton.Click += new System.EventHandler(this.StopButton_Click);
            // 
            // backgroundWorker1
            // 
            this.backgroundWorker1.WorkerReportsProgress = true;
            this.backgroundWorker1.WorkerSupportsCancellation = true;
            this.backgroundWorker1.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorker1_DoWork);
            this.backgroundWorker1.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.backgroundWorker1_RunWorkerCompleted);
            this.backgroundWorker1.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.backgroundWorker1_ProgressChanged);
            // 
            // BacklightCommand
            // 
            this.BacklightCommand.FormattingEnabled = true;
            this.BacklightCommand.Items.AddRange(new object[] {
            "1",
            "2",
            "3",
            "4",
            "5",
            "6",
            "7",
            "8",
            "9",
            "0",
            "1",
            "2"});
            this.BacklightCommand.Location = new System.Drawing.Point(25, 52);
            this.BacklightCommand.Name = "BacklightCommand";
            this.BacklightCommand.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.BacklightCommand.Size = new System.Drawing.Size(138, 160);
            this.BacklightCommand.TabIndex = 1;
            this.BacklightCommand.SelectedIndexChanged += new System.EventHandler(this.BacklightCommand_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(47, 25);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(80, 13);
            this.label2.TabIndex = 0;
            this.label2.Text = "Backlight Tests";
            // 
            // Pass
            // 
            this.Pass.Location = new System.Drawing.Point(195, 228);
            this.Pass.Name = "Pass";
            this.Pass.Size = new System.Drawing.Size(66, 31);
            this.Pass.TabIndex = 4;
            this.Pass.Text = "Pass";
            this.Pass.UseVisualStyleBackColor = true;
            this.Pass.Click += new System.EventHandler(this.Pass_Click);
            // 
            // Fail
            // 
            this.Fail.Location = new System.Drawing.Point(267, 228);
            this.Fail.Name = "Fail";
            this.Fail.Size = new System.Drawing.Size(66, 31);
            this.Fail.TabIndex = 4;
            this.Fail.Text = "Fail";
            this.Fail.UseVisualStyleBackColor = true;
            this.Fail.Click += new System.EventHandler(this.Fail_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(226, 25);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(59, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Test Notes";
            // 
            // BacklightTest
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(360, 279);
            this.Controls.Add(this.TestNotes);
            this.Controls.Add(this.Fail);
            this.Controls.Add(this.Pass);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.BacklightCommand);
            this.Controls.Add(this.StopButton);
            this.Controls.Add(this.RunButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "BacklightTest";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Backlight Test";
            this.Load += new System.EventHandler(this.BacklightTest_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.BacklightTest_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
