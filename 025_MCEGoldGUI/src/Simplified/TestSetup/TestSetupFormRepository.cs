/*
 * Maps a test type to a matching ITestSetup model and the form that edits it, both built against
 * the caller's test-setup DataSet and section parameters. Each case creates the setup first and
 * passes it to the form's constructor. It then adjusts the form's top-level panel and buttons
 * through setupPanelsBasedonResolution and returns the form as an ITestSetupView. Several test
 * types share one form class, and any test type without a case yields null. Every form type used
 * must derive from Form and implement ITestSetupView, since the result is cast to both.
 */
using MCEGoldGUI.Emax.Simplified.TestSetup;
using MCEGoldGUI.Emax.Simplified.TestSetup.Forms;
using MCEGoldGUI.Mce.Simplified.TestSetup;
using ZenroLin;
using ZenroLin.Emax.Test;
using ZenroLin.Mce.Test;
using System.Windows.Forms;

namespace MCEGoldGUI.Simplified.TestSetup
{
    public class TestSetupFormRepository
    {
        /// <summary>
        /// The optional arguments default to null or 0, and TestSelectionPresenter supplies all of
        /// them. belmemexAsSectID, belmemexTechClassID, hasDrive and exciteType are passed straight
        /// to the setup constructors and are not read here.
        /// </summary>
        public static ITestSetupView GetTestSetupForm(BelmemexTestTypes testType,
                                                      BelmemexSectionType sectionType,
                                                      ref System.Data.DataSet testSetupDS,
                                                      AgentPreferences preferences,
                                                      BelteDor.Messaging.MessagesBL messageBL = null,
                                                      int belmemexAsSectID = 0,
                                                      int belmemexTechClassID = 0,
                                                      int hasDrive = 0,
                                                      int exciteType = 0,
                                                      object sysPrefs = null)
        {
            // Each case has its own braced block, so the names testSetup and testForm can be
            // declared again in every case.
            switch (testType)
            {
                // BarToBar, PolarizationIndex, RIC and StepVoltage each have their own form, which
                // receives only the setup and messageBL.
                case BelmemexTestTypes.BarToBar:
                    {
                        ITestSetup testSetup = new BarToBarTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        // testForm is held as object so the single ref object parameter of
                        // setupPanelsBasedonResolution serves every form type. The cast on return
                        // throws InvalidCastException if the form does not implement
                        // ITestSetupView.
                        object testForm = new BarToBarTestSetupForm(testSetup, messageBL);
                        // Applied to every form before it is returned, so callers always receive
                        // the adjusted layout.
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.PolarizationIndex:
                    {
                        ITestSetup testSetup = new PITestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new PolarizationIndexTestSetupForm(testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.RIC:
                    {
                        ITestSetup testSetup = new RICTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new RICTestSetupForm(testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.ACStandard:
                    {
                        ITestSetup testSetup = new ACStandardTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        // The AC standard form also receives preferences and sysPrefs.
                        // SynchronousAcStandard, DCStandard, ResistorBank and MceAuto reuse this
                        // form with their own setup models.
                        object testForm = new ACStandardTestSetupForm(testSetup, preferences, messageBL, sysPrefs);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.SynchronousAcStandard:
                    {
                        ITestSetup testSetup = new SynchronousTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new ACStandardTestSetupForm(testSetup, preferences, messageBL, sysPrefs);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.DCStandard:
                    {
                        ITestSetup testSetup = new DCStandardTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new ACStandardTestSetupForm(testSetup, preferences, messageBL, sysPrefs);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.ResistorBank:
                    {
                        ITestSetup testSetup = new ResistorBankTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new ACStandardTestSetupForm(testSetup, preferences, messageBL, sysPrefs);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.StepVoltage:
                    {
                        ITestSetup testSetup = new StepVoltageTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new StepVoltageTestSetupForm(testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.Eccentricity:
                    {
                        ITestSetup testSetup = new EccentricityTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        // Eccentricity, RotorEvaluation and Demodulation share FormBasicTestSetup,
                        // which takes the setup by ref.
                        object testForm = new FormBasicTestSetup(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.InRush:
                    {
                        // This InRushTestSetup is the type SimpleTestSetupListItem casts to when
                        // it trims the InRush capture windows.
                        ITestSetup testSetup = new InRushTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new InRushTestSetupForm(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.PowerAnalysis:
                    {
                        ITestSetup testSetup = new PowerTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new FormPowerTestSetup(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.RotorEvaluation:
                    {
                        ITestSetup testSetup = new RotorEvaluationTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new FormBasicTestSetup(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.Demodulation:
                    {
                        ITestSetup testSetup = new DemodTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new FormBasicTestSetup(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.EmaxAuto:
                    {
                        ITestSetup testSetup = new EmaxAutoTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new EmaxAutoTestSetupForm(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.MceAuto:
                    {
                        ITestSetup testSetup = new MceAutoTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new ACStandardTestSetupForm(testSetup, preferences, messageBL, sysPrefs);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.DcEmaxAuto:
                    {
                        ITestSetup testSetup = new DCEmaxAutoTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        // DcEmaxAuto, DCPowerAnalysis and DCCurrentAnalysis share
                        // FormBasicDCTestSetup, each with its own setup model.
                        object testForm = new FormBasicDCTestSetup(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.DCPowerAnalysis:
                    {
                        ITestSetup testSetup = new DCPowerTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new FormBasicDCTestSetup(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.DCCurrentAnalysis:
                    {
                        ITestSetup testSetup = new DCCurrentAnalysisTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new FormBasicDCTestSetup(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.DriveInput:
                    {
                        ITestSetup testSetup = new DriveInputTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new FormDriveInputTestSetup(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.DCInRush:
                    {
                        ITestSetup testSetup = new DCInRushTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new DCInRushTestSetupForm(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                case BelmemexTestTypes.DCMceAuto:
                    {
                        // DCMceAuto builds the same DCInRushTestSetup and DCInRushTestSetupForm as
                        // the DCInRush case.
                        ITestSetup testSetup = new DCInRushTestSetup(ref testSetupDS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType);
                        object testForm = new DCInRushTestSetupForm(ref testSetup, messageBL);
                        setupPanelsBasedonResolution(ref testForm);
                        return (ITestSetupView)testForm;
                    }
                default:
                    // Test types without a case return null; TestSelectionPresenter returns that
                    // null without caching it.
                    return null;
            }
        }

        /// <summary>
        /// Chooses between showing a list-item configuration panel with a save button, or hiding
        /// that panel and showing a simpleTestSetup button instead, based on
        /// shouldShowListItemConfiguration.
        /// </summary>
        private static void setupPanelsBasedonResolution(ref object testForm)
        {
            int resolutionWidth = Screen.PrimaryScreen.Bounds.Width;
            int resolutionHeight = Screen.PrimaryScreen.Bounds.Height;
            Panel tsPanel;
            // Fixed at false, so every form gets the same result. A panel named "tsPanel" is
            // hidden, the "simpleTestSetup" button is shown, "btnSave" is hidden, and the save
            // button is moved to the simpleTestSetup button's location.
            bool shouldShowListItemConfiguration = false;
            Button tsButton = null;
            Button saveButton = null;
            // The cast throws InvalidCastException if a form does not derive from Form.
            Form form = (Form)testForm;
            // form.Controls holds only direct children, so controls with these names nested inside
            // other containers are not affected.
            foreach (var item in form.Controls)
            {
                if (item is Panel)
                {
                    tsPanel = (Panel)item;
                    // Controls are matched by Name, so renaming them in a form makes this
                    // adjustment skip them.
                    if (tsPanel.Name == "tsPanel")
                        tsPanel.Visible = shouldShowListItemConfiguration;
                }
                if (item is Button)
                {
                    Button btnCtrl = (Button)item;
                    if (btnCtrl.Name == "simpleTestSetup")
                    {
                        btnCtrl.Visible = !shouldShowListItemConfiguration;
                        tsButton = btnCtrl;
                    }
                    else if (btnCtrl.Name == "btnSave")
                    {
                        btnCtrl.Visible = shouldShowListItemConfiguration;
                        saveButton = btnCtrl;
                    }
                }
            }

            if (tsButton != null && saveButton != null)
            {
                // The move happens only when both buttons are found at the top level; otherwise
                // the button positions are left unchanged.
                saveButton.Location = tsButton.Location;
            }
        }
    }
}
