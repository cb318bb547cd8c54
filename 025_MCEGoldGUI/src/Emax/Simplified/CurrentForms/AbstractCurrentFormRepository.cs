/*
 * Caches one form per current test type and builds it through the subclass's InitTimeDomain or
 * InitSpectrum on the first request. GetFormForTestType returns the cached form when the entry
 * exists and is non-null; otherwise it dispatches on the test type. The base class never stores a
 * form itself. Each subclass shown registers its form through MaintainFormState inside its Init
 * method; without that call, every request would build a new form.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Emax.belmemex.emax;
using ZenroLin.Emax;
using ZenroLin.belmemex.emax;
using static MCEGoldGUI.Emax.Simplified.CurrentForms.CurrentFormsContainer;

namespace MCEGoldGUI.Emax.Simplified.CurrentForms {

    public abstract class AbstractCurrentFormRepository : ICurrentFormRepository {

        private Dictionary<BelmemexCurrentTestTypes, Form> formDictionary;
        /// <summary>
        /// Shared with subclasses, which pass both into the forms they construct.
        /// </summary>
        protected ReferenceObjects references;
        protected ActiveTestData testResults;

        protected abstract Form InitTimeDomain();
        protected abstract Form InitSpectrum();

        public AbstractCurrentFormRepository(ref ActiveTestData testResults, ref ReferenceObjects refs) : base() {
            formDictionary = new Dictionary<BelmemexCurrentTestTypes, Form>();
            references = refs;
            this.testResults = testResults;
        }

        public Form GetFormForTestType(BelmemexCurrentTestTypes testType) {
            if (formDictionary.ContainsKey(testType)) {
                return GetFormFromDictionary(testType);
            } else {
                return AddFormToDictionary(testType);
            }
        }

        /// <summary>
        /// Retrieves a form from the dictionary.
        /// </summary>
        /// <param name="testType"></param>
        /// <returns></returns>
        private Form GetFormFromDictionary(BelmemexCurrentTestTypes testType) {
            if (formDictionary[testType] != null) {
                return formDictionary[testType];
            } else {
                return AddFormToDictionary(testType);
            }
        }

        /// <summary>
        /// Uses the test type to determine which form needs to be instantiated, then adds it to the dictionary.
        /// </summary>
        /// <param name="testType"></param>
        /// <returns></returns>
        private Form AddFormToDictionary(BelmemexCurrentTestTypes testType) {
            try {
                switch (testType) {
                    case BelmemexCurrentTestTypes.TIME_DOMAIN: return InitTimeDomain();
                    case BelmemexCurrentTestTypes.SPECTRUM: return InitSpectrum();
                    // Unknown test types get a new empty Form on each call, and that form is never
                    // registered.
                    default: return new Form();
                }
            } catch (Exception e) {
                // An exception from an Init method is logged through Trace and turned into a null
                // result instead of propagating.
                System.Diagnostics.Trace.TraceError("Failed to build form for " + testType + ": " + e);
                return null;
            }
        }

        /// <summary>
        /// Dictionary.Add throws if the test type is already present, so each type may be
        /// registered only once.
        /// </summary>
        protected void MaintainFormState(BelmemexCurrentTestTypes typeOfTest, Form form) {
            formDictionary.Add(typeOfTest, form);
        }
    }
}
