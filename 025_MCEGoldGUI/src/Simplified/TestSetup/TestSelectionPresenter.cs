/*
 * Drives the test-selection container view. On construction it loads the test-setup DataSet, asset
 * sections and tech summaries for the selected asset, passes the entries of the requested tech
 * class to the view, hooks the view's section and test-type events, and shows the view. Each
 * test-type selection builds a setup view through TestSetupFormRepository, or reuses one from
 * displayHash, and shows it as a fragment. Run and save requests from those views are forwarded
 * through this presenter's own events, and TestSetupUpdated pushes an updated setup to every
 * cached view.
 */
using MCEGoldGUI.Emax.Simplified.TestSetup.Forms;
using MCEGoldGUI.Mce.Simplified.TestSetup;
using BelteDor.AssetManager;
using BelteDor.Messaging;
using ZenroLin;
using ZenroLin.AssetManager;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Runtime.CompilerServices;

namespace MCEGoldGUI.Simplified.TestSetup
{
    internal class TestSelectionPresenter
    {
        private TestSetupBL testSetupBL;
        private MessagesBL messagingBL;
        private ITestSetupContainerView view;
        private SelectionIdentifier assetSelectionIdent;
        private List<BelmemexAssetTechSummary> assetTechSummary;
        private BelmemexAssetTechSummary selectedTestTechSummary;
        private DataSet testSetupDS;
        /// <summary>
        /// Cache of built setup views keyed by test type, holding at most one view per type; it is
        /// emptied whenever the asset section changes.
        /// </summary>
        private Dictionary<BelmemexTestTypes, ITestSetupView> displayHash;

        private AgentPreferences prefs;
        private object systemPrefs;

        /// <summary>
        /// Drive and excitation values captured at construction and passed unchanged to every form
        /// that is built.
        /// </summary>
        private int _hasDrive;
        private int _exciteType;

        public TestSelectionPresenter(TestSetupBL testSetupLogic, MessagesBL messageBL, ITestSetupContainerView testSetupView, SelectionIdentifier assetSelection, BelmemexTechClass techClass, AgentPreferences agentPreferences, int hasDrive, int exciteType, object sysPrefs)
        {
            this.messagingBL = messageBL;
            this.testSetupBL = testSetupLogic;
            this.view = testSetupView;
            this.assetSelectionIdent = assetSelection;
            this.prefs = agentPreferences;
            this.systemPrefs = sysPrefs;

            _hasDrive = hasDrive;
            _exciteType = exciteType;

            this.displayHash = new Dictionary<BelmemexTestTypes, ITestSetupView>();

            // This DataSet is later passed by ref to every form the repository builds for this
            // presenter.
            this.testSetupDS = testSetupBL.GetTestSetupDatasetForSelection(assetSelectionIdent);

            List<BelmemexTechSummaryAttributes> asset_sections = testSetupBL.GetAssetSectionsAvailableToTest(assetSelection);

            assetTechSummary = testSetupBL.GetAssetTechSummary(assetSelectionIdent);

            // Only summaries and sections whose TechClass equals the requested one reach the view.
            view.LoadSectionAndTestTypes(
                assetTechSummary.Where(x => x.TechClass == techClass).ToList(),
                asset_sections.Where(x => x.TechClass == techClass).ToList()
            );

            // Handlers are attached before SelectFirstAvailableTest, so any selection event it
            // raises is already handled.
            this.view.AssetSectionSelectionChanged += this.SectionSelectionChanged;
            this.view.TestTypeSelectionChanged += this.TestSelectionChanged;

            this.view.SelectFirstAvailableTest();

            this.view.Display();
        }

        public void SectionSelectionChanged(object sender, TestTypeSelectionEventArgs e)
        {
            // Views are built for one section, so the cache is dropped and the first test
            // re-selected, which builds views for the new section.
            this.displayHash.Clear();
            this.view.SelectFirstAvailableTest();
        }

        private void TestSelectionChanged(object sender, TestTypeSelectionEventArgs e)
        {
            this.SetTechSummaryAndDisplay(e.TechSummary, _hasDrive, _exciteType);
        }

        private void SetTechSummaryAndDisplay(BelmemexAssetTechSummary techSummary, int hasDrive, int exciteType)
        {
            try
            {
                this.selectedTestTechSummary = techSummary;

                var display = GetDisplay(this.selectedTestTechSummary, hasDrive, exciteType);

                view.DisplayFragment(display);
            }
            catch (Exception ex)
            {
                // Build failures are shown to the user and not rethrown, while
                // selectedTestTechSummary keeps the new value.
                Debug.DisplayError(ex, "");
            }
        }

        private ITestSetupView GetDisplay(BelmemexAssetTechSummary techSummary, int hasDrive, int exciteType)
        {
            // Keyed by test type alone, which relies on SectionSelectionChanged clearing the cache
            // when the section changes.
            if (this.displayHash.ContainsKey(techSummary.TestType))
            {
                return this.displayHash[techSummary.TestType];
            }
            else
            {
                var result = TestSetupFormRepository.GetTestSetupForm(techSummary.TestType,
                                                                    techSummary.AssetSectionType,
                                                                    ref testSetupDS, this.prefs,
                                                                    this.messagingBL,
                                                                    techSummary.belmemexAsSectID,
                                                                    techSummary.belmemexTechClassID,
                                                                    hasDrive,
                                                                    exciteType,
                                                                    this.systemPrefs);

                // A null result, for a test type the repository does not handle, is returned
                // without being cached or wired, so a later selection tries again.
                if (result != null)
                {
                    // The new setup is stamped with this presenter's asset selection before it is
                    // used.
                    result.TestSetup.SelectionIdentification = this.assetSelectionIdent;
                    result.RunTestRequested += this.RunTest;
                    result.SaveTestSetupRequested += this.SaveTestSetup;
                    this.displayHash.Add(techSummary.TestType, result);
                }
                return result;
            }
        }

        public void SaveTestSetup(object sender, SaveTestSetupRequestedArgs args)
        {
            this.SaveTestSetupRequested(this, args);
        }

        public void RunTest(object sender, ITestSetup testSetup)
        {
            if (this.RunTestRequested != null)
            {
                // Re-stamps the asset selection before forwarding. Nothing happens when no handler
                // is subscribed.
                testSetup.SelectionIdentification = this.assetSelectionIdent;
                this.RunTestRequested(sender, testSetup);
            }
        }

        public event EventHandler<ITestSetup> RunTestRequested;
        public event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;

        public void DisplayView()
        {
            this.view.Display();
        }

        public void TestSetupUpdated(ITestSetup testSetup)
        {
            // Pushes the update to every cached view, including views not currently shown.
            foreach (var controller in this.displayHash.Values)
            {
                controller.RefreshTestSetup(testSetup);
            }
        }
    }
}
