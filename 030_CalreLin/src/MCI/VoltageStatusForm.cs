/*
 * Shows a top-most voltage status dialog for a native voltage monitor, which the OK button closes.
 */
using System; 
using System.Windows.Forms;
using CalreLin;
using belmemex;
using MCI.Properties;
using belmemex.util;
using System.Runtime.ExceptionServices;

namespace MCI
{
    public partial class VoltageStatusForm : System.Windows.Forms.Form
    {
        unsafe public VoltageStatusForm(CMciVoltageMonitor* voltageMonitor)
        {
            // The form only holds the pointer, and its Dispose does not release it.
            m_VoltageMonitor = voltageMonitor;
            InitializeComponent();
        }

        private void OK_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

    }

}
