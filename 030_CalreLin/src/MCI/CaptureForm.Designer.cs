using belmemex;
using belmemex.util;
using CalreLin;

namespace MCI
{
    partial class CaptureForm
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CaptureForm));
            this.CaptureData = new System.Windows.Forms.Button();
            this.Cancel = new System.Windows.Forms.Button();
            this.CaptureDataWorker = new System.ComponentModel.BackgroundWorker();
            this.ProgressUpdateTimer = new System.Windows.Forms.Timer(this.components);
            this.CaptureProgressBar = new System.Windows.Forms.ProgressBar();
            this.ProgressLabel = new System.Windows.Forms.TextBox();
            this.TestLoopOn = new System.Windows.Forms.Label();
            this.MultipleModuleTestLoopOn = new System.Windows.Forms.Label();
            this.WyeDelta = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // CaptureData
            // 
            resources.ApplyResources(this.CaptureData, "CaptureData");
            this.CaptureData.Name = "CaptureData";
            this.CaptureData.UseVisualStyleBackColor = true;
            // 
            // Cancel
            // 
            resources.ApplyResources(this.Cancel, "Cancel");
            this.Cancel.Name = "Cancel";
            this.Cancel.UseVisualStyleBackColor = true;
            this.Cancel.Click += new System.EventHandler(this.Cancel_Click);
            // 
            // CaptureDataWorker
            // 
            this.CaptureDataWorker.WorkerReportsProgress = true;
            this.CaptureDataWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.CaptureDataWorker_DoWork);
            this.CaptureDataWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.CaptureDataWorker_RunWorkerCompleted);
            // 
            // ProgressUpdateTimer
            // 
            this.ProgressUpdateTimer.Tick += new System.EventHandler(this.ProgressUpdateTimer_Tick);
            // 
            // CaptureProgressBar
            // 
            resources.ApplyResources(this.CaptureProgressBar, "CaptureProgressBar");
            this.CaptureProgressBar.Maximum = 200;
            this.CaptureProgressBar.Name = "CaptureProgressBar";
            this.CaptureProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            // 
            // ProgressLabel
            // 
            this.ProgressLabel.BackColor = System.Drawing.SystemColors.Control;
            this.ProgressLabel.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.ProgressLabel, "ProgressLabel");
            this.ProgressLabel.Name = "ProgressLabel";
            this.ProgressLabel.ReadOnly = true;
            // 
            // TestLoopOn
            // 
            resources.ApplyResources(this.TestLoopOn, "TestLoopOn");
            this.TestLoopOn.BackColor = System.Drawing.Color.Gold;
            this.TestLoopOn.Name = "TestLoopOn";
            // 
            // MultipleModuleTestLoopOn
            // 
            resources.ApplyResources(this.MultipleModuleTestLoopOn, "MultipleModuleTestLoopOn");
            this.MultipleModuleTestLoopOn.BackColor = System.Drawing.Color.LimeGreen;
            this.MultipleModuleTestLoopOn.Name = "MultipleModuleTestLoopOn";
            // 
            // WyeDelta
            // 
            resources.ApplyResources(this.WyeDelta, "WyeDelta");
            this.WyeDelta.BackColor = System.Drawing.Color.Crimson;
            this.WyeDelta.Name = "WyeDelta";
            // 
            // CaptureForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.MultipleModuleTestLoopOn);
            this.Controls.Add(this.WyeDelta);
            this.Controls.Add(this.TestLoopOn);
            this.Controls.Add(this.ProgressLabel);
            this.Controls.Add(this.CaptureProgressBar);
            this.Controls.Add(this.Cancel);
            this.Controls.Add(this.CaptureData);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CaptureForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Shown += new System.EventHandler(this.CaptureForm_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        unsafe private void CaptureForm_Load(object sender, System.EventArgs e)
        {
            CaptureProgressBar.Minimum = m_DataOnLine->TotalCaptureEMaxADC().Start();
            CaptureProgressBar.Maximum = m_DataOnLine->TotalCaptureEMaxADC().End();
            sbyte* channelCaptureName = m_DataOnLine->RadioButtonChannelCaptName().c_str();
            ProgressLabel.Text = MultiLang.Translate("Capturing " + new string(channelCaptureName) + " Data..." );

            ProgressUpdateTimer.Start();
            CaptureDataWorker.RunWorkerAsync();
        }

        unsafe private void ProgressUpdateTimer_Tick(object sender, System.EventArgs e)
        {
            CaptureProgressBar.Value = m_DataOnLine->SampleCount();
        }

        private void CaptureDataWorker_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
            ProgressUpdateTimer.Stop();
            this.Close();
        }

        unsafe private void Cancel_Click(object sender, System.EventArgs e)
        {
            Cancel.Enabled = false;
            this.Data()->CancelCapture(true);
        }

        unsafe private CMciDataOnLine* m_DataOnLine;
        private System.Windows.Forms.Button CaptureData;
        private System.Windows.Forms.Button Cancel;
        public System.ComponentModel.BackgroundWorker CaptureDataWorker;
        private System.Windows.Forms.ProgressBar CaptureProgressBar;
        private System.Windows.Forms.TextBox ProgressLabel;
        public System.Windows.Forms.Timer ProgressUpdateTimer;
        internal System.Windows.Forms.Label TestLoopOn;
        internal System.Windows.Forms.Label MultipleModuleTestLoopOn;
        internal System.Windows.Forms.Label WyeDelta;
    }
}
