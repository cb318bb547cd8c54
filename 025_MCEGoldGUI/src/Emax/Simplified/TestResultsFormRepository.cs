/*
 * Builds the results view for an active test by switching on its test type id. Most types pair a
 * type-specific repository with a CurrentFormsContainer. Others get a PowerFormsContainer, or an
 * in-rush style form that is initialized before it is returned. The two fault-zone types are built
 * at run time by reflection on the "Diagnostic" component. An unknown type, or any exception, is
 * logged and yields null, so callers must be ready for a null form.
 */
using Emax.belmemex.emax;
using MCEGoldGUI.AssetManager.Simplified;
using MCEGoldGUI.Emax.Simplified.CurrentForms;
using MCEGoldGUI.Emax.Simplified.PowerForms;
using MCEGoldGUI.Simplified;
using ZenroLin;
using ZenroLin.belmemex.emax;
using System;
using System.Linq;
using System.Reflection;

namespace MCEGoldGUI.Emax.Simplified
{
    /// <summary>
    /// Has no instance state; its only member is the static factory below.
    /// </summary>
    class TestResultsFormRepository
    {
        /// <summary>
        /// testData and references are passed on by ref to every form built here. controller is
        /// used only by the fault-zone cases, where it is wrapped in a TestHistoryController.
        /// </summary>
        public static ZenroLin.Simplified.IFormStackable GetTestResultsForm(ref ActiveTestData testData,
            ref ReferenceObjects references, SimpleContainerController controller)
        {
            // The form container is required to overcome the Emax builtin behavior of the 
            // isPostAnalysis variable that ultimately keeps the form from freezing columns time after time.
            try
            {
                // The raw id is cast to BelmemexTestTypes, so an id with no matching case falls
                // through to default and returns null.
                switch ((BelmemexTestTypes)testData.com.m_TestTypeId)
                {
                    case BelmemexTestTypes.SURGE:
                        return new PowerFormsContainer(ref testData, ref references);

                    case BelmemexTestTypes.DEMOD:
                        DemodFormRepository demodRepo = new DemodFormRepository(ref testData, ref references);
                        return new CurrentFormsContainer(ref testData, demodRepo, ref references);

                    case BelmemexTestTypes.ROTOREVAL:
                        RotorEvalFormRepository rotorEvalRepo = new RotorEvalFormRepository(ref testData, ref references);
                        return new CurrentFormsContainer(ref testData, rotorEvalRepo, ref references);

                    case BelmemexTestTypes.Eccentricity:
                        EccentricityFormRepository eccRepo = new EccentricityFormRepository(ref testData, ref references);
                        return new CurrentFormsContainer(ref testData, eccRepo, ref references);

                    case BelmemexTestTypes.InRush:
                        // The capture type picks the form: Iabc gets InRushForm, and every other
                        // capture type gets SixChannelInRushForm.
                        if (testData.inrush.CaptureType == ZenroLin.belmemex.emax.eInRushCaptureType.Iabc)
                        {
                            InRushForm form =  new InRushForm(ref testData, ref references);
                            // Each in-rush style form has FormInitialize called here before it is
                            // returned, unlike the container cases, which do their setup in their
                            // constructors.
                            form.FormInitialize();
                            return form;
                        }
                        else
                        {
                            SixChannelInRushForm form = new SixChannelInRushForm(ref testData, ref references);
                            form.FormInitialize();
                            return form;
                        }

                    case BelmemexTestTypes.DCTIMESERIES:
                        DCPowerTimeDomainForm dCPower =new DCPowerTimeDomainForm(ref testData, ref references);
                        dCPower.FormInitialize();
                         return dCPower;

                    case BelmemexTestTypes.DC:
                        DCCurrentAnalysisFormRepository dCCurrResRepo = new DCCurrentAnalysisFormRepository(
                            ref testData, ref references);

                        return new CurrentFormsContainer(ref testData, dCCurrResRepo, ref references);

                    case BelmemexTestTypes.DCRUNNINGSURGE:
                        // DCRUNNINGSURGE always uses InRushForm and does not look at the capture
                        // type.
                        InRushForm form1 = new InRushForm(ref testData, ref references);
                        form1.FormInitialize();
                        return form1;

                    case BelmemexTestTypes.STEPSURGE:
                        // STEPSURGE reads the same inrush capture type as InRush, with the same
                        // Iabc versus six-channel choice.
                        if (testData.inrush.CaptureType == ZenroLin.belmemex.emax.eInRushCaptureType.Iabc)
                        {
                            InRushForm form =  new InRushForm(ref testData, ref references);
                            form.FormInitialize();
                            return form;
                        }
                        else
                        {
                            SixChannelInRushForm form = new SixChannelInRushForm(ref testData, ref references);
                            form.FormInitialize();
                            return form;
                        }

                    case BelmemexTestTypes.HIGHPOT:
                       return new PowerFormsContainer(ref testData, ref references);

                    case BelmemexTestTypes.FAULTZONES:
                        // This inner try reports a reflection failure and returns null for this
                        // case alone, so the error never reaches the outer handler.
                        try
                        {
                            // The component is looked up by name, and its methodInterface method
                            // is found by reflection. A missing component or method therefore
                            // shows up as an exception at run time, not at compile time.
                            Object m_Component = references.GetComponentRef("Diagnostic");
                            Type objectType = m_Component.GetType();
                            MethodInfo info = objectType.GetMethod("methodInterface");
                            String[] methodArgs = { true.ToString() };
                            // FAULTZONES builds the selection from org site and asset UUID only;
                            // MCEFAULTZONES below also passes the asset type id.
                            var selectionId = new ZenroLin.SelectionIdentifier(testData.com.m_AssetOrgSite,
                                testData.com.m_AssetUUID);
                            TestHistoryController controller1 = new TestHistoryController(controller,
                                references);

                            var args = new object[] { selectionId, controller1 };

                            // methodInterface is invoked with two arguments: a command string and
                            // the argument array. Anything the call throws arrives wrapped in a
                            // TargetInvocationException. A result that isn't an IFormStackable
                            // throws InvalidCastException. Both are caught below.
                            ZenroLin.Simplified.IFormStackable form = (ZenroLin.Simplified.IFormStackable)
                                info.Invoke(m_Component, new object[] { "get_fault_zone_display_for_selection", args });

                            return form;
                        }
                        catch (Exception ex)
                        {
                            Debug.DisplayError(ex, "");
                            return null;
                        }

                    case BelmemexTestTypes.MCEFAULTZONES:
                        try
                        {
                            Object m_Component = references.GetComponentRef("Diagnostic");
                            Type objectType = m_Component.GetType();
                            MethodInfo info = objectType.GetMethod("methodInterface");
                            String[] methodArgs = { true.ToString() };
                            // This selection uses three arguments (org site, asset type id, asset
                            // UUID); the rest matches the FAULTZONES case.
                            var selectionId = new ZenroLin.SelectionIdentifier(testData.com.m_AssetOrgSite,
                                        testData.com.m_AssetTypeID, testData.com.m_AssetUUID);

                            TestHistoryController controller1 = new TestHistoryController(controller, references);

                            var args = new object[] { selectionId, controller1 };

                            ZenroLin.Simplified.IFormStackable form = (ZenroLin.Simplified.IFormStackable)
                                info.Invoke(m_Component, new object[] { "get_fault_zone_display_for_selection", args });

                            return form;
                        }
                        catch (Exception ex)
                        {
                            Debug.DisplayError(ex, "");
                            return null;
                        }

                    default:
                        // Reached for any test type without a case above; the caller receives
                        // null.
                        Debug.Danger("Found nothing for the desired test type to display the results for!");
                        return null;
                }
            } catch (Exception ex)
            {
                // Catches failures from the cases without their own try, such as form constructors
                // or FormInitialize, and returns null.
                Debug.DisplayError(ex, "");
                return null;
            }
        }
    }
}
