/*
 * Supplies the eccentricity time-domain and spectrum forms to the base repository's cache. Each
 * Init method builds its form with the shared test data and references, runs FormInitialize, then
 * registers it with MaintainFormState, so later requests for that test type reuse the form instead
 * of building another.
 */
using Emax;
using Emax.belmemex.emax;
using ZenroLin.Emax;
using ZenroLin.belmemex.emax;
using System.Windows.Forms;

namespace MCEGoldGUI.Emax.Simplified.CurrentForms {
    internal class EccentricityFormRepository : AbstractCurrentFormRepository {

        public EccentricityFormRepository(ref ActiveTestData testResults, ref ReferenceObjects refs) : base(ref testResults, ref refs) {
        }

        protected override Form InitTimeDomain() {
            EccentricityTimeDomainForm f = new EccentricityTimeDomainForm(ref testResults, ref references);
            f.FormInitialize();
            MaintainFormState(BelmemexCurrentTestTypes.TIME_DOMAIN, f);
            return f;
        }

        protected override Form InitSpectrum() {
            EccentricitySpectrumForm f = new EccentricitySpectrumForm(ref testResults, ref references);
            f.FormInitialize();
            MaintainFormState(BelmemexCurrentTestTypes.SPECTRUM, f);
            return f;
        }
    }
}
