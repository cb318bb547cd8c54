using ZenroLin.AssetManager;
using System;
using System.Collections.Generic;

namespace ZenroLin
{
    /// <summary>
    /// the contract that all container views must obey
    /// </summary>
    public interface ITestSetupContainerView
    {
        /// <summary>
        /// raised when a section is selected
        /// </summary>
        event EventHandler<TestTypeSelectionEventArgs> AssetSectionSelectionChanged;
        /// <summary>
        /// show a different test when a test type is selected
        /// </summary>
        event EventHandler<TestTypeSelectionEventArgs> TestTypeSelectionChanged;

        /// <summary>
        /// display dialog
        /// </summary>
        void Display();
        /// <summary>
        /// replace the contained ITestSetupView with the passed in instance
        /// </summary>
        /// <param name="fragment"></param>
        void DisplayFragment(ITestSetupView fragment);
        /// <summary>
        /// close underlying form, which may be a dialog or a window.
        /// </summary>
        /// <returns></returns>
        bool CloseDisplay();

        /// <summary>
        /// Load the Belmemex Sections and TestTypes to allow user selection of belmemexSectionID
        /// and TestType
        /// </summary>
        /// <param name="assetTechSummary"></param>
        /// <param name="availableSectionsToTest"></param>
        void LoadSectionAndTestTypes(List<BelmemexAssetTechSummary> assetTechSummary, List<BelmemexTechSummaryAttributes> availableSectionsToTest);

        /// <summary>
        /// manually select a TestType to appear selected on the display.  In reality, the previous one is "un-selected"
        /// </summary>
        /// <param name="testType"></param>
        void SelectTestToDisplay(BelmemexTestTypes testType);

        /// <summary>
        /// it is expected that a display will show the test that corresponds with the first section and assetTest
        /// </summary>
        void SelectFirstAvailableTest();
    }
}
