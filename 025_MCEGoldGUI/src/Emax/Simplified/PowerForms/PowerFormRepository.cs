using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Emax.belmemex.emax;
using ZenroLin.Emax;
using ZenroLin.belmemex.emax;
using static MCEGoldGUI.Emax.Simplified.PowerForms.PowerFormsContainer;

namespace MCEGoldGUI.Emax.Simplified.PowerForms {

	/// <summary>
	/// Builds each power analysis form on first request and hands back the same instance on later
	/// requests, so every view is created once and then reused.
	/// </summary>
	internal class PowerFormRepository {

        /// <summary>
        /// Holds one form per test type. The Init methods add their entry, so a second Add for the
        /// same key would throw.
        /// </summary>
        private Dictionary<BelmemexPowerTestTypes, Form> formDictionary = new Dictionary<BelmemexPowerTestTypes, Form>();
		private ReferenceObjects references;
        private ActiveTestData testResults;

		public PowerFormRepository(ref ReferenceObjects refs, ActiveTestData testResults)  : base() {
			this.references = refs;
            this.testResults = testResults;
		}

        /// <summary>
        /// Returns the cached form for the test type, or builds and caches it on first use.
        /// </summary>
        public Form GetFormForTestType(BelmemexPowerTestTypes testType) {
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
        private Form GetFormFromDictionary(BelmemexPowerTestTypes testType) {
            // Guards against a null entry. The Init methods never store null themselves.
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
        private Form AddFormToDictionary(BelmemexPowerTestTypes testType) {
			// Each case's Init method constructs the form, initializes it and registers it in the
			// dictionary before returning it.
			try {
				switch (testType) {
					case BelmemexPowerTestTypes.INSTANT_POWER: return InitInstantaneousPower();
					case BelmemexPowerTestTypes.PHASOR_POWER: return InitPhasorPower();
					case BelmemexPowerTestTypes.POWER_FFT: return InitPowerFFT();
					case BelmemexPowerTestTypes.POWER_HARMONICS: return InitPowerHarmonics();
					case BelmemexPowerTestTypes.POWER_RESULTS: return InitPowerResults();
					case BelmemexPowerTestTypes.TIME_DOMAIN: return InitTimeDomain();
					case BelmemexPowerTestTypes.VOLTAGE_CURRENT_FFT: return InitPowerVCFFT();
					case BelmemexPowerTestTypes.VOLTAGE_CURRENT_HARMONICS: return InitPowerVCHarmonics();
					// An unmapped test type gets a plain empty Form that is never stored, so every
					// request for it creates a new one.
					default: return new Form();
				}
			} catch (Exception e) {
				throw;
			}
		}

        /// <summary>
        /// Initializes a VCHarmonicsForm and adds it to the dictionary.
        /// </summary>
        /// <returns></returns>
        private Form InitPowerVCHarmonics() {
            VCHarmonicsForm f = new VCHarmonicsForm(ref references, ref testResults);
            f.FormInitialize();
            formDictionary.Add(BelmemexPowerTestTypes.VOLTAGE_CURRENT_HARMONICS, f);
            return f;
        }

        /// <summary>
        /// Initializes a VCFFTForm and adds it to the dictionary.
        /// </summary>
        /// <returns></returns>
        private Form InitPowerVCFFT() {
            VCFFTForm f = new VCFFTForm(ref references, ref testResults);
            f.FormInitialize();
            formDictionary.Add(BelmemexPowerTestTypes.VOLTAGE_CURRENT_FFT, f);
            return f;
        }

        /// <summary>
        /// Initializes a PowerHarmonicsForm and adds it to the dictionary.
        /// </summary>
        /// <returns></returns>
        private Form InitPowerHarmonics() {
            PowerHarmonicsForm f = new PowerHarmonicsForm(ref references, ref testResults);
            f.FormInitialize();
            formDictionary.Add(BelmemexPowerTestTypes.POWER_HARMONICS, f);
            return f;
        }

        /// <summary>
        /// Initializes a PowerTimeDomainForm and adds it to the dictionary.
        /// </summary>
        /// <returns></returns>
        private Form InitTimeDomain() {
            PowerTimeDomainForm f = new PowerTimeDomainForm(ref references, ref testResults);
            f.FormInitialize();
            formDictionary.Add(BelmemexPowerTestTypes.TIME_DOMAIN, f);
            return f;
        }

        /// <summary>
        /// Initializes a PowerResultsForm and adds it to the dictionary.
        /// </summary>
        /// <returns></returns>
        private Form InitPowerResults() {
            PowerResultsForm f = new PowerResultsForm(ref references, ref testResults);
            // The simplified results form has no test-count label to hide (only the classic one does).
            f.FormInitialize();
            formDictionary.Add(BelmemexPowerTestTypes.POWER_RESULTS, f);
            return f;
        }

        /// <summary>
        /// Initializes a PowerFFTForm and adds it to the dictionary.
        /// </summary>
        /// <returns></returns>
        private Form InitPowerFFT() {
            PowerFFTForm f = new PowerFFTForm(ref references, ref testResults);
            f.FormInitialize();
            formDictionary.Add(BelmemexPowerTestTypes.POWER_FFT, f);
            return f;
        }

        /// <summary>
        /// Initializes a PowerPhasorForm and adds it to the dictionary.
        /// </summary>
        /// <returns></returns>
        private Form InitPhasorPower() {
            PowerPhasorForm f = new PowerPhasorForm(ref references, ref testResults);
            f.FormInitialize();
            formDictionary.Add(BelmemexPowerTestTypes.PHASOR_POWER, f);
            return f;
        }

        /// <summary>
        /// Initializes an InstantPowerForm and adds it to the dictionary.
        /// </summary>
        /// <returns></returns>
        private Form InitInstantaneousPower() {
            // Each Init method follows the same order: construct, call FormInitialize, register,
            // return. An exception in FormInitialize therefore leaves the form unregistered.
            InstantPowerForm f = new InstantPowerForm(ref references, ref testResults);
            f.FormInitialize();
            formDictionary.Add(BelmemexPowerTestTypes.INSTANT_POWER, f);
            return f;
            
        }
	}
}
