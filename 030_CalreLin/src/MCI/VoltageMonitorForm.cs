/*
 * Ties the voltage monitor dialog to a native offline activity and its voltage monitor, whose
 * fields the timer and manual-mode handlers read and write.
 */
using System.Windows.Forms;
using System.Runtime.ExceptionServices;
using belmemex;
using CalreLin;
using MCI.Properties;

namespace MCI
{
    /// <summary>
    /// Summary description for VoltageMonitorForm
    /// </summary>
    public partial class VoltageMonitorForm : System.Windows.Forms.Form
    {
        unsafe public VoltageMonitorForm(CMciActOffLine* activity, CMciVoltageMonitor* voltageMonitor)
        {
            m_Activity = activity;
            m_VoltageMonitor = voltageMonitor;
            // The flags start false, so the timer that InitializeComponent enables reports
            // progress rather than closing.
            m_ExitThruTimer = false;
            m_StopTimer = false;
            m_TimerStopped = false;
        
            InitializeComponent();
        }
    }

}
