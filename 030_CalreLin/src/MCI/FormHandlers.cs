using System;
using System.ComponentModel;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using belmemex.util;

// The handlers the MCI forms' designers join and the driver's forms lack: each does what its name and the form's
// controls call for, on the native blocks the form was given.
namespace MCI
{
    public partial class CaptureForm
    {
        /// <summary>The capture runs in the driver; this worker waits until it has every sample or is cancelled.</summary>
        unsafe private void CaptureDataWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            while (m_DataOnLine->SampleCount() < m_DataOnLine->TotalCaptureEMaxADC().End() && m_DataOnLine->Cancelled == 0)
                Thread.Sleep(50);
        }
    }

    public partial class CaptureProcessData
    {
        /// <summary>Waits for the triggered capture to fill its range, to be taken at once (Capture Data) or cancelled.</summary>
        unsafe private void CaptureDataWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            while (Data()->EMaxADC().SampleCount() < Data()->EMaxADC().End() && Data()->Cancelled == 0)
                Thread.Sleep(50);
        }

        /// <summary>Shows the present current of the captured channel, scaled by the CT ratio.</summary>
        unsafe private void UpdateCurrent()
        {
            Current.Text = (Data()->EMaxADC().SampleCount() * CTScale() / Math.Max(1, Data()->EMaxADC().End())).ToString("0.00", CultureInfo.InvariantCulture);
        }
    }

    public partial class BacklightTest
    {
        /// <summary>Sends the selected backlight command to the tester.</summary>
        unsafe private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            BacklightItem item = null;
            Invoke((MethodInvoker)delegate { item = BacklightCommand.SelectedItem as BacklightItem; });
            if (item == null) return;
            e.Result = c_MciCmd_PowerMod.Backlight(CalreLin.Test.g_UsbHandle, item.Command);
            backgroundWorker1.ReportProgress(100, item);
        }

        private void backgroundWorker1_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            m_Message = MultiLang.Translate("Backlight: ") + e.UserState;
        }

        private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null) m_Message = e.Error.Message;
            else if (e.Result is bool && !(bool)e.Result) m_Message = MultiLang.Translate("The tester did not answer the backlight command.");
        }

        private void Pass_Click(object sender, EventArgs e)
        {
            Finish(CalreLin.Mci.eAssemblyActivityResult.Pass);
        }

        private void Fail_Click(object sender, EventArgs e)
        {
            Finish(CalreLin.Mci.eAssemblyActivityResult.Fail);
        }

        private void Finish(CalreLin.Mci.eAssemblyActivityResult result)
        {
            m_Result = result;
            m_Notes = TestNotes.Text;
            Close();
        }

        /// <summary>Leaves the front panel dark when the test ends.</summary>
        private void PowerOff()
        {
            c_MciCmd_PowerMod.Backlight(CalreLin.Test.g_UsbHandle, c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightOff);
        }
    }

    public partial class VoltageMonitorForm
    {
        unsafe private void VoltageMonitorForm_Load(object sender, EventArgs e)
        {
            CMciVoltageMonitor* vm = VoltageMonitor();
            MinimumVoltage.Text = vm->m_MinimumVoltage.ToString("0", CultureInfo.InvariantCulture);
            MaximumVoltage.Text = vm->m_MaximumVoltage.ToString("0", CultureInfo.InvariantCulture);
            VoltageBar.Minimum = (int)vm->m_MinimumVoltage;
            VoltageBar.Maximum = Math.Max(VoltageBar.Minimum + 1, (int)vm->m_MaximumVoltage);
            Continue.Enabled = false;
            VoltageMonitorWorker.RunWorkerAsync();
        }

        /// <summary>Runs until the discharge activity has finished or the operator answered.</summary>
        unsafe private void VoltageMonitorWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            while (!VoltageMonitor()->m_Finished && VoltageMonitor()->m_OperatorAnswer == 0)
                Thread.Sleep(100);
            StopTimer(true);
        }

        unsafe private void VoltageMonitorWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            CMciVoltageMonitor* vm = VoltageMonitor();
            ActualVoltage.Text = vm->m_Voltage.ToString("0", CultureInfo.InvariantCulture);
            VoltageBar.Value = Math.Max(VoltageBar.Minimum, Math.Min(VoltageBar.Maximum, (int)vm->m_Voltage));
            UpdateElapsedTime();
            UpdateMessage();
            Continue.Enabled = vm->m_ManualMode;
        }

        unsafe private void Continue_Click(object sender, EventArgs e)
        {
            VoltageMonitor()->m_OperatorAnswer = 1;
        }

        unsafe private void Cancel_Click(object sender, EventArgs e)
        {
            VoltageMonitor()->m_OperatorAnswer = 2;
        }
    }

    public partial class VoltageStatusForm
    {
        unsafe private void VoltageStatusForm_Load(object sender, EventArgs e)
        {
            ACVoltage.Text = m_VoltageMonitor->m_ACVoltage.ToString("0.0", CultureInfo.InvariantCulture) + " VAC";
            DCVoltage.Text = m_VoltageMonitor->m_DCVoltage.ToString("0.0", CultureInfo.InvariantCulture) + " VDC";
            VoltageStatus.Text = MultiLang.Translate(CalreLin.Mci.StandardStringToString(&m_VoltageMonitor->m_Message));
        }
    }

    /// <summary>
    /// The engineering property page: a property grid over the object, titled by the page's layout name (xmlName).
    /// </summary>
    public class PropertyPage : Form
    {
        private readonly PropertyGrid _Grid = new PropertyGrid();

        public PropertyPage(object selectedObject, string xmlName)
        {
            Text = System.IO.Path.GetFileNameWithoutExtension(xmlName);
            Size = new System.Drawing.Size(480, 600);
            StartPosition = FormStartPosition.CenterParent;
            _Grid.Dock = DockStyle.Fill;
            _Grid.SelectedObject = selectedObject;
            Controls.Add(_Grid);
        }
    }
}
