/*
 * Runs tests by calling methods on tester components fetched from References by key, using
 * reflection so the components' types are resolved only at run time. Before each call it copies
 * the setup's section, class, name and test type into References.ActiveSelection.test, so the
 * shared active selection describes the test about to run. Each public method logs any failure and
 * returns null or false instead of throwing to the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

using BelteDor.AssetManager;

using ZenroLin;
using ZenroLin.AssetManager;
using ZenroLin.belmemex.emax;
using ZenroLin.Simplified;

namespace MCEGoldGUI.Simplified
{
    internal class TestExecutor
    {
        private TestSetupBL testSetupBL;
        private ReferenceObjects References { get; set; }

        public TestExecutor(ReferenceObjects references, TestSetupBL testSetupLogic)
        {
            this.References = references;
            this.testSetupBL = testSetupLogic;
        }

        public IFormStackable RunMceTest(ITestSetup testSetup)
        {
            try
            {
                SetActiveSelectionPropertiesLegacy(testSetup);
                object mceComponent = this.References.GetComponentRef("1");
                Type mceType = mceComponent.GetType();
                MethodInfo showDataCaptureInfo = mceType.GetMethod("ShowDataCapture");
                IFormStackable form = (IFormStackable)showDataCaptureInfo.Invoke(mceComponent, new object[] { testSetup });
                return form;
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex);
                return null;
            }
        }

        /// <summary>
        /// VerifyPreTestMtapLinking is passed straight through to the component's RunDataCapture.
        /// Exceptions from an invoked method arrive wrapped, and ToString includes inner
        /// exceptions, so searching the full text finds a "Probe not selected" message raised
        /// inside the component.
        /// </summary>
        public ActiveTestData RunEmaxTest(ITestSetup testSetup, bool VerifyPreTestMtapLinking = true)
        {
            try
            {
                SetActiveSelectionPropertiesLegacy(testSetup);
                object emaxComponent = this.References.GetComponentRef("2");
                Type emaxType = emaxComponent.GetType();
                MethodInfo runDataCaptureInfo = emaxType.GetMethod("RunDataCapture");
                ActiveTestData testData = (ActiveTestData)runDataCaptureInfo.Invoke(emaxComponent, new object[] { testSetup, VerifyPreTestMtapLinking });
                return testData;
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex);
                if (ex.ToString().Contains("Probe not selected"))
                {
                    InformUser.Warning("Please select a probe", "Invalid Probe");
                }
                return null;
            }
        }

        public bool RunPreEmaxAutoPowerTest(ITestSetup testSetup)
        {
            try
            {
                SetActiveSelectionPropertiesLegacy(testSetup);
                object emaxComponent = this.References.GetComponentRef("2");
                Type emaxType = emaxComponent.GetType();
                // Looking the method up with an ITestSetup parameter list selects that overload
                // exactly; if no such method exists, the call on the null result throws and the
                // method returns false.
                MethodInfo preEmaxPowerTestInfo = emaxType.GetMethod("RunPreEmaxPowerTest", new[] { typeof(ITestSetup) });
                return (bool)preEmaxPowerTestInfo.Invoke(emaxComponent, new object[] { testSetup });
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex);
                return false;
            }
        }

        private void SetActiveSelectionPropertiesLegacy(ITestSetup testSetup)
        {
            // Enum values are stored as decimal strings, so section value 1 becomes "1";
            // test_type_id below follows the same rule.
            References.ActiveSelection.test.belmemex_as_sect_id = ((int)testSetup.AssetSectionType).ToString();
            List<BelmemexTechSummaryAttributes> sections = testSetupBL.GetAssetSectionsAvailableToTest(testSetup.SelectionIdentification);
            // FirstOrDefault returns null when no available section matches the setup's section
            // type, and the name is then left null.
            References.ActiveSelection.test.belmemex_as_sect_name = sections.Where(x => x.AssetSectionType == testSetup.AssetSectionType).FirstOrDefault()?.AssetSectionName;
            References.ActiveSelection.test.belmemex_class_name = testSetup.TechClassName;
            References.ActiveSelection.test.test_name = testSetup.TestName;
            References.ActiveSelection.test.test_type_id = ((int)testSetup.TestType).ToString();
            References.ActiveSelection.test.testSelectionMethodCall = "{{ nothing to see here }}";
            References.ActiveSelection.test.asset_org_site = References.ActiveAsset.asset_org_site;
        }
    }
}
