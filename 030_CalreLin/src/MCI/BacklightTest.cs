/*
 * Runs a form that steps through a fixed list of backlight commands, one per timer tick or by
 * manual selection. Each change of list selection starts backgroundWorker1 if it is idle, so the
 * selection drives the work. The timer walks m_CommandIndex across the list, stopping at the end
 * or wrapping when AutoRepeat is set. Closing the form stops the timer and calls PowerOff.
 */
using System;
using System.Collections;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace MCI
{
    public partial class BacklightTest : Form
    {
        /// <summary>
        /// Pairs a display name with a command; ToString returns the name, which the ListBox shows
        /// for each bound item.
        /// </summary>
        class BacklightItem
        {
            private string m_Name;
            private c_MciCmd_PowerMod.eBacklightCmdFunction m_Command;

            public BacklightItem(string name, c_MciCmd_PowerMod.eBacklightCmdFunction command)
            {
                m_Name = name;
                m_Command = command;
            }

            public string Name
            {
                get { return m_Name; }
            }

            public c_MciCmd_PowerMod.eBacklightCmdFunction Command
            {
                get { return m_Command; }
            }

            public override string ToString()
            {
                return m_Name;
            }
        }

        /// <summary>
        /// Native pointer supplied by the caller and kept as given for the form's life.
        /// </summary>
        unsafe private CMciDataOnLine* m_DataOnLine;
        public bool m_AutoRun;
        public bool m_AutoRepeat;
        public int m_TimerInterval;
        public System.Enum m_Result;
        public String m_Notes;
        public String m_Message;
        private bool m_UpdateScanText;
        private int m_CommandIndex;

        /// <summary>
        /// m_TimerInterval must be assigned before InitializeComponent, because the designer code
        /// copies it into timer1.Interval. If anything in the try throws, success stays false and
        /// the finally disposes the half-built form while the exception still propagates.
        /// </summary>
        unsafe public BacklightTest(CMciDataOnLine* dataOnLine,
                                     bool AutoRepeat,
                                     bool AutoRun,
                                     int TimerInterval)
        {
            m_DataOnLine = dataOnLine;
            Boolean success = false;

            try
            {
                m_TimerInterval = TimerInterval;

                InitializeComponent();

                m_Result = CalreLin.Mci.eAssemblyActivityResult.Cancel;
                m_AutoRun = AutoRun;
                m_AutoRepeat = AutoRepeat;
                success = true;
            }
            finally
            {
                if (!success) base.Dispose(true);
            }
        }

        unsafe CMciDataOnLine* DataOnLine()
        {
            return m_DataOnLine;
        }

        // page load/unload

        unsafe private void BacklightTest_Load(object sender, EventArgs e)
        {
            // create an array list to display in the listbox
            System.Collections.ArrayList items = new System.Collections.ArrayList();
            items.Add(new BacklightItem("Ready For Test", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightReadyForTest));
            items.Add(new BacklightItem("Emax Current", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightEmaxCurrent));
            items.Add(new BacklightItem("Emax Power", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightEmaxPower));
            items.Add(new BacklightItem("MCE", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightMCE));
            items.Add(new BacklightItem("MCE Voltage", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightMCEVoltage));
            items.Add(new BacklightItem("MCE De-Energize Check", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightDeEnergize));
            items.Add(new BacklightItem("RTG", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightRTG));
            items.Add(new BacklightItem("RTG Voltage", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightRTGVoltage));
            items.Add(new BacklightItem("RTG Discharge", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightRTG_Discharge));
            items.Add(new BacklightItem("Wye/Delta Relay On", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightConnectWyeDelta));
            items.Add(new BacklightItem("Wye/Delta Relay Off", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightDisconnectWyeDelta));
            items.Add(new BacklightItem("Fuel Gauge Test", c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightFuelGaugeTest));

            // Binding this list makes each list item a BacklightItem, so the selection carries its
            // Command.
            BacklightCommand.DataSource = items;
            BacklightCommand.SelectedIndex = 0;
            m_CommandIndex = 0;

            if (m_AutoRun)
            {
                m_CommandIndex = 0;
                // The first tick cannot run until Load returns to the message loop, so the
                // brightness call below always completes before the timer selects a command.
                timer1.Start();
                c_MciCmd_KeyPad.BacklightSetBrightnessPercent((CMciBase*)DataOnLine(), 1000, 1);
            }

            RunButton.Select();
        }

        private void BacklightTest_FormClosing(object sender, FormClosingEventArgs e)
        {
            timer1.Stop();
            PowerOff();
        }

        // event responses

        void timer1_Tick(object sender, EventArgs e)
        {
            // With the 12 items, ticks select indexes 0 to 11. The tick that finds 12 selects
            // nothing: under AutoRepeat it resets to 0, so the next tick selects 0 again, and
            // otherwise it stops the timer.
            int index = m_CommandIndex;
            int lastItemIndex = BacklightCommand.Items.Count - 1;

            if (index <= lastItemIndex)
            {
                // Changing the selection fires SelectedIndexChanged, which starts the worker;
                // Update repaints the list right away.
                BacklightCommand.SelectedIndex = index;
                BacklightCommand.Update();
                m_CommandIndex++;
            }
            else
            {
                if (m_AutoRepeat)
                    m_CommandIndex = 0;
                else
                    timer1.Stop();
            }
        }

        private void RunButton_Click(object sender, EventArgs e)
        {
            // Run always restarts from the first command; Stop only halts the timer and leaves a
            // running worker alone.
            m_CommandIndex = 0;
            timer1.Start();
        }

        private void StopButton_Click(object sender, EventArgs e)
        {
            timer1.Stop();
        }

        private void BacklightCommand_SelectedIndexChanged(object sender, EventArgs e)
        {
            // While the worker is busy, no new run starts for this selection, so a timer interval
            // shorter than a command's run lets selections pass without a run of their own.
            if (!backgroundWorker1.IsBusy)
                backgroundWorker1.RunWorkerAsync();
        }
    }
}
