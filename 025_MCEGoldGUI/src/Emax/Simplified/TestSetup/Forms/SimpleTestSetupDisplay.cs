using System;
using System.Windows.Forms;

namespace MCEGoldGUI.Emax.Simplified.TestSetup.Forms
{
    /// <summary>
    /// Dialog that shows a test setup form with all of its settings: the setup panel and the save
    /// button that the embedded selection screen hides, without the button that opens this dialog.
    /// Start and save go to the handlers the caller copied onto the form.
    /// </summary>
    public partial class SimpleTestSetupDisplay : Form
    {
        private Form setupForm;

        public SimpleTestSetupDisplay(Form testSetupForm)
        {
            InitializeComponent();
            setupForm = testSetupForm;

            setupForm.TopLevel = false;
            setupForm.FormBorderStyle = FormBorderStyle.None;
            setupForm.Dock = DockStyle.Fill;
            ShowAllSettings(setupForm);
            setupPanel.Controls.Add(setupForm);
            Text = setupForm.Text;
            setupForm.Show();
            // Mono's ShowDialog disables every other open form, the set-up form embedded here too.
            Shown += (sender, e) => setupForm.Enabled = true;
        }

        /// <summary>
        /// The opposite of TestSetupFormRepository's setupPanelsBasedonResolution: the tsPanel and
        /// btnSave come back and the simpleTestSetup button goes.
        /// </summary>
        private static void ShowAllSettings(Form form)
        {
            foreach (Control item in form.Controls)
            {
                if (item is Panel && item.Name == "tsPanel")
                {
                    item.Visible = true;
                }
                if (item is Button && item.Name == "btnSave")
                {
                    item.Visible = true;
                }
                if (item is Button && item.Name == "simpleTestSetup")
                {
                    item.Visible = false;
                }
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void SimpleTestSetupDisplay_FormClosed(object sender, FormClosedEventArgs e)
        {
            setupForm.Close();
        }
    }
}
