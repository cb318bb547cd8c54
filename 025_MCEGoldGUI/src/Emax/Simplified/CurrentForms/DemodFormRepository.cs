/*
 * Builds the demodulation time-domain and spectrum forms for the base repository's cache. The
 * choice of time-domain form depends on whether the mode is Running. The spectrum form, after its
 * own initialization, runs a speed and band-alarm check for some MCSA asset types. Both methods
 * register their form with MaintainFormState before returning it.
 */
using System;
using System.Windows.Forms;
using Emax;
using Emax.belmemex.emax;
using Emax.belmemex.emax.calculations;
using ZenroLin.Emax;
using ZenroLin;
using ZenroLin.belmemex.emax;
using belmemex.util;

namespace MCEGoldGUI.Emax.Simplified.CurrentForms {
    internal class DemodFormRepository : AbstractCurrentFormRepository {

        public DemodFormRepository(ref ActiveTestData testResults, ref ReferenceObjects refs) : base(ref testResults, ref refs) {
        }

        protected override Form InitTimeDomain() {
            // The mode is read only on the first request; the chosen form is cached, so a later
            // mode change still returns this same form.
            if (testResults.com.m_Mode == Mode.Running) {
                DemodTimeDomainForm f = new DemodTimeDomainForm(ref testResults, ref references);
                f.FormInitialize();
                MaintainFormState(BelmemexCurrentTestTypes.TIME_DOMAIN, f);
                return f;
            } else {
                DemodTimeDomainNotAvailableForm f = new DemodTimeDomainNotAvailableForm(references);
                MaintainFormState(BelmemexCurrentTestTypes.TIME_DOMAIN, f);
                return f;
            }
        }

        protected override Form InitSpectrum() {
            DemodSpectrumForm f = new DemodSpectrumForm(ref testResults, ref references);
            try {
                f.FormInitialize();
                // Replaces FormList with a new 4 by 4 array each time this runs and stores the
                // spectrum form at [0, 1].
                testResults.com.FormList = new Form[4, 4];
                ((Form[,])testResults.com.FormList)[0, 1] = f;

                BelmemexTestTypes tagIn = testResults.com.m_TestTypeId;
                switch (tagIn) {
                    case BelmemexTestTypes.MCSA:
                        // Asset types outside 1–3 and 5–7, and test types other than MCSA, leave
                        // the form as FormInitialize set it.
                        switch (testResults.com.m_AssetTypeID) {
                            case "1":
                            case "2":
                            case "3":
                                Demod calcdemod = new Demod(ref references, ref testResults);
                                // Recalculation runs when no speed is known and the spectrum was
                                // never loaded, or when the speed status is nonzero. For example,
                                // Speed 0 with LoadedOnceBefore false and status 0 gives true.
                                // Speed 1780 with LoadedOnceBefore true and status 0 goes to the
                                // else branch and only refreshes the displayed speed.
                                if ((testResults.demod.Speed == 0 && !testResults.demod.Spec.LoadedOnceBefore) || testResults.demod.Speed_lc_status != 0) {
                                    // Kept so the code can tell whether the user's speed
                                    // verification changed the status.
                                    int alreadyOld = testResults.demod.Speed_lc_status;
                                    // When this returns false, nothing further happens and the
                                    // speed display is not refreshed.
                                    if (calcdemod.RecalcAndEditDefaultBandAlarms(true))
                                    {
                                        if (testResults.demod.Spec.bPercentFLAAbove150) {
                                            testResults.demod.Speed = 0;
                                        } else {
                                            //grab current speed
                                            float oldSpeed = testResults.demod.Speed;

                                            // verify speed
                                            testResults.demod.Speed = calcdemod.UserVerifySpeed(f);

                                            // check for Speed lo alarm has been triggered, but not trigger stop test if they quit out of form
                                            if ((testResults.demod.Speed_lc_status != alreadyOld) &&
                                                testResults.demod.Speed_lc_status == 0) {
                                                // The message appears only when verification moved
                                                // the status to 0 and the speed changed. For
                                                // example, status 2 becoming 0 with the speed going
                                                // from 1780 to 1750 shows it; an unchanged 1780 does
                                                // not.
                                                if (oldSpeed != testResults.demod.Speed) {
                                                    InformUser.Info(MultiLang.Translate("The speed has been updated"),
                                                        MultiLang.Translate("Speed Changed"));
                                                }

                                            }
                                        }
                                        f.UpdateSpeedOnGui();
                                    }
                                } else {
                                    // update for default bands, etc
                                    f.UpdateSpeedOnGui();
                                }

                                break;
                            case "5":
                            case "6":
                            case "7":
                                // These asset types skip the speed check; the flag is set and the
                                // display refreshed.
                                testResults.demod.Spec.LoadedOnceBefore = true;
                                f.UpdateSpeedOnGui();
                                break;
                        }

                        break;
                }

            } catch (Exception e) {
                Debug.DisplayError(e);
            }
            // Runs even after an exception, so a partly configured spectrum form is still cached
            // and returned.
            MaintainFormState(BelmemexCurrentTestTypes.SPECTRUM, f);
            return f;
        }
    }
}
