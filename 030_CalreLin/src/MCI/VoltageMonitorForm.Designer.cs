using belmemex;
using belmemex.util;
using CalreLin;

namespace MCI
{
    partial class VoltageMonitorForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Label Max;
        private System.Windows.Forms.Label Min;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label ActualVoltage;
        private System.Windows.Forms.Label MaximumVoltage;
        private System.Windows.Forms.Label MinimumVoltage;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label ElapsedTime;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label VoltageRange;
        private string VoltageRangeText;
        public System.Windows.Forms.Button Continue;
        private System.Windows.Forms.Label Message;
        private string MessageString;
        private System.Windows.Forms.Label InstructionalMessage;
        private System.Windows.Forms.CheckBox ManualMode;
        private System.Windows.Forms.TrackBar VoltageBar;
        private System.Windows.Forms.Button Cancel;
        public System.Windows.Forms.Timer UpdateTimer;
        public System.ComponentModel.BackgroundWorker VoltageMonitorWorker;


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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(VoltageMonitorForm));
            this.Message = new System.Windows.Forms.Label();
            this.VoltageBar = new System.Windows.Forms.TrackBar();
            this.Cancel = new System.Windows.Forms.Button();
            this.UpdateTimer = new System.Windows.Forms.Timer(this.components);
            this.VoltageMonitorWorker = new System.ComponentModel.BackgroundWorker();
            this.Max = new System.Windows.Forms.Label();
            this.Min = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.ActualVoltage = new System.Windows.Forms.Label();
            this.MaximumVoltage = new System.Windows.Forms.Label();
            this.MinimumVoltage = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.ElapsedTime = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.VoltageRange = new System.Windows.Forms.Label();
            this.ManualMode = new System.Windows.Forms.CheckBox();
            this.Continue = new System.Windows.Forms.Button();
            this.InstructionalMessage = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.VoltageBar)).BeginInit();
            this.SuspendLayout();
            // 
            // Message
            // 
            this.Message.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.Message.CausesValidation = false;
            resources.ApplyResources(this.Message, "Message");
            this.Message.Name = "Message";
            // 
            // VoltageBar
            // 
            this.VoltageBar.BackColor = System.Drawing.SystemColors.ActiveCaption;
            resources.ApplyResources(this.VoltageBar, "VoltageBar");
            this.VoltageBar.Name = "VoltageBar";
            // 
            // Cancel
            // 
            this.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.Cancel, "Cancel");
            this.Cancel.Name = "Cancel";
            this.Cancel.UseVisualStyleBackColor = true;
            this.Cancel.Click += new System.EventHandler(this.Cancel_Click);
            // 
            // UpdateTimer
            // 
            this.UpdateTimer.Enabled = true;
            this.UpdateTimer.Interval = 200;
            this.UpdateTimer.Tick += new System.EventHandler(this.UpdateTimer_Tick);
            // 
            // VoltageMonitorWorker
            // 
            this.VoltageMonitorWorker.WorkerReportsProgress = true;
            this.VoltageMonitorWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.VoltageMonitorWorker_DoWork);
            this.VoltageMonitorWorker.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.VoltageMonitorWorker_ProgressChanged);
            // 
            // Max
            // 
            resources.ApplyResources(this.Max, "Max");
            this.Max.Name = "Max";
            // 
            // Min
            // 
            resources.ApplyResources(this.Min, "Min");
            this.Min.Name = "Min";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // ActualVoltage
            // 
            this.ActualVoltage.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(this.ActualVoltage, "ActualVoltage");
            this.ActualVoltage.Name = "ActualVoltage";
            // 
            // MaximumVoltage
            // 
            resources.ApplyResources(this.MaximumVoltage, "MaximumVoltage");
            this.MaximumVoltage.Name = "MaximumVoltage";
            // 
            // MinimumVoltage
            // 
            resources.ApplyResources(this.MinimumVoltage, "MinimumVoltage");
            this.MinimumVoltage.Name = "MinimumVoltage";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // ElapsedTime
            // 
            this.ElapsedTime.BackColor = System.Drawing.SystemColors.Window;
            this.ElapsedTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            resources.ApplyResources(this.ElapsedTime, "ElapsedTime");
            this.ElapsedTime.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ElapsedTime.Name = "ElapsedTime";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // VoltageRange
            // 
            this.VoltageRange.BackColor = System.Drawing.SystemColors.Window;
            this.VoltageRange.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            resources.ApplyResources(this.VoltageRange, "VoltageRange");
            this.VoltageRange.ForeColor = System.Drawing.SystemColors.ControlText;
            this.VoltageRange.Name = "VoltageRange";
            // 
            // ManualMode
            // 
            resources.ApplyResources(this.ManualMode, "ManualMode");
            this.ManualMode.Name = "ManualMode";
            this.ManualMode.UseVisualStyleBackColor = true;
            this.ManualMode.CheckedChanged += new System.EventHandler(this.ManualMode_CheckedChanged);
            // 
            // Continue
            // 
            this.Continue.DialogResult = System.Windows.Forms.DialogResult.Ignore;
            resources.ApplyResources(this.Continue, "Continue");
            this.Continue.Name = "Continue";
            this.Continue.UseVisualStyleBackColor = true;
            this.Continue.Click += new System.EventHandler(this.Continue_Click);
            // 
            // InstructionalMessage
            // 
            this.InstructionalMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.InstructionalMessage.CausesValidation = false;
            resources.ApplyResources(this.InstructionalMessage, "InstructionalMessage");
            this.InstructionalMessage.Name = "InstructionalMessage";
            // 
            // VoltageMonitorForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.InstructionalMessage);
            this.Controls.Add(this.ManualMode);
            this.Controls.Add(this.MinimumVoltage);
            this.Controls.Add(this.MaximumVoltage);
            this.Controls.Add(this.ActualVoltage);
            this.Controls.Add(this.Min);
            this.Controls.Add(this.VoltageRange);
            this.Controls.Add(this.ElapsedTime);
            this.Controls.Add(this.Message);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.Max);
            this.Controls.Add(this.VoltageBar);
            this.Controls.Add(this.Continue);
            this.Controls.Add(this.Cancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "VoltageMonitorForm";
            this.Load += new System.EventHandler(this.VoltageMonitorForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.VoltageBar)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        unsafe private CMciActOffLine* m_Activity;
        unsafe private CMciVoltageMonitor* m_VoltageMonitor;
        private bool m_ExitThruTimer;
        private bool m_StopTimer;
        private bool m_TimerStopped;
        private bool m_FirstTimeOut;

        unsafe public CMciActOffLine* Activity()
        {
            return m_Activity;
        }

        unsafe public CMciVoltageMonitor* VoltageMonitor()
        {
            return m_VoltageMonitor;
        }

        public bool ExitThruTimer(bool exitThruTimer)
        {
            m_ExitThruTimer = exitThruTimer;
            return exitThruTimer;
        }

        public bool ExitThruTimer()
        {
            return m_ExitThruTimer;
        }

        public bool StopTimer(bool stopTimer)
        {
            m_StopTimer = stopTimer;
            return stopTimer;
        }

        public bool StopTimer()
        {
            return m_StopTimer;
        }

        public bool TimerStopped(bool timerStopped)
        {
            m_TimerStopped = timerStopped;
            return timerStopped;
        }
        public bool TimerStopped()
        {
            return m_TimerStopped;
        }

        unsafe private void UpdateElapsedTime()
        {
            CMciVoltageMonitor* vm = VoltageMonitor();
            System.TimeSpan elapsedTime = new System.TimeSpan(0, 0, ((int)Module1.GetTickCount() - vm->m_DischargeStartTime) / 1000);
            ElapsedTime.Text = MultiLang.Translate(elapsedTime.ToString());
        }

        unsafe private void UpdateMessage()
        {
            // Get the message
            string message = CalreLin.Mci.StandardStringToString(&VoltageMonitor()->m_Message);
            MessageString = message;
            //Update GUI Message area
            if ((message == "Energized") || (MessageString == "Discharging Voltage"))
            {
                Message.BackColor = System.Drawing.Color.Red;
                Message.ForeColor = System.Drawing.Color.White;
            }
            else if ((MessageString == "De-energized") || (MessageString == "Discharged"))
            {
                Message.BackColor = System.Drawing.Color.LimeGreen;
                Message.ForeColor = System.Drawing.Color.Black;
            }
            else
            {
                Message.BackColor = System.Drawing.Color.White;
                Message.ForeColor = System.Drawing.Color.Black;
            }
            Message.Text = MultiLang.Translate(MessageString);
        }

        private void UpdateTimer_Tick(object sender, System.EventArgs e)
        {
            // If activity is complete, then close down
            if (StopTimer())
            {
                UpdateTimer.Stop();
                TimerStopped(true);
                this.Close();
            }
            else
            {
                // Only report progress while the background worker is running
                if (VoltageMonitorWorker.IsBusy)
                {
                    VoltageMonitorWorker.ReportProgress(0);
                }
            }
        }

        unsafe private void ManualMode_CheckedChanged(object sender, System.EventArgs e)
        {
            // If checked, then set the controlling value in the voltage monitor activity
            bool manualMode = ManualMode.Checked;
            VoltageMonitor()->m_ManualMode = manualMode;
            ManualMode.Enabled = false;
        }
    }
}
