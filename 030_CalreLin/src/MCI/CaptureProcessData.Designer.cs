using belmemex;
using belmemex.util;
using CalreLin;

namespace MCI
{
    partial class CaptureProcessData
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CaptureProcessData));
            this.CaptureDataWorker = new System.ComponentModel.BackgroundWorker();
            this.ProgressUpdateTimer = new System.Windows.Forms.Timer(this.components);
            this.CaptureProgressBar = new System.Windows.Forms.ProgressBar();
            this.Cancel = new System.Windows.Forms.Button();
            this.CaptureData = new System.Windows.Forms.Button();
            this.CaptureMarquee = new System.Windows.Forms.ProgressBar();
            this.ChannelLabel = new System.Windows.Forms.Label();
            this.Current = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.WyeDelta = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // CaptureDataWorker
            // 
            this.CaptureDataWorker.WorkerSupportsCancellation = true;
            this.CaptureDataWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.CaptureDataWorker_DoWork);
            this.CaptureDataWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.CaptureDataWorker_RunWorkerCompleted);
            // 
            // ProgressUpdateTimer
            // 
            this.ProgressUpdateTimer.Interval = 333;
            this.ProgressUpdateTimer.Tick += new System.EventHandler(this.ProgressUpdateTimer_Tick);
            // 
            // CaptureProgressBar
            // 
            resources.ApplyResources(this.CaptureProgressBar, "CaptureProgressBar");
            this.CaptureProgressBar.Maximum = 200;
            this.CaptureProgressBar.Name = "CaptureProgressBar";
            this.CaptureProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            // 
            // Cancel
            // 
            resources.ApplyResources(this.Cancel, "Cancel");
            this.Cancel.Name = "Cancel";
            this.Cancel.UseVisualStyleBackColor = true;
            this.Cancel.Click += new System.EventHandler(this.Cancel_Click);
            // 
            // CaptureData
            // 
            resources.ApplyResources(this.CaptureData, "CaptureData");
            this.CaptureData.Name = "CaptureData";
            this.CaptureData.UseVisualStyleBackColor = true;
            this.CaptureData.Click += new System.EventHandler(this.CaptureData_Click);
            // 
            // CaptureMarquee
            // 
            resources.ApplyResources(this.CaptureMarquee, "CaptureMarquee");
            this.CaptureMarquee.Name = "CaptureMarquee";
            this.CaptureMarquee.Step = 20;
            this.CaptureMarquee.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            // 
            // ChannelLabel
            // 
            resources.ApplyResources(this.ChannelLabel, "ChannelLabel");
            this.ChannelLabel.Name = "ChannelLabel";
            // 
            // Current
            // 
            resources.ApplyResources(this.Current, "Current");
            this.Current.Name = "Current";
            this.Current.TabStop = false;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // WyeDelta
            // 
            resources.ApplyResources(this.WyeDelta, "WyeDelta");
            this.WyeDelta.BackColor = System.Drawing.Color.Crimson;
            this.WyeDelta.Name = "WyeDelta";
            // 
            // CaptureProcessData
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.WyeDelta);
            this.Controls.Add(this.Current);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.ChannelLabel);
            this.Controls.Add(this.CaptureMarquee);
            this.Controls.Add(this.CaptureProgressBar);
            this.Controls.Add(this.Cancel);
            this.Controls.Add(this.CaptureData);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CaptureProcessData";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Load += new System.EventHandler(this.CaptureProcessData_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        unsafe private void CaptureProcessData_Load(object sender, System.EventArgs e)
        {
            if (Data()->SpikeType() == 0)
            {
                CaptureData.Enabled = true;
            }
            else
            {
                CaptureData.Enabled = false;
            }

            CaptureProgressBar.Minimum = Data()->EMaxADC().Start();
            CaptureProgressBar.Maximum = Data()->EMaxADC().End();

            int channelNumFromIndex = Data()->ChannelIndexNum() + 1;
            ChannelLabel.Text = MultiLang.Translate("Current #" + channelNumFromIndex.ToString());

            ProgressUpdateTimer.Start();
            CaptureDataWorker.RunWorkerAsync();
        }

        unsafe private void UpdateProgressBars()
        {
            if (CaptureProgressBar.Maximum != Data()->EMaxADC().End())
            {
                CaptureProgressBar.Maximum = Data()->EMaxADC().End();
            }

            if (CaptureProgressBar.Value != Data()->EMaxADC().SampleCount())
            {
                CaptureProgressBar.Value = Data()->EMaxADC().SampleCount();
            }

            CaptureMarquee.Value = (CaptureMarquee.Value + 20) % 110;
        }   // private void UpdateProgressBars();

        private void ProgressUpdateTimer_Tick(object sender, System.EventArgs e)
        {
            UpdateCurrent();
            UpdateProgressBars();
        }

        private void CaptureDataWorker_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
            ProgressUpdateTimer.Stop();
            this.Close();
        }

        unsafe private void CaptureData_Click(object sender, System.EventArgs e)
        {
            CaptureData.Enabled = false;
            Data()->CaptureDataNow(true);
        }

        unsafe private void Cancel_Click(object sender, System.EventArgs e)
        {
            Cancel.Enabled = false;
            ProgressUpdateTimer.Stop();
            Data()->CancelCapture(true);
        }

        internal System.Windows.Forms.Label WyeDelta;
        unsafe private CMciDataOnLineTrigger* m_DataOnLine;
        private float m_CTScale;
        public System.ComponentModel.BackgroundWorker CaptureDataWorker;
        public System.Windows.Forms.Timer ProgressUpdateTimer;
        private System.Windows.Forms.ProgressBar CaptureProgressBar;
        private System.Windows.Forms.Button Cancel;
        private System.Windows.Forms.Button CaptureData;
        private System.Windows.Forms.ProgressBar CaptureMarquee;
        private System.Windows.Forms.Label ChannelLabel;
        private System.Windows.Forms.TextBox Current;
        private System.Windows.Forms.Label label2;
    }
}
