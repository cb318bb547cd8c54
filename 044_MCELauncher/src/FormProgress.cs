/*
 * Defines a small white form that holds a picture box and a "progress" label, both laid out from
 * the form's resources by the designer-generated InitializeComponent, which the constructor calls.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace MCELauncher
{
    public partial class FormProgress : Form
    {
        public FormProgress()
        {
            InitializeComponent();
        }

        private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            FormProgress frm1 = new FormProgress();
            frm1.Show();

        }

        private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            FormProgress frm1 = new FormProgress();
            frm1.Hide();
        }
    }
}
