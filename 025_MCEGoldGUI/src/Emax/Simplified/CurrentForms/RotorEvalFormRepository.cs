/*
 * Provides the rotor evaluation time-domain and spectrum forms for the base repository's cache.
 * Each Init method constructs its form from the shared test data and references, calls
 * FormInitialize, and registers the form with MaintainFormState so repeated requests return the
 * cached instance.
 */
using ZenroLin.Emax;
using Emax;
using Emax.belmemex.emax;
using ZenroLin.belmemex.emax;
using System.Windows.Forms;

namespace MCEGoldGUI.Emax.Simplified.CurrentForms {
    internal class RotorEvalFormRepository : AbstractCurrentFormRepository {

        public RotorEvalFormRepository(ref ActiveTestData testResults, ref ReferenceObjects refs) : base(ref testResults, ref refs) {
        }

        protected override Form InitTimeDomain() {
            RotorEvalTimeDomainForm f = new RotorEvalTimeDomainForm(ref testResults, ref references);
            f.FormInitialize();
            MaintainFormState(BelmemexCurrentTestTypes.TIME_DOMAIN, f);
            return f;
        }

        protected override Form InitSpectrum() {
            RotorEvalSpectrumForm f = new RotorEvalSpectrumForm(ref testResults, ref references);
            f.FormInitialize();
            MaintainFormState(BelmemexCurrentTestTypes.SPECTRUM, f);
            return f;
        }
    }
}
