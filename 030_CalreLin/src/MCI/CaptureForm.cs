/*
 * Hosts a native online capture: the constructor stores the data pointer that the Shown, timer and
 * Cancel handlers dereference to size the progress bar, poll the sample count and cancel.
 */
using std;
using belmemex;
using MCI.Properties;

namespace MCI
{
    using System.Windows.Forms;
    using System.ComponentModel;
    using CalreLin;
    using System.Resources;
    using System.Runtime.ExceptionServices;

    public partial class CaptureForm : System.Windows.Forms.Form
    {
        unsafe public CaptureForm(CMciDataOnLine* dataOnLine)
        {
            // The pointer must be non-null before the form is shown; the form only holds it and
            // never frees it.
            m_DataOnLine = dataOnLine;

            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        unsafe public CMciDataOnLine* Data()
        {
            return m_DataOnLine;
        }
    }
}
