/*
 * Hosts a triggered capture for one channel. The constructor keeps a native trigger data pointer
 * and a scale factor, and the load, timer and button handlers reach the pointer through Data().
 */
using std;
using belmemex;
using MCI.Properties;

namespace MCI
{
    using System.Windows.Forms;
    using System.ComponentModel;
    using CalreLin;
    using System.Runtime.ExceptionServices;


    public partial class CaptureProcessData : System.Windows.Forms.Form
    {
        unsafe public CaptureProcessData(CMciDataOnLineTrigger* dataOnLine, float cTScale)
        {
            m_DataOnLine = dataOnLine;
            // The scale is only stored here and returned unchanged by CTScale.
            m_CTScale = cTScale;
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        /// <summary>
        /// The load handler, progress updates, CaptureData and Cancel all go through this accessor.
        /// </summary>
        unsafe public CMciDataOnLineTrigger* Data()
        {
            return m_DataOnLine;
        }

        public float CTScale()
        {
            return m_CTScale;
        }
    }



}
