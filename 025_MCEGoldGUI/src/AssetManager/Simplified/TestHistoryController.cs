using System;
using System.Windows.Forms;
using MCEGoldGUI.Simplified;
using ZenroLin;
using ZenroLin.Simplified;
using ZenroLin.Emax;

namespace MCEGoldGUI.AssetManager.Simplified
{
    /// <summary>
    /// Routes requests to show test history and stored test results into the shared container,
    /// always under the TestHistory category.
    /// </summary>
    public class TestHistoryController
    {
        private SimpleContainerController container;
        private ReferenceObjects references;

        public TestHistoryController(SimpleContainerController container, ReferenceObjects references)
        {
            this.container = container;
            this.references = references;
        }

        private object GetAssetmanagerReference()
        {
            return references.GetComponentRef("AssetManager");
        }

        /// <summary>
        /// Called from other complonents to display the test history for a particular asset with the supplied selection
        /// </summary>
        /// <param name="selection"></param>
        public void DisplayTestHistory(SelectionIdentifier selection)
        {
            // Use methodInterface to request the form for display
            object assetManagerReference = GetAssetmanagerReference();
            Type assetManagerReferenceType = assetManagerReference.GetType();
            // The asset manager component is reached only by reflection; GetMethod returns null if
            // it has no public methodInterface, and Invoke then throws.
            System.Reflection.MethodInfo methodInfo = assetManagerReferenceType.GetMethod("methodInterface");

            // The second array element holds the arguments for the named request; passing this
            // lets the returned form call back into this controller.
            object testHistoryFormInterfaceObject = methodInfo.Invoke(assetManagerReference, new object[] { "get_test_history_simple", new object[] { selection, this } });
            // The "as" cast yields null for a result that is not IFormStackable, which AddForm
            // reports instead of adding.
            AddForm(testHistoryFormInterfaceObject as IFormStackable, DisplayCategory.TestHistory);
        }


        /// <summary>
        /// Called from other components to display test history data by test type and sectiontype
        /// </summary>
        /// <param name="showTestHistoryByTestTypeAndSectionInterfaceObject"></param>
        public void DisplayTestHistoryByTestTypeAndSection(object showTestHistoryByTestTypeAndSectionInterfaceObject)
        {
            object assetManagerReference = GetAssetmanagerReference();
            Type assetManagerReferenceType = assetManagerReference.GetType();
            System.Reflection.MethodInfo methodInfo = assetManagerReferenceType.GetMethod("methodInterface");

            object testHistoryFormInterfaceObject = methodInfo.Invoke(assetManagerReference, new object[] { "getTestHistorySimpleByTestTypeAndSectionInterface", new object[] { showTestHistoryByTestTypeAndSectionInterfaceObject, this } });
            AddForm(testHistoryFormInterfaceObject as IFormStackable, DisplayCategory.TestHistory);
        }

        /// <summary>
        /// Used by other components to request that a particular form be added to the display
        /// </summary>
        /// <param name="formToAdd"></param>
        public void AddForm(IFormStackable formToAdd, DisplayCategory category)
        {
            // A null form is only logged, never passed to the container, so callers get no
            // exception for a failed lookup.
            if (formToAdd != null)
            {
                // A stackable that is not also a Form reaches the container as null.
                container.AddForm(formToAdd as Form,category );
            }
            else
            {
                Debug.Danger("Null form was requested to be added to the display inside of TestHistoryController");
            }
        }


        /// <summary>
        /// Called when the form wants to display some test data.
        /// </summary>
        /// <param name="dataArgs"></param>
        public void RequestToViewTestData(TestDataIdentifierArgs dataArgs)
        {
            try
            {
                // Tech classes other than MCE and EMAX fall through and nothing is shown.
                if( dataArgs.TechClass == BelmemexTechClass.MCE)
                {
                    OpenMCETestData(dataArgs);
                }

                if (dataArgs.TechClass == BelmemexTechClass.EMax)
                {
                    OpenEmaxTestData(dataArgs);
                }               
            }
            catch (Exception e)
            {
                Debug.DisplayError(e, "");
                // The error is shown here and rethrown, so callers still see the exception after
                // the user does.
                throw;
            }
        }


