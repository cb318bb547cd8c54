/*
 * Hosts a result view whose content is prepared by an ICurrentFormsRepository. The constructor
 * stores the test data, repository and references, then checks the test with IsGeneralTestOk. Only
 * a passing test gets its window built and the repository's setup calls; a failing test shows its
 * error info instead. An exception is reported through Debug.DisplayError and is not rethrown, so
 * the caller still receives a constructed object even when setup failed.
 */
using MCEGoldMCE.Core.Test;
using ZenroLin.belmemex.emax;
using System;
using System.Windows.Forms;


namespace MCEGoldGUI.Emax.Simplified.CurrentForms
{
    public partial class CurrentFormsContainer : System.Windows.Forms.Form, ZenroLin.Simplified.IFormStackable
    {
        private ActiveTestData CurrentTest;
        private ICurrentFormsRepository Repository;
        private ReferenceObjects references;


        public CurrentFormsContainer(ref ActiveTestData testData, ICurrentFormsRepository repo, ref ReferenceObjects refObjects)
        {
            try
            {

                CurrentTest = testData;
                Repository = repo;
                references = refObjects;

                if (CurrentTest.IsGeneralTestOk())
                {
                    InitializeComponent();
                    // Runs only on the passing branch, after InitializeComponent, so the
                    // repository's setup calls never run for a test that failed its general check.
                    InitializeRespository();
                } else
                {
                    TestUtility.DisplayTestError(CurrentTest.TestErrorInfo(),"");
                }
   
                
            }
            catch (Exception ex)
            {

                Debug.DisplayError(ex, "");
            }
        }

        private void InitializeRespository()
        {
            Repository.SetupResultsSummary();
            Repository.SetupFormForAlarmStatus();
        }

        public void CloseFormStackable()
        {
            Close();
        }

    }
}
