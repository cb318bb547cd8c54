using System.Windows.Forms;

namespace MCEGoldGUI.Emax.Simplified.CurrentForms
{
    /// <summary>
    /// Stands in the Time Domain view of a demodulation test that was not recorded in running mode,
    /// which is the only mode that records the time domain.
    /// </summary>
    public partial class DemodTimeDomainNotAvailableForm : Form
    {
        private ReferenceObjects references;

        public DemodTimeDomainNotAvailableForm(ReferenceObjects refObjects)
        {
            InitializeComponent();
            references = refObjects;
            lblNotAvailable.Text = MultiLang.Translate("The time domain is only available for tests recorded in running mode.");
        }
    }
}
