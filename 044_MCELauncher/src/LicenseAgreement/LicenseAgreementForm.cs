using System;
using System.IO;
using System.Windows.Forms;

namespace LicenseAgreement
{
    /// <summary>
    /// Shows the licence agreement (license\license.rtf beside the launcher). Accept stores the acceptance;
    /// Decline or closing the window leaves it required, so MCEGold is not started.
    /// </summary>
    public partial class LicenseAgreementForm : Form
    {
        public bool dontShowLicenseAgainCheked
        {
            get { return chkDontShowAgain.Checked; }
        }

        public LicenseAgreementForm()
        {
            InitializeComponent();
            string licensePath = Path.Combine(LicenseAgreementManager.LicenseFolder, "license.rtf");
            if (File.Exists(licensePath))
            {
                licenseTB.LoadFile(licensePath);
            }
            else
            {
                licenseTB.Text = "The licence agreement could not be found: " + licensePath;
            }
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            LicenseAgreementManager.isLicenseAgreementAccepted(true);
            this.Close();
        }

        private void btnDecline_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
