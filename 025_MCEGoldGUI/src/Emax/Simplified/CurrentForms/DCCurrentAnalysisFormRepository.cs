/*
 * Supplies the DC current analysis time-domain and spectrum forms to the base repository's cache.
 * Each Init method builds its form with the shared test data and references, runs FormInitialize,
 * registers the form with MaintainFormState and returns it, so later requests reuse that form.
 */
using Emax;
using Emax.belmemex.emax;
using ZenroLin.Emax;
using ZenroLin.belmemex.emax;
using System.Windows.Forms;

namespace MCEGoldGUI.Emax.Simplified.CurrentForms {
    /// <summary>
    /// Initializes elements in the dictionary specifically for DC current analysis.
    /// </summary>
    public class DCCurrentAnalysisFormRepository : AbstractCurrentFormRepository {

        public DCCurrentAnalysisFormRepository(ref ActiveTestData testResults, ref ReferenceObjects refs) : base (ref testResults, ref refs) {
        }

        protected override Form InitTimeDomain() {
            DCCurrentTimeDomainForm f = new DCCurrentTimeDomainForm(ref testResults, ref references);
            f.FormInitialize();
            MaintainFormState(BelmemexCurrentTestTypes.TIME_DOMAIN, f);
            return f;
        }

        protected override Form InitSpectrum() {
            DCCurrentSpectrumForm f = new DCCurrentSpectrumForm(ref testResults, ref references);
            f.FormInitialize();
            MaintainFormState(BelmemexCurrentTestTypes.SPECTRUM, f);
            return f;
        }
    }
}
