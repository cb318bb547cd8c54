/*
 * Runs a test cycle on a BackgroundWorker started when the form loads, and shows its results on
 * the UI thread. The worker sends an eUpdateID code as its progress percentage, and
 * TestCycleWorker_ProgressChanged uses that code to pick which panel to refresh: cycle count, MCE
 * resistance, RTG voltage or resistance, switch cycle, battery status, summary, or an error
 * message. A one-second timer redraws the elapsed time. The Run/Pause button's caption holds the
 * run state that the timer reads. Cancel asks the worker to stop, and completion stops the timer
 * and enables Exit, since the form has no control box.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Media;
using System.Windows.Forms;
using CalreLin;

namespace CalreLin {
    public partial class TestCycleForm : Form {

        /// <summary>
        /// Counters and measurements are kept as boxed System.ValueType, so each (int) cast below
        /// needs a boxed int to be stored first; a null or other boxed type throws inside the
        /// progress handler.
        /// </summary>
        private System.ValueType m_TestCycleCount;
        private System.ValueType m_McePassed;
        private System.ValueType m_RtgPassed;
        private System.ValueType m_RtgVoltagePassed;
        private System.ValueType m_SwitchPassed;
        protected readonly SoundPlayer StartSound;
        private System.Windows.Forms.DataGridView BatteryStatus;
        private System.Windows.Forms.BindingSource batteryStatusBindingSource;
        private System.Windows.Forms.Label McePassed;
        private System.Windows.Forms.Label MceFailed;
        private System.Windows.Forms.Label RtgFailed;
        private System.Windows.Forms.Label RtgPassed;
        private System.Windows.Forms.TextBox RtgTolerance;
        private System.Windows.Forms.TextBox RtgVoltageTolerance;
        private System.Windows.Forms.TextBox MceExpected;
        private System.Windows.Forms.Label RtgVoltageFailed;
        private System.Windows.Forms.Label RtgVoltagePassed;
        private System.Windows.Forms.Button GetTesterManifest;
        private System.Windows.Forms.Button Exit;
        private System.Windows.Forms.GroupBox SwitchCycle;
        private System.Windows.Forms.Label SwitchFailed;
        private System.Windows.Forms.Label SwitchPassed;
        private System.Windows.Forms.DataGridViewTextBoxColumn fuelGaugeColorDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn percentRemainingDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn voltageDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn timeToEmptyDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn currentDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn temperatureDataGridViewTextBoxColumn;
        private System.Windows.Forms.CheckBox MceTestCycleOn;
        private readonly SoundPlayer FinishSound;
        private OffLine _Mce;
        private OnLine _Emax;
        private string _FilePath;
        /// <summary>
        /// Read by the TestCycleExceptionID case, which shows InnerException.Message, so both this
        /// field and its InnerException must be set before that code is reported.
        /// </summary>
        public Exception TestCycleException;
        /// <summary>
        /// Environment.TickCount value at which timing started; GetElapsedTimeInSeconds subtracts
        /// it from the current tick count.
        /// </summary>
        private int m_ElapsedTime;
        /// <summary>
        /// Latest readings passed to UpdateCycle by the MCE, RTG and RTG voltage update methods.
        /// </summary>
        private System.ValueType m_PhaseToPhaseResistance;
        private System.ValueType m_ResistanceToGround;
        private System.ValueType m_OutputVoltage;
        private System.ComponentModel.BackgroundWorker TestCycleWorker;
        private System.Windows.Forms.Timer TestCycleTimer;
        private System.Windows.Forms.WebBrowser TestCycleBrowser;
        private System.Windows.Forms.Button Cancel;
        private System.Windows.Forms.Label ElapsedTime;
        private System.Windows.Forms.Button RunPause;
        private System.Windows.Forms.Label TestCycleNumber;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.GroupBox MCECycle;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox MceTolerance;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox MceResistance;
        private System.Windows.Forms.GroupBox RtgCycle;
        private System.Windows.Forms.TextBox RtgValue;
        private System.Windows.Forms.TextBox RtgExpected;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.GroupBox RtgVoltageGroup;
        private System.Windows.Forms.TextBox RtgVoltageValue;
        private System.Windows.Forms.TextBox RtgVoltageExpected;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label13;
        private System.ComponentModel.IContainer components;

        public OffLine Mce {

            get { return _Mce; }

            set { _Mce = value; }

        }

        public OnLine Emax {

            get { return _Emax; }

            set { _Emax = value; }

        }//end Emax

        public string FilePath {

            get { return _FilePath; }

            set { _FilePath = value; }

        }

        /// <summary>
        /// Each member's numeric value (0 to 8) is the ProgressPercentage the worker reports, for
        /// example MceCycleID is 1, so reordering members changes which update each report
        /// triggers.
        /// </summary>
        public enum eUpdateID {
            TestCycleCountID,
            MceCycleID,
            RtgVoltageID,
            RtgCycleID,
            SwitchCycleID,
            SwitchCycleSummaryID,
            BatteryStatusID,
            TestCycleSummaryID,
            TestCycleExceptionID
        }

        /// <summary>
        /// The designer text in the Expected and Tolerance boxes supplies starting values such as
        /// 2.39 and 0.10 for MCE, 3200 and 400 for RTG, and 500 and 25 for voltage. The timer is
        /// created already enabled, so ticks can begin before Load.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.RtgTolerance = new System.Windows.Forms.TextBox();
            this.RtgVoltageTolerance = new System.Windows.Forms.TextBox();
            this.MceResistance = new System.Windows.Forms.TextBox();
            this.TestCycleWorker = new System.ComponentModel.BackgroundWorker();
            this.TestCycleTimer = new System.Windows.Forms.Timer(this.components);
            this.TestCycleBrowser = new System.Windows.Forms.WebBrowser();
            this.Cancel = new System.Windows.Forms.Button();
            this.ElapsedTime = new System.Windows.Forms.Label();
            this.RunPause = new System.Windows.Forms.Button();
            this.TestCycleNumber = new System.Windows.Forms.Label();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.GetTesterManifest = new System.Windows.Forms.Button();
            this.BatteryStatus = new System.Windows.Forms.DataGridView();
            this.fuelGaugeColorDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.percentRemainingDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.voltageDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.timeToEmptyDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.currentDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.temperatureDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.batteryStatusBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.SwitchCycle = new System.Windows.Forms.GroupBox();
            this.SwitchFailed = new System.Windows.Forms.Label();
            this.SwitchPassed = new System.Windows.Forms.Label();
            this.RtgVoltageGroup = new System.Windows.Forms.GroupBox();
            this.RtgVoltageValue = new System.Windows.Forms.TextBox();
            this.RtgVoltageExpected = new System.Windows.Forms.TextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.RtgVoltageFailed = new System.Windows.Forms.Label();
            this.RtgVoltagePassed = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.RtgCycle = new System.Windows.Forms.GroupBox();
            this.RtgValue = new System.Windows.Forms.TextBox();
            this.RtgExpected = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.RtgFailed = new System.Windows.Forms.Label();
            this.RtgPassed = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.MCECycle = new System.Windows.Forms.GroupBox();
            this.MceTolerance = new System.Windows.Forms.TextBox();
            this.MceExpected = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.MceFailed = new System.Windows.Forms.Label();
            this.McePassed = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.Exit = new System.Windows.Forms.Button();
            this.MceTestCycleOn = new System.Windows.Forms.CheckBox();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.BatteryStatus)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.batteryStatusBindingSource)).BeginInit();
            this.SwitchCycle.SuspendLayout();
            this.RtgVoltageGroup.SuspendLayout();
            this.RtgCycle.SuspendLayout();
            this.MCECycle.SuspendLayout();
            this.SuspendLayout();
            // 
            // RtgTolerance
            // 
            this.RtgTolerance.Location = new System.Drawing.Point(73, 36);
            this.RtgTolerance.Name = "RtgTolerance";
            this.RtgTolerance.Size = new System.Drawing.Size(52, 20);
            this.RtgTolerance.TabIndex = 3;
            this.RtgTolerance.Text = "400";
            // 
            // RtgVoltageTolerance
            // 
            this.RtgVoltageTolerance.Location = new System.Drawing.Point(61, 36);
            this.RtgVoltageTolerance.Name = "RtgVoltageTolerance";
            this.RtgVoltageTolerance.Size = new System.Drawing.Size(52, 20);
            this.RtgVoltageTolerance.TabIndex = 3;
            this.RtgVoltageTolerance.Text = "25";
            // 
            // MceResistance
            // 
            this.MceResistance.Location = new System.Drawing.Point(136, 36);
            this.MceResistance.Name = "MceResistance";
            this.MceResistance.Size = new System.Drawing.Size(55, 20);
            this.MceResistance.TabIndex = 3;
            this.MceResistance.Text = "0.0";
            // 
            // TestCycleWorker
            // 
            this.TestCycleWorker.WorkerReportsProgress = true;
            this.TestCycleWorker.WorkerSupportsCancellation = true;
            this.TestCycleWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.TestCycleWorker_DoWork);
            this.TestCycleWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.TestCycleWorker_RunWorkerCompleted);
            this.TestCycleWorker.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.TestCycleWorker_ProgressChanged);
            // 
            // TestCycleTimer
            // 
            this.TestCycleTimer.Enabled = true;
            this.TestCycleTimer.Interval = 1000;
            this.TestCycleTimer.Tick += new System.EventHandler(this.TestCycleTimer_Tick);
            // 
            // TestCycleBrowser
            // 
            this.TestCycleBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TestCycleBrowser.Location = new System.Drawing.Point(0, 0);
            this.TestCycleBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.TestCycleBrowser.Name = "TestCycleBrowser";
            this.TestCycleBrowser.Size = new System.Drawing.Size(599, 511);
            this.TestCycleBrowser.TabIndex = 0;
            this.TestCycleBrowser.Url = new System.Uri("", System.UriKind.Relative);
            // 
            // Cancel
            // 
            this.Cancel.Location = new System.Drawing.Point(339, 8);
            this.Cancel.Name = "Cancel";
            this.Cancel.Size = new System.Drawing.Size(63, 28);
            this.Cancel.TabIndex = 1;
            this.Cancel.Text = "&Cancel";
            this.Cancel.UseVisualStyleBackColor = true;
            this.Cancel.Click += new System.EventHandler(this.Cancel_Click);
            // 
            // ElapsedTime
            // 
            this.ElapsedTime.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ElapsedTime.BackColor = System.Drawing.SystemColors.Window;
            this.ElapsedTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.ElapsedTime.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ElapsedTime.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ElapsedTime.Location = new System.Drawing.Point(499, 0);
            this.ElapsedTime.Name = "ElapsedTime";
            this.ElapsedTime.Size = new System.Drawing.Size(100, 37);
            this.ElapsedTime.TabIndex = 11;
            this.ElapsedTime.Text = "Time";
            this.ElapsedTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // RunPause
            // 
            this.RunPause.Location = new System.Drawing.Point(265, 8);
            this.RunPause.Name = "RunPause";
            this.RunPause.Size = new System.Drawing.Size(58, 28);
            this.RunPause.TabIndex = 1;
            this.RunPause.Text = "&Run";
            this.RunPause.UseVisualStyleBackColor = true;
            this.RunPause.Click += new System.EventHandler(this.RunPause_Click);
            // 
            // TestCycleNumber
            // 
            this.TestCycleNumber.AutoSize = true;
            this.TestCycleNumber.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TestCycleNumber.Location = new System.Drawing.Point(13, 13);
            this.TestCycleNumber.Name = "TestCycleNumber";
            this.TestCycleNumber.Size = new System.Drawing.Size(102, 18);
            this.TestCycleNumber.TabIndex = 10;
            this.TestCycleNumber.Text = "Test Cycle #";
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.GetTesterManifest);
            this.splitContainer1.Panel1.Controls.Add(this.BatteryStatus);
            this.splitContainer1.Panel1.Controls.Add(this.SwitchCycle);
            this.splitContainer1.Panel1.Controls.Add(this.RtgVoltageGroup);
            this.splitContainer1.Panel1.Controls.Add(this.RtgCycle);
            this.splitContainer1.Panel1.Controls.Add(this.MCECycle);
            this.splitContainer1.Panel1.Controls.Add(this.ElapsedTime);
            this.splitContainer1.Panel1.Controls.Add(this.Exit);
            this.splitContainer1.Panel1.Controls.Add(this.Cancel);
            this.splitContainer1.Panel1.Controls.Add(this.RunPause);
            this.splitContainer1.Panel1.Controls.Add(this.TestCycleNumber);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.TestCycleBrowser);
            this.splitContainer1.Size = new System.Drawing.Size(599, 703);
            this.splitContainer1.SplitterDistance = 188;
            this.splitContainer1.TabIndex = 15;
            // 
            // GetTesterManifest
            // 
            this.GetTesterManifest.Location = new System.Drawing.Point(133, 9);
            this.GetTesterManifest.Name = "GetTesterManifest";
            this.GetTesterManifest.Size = new System.Drawing.Size(114, 28);
            this.GetTesterManifest.TabIndex = 16;
            this.GetTesterManifest.Text = "&Get Tester Manifest";
            this.GetTesterManifest.UseVisualStyleBackColor = true;
            this.GetTesterManifest.Click += new System.EventHandler(this.GetTesterManifest_Click);
            // 
            // BatteryStatus
            // 
            this.BatteryStatus.AutoGenerateColumns = false;
            this.BatteryStatus.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.BatteryStatus.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.fuelGaugeColorDataGridViewTextBoxColumn,
            this.percentRemainingDataGridViewTextBoxColumn,
            this.voltageDataGridViewTextBoxColumn,
            this.timeToEmptyDataGridViewTextBoxColumn,
            this.currentDataGridViewTextBoxColumn,
            this.temperatureDataGridViewTextBoxColumn});
            this.BatteryStatus.DataSource = this.batteryStatusBindingSource;
            this.BatteryStatus.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.BatteryStatus.Location = new System.Drawing.Point(12, 138);
            this.BatteryStatus.Name = "BatteryStatus";
            this.BatteryStatus.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.BatteryStatus.Size = new System.Drawing.Size(446, 43);
            this.BatteryStatus.TabIndex = 15;
            // 
            // fuelGaugeColorDataGridViewTextBoxColumn
            // 
            this.fuelGaugeColorDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader;
            this.fuelGaugeColorDataGridViewTextBoxColumn.DataPropertyName = "FuelGaugeColor";
            this.fuelGaugeColorDataGridViewTextBoxColumn.HeaderText = "Gauge";
            this.fuelGaugeColorDataGridViewTextBoxColumn.Name = "fuelGaugeColorDataGridViewTextBoxColumn";
            this.fuelGaugeColorDataGridViewTextBoxColumn.ReadOnly = true;
            this.fuelGaugeColorDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.fuelGaugeColorDataGridViewTextBoxColumn.Width = 64;
            // 
            // percentRemainingDataGridViewTextBoxColumn
            // 
            this.percentRemainingDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader;
            this.percentRemainingDataGridViewTextBoxColumn.DataPropertyName = "PercentRemaining";
            this.percentRemainingDataGridViewTextBoxColumn.HeaderText = "% Left";
            this.percentRemainingDataGridViewTextBoxColumn.Name = "percentRemainingDataGridViewTextBoxColumn";
            this.percentRemainingDataGridViewTextBoxColumn.ReadOnly = true;
            this.percentRemainingDataGridViewTextBoxColumn.Width = 61;
            // 
            // voltageDataGridViewTextBoxColumn
            // 
            this.voltageDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader;
            this.voltageDataGridViewTextBoxColumn.DataPropertyName = "Voltage";
            this.voltageDataGridViewTextBoxColumn.HeaderText = "Voltage";
            this.voltageDataGridViewTextBoxColumn.Name = "voltageDataGridViewTextBoxColumn";
            this.voltageDataGridViewTextBoxColumn.ReadOnly = true;
            this.voltageDataGridViewTextBoxColumn.Width = 68;
            // 
            // timeToEmptyDataGridViewTextBoxColumn
            // 
            this.timeToEmptyDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader;
            this.timeToEmptyDataGridViewTextBoxColumn.DataPropertyName = "TimeToEmpty";
            this.timeToEmptyDataGridViewTextBoxColumn.HeaderText = "Time Left";
            this.timeToEmptyDataGridViewTextBoxColumn.Name = "timeToEmptyDataGridViewTextBoxColumn";
            this.timeToEmptyDataGridViewTextBoxColumn.ReadOnly = true;
            this.timeToEmptyDataGridViewTextBoxColumn.Width = 76;
            // 
            // currentDataGridViewTextBoxColumn
            // 
            this.currentDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader;
            this.currentDataGridViewTextBoxColumn.DataPropertyName = "Current";
            this.currentDataGridViewTextBoxColumn.HeaderText = "Current";
            this.currentDataGridViewTextBoxColumn.Name = "currentDataGridViewTextBoxColumn";
            this.currentDataGridViewTextBoxColumn.ReadOnly = true;
            this.currentDataGridViewTextBoxColumn.Width = 66;
            // 
            // temperatureDataGridViewTextBoxColumn
            // 
            this.temperatureDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader;
            this.temperatureDataGridViewTextBoxColumn.DataPropertyName = "Temperature";
            this.temperatureDataGridViewTextBoxColumn.HeaderText = "Temp F";
            this.temperatureDataGridViewTextBoxColumn.Name = "temperatureDataGridViewTextBoxColumn";
            this.temperatureDataGridViewTextBoxColumn.ReadOnly = true;
            this.temperatureDataGridViewTextBoxColumn.Width = 68;
            // 
            // batteryStatusBindingSource
            // 
            this.batteryStatusBindingSource.DataSource = typeof(BatteryStatus);
            // 
            // SwitchCycle
            // 
            this.SwitchCycle.Controls.Add(this.SwitchFailed);
            this.SwitchCycle.Controls.Add(this.SwitchPassed);
            this.SwitchCycle.Location = new System.Drawing.Point(464, 138);
            this.SwitchCycle.Name = "SwitchCycle";
            this.SwitchCycle.Size = new System.Drawing.Size(123, 43);
            this.SwitchCycle.TabIndex = 14;
            this.SwitchCycle.TabStop = false;
            this.SwitchCycle.Text = "Switch Cycle";
            // 
            // SwitchFailed
            // 
            this.SwitchFailed.Location = new System.Drawing.Point(68, 16);
            this.SwitchFailed.Name = "SwitchFailed";
            this.SwitchFailed.Size = new System.Drawing.Size(54, 18);
            this.SwitchFailed.TabIndex = 0;
            this.SwitchFailed.Text = "# Failed";
            this.SwitchFailed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // SwitchPassed
            // 
            this.SwitchPassed.Location = new System.Drawing.Point(5, 16);
            this.SwitchPassed.Name = "SwitchPassed";
            this.SwitchPassed.Size = new System.Drawing.Size(57, 18);
            this.SwitchPassed.TabIndex = 0;
            this.SwitchPassed.Text = "# Passed";
            this.SwitchPassed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // RtgVoltageGroup
            // 
            this.RtgVoltageGroup.Controls.Add(this.RtgVoltageValue);
            this.RtgVoltageGroup.Controls.Add(this.RtgVoltageTolerance);
            this.RtgVoltageGroup.Controls.Add(this.RtgVoltageExpected);
            this.RtgVoltageGroup.Controls.Add(this.label11);
            this.RtgVoltageGroup.Controls.Add(this.label12);
            this.RtgVoltageGroup.Controls.Add(this.RtgVoltageFailed);
            this.RtgVoltageGroup.Controls.Add(this.RtgVoltagePassed);
            this.RtgVoltageGroup.Controls.Add(this.label13);
            this.RtgVoltageGroup.Location = new System.Drawing.Point(417, 43);
            this.RtgVoltageGroup.Name = "RtgVoltageGroup";
            this.RtgVoltageGroup.Size = new System.Drawing.Size(171, 89);
            this.RtgVoltageGroup.TabIndex = 14;
            this.RtgVoltageGroup.TabStop = false;
            this.RtgVoltageGroup.Text = "RTG Voltage (Volt)";
            // 
            // RtgVoltageValue
            // 
            this.RtgVoltageValue.Location = new System.Drawing.Point(119, 36);
            this.RtgVoltageValue.Name = "RtgVoltageValue";
            this.RtgVoltageValue.Size = new System.Drawing.Size(44, 20);
            this.RtgVoltageValue.TabIndex = 3;
            this.RtgVoltageValue.Text = "0.0";
            // 
            // RtgVoltageExpected
            // 
            this.RtgVoltageExpected.Location = new System.Drawing.Point(6, 36);
            this.RtgVoltageExpected.Name = "RtgVoltageExpected";
            this.RtgVoltageExpected.Size = new System.Drawing.Size(49, 20);
            this.RtgVoltageExpected.TabIndex = 2;
            this.RtgVoltageExpected.Text = "500";
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(116, 20);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(34, 13);
            this.label11.TabIndex = 1;
            this.label11.Text = "Value";
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(58, 20);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(55, 13);
            this.label12.TabIndex = 1;
            this.label12.Text = "Tolerance";
            // 
            // RtgVoltageFailed
            // 
            this.RtgVoltageFailed.Location = new System.Drawing.Point(84, 59);
            this.RtgVoltageFailed.Name = "RtgVoltageFailed";
            this.RtgVoltageFailed.Size = new System.Drawing.Size(79, 18);
            this.RtgVoltageFailed.TabIndex = 0;
            this.RtgVoltageFailed.Text = "# Failed";
            this.RtgVoltageFailed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // RtgVoltagePassed
            // 
            this.RtgVoltagePassed.Location = new System.Drawing.Point(6, 59);
            this.RtgVoltagePassed.Name = "RtgVoltagePassed";
            this.RtgVoltagePassed.Size = new System.Drawing.Size(72, 18);
            this.RtgVoltagePassed.TabIndex = 0;
            this.RtgVoltagePassed.Text = "# Passed";
            this.RtgVoltagePassed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(3, 20);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(52, 13);
            this.label13.TabIndex = 0;
            this.label13.Text = "Expected";
            // 
            // RtgCycle
            // 
            this.RtgCycle.Controls.Add(this.RtgValue);
            this.RtgCycle.Controls.Add(this.RtgTolerance);
            this.RtgCycle.Controls.Add(this.RtgExpected);
            this.RtgCycle.Controls.Add(this.label5);
            this.RtgCycle.Controls.Add(this.label6);
            this.RtgCycle.Controls.Add(this.RtgFailed);
            this.RtgCycle.Controls.Add(this.RtgPassed);
            this.RtgCycle.Controls.Add(this.label7);
            this.RtgCycle.Location = new System.Drawing.Point(215, 43);
            this.RtgCycle.Name = "RtgCycle";
            this.RtgCycle.Size = new System.Drawing.Size(196, 89);
            this.RtgCycle.TabIndex = 13;
            this.RtgCycle.TabStop = false;
            this.RtgCycle.Text = "RTG Resistance To Ground (MOhm)";
            // 
            // RtgValue
            // 
            this.RtgValue.Location = new System.Drawing.Point(134, 36);
            this.RtgValue.Name = "RtgValue";
            this.RtgValue.Size = new System.Drawing.Size(42, 20);
            this.RtgValue.TabIndex = 3;
            this.RtgValue.Text = "0.0";
            // 
            // RtgExpected
            // 
            this.RtgExpected.Location = new System.Drawing.Point(15, 36);
            this.RtgExpected.Name = "RtgExpected";
            this.RtgExpected.Size = new System.Drawing.Size(49, 20);
            this.RtgExpected.TabIndex = 2;
            this.RtgExpected.Text = "3200";
            this.RtgExpected.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(131, 20);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(34, 13);
            this.label5.TabIndex = 1;
            this.label5.Text = "Value";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(70, 20);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(55, 13);
            this.label6.TabIndex = 1;
            this.label6.Text = "Tolerance";
            // 
            // RtgFailed
            // 
            this.RtgFailed.Location = new System.Drawing.Point(93, 59);
            this.RtgFailed.Name = "RtgFailed";
            this.RtgFailed.Size = new System.Drawing.Size(83, 18);
            this.RtgFailed.TabIndex = 0;
            this.RtgFailed.Text = "# Failed";
            this.RtgFailed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // RtgPassed
            // 
            this.RtgPassed.Location = new System.Drawing.Point(7, 59);
            this.RtgPassed.Name = "RtgPassed";
            this.RtgPassed.Size = new System.Drawing.Size(80, 18);
            this.RtgPassed.TabIndex = 0;
            this.RtgPassed.Text = "# Passed";
            this.RtgPassed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(12, 20);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(52, 13);
            this.label7.TabIndex = 0;
            this.label7.Text = "Expected";
            // 
            // MCECycle
            // 
            this.MCECycle.Controls.Add(this.MceTestCycleOn);
            this.MCECycle.Controls.Add(this.MceResistance);
            this.MCECycle.Controls.Add(this.MceTolerance);
            this.MCECycle.Controls.Add(this.MceExpected);
            this.MCECycle.Controls.Add(this.label3);
            this.MCECycle.Controls.Add(this.label2);
            this.MCECycle.Controls.Add(this.MceFailed);
            this.MCECycle.Controls.Add(this.McePassed);
            this.MCECycle.Controls.Add(this.label1);
            this.MCECycle.Location = new System.Drawing.Point(12, 43);
            this.MCECycle.Name = "MCECycle";
            this.MCECycle.Size = new System.Drawing.Size(197, 89);
            this.MCECycle.TabIndex = 12;
            this.MCECycle.TabStop = false;
            this.MCECycle.Text = "MCE Phase 2 to 3 Resistance (Ohm)";
            // 
            // MceTolerance
            // 
            this.MceTolerance.Location = new System.Drawing.Point(77, 36);
            this.MceTolerance.Name = "MceTolerance";
            this.MceTolerance.Size = new System.Drawing.Size(41, 20);
            this.MceTolerance.TabIndex = 3;
            this.MceTolerance.Text = "0.10";
            // 
            // MceExpected
            // 
            this.MceExpected.Location = new System.Drawing.Point(10, 36);
            this.MceExpected.Name = "MceExpected";
            this.MceExpected.Size = new System.Drawing.Size(49, 20);
            this.MceExpected.TabIndex = 2;
            this.MceExpected.Text = "2.39";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(147, 20);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(34, 13);
            this.label3.TabIndex = 1;
            this.label3.Text = "Value";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(74, 20);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(55, 13);
            this.label2.TabIndex = 1;
            this.label2.Text = "Tolerance";
            // 
            // MceFailed
            // 
            this.MceFailed.Location = new System.Drawing.Point(98, 59);
            this.MceFailed.Name = "MceFailed";
            this.MceFailed.Size = new System.Drawing.Size(83, 18);
            this.MceFailed.TabIndex = 0;
            this.MceFailed.Text = "# Failed";
            this.MceFailed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // McePassed
            // 
            this.McePassed.Location = new System.Drawing.Point(7, 59);
            this.McePassed.Name = "McePassed";
            this.McePassed.Size = new System.Drawing.Size(83, 18);
            this.McePassed.TabIndex = 0;
            this.McePassed.Text = "# Passed";
            this.McePassed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(7, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(52, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Expected";
            // 
            // Exit
            // 
            this.Exit.Enabled = false;
            this.Exit.Location = new System.Drawing.Point(417, 8);
            this.Exit.Name = "Exit";
            this.Exit.Size = new System.Drawing.Size(63, 28);
            this.Exit.TabIndex = 1;
            this.Exit.Text = "&Exit";
            this.Exit.UseVisualStyleBackColor = true;
            this.Exit.Click += new System.EventHandler(this.Exit_Click);
            // 
            // MceTestCycleOn
            // 
            this.MceTestCycleOn.AutoSize = true;
            this.MceTestCycleOn.Checked = true;
            this.MceTestCycleOn.CheckState = System.Windows.Forms.CheckState.Checked;
            this.MceTestCycleOn.Location = new System.Drawing.Point(0, 0);
            this.MceTestCycleOn.Name = "MceTestCycleOn";
            this.MceTestCycleOn.Size = new System.Drawing.Size(199, 17);
            this.MceTestCycleOn.TabIndex = 17;
            this.MceTestCycleOn.Text = "MCE Phase 2 to 3 Resistance (Ohm)";
            this.MceTestCycleOn.UseVisualStyleBackColor = true;
            // 
            // TestCycleForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(599, 703);
            this.ControlBox = false;
            this.Controls.Add(this.splitContainer1);
            this.Name = "TestCycleForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "TestCycleForm";
            this.Load += new System.EventHandler(this.TestCycleForm_Load);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.BatteryStatus)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.batteryStatusBindingSource)).EndInit();
            this.SwitchCycle.ResumeLayout(false);
            this.RtgVoltageGroup.ResumeLayout(false);
            this.RtgVoltageGroup.PerformLayout();
            this.RtgCycle.ResumeLayout(false);
            this.RtgCycle.PerformLayout();
            this.MCECycle.ResumeLayout(false);
            this.MCECycle.PerformLayout();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Starts the worker once per load; RunWorkerAsync throws if the worker is already busy.
        /// </summary>
        void TestCycleForm_Load(object sender, EventArgs e)
        {

            TestCycleWorker.RunWorkerAsync();

        }




        /// <summary>
        /// Passes the MCE text boxes, pass counter and labels to UpdateCycle under the name
        /// "MceTestCycle" with a final true argument.
        /// </summary>
        void UpdateMceCycle() {

            UpdateCycle("MceTestCycle",
                         (int)m_TestCycleCount, m_PhaseToPhaseResistance,
                         MceExpected, MceTolerance, MceResistance,
                         "###.0###", 
                         m_McePassed, 
                         this.McePassed, 
                         this.MceFailed, true);

        }//end UpdateMceCycle

        /// <summary>
        /// Same pattern for output voltage, but its final argument is false, unlike the MCE and RTG
        /// calls.
        /// </summary>
        void UpdateRtgVoltage() {

            UpdateCycle("RtgVoltageTestCycle", 
                         (int)m_TestCycleCount, m_OutputVoltage,
                         RtgVoltageExpected, RtgVoltageTolerance, RtgVoltageValue,
                         "###.0###", 
                         m_RtgVoltagePassed,
                         this.RtgVoltagePassed,
                         this.RtgVoltageFailed, false); 

        }//end UpdateRtgVoltage

        void UpdateRtgCycle() {

            UpdateCycle("RtgTestCycle",
            					 (int)m_TestCycleCount, m_ResistanceToGround,
                         RtgExpected, RtgTolerance, RtgValue,
                         "####.0###", m_RtgPassed,
                         this.RtgPassed,
                         this.RtgFailed, true);

        } //end UpdateRtgCycle

        /// <summary>
        /// AddNew appends a new BatteryStatus item to the binding source, so the read-only grid
        /// gains a row.
        /// </summary>
        void UpdateBatteryStatus() {
            
            this. batteryStatusBindingSource.AddNew();

        }

        /// <summary>
        /// Disables Run and Cancel once the summary is shown, so the finished cycle can no longer
        /// be paused or cancelled.
        /// </summary>
        void UpdateTestCycleSummary() { 

            this.RunPause.Enabled = false;
            this.Cancel.Enabled = false;

            // Path.Combine throws if FilePath is null; the catch in the progress handler then
            // reports the error and cancels the worker.
            string path = System.IO.Path.Combine(this.FilePath, 
                                                 "TestCycleSummary" + ".xml");

            // new Uri needs an absolute path here; a relative FilePath throws UriFormatException.
            this.TestCycleBrowser.Url = new Uri(path);            
            this.TestCycleBrowser.Update();

        }//end UpdateTestCycleSummary

        /// <summary>
        /// BackgroundWorker raises this on the thread that created it, so the controls can be
        /// updated directly here.
        /// </summary>
        void TestCycleWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {

      		try {

            // Codes with no matching case are ignored.
            switch (e.ProgressPercentage) {

              case (int)eUpdateID.TestCycleCountID:
                      UpdateTestCycleCount();
              break;

              case (int)eUpdateID.MceCycleID: 
                     UpdateMceCycle();
              break;
                     
              case (int)eUpdateID.RtgVoltageID: 
                     UpdateRtgVoltage();
              break;
                     
              case (int)eUpdateID.RtgCycleID: 
                     UpdateRtgCycle();
              break;
                     
              case (int)eUpdateID.SwitchCycleID: 
                      UpdateSwitchCycle();
              break;

              // Accepted but has no display work.
              case (int)eUpdateID.SwitchCycleSummaryID: 
              break;

              case (int)eUpdateID.BatteryStatusID: {
              			     UpdateBatteryStatus();			     										    
              }//end case BatteryStatus
              break;

              case (int)eUpdateID.TestCycleSummaryID: 
                     UpdateTestCycleSummary();
              break;
                     
              case (int)eUpdateID.TestCycleExceptionID: {

                    // If InnerException is null, this throws and the catch below shows that error
                    // instead.
                    MessageBox.Show(TestCycleException.InnerException.Message);                                     

              }//end case
                     
              break;


            }//end switch

        } catch (Exception x) {

            // Reports any failure from an update method, appending the inner message when there is
            // one.
            MessageBox.Show(x.Message + "\r " +
                                (x.InnerException != null ? x.InnerException.Message : string.Empty));

            // Only sets CancellationPending; the worker must check it to stop.
            TestCycleWorker.CancelAsync();

        }//end catch
        
        }//end TestCycleWorker_ProgressChanged

        /// <summary>
        /// Runs after normal end, cancellation or a worker error; Exit starts disabled, and this is
        /// where it is enabled.
        /// </summary>
        void TestCycleWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            TestCycleTimer.Stop();
            this.Exit.Enabled = true;

        }//end TestCycleWorker_RunWorkerCompleted

        /// <summary>
        /// Disabling both buttons stops a repeat cancel request and stops Run/Pause toggling while
        /// the worker winds down.
        /// </summary>
        void Cancel_Click(object sender, EventArgs e)
        {

            this.Cancel.Enabled = false;
            this.RunPause.Enabled = false;

            TestCycleWorker.CancelAsync();

        }//end Cancel_Click

        void TestCycleTimer_Tick(object sender, EventArgs e)
        {

            UpdateElapsedTime();
        }

        /// <summary>
        /// Integer division drops partial seconds: with a start of 5000 and a current tick count of
        /// 12500, the result is 7500 / 1000 = 7.
        /// </summary>
        int GetElapsedTimeInSeconds()
        {

            return (Environment.TickCount - m_ElapsedTime) / 1000;

        }

        /// <summary>
        /// The label is enabled only while the caption reads "&amp;Pause", meaning the cycle is
        /// running.
        /// </summary>
        void UpdateElapsedTime()
        {
            TimeSpan ElapsedTimeSpan;

            if (RunPause.Text != "&Run")
            {

                ElapsedTime.Enabled = true;

            }
            else
            {

                ElapsedTime.Enabled = false;

            }

            // Seven seconds becomes "00:00:07"; the text keeps updating even while the label is
            // disabled.
            ElapsedTimeSpan = new TimeSpan(0, 0, GetElapsedTimeInSeconds());
            ElapsedTime.Text = ElapsedTimeSpan.ToString();

        }
        /// <summary>
        /// The caption is the only run/pause state; UpdateElapsedTime compares against these exact
        /// strings, so the captions can't change on their own.
        /// </summary>
        void RunPause_Click(object sender, EventArgs e)
        {

            if (RunPause.Text == "&Run")
            {
                RunPause.Text = "&Pause";
            }
            else
            {
                RunPause.Text = "&Run";
            }

            // Switching to Pause disables the manifest button; this handler does not enable it
            // again.
            if (RunPause.Text == "&Pause")
            {
                GetTesterManifest.Enabled = false;
            }

        }
        void Exit_Click(object sender, EventArgs e)
        {

            this.Close();

        }

        /// <summary>
        /// Nested finally blocks make sure the container, the base form and both sound players are
        /// each disposed even if an earlier step throws.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                try
                {
                    this.DisposeComponents();
                }
                finally
                {
                    try
                    {
                       base.Dispose(true);
                    }
                    finally
                    {
                        try
                        {
                           this.FinishSound.Dispose();
                        }
                        finally
                        {
                           this.StartSound.Dispose();
                        }
                    }
                }
            }
            else
            {
                base.Dispose(false);
            }
        }
        /// <summary>
        /// Disposes the designer container, which holds the timer and the binding source.
        /// </summary>
        void DisposeComponents()
        {
            IContainer components = this.components;
            if (components != null)
            {
                components.Dispose();
            }
        } 


        

    }//end clas TestCycleForm

}//namespace CalreLin