        private void OpenEmaxTestData(TestDataIdentifierArgs dataArgs)
        {
            try
            {
                // Get the active test data
                ZenroLin.belmemex.emax.ActiveTestData activeTestData = GetDataATD(dataArgs);

                // Pass the ATD to the repository in order to obtain the correct form and then add it for display
                IFormStackable formInterfaceToShow = Emax.Simplified.TestResultsFormRepository.GetTestResultsForm(ref activeTestData,ref references, container);

                AddForm(formInterfaceToShow, DisplayCategory.TestHistory);
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
                throw;
            }
        }


        /// <summary>
        /// Builds the active test data the Emax form repository needs, in results mode, filled from
        /// the stored test named by dataArgs.
        /// </summary>
        ZenroLin.belmemex.emax.ActiveTestData GetDataATD(TestDataIdentifierArgs dataArgs)
        {

            ZenroLin.belmemex.emax.ActiveTestData ATD = new ZenroLin.belmemex.emax.ActiveTestData();

            // Set references...
            ATD.setUiRef(references.UI);

            
            // A missing method or null result leaves assemblyLocation unset; the empty catch lets
            // loading go on without it.
            try
            {
                object UI = references.UI;
                Type type = UI.GetType();
                System.Reflection.MethodInfo methodInfo = type.GetMethod("getComponentAssemblyLocation");
                object _obj = methodInfo.Invoke(UI, new object[] { "2" });
                ATD.assemblyLocation = _obj.ToString();
            }
            catch (Exception)
            {

            }       


            ATD.setpdoRef(references.Pdo);

            // MCE style data always sets this so assume it for consistency
            ATD.com.m_Mode = ZenroLin.belmemex.emax.Mode.ResultsMode;

            belmemex.util.methodInterfaceObjects.ChartInfoForReport ci = new belmemex.util.methodInterfaceObjects.ChartInfoForReport();

            ci.AssetOrgSite = dataArgs.Selection.AssetOrgSite;
            ci.AssetUUID = dataArgs.Selection.AssetUUID.ToString();
            // Test type and section type are passed as their integer values in string form, for
            // example a test type of value 3 becomes "3".
            ci.TestTypeID = ((int)(dataArgs.TestType)).ToString();
            // The stored test time is matched in the form convertTestDateTime gives for this test
            // type.
            ci.GMTTestDateTime = belmemex.util.General.convertTestDateTime(dataArgs.TestDate.ToString(), (int)dataArgs.TestType);

            //For consistency
            ci.belmemex_as_sect_id = ((int)dataArgs.SectionType).ToString();        

            global::Emax.belmemex.emax.ATDRetriever atdRetriever = new global::Emax.belmemex.emax.ATDRetriever(ref references);

            // On failure the ATD is still returned with whatever was filled, and the failure is
            // only logged.
            if (!atdRetriever.GetCommonActiveData(ATD, ci, false))            
                Debug.Danger("Failed to get the common active data");

            return ATD;
        }

        /// <summary>
        /// Opens MCE data.  There is an MCE subroutine that handles much of the work.
        /// </summary>
        /// <param name="dataArgs"></param>
        private void OpenMCETestData(TestDataIdentifierArgs dataArgs)
        {
            // The direct cast throws InvalidCastException if component "1" does not implement
            // IDisplayDataInterface.
            IDisplayDataInterface retrieveMCEData = (IDisplayDataInterface)references.GetComponentRef("1");
            IFormStackable formInterfaceForDisplay = retrieveMCEData.DisplayDataInterface(dataArgs);
            AddForm(formInterfaceForDisplay, DisplayCategory.TestHistory);
        }
    }
}
