/*
 * Drives the simplified main window. It builds the container form and keeps a stack of screens
 * grouped by display category through FormCategoryController. It switches the navigation buttons
 * between Back/Home and Exit based on the size of that stack. Asset selection arrives through a
 * static event, which sets CurrentSelection and refreshes the asset panels; most screens opened
 * afterwards are built for that selection. Test setup screens raise run and save requests that
 * come back to RunEmaxTest, RunMceTest and SaveTestSetup, which hand the work to TestExecutor and
 * push result forms onto the stack. The static subscriptions made at construction or in
 * GetContainerForm stay in place until CloseView or Dispose removes them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading.Tasks;
using System.Windows.Forms;

using MCEGoldGUI.AssetManager.Simplified;
using MCEGoldGUI.Emax.Simplified;
using MCEGoldGUI.Emax.Simplified.TestSetup;
using MCEGoldGUI.Simplified.Messaging;
using MCEGoldGUI.Simplified.Scheduler;
using MCEGoldGUI.Simplified.TestSetup;

using BelteDor;
using BelteDor.AssetManager;
using BelteDor.Messaging;
using BelteDor.Scheduler;
using BelteDor.Agent;

using ZenroLin;
using ZenroLin.Emax.Test;
using ZenroLin.Events;
using ZenroLin.Mce.Test;
using ZenroLin.Messaging;
using ZenroLin.belmemex.emax;
using ZenroLin.Simplified;
using ZenroLin.TechComponentInfo;

using belmemex.util;
using belmemex.util.selection;

namespace MCEGoldGUI.Simplified
{
    public class SimpleContainerController : IDisposable
    {
        private WatchListBL watchlistBL;
        private MessagesBL messagesBL;
        private SearchBL searchBL;
        private TestSetupBL testSetupBL;
        private SchedulerBL scheduleBL;
        private AgentInfoBL agentInfoBL;
        private AssetInfoBL assetInfoBL;
        /// <summary>
        /// Created once by StartHomeScreen and then reused, so its run-test handlers are attached
        /// only once; CloseView detaches them and clears the field.
        /// </summary>
        private Home homeScreen;
        /// <summary>
        /// Holds the stacked forms by category inside the view's main panel, and is rebuilt
        /// together with the view.
        /// </summary>
        private FormCategoryController categoryController;
        private SimpleContainer view;
        /// <summary>
        /// Stored as given; the results form factory receives this field by ref and may replace the
        /// object it holds.
        /// </summary>
        public ReferenceObjects References;
        List<PreTestNote> selectionPreTestNotes;

        public TechComponentLoader techCompLoader;
        /// <summary>
        /// Set only by UpdateSelectedAsset, so until the first asset selection event it keeps its
        /// default value, and any screen opened before then is built with that value.
        /// </summary>
        public SelectionIdentifier CurrentSelection { get; private set; }

        public SimpleContainerController(ref ReferenceObjects references, WatchListBL watchlistLogic, MessagesBL messagesLogic, SearchBL searchLogic, TestSetupBL testSetupLogic, AssetInfoBL assetInfoLogic, SchedulerBL scheduleLogic, AgentInfoBL agentInfoLogic)
        {
            this.References = references;
            this.watchlistBL = watchlistLogic;
            this.messagesBL = messagesLogic;
            this.searchBL = searchLogic;
            this.testSetupBL = testSetupLogic;
            this.assetInfoBL = assetInfoLogic;
            this.scheduleBL = scheduleLogic;
            this.agentInfoBL = agentInfoLogic;

            // The dss file is read from the program's start folder; if it cannot be decoded, the
            // loader still gets an empty DataSet.
            DataSet dssDataSet = LoadDssDataset(Path.Combine(Application.StartupPath, "MCEGold.dss"));
            this.techCompLoader = new TechComponentLoader(dssDataSet);

            // The category controller attaches to the view's main panel, so the view has to be
            // created first.
            this.view = new SimpleContainer(this, ref references);
            this.categoryController = new FormCategoryController(view.MainPanel);
            // These static event subscriptions keep this controller alive until they are removed.
            // Dispose removes both the asset selection handler and the nameplate handler.
            AssetSelectionEvents.Changed += AssetSelectionChangedHandler;
            NameplateEvents.Updated += NameplateEvents_Updated;
            // Home is pushed after the handlers are attached, so a new container starts on the
            // Home screen.
            StartHomeScreen();
        }

        /// <summary>
        /// Returns an empty DataSet when the encoded file cannot be read, so the caller gets no
        /// null here.
        /// </summary>
        private DataSet LoadDssDataset(string dssFileLocation)
        {
            DataSet data = new DataSet();
            MemoryStream dss_stream = new MemoryStream();
            if (belmemex.util.General.getEncodedXMLFile(dssFileLocation, ref dss_stream))
            {
                data.ReadXml(dss_stream);
            }
            return data;
        }

        /// <summary>
        /// Updates the displayed name only when the nameplate change is for the currently selected
        /// asset and carries a non-empty name; updates for other selections are ignored.
        /// </summary>
        private void NameplateEvents_Updated(NameplateUpdatedEventArgs e)
        {
            if (CurrentSelection.Equals(e.Selection))
            {
                if (!string.IsNullOrEmpty(e.SelectionName))
                {
                    view.DisplayAssetName(e.SelectionName);
                }
            }
        }

        public void Show()
        {
            view.Show();
        }

        public string GetRootDirectory()
        {
            return Application.StartupPath;
        }

        /// <summary>
        /// Asks the UI component through DynamicLoad whether closing is allowed; if it answers
        /// false, nothing is closed and every subscription stays in place.
        /// </summary>
        public void CloseView()
        {
            bool isAllowedToClose = (bool)DynamicLoad.RunMethod("UI", "CloseProgram", References);
            if (isAllowedToClose)
            {
                view.Close();

                //unsubscribe from events
                AssetSelectionEvents.Changed -= AssetSelectionChangedHandler;
                NameplateEvents.Updated -= NameplateEvents_Updated;
                // Clearing the view is what lets GetContainerForm tell that the window has to be
                // rebuilt.
                this.view = null;

                //release forms
                homeScreen.RunEmaxAutoTestRequested -= this.RunEmaxTest;
                homeScreen.RunMCEAutoTestRequested -= this.RunMceTest;
                homeScreen = null;
                this.categoryController = null;

                Application.Exit();
            }
        }

        /// <summary>
        /// Rebuilds the container after CloseView cleared it, repeating the constructor's setup: a
        /// new view, a new category controller, fresh static subscriptions and the home screen.
        /// While the view still exists, the same form is returned and nothing is subscribed again.
        /// </summary>
        public Form GetContainerForm()
        {
            if (view == null)
            {
                this.view = new SimpleContainer(this, ref References);
                this.categoryController = new FormCategoryController(view.MainPanel);
                AssetSelectionEvents.Changed += AssetSelectionChangedHandler;
                NameplateEvents.Updated += NameplateEvents_Updated;
                StartHomeScreen();
            }
            return this.view;
        }

        #region Home

        private void StartHomeScreen()
        {
            view.ClearControls();
            
            // Later calls add the same home instance back, so its event handlers are not attached
            // twice.
            if (homeScreen == null)
            {
                homeScreen = new Home(this, watchlistBL, searchBL, testSetupBL,References);
                homeScreen.RunEmaxAutoTestRequested += this.RunEmaxTest;
                homeScreen.RunMCEAutoTestRequested += this.RunMceTest;
            }

            this.categoryController.AddForm(homeScreen, DisplayCategory.Home);
            DisplayCorrectNavigationControls();
        }

        public void CloseTopMostForm()
        {
            categoryController.CloseTopmostForm();
            DisplayCorrectNavigationControls();
        }

        /// <summary>
        /// Example: Home plus an open Emax setup gives FormCount 2, so Back is shown and Home is
        /// enabled; with Home alone the count is 1, so Exit is shown and Home is disabled. Each
        /// method here that adds or closes forms calls this afterwards.
        /// </summary>
        private void DisplayCorrectNavigationControls()
        {
            if (categoryController.FormCount > 1)
            {
                view.DisplayBackButton();
                view.EnableHomeButton();
            }
            else
            {
                view.DisplayExitButton();
                view.DisableHomeButton();
            }
        }
        #endregion

        #region Test Setup
        
        /// <summary>
        /// Opens the Emax setup at most once per category; if the category already has a form, that
        /// form is brought forward instead. If AbilityToTest refuses, no form opens, but the
        /// navigation buttons are still refreshed.
        /// </summary>
        public void DisplayEmaxTestSetup()
        {
            AbilityToTest canTest = new AbilityToTest(this.References);

            if (canTest.AllowedToTest(BelmemexTechClass.IsEmaxTest))
            {
                if (categoryController.GetCategoryFormCount(DisplayCategory.Emax) == 0)
                {
                    ShowEmaxTestSetup();
                }
                else
                {
                    categoryController.BringCategoryToForeFront(DisplayCategory.Emax);
                }
            }
            DisplayCorrectNavigationControls();
        }

        /// <summary>
        /// Does nothing without an active asset UUID. The presenter's run request goes to
        /// RunEmaxTest, and its save request goes to SaveTestSetup, which uses the presenter as
        /// sender to push the saved setup back.
        /// </summary>
        private void ShowEmaxTestSetup()
        {
            if (!string.IsNullOrEmpty(this.References.ActiveAsset.asset_UUID))
            {                
                object emaxComponent = this.References.GetComponentRef("2");
                TestSelectionForm testSelectionForm = new TestSelectionForm();
                SelectionIdentifier identifier = new SelectionIdentifier(this.References.ActiveAsset.asset_org_site, this.References.ActiveAsset.belmemex_as_type_id, this.References.ActiveAsset.asset_UUID);
                TestSelectionPresenter testSelectionPresenter = new TestSelectionPresenter(testSetupBL,messagesBL, testSelectionForm, identifier, BelmemexTechClass.IsEmaxTest, (AgentPreferences)this.References.AgentPreferences, this.References.ActiveAsset.drive_on_asset, this.References.ActiveAsset.excite_type, (object)null);
                testSelectionPresenter.RunTestRequested += RunEmaxTest;
                testSelectionPresenter.SaveTestSetupRequested += SaveTestSetup;
                
                categoryController.AddForm(testSelectionForm, DisplayCategory.Emax);
            }
        }
        
        /// <summary>
        /// Same pattern as DisplayEmaxTestSetup, applied to the MCE category and test class.
        /// </summary>
        public void DisplayMceTestSetup()
        {
            AbilityToTest canTest = new AbilityToTest(this.References);      
            if(canTest.AllowedToTest(BelmemexTechClass.IsMceTest))
            {
                if (categoryController.GetCategoryFormCount(DisplayCategory.MCE) == 0)
                {
                    ShowMceTestSetup();
                }
                else
                {
                    categoryController.BringCategoryToForeFront(DisplayCategory.MCE);
                }
            }
            DisplayCorrectNavigationControls();
        }

        /// <summary>
        /// Loads the selection's pre-test notes into selectionPreTestNotes before the presenter is
        /// built; this presenter also receives References.UI.
        /// </summary>
        private void ShowMceTestSetup()
        {
            object mceComponent = this.References.GetComponentRef("1");
            
            TestSelectionForm mceSelectionForm = new TestSelectionForm();
            SelectionIdentifier identifier = new SelectionIdentifier(this.References.ActiveAsset.asset_org_site, this.References.ActiveAsset.belmemex_as_type_id, this.References.ActiveAsset.asset_UUID);
            selectionPreTestNotes = messagesBL.GetPreTestNotes(identifier);
            var presenter = new TestSelectionPresenter(testSetupBL,messagesBL, mceSelectionForm, identifier, BelmemexTechClass.IsMceTest, (AgentPreferences)this.References.AgentPreferences, this.References.ActiveAsset.drive_on_asset, this.References.ActiveAsset.excite_type, this.References.UI);
            presenter.RunTestRequested += RunMceTest;
            presenter.SaveTestSetupRequested += SaveTestSetup;            
            categoryController.AddForm(mceSelectionForm, DisplayCategory.MCE);
        }
        #endregion

        #region TestHistory
        /// <summary>
        /// The fault zone screen comes from the "Diagnostic" component by reflection. Its public
        /// methodInterface method is called with a command name and an argument array holding the
        /// current selection and a new TestHistoryController. The returned object must implement
        /// IFormStackable, or the cast throws.
        /// </summary>
        public void DisplayFaultZone()
        {
            if (categoryController.GetCategoryFormCount(DisplayCategory.FaultZone) == 0)
            {
                object diag = this.References.GetComponentRef("Diagnostic");
                TestHistoryController testHistory = new TestHistoryController(this,References);
                
                Type diagType = diag.GetType();
                System.Reflection.MethodInfo diagMethodInterfaceInfo = diagType.GetMethod("methodInterface");
                IFormStackable control = (IFormStackable)diagMethodInterfaceInfo.Invoke(diag, new object[] { "get_fault_zone_display_for_selection", new object[] { CurrentSelection,testHistory } });
                categoryController.AddForm(control, DisplayCategory.FaultZone);
            }
            else
            {
                categoryController.BringCategoryToForeFront(DisplayCategory.FaultZone);
            }            
            DisplayCorrectNavigationControls();
        }
        #endregion

        #region ComposeMessage
        /// <summary>
        /// The compose screen is shown as a modal dialog and is not added to the category stack, so
        /// this call blocks until the dialog closes. Errors are shown and then rethrown to the
        /// caller.
        /// </summary>
        public void DisplayComposeMessage()
        {
            if (categoryController.GetCategoryFormCount(DisplayCategory.ComposeMessage) == 0)
            {
                try
                {
                    FormCompose composeScreen = new FormCompose(messagesBL,assetInfoBL, CurrentSelection);
                    composeScreen.ShowDialog();
                }
                catch (Exception ex)
                {
                    Debug.DisplayError(ex);
                    throw;
                }
            }
            else
            {
                categoryController.BringCategoryToForeFront(DisplayCategory.ComposeMessage);
            }
            DisplayCorrectNavigationControls();
        }
        #endregion

        #region Schedules
        /// <summary>
        /// Builds the schedule screen for the current selection; errors are shown and rethrown, so
        /// no form is added when construction fails.
        /// </summary>
        public void DisplaySchedules()
        {
            if (categoryController.GetCategoryFormCount(DisplayCategory.ViewSchedules) == 0)
            {
                try
                {
                    ScheduleCenter scheduler = new ScheduleCenter(this.scheduleBL,this.agentInfoBL, messagesBL, testSetupBL, CurrentSelection);
                    categoryController.AddForm(scheduler, DisplayCategory.ViewSchedules);
                }
                catch (Exception ex)
                {
                    Debug.DisplayError(ex);
                    throw;
                }
            }
            else
            {
                categoryController.BringCategoryToForeFront(DisplayCategory.ViewSchedules);
            }
            DisplayCorrectNavigationControls();
        }
        #endregion

        #region TestHistory
        /// <summary>
        /// The new TestHistoryController receives this controller and the selection and does the
        /// display itself; nothing is added to the stack here.
        /// </summary>
        public void DisplayTestHistory()
        {
            if (categoryController.GetCategoryFormCount(DisplayCategory.TestHistory) == 0)
            {
                TestHistoryController testHistory = new TestHistoryController(this,References);
                testHistory.DisplayTestHistory(CurrentSelection);
            }
            else
            {
                categoryController.BringCategoryToForeFront(DisplayCategory.TestHistory);
            }
            DisplayCorrectNavigationControls();
        }
        #endregion

        #region Messages
        public void DisplayMessageCenter()
        {
            if (categoryController.GetCategoryFormCount(DisplayCategory.Messages) == 0)
            {
                try
                {
                    // Errors while building the message screen are shown and rethrown, and no form
                    // is added.
                    MessageCenter control = new MessageCenter(messagesBL, CurrentSelection);
                    categoryController.AddForm(control, DisplayCategory.Messages);
                }
                catch (Exception ex)
                {
                    Debug.DisplayError(ex);
                    throw;
                }
            }
            else
            {
                categoryController.BringCategoryToForeFront(DisplayCategory.Messages);
            }
            DisplayCorrectNavigationControls();
        }
        #endregion

        #region MissingFormsCallers
        /// <summary>
        /// Returns to Home by closing each listed category in turn; the Home category is not among
        /// them, so the home form remains. Failures are only shown, and when a close throws, the
        /// navigation refresh is skipped.
        /// </summary>
        public void DisplayHome()
        {
            try
            {
                categoryController.CloseCategory(DisplayCategory.Emax);
                categoryController.CloseCategory(DisplayCategory.FaultZone);
                categoryController.CloseCategory(DisplayCategory.MCE);
                categoryController.CloseCategory(DisplayCategory.Messages);
                categoryController.CloseCategory(DisplayCategory.TestHistory);
                categoryController.CloseCategory(DisplayCategory.ViewSchedules);
                categoryController.CloseCategory(DisplayCategory.Unknown);

                categoryController.CloseCategory(DisplayCategory.ViewAssetSearch);

                DisplayCorrectNavigationControls();
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex);                
            }
        }
        #endregion

        #region EventHandlers
        /// <summary>
        /// Motor starting Emax setups take the automatic path. Other setups run with pre-test MTAP
        /// link checking turned off, and a results form is pushed only when the capture status is
        /// Captured. No response, Stopped and Cancelled each get a message; any other status shows
        /// nothing.
        /// </summary>
        public void RunEmaxTest(object sender, ITestSetup testSetup)
        {
            try
            {
                if(testSetup.TestType == BelmemexTestTypes.MotorStartingEmax)
                {
                    RunEmaxAutoTest(sender, testSetup);
                }
                else
                {
                    view.Cursor = Cursors.WaitCursor;
                    AbilityToTest canTest = new AbilityToTest(this.References);
                    if (canTest.AllowedToTest(BelmemexTechClass.IsEmaxTest))
                    {
                        TestExecutor testExecutor = new TestExecutor(References,this.testSetupBL);
                        bool notExecStartAuto = false;
                        ActiveTestData testData = testExecutor.RunEmaxTest(testSetup, notExecStartAuto);

                        if (testData.CaptureStatus == eCaptureStatus.eCaptureStatus_Captured)
                        {
                            //Only allow a test that was recorded to continue
                            IFormStackable formToDisplay = Emax.Simplified.TestResultsFormRepository.GetTestResultsForm(ref testData, ref this.References, this);
                            categoryController.AddForm(formToDisplay, DisplayCategory.Emax);
                        }
                        else
                        {
                            //Keep from continuing test, inform the user.
                            switch (testData.CaptureStatus)
                            {
                                case eCaptureStatus.eCaptureStatus_Failed_NO_TEST_DATA_RESPONSE:
                                    InformUser.ProgramError(MultiLang.Translate("There was no response from the tester."), MultiLang.Translate("Tester Communication Failure"));
                                    break;
                                case eCaptureStatus.eCaptureStatus_Stopped:
                                    InformUser.ProgramError(MultiLang.Translate("The test was terminated by the application."), MultiLang.Translate("Test Failure"));
                                    break;
                                case eCaptureStatus.eCaptureStatus_Cancelled:
                                    InformUser.ProgramError(MultiLang.Translate("Test was cancelled."), MultiLang.Translate("Tester Ccancelled"));
                                    break;
                            }
                        }
                    }
                    // Navigation and the cursor are restored whether or not the test was allowed;
                    // on an exception, the catch restores only the cursor.
                    DisplayCorrectNavigationControls();
                    view.Cursor = Cursors.Default;
                }
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex);
                view.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Runs the pre-test power step first and captures Emax data only when it returns true; the
        /// results form is then pushed under the FaultZone category rather than Emax.
        /// </summary>
        public void RunEmaxAutoTest(object sender, ITestSetup testSetup)
        {
            try
            {
                view.Cursor = Cursors.WaitCursor;
                AbilityToTest canTest = new AbilityToTest(this.References);
                if (canTest.AllowedToTest(BelmemexTechClass.IsEmaxTest))
                {
                    // A setup without a valid selection is replaced by one built from the current
                    // selection's stored setup dataset, for the stator section.
                    if (!testSetup.SelectionIdentification.isValid())
                    {
                        System.Data.DataSet dsTestSetup = testSetupBL.GetTestSetupDatasetForSelection(CurrentSelection);
                        testSetup = new EmaxAutoTestSetup(ref dsTestSetup, BelmemexSectionType.Stator);
                    }

                    // Any failure here, including a setup that is not an EmaxAutoTestSetup, is
                    // only logged, so the test goes on with UseMtap2Voltage left as it was.
                    try
                    {
                        if (((EmaxAutoTestSetup)testSetup).IsStandAloneAutoTest)
                        {
                            ((EmaxAutoTestSetup)testSetup).UseMtap2Voltage = (bool)DynamicLoad.RunMethod("2", "IsTesterConnectedToMtap", References);
                        }
                    }
                    catch (Exception ex)
                    {
                        Debug.DisplayError(ex);
                    }

                    TestExecutor testExecutor = new TestExecutor(References, this.testSetupBL);
                    // RunPreEmaxAutoPowerTest also returns false on its own errors, so a failure
                    // there ends the run without a results form.
                    bool completeAutoTest = testExecutor.RunPreEmaxAutoPowerTest(testSetup);
                    if (completeAutoTest == true)
                    {
                        // This capture verifies the pre-test MTAP link, unlike the non-automatic
                        // path in RunEmaxTest.
                        ActiveTestData td = testExecutor.RunEmaxTest(testSetup, true);
                        IFormStackable formToDisplay = Emax.Simplified.TestResultsFormRepository.GetTestResultsForm(ref td, ref this.References, this);
                        categoryController.AddForm(formToDisplay, DisplayCategory.FaultZone);
                    }
                }
                DisplayCorrectNavigationControls();
                view.Cursor = Cursors.Default;
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex);
                view.Cursor = Cursors.Default;
            }
        }
        /// <summary>
        /// Pushes whatever form the MCE component returns onto the MCE stack; TestExecutor returns
        /// null when the component call fails.
        /// </summary>
        public void RunMceTest(object sender, ITestSetup testSetup)
        {
            try
            {
                view.Cursor = Cursors.WaitCursor;
                AbilityToTest canTest = new AbilityToTest(this.References);
                if (canTest.AllowedToTest(BelmemexTechClass.IsMceTest))
                {
                    TestExecutor testExecutor = new TestExecutor(References,this.testSetupBL);
                    IFormStackable formToDisplay = testExecutor.RunMceTest(testSetup);
                    categoryController.AddForm(formToDisplay, DisplayCategory.MCE);                    
                }
                DisplayCorrectNavigationControls();
                view.Cursor = Cursors.Default;
            }
            catch (Exception ex)
            {
                // The wait cursor is reset on this error path as well.
                Debug.DisplayError(ex);
                view.Cursor = Cursors.Default;
            }
        }
        #endregion

        /// <summary>
        /// A form that does not implement IFormStackable reaches the category controller as null.
        /// </summary>
        public void AddForm(Form formToAdd, DisplayCategory category)
        {
            categoryController.AddForm(formToAdd as IFormStackable, category);
            DisplayCorrectNavigationControls();
        }

        /// <summary>
        /// Saves the edited setup. Non-inrush setups that the business layer allows may first be
        /// copied to every test of the same class if the user answers Yes. Only when the sender's
        /// exact type is TestSelectionPresenter (a subclass does not match) is the saved setup
        /// reloaded, rebuilt as an Emax or MCE setup and handed back to the presenter, after which
        /// the summary is refreshed. Any failure shows an error instead of the saved message.
        /// </summary>
        public void SaveTestSetup(object sender, SaveTestSetupRequestedArgs args)
        {
            try
            {
                ITestSetup testSetup = args.TestSetup;

                if (!isInrushTest(testSetup) && testSetupBL.AllowedToForwardSettings(testSetup))
                {
                    DialogResult result = MessageBox.Show(MultiLang.TranslateFormat("Use these test settings for all {0} tests?", testSetup.TechClassName), MultiLang.Translate("Test Settings"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (result == DialogResult.Yes)
                    {
                        testSetupBL.ForwardSettingsToAllTests(testSetup);
                    }
                }
                testSetupBL.UpdateTestSetup(testSetup.SelectionIdentification, testSetup.TestSetupDS);
                
                if (sender.GetType() == typeof(TestSelectionPresenter))
                {
                    DataSet updatedTestSetup = testSetupBL.GetTestSetupDatasetForSelection(testSetup.SelectionIdentification);

                    ITestSetup temp = null;
                    // If the tech class is neither Emax nor MCE, the presenter receives null.
                    if (testSetup.TechClass == BelmemexTechClass.IsEmaxTest)
                    {
                        temp = new BaseEmaxTestSetup(ref updatedTestSetup, testSetup.TestType, testSetup.AssetSectionType);
                    }
                    if (testSetup.TechClass == BelmemexTechClass.IsMceTest)
                    {
                        temp = new BaseMceTestSetup(ref updatedTestSetup, testSetup.TestType, testSetup.AssetSectionType);
                    }
                    ((TestSelectionPresenter)sender).TestSetupUpdated(temp);
                    view.InitializeTestSetupSummary(assetInfoBL, testSetupBL, CurrentSelection);
                }

                InformUser.Info(MultiLang.Translate("Test setup has been saved!"), MultiLang.Translate("Saved"));
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex);
                InformUser.ProgramError(MultiLang.Translate("An error occurred while attempting to save the test setup."), MultiLang.Translate("Error"));
            }
        }

        /// <summary>
        /// Full current signature and rotor grid inrush setups count as inrush, so SaveTestSetup
        /// never offers to forward their settings.
        /// </summary>
        private bool isInrushTest(ITestSetup testSetup)
        {
            if (testSetup.TestType == BelmemexTestTypes.FullCurrentSignature)
            {
                return true;
            }
            else if (testSetup.TestType == BelmemexTestTypes.RotorGridInrush)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// UpdateSelectedAsset contains no await, so it runs to completion before returning and the
        /// wait cursor covers the whole update; its errors are caught inside it.
        /// </summary>
        private void AssetSelectionChangedHandler(Object sender, AssetSelectedChangedEventArgs args)
        {
            Application.UseWaitCursor = true;            
            UpdateSelectedAsset(args);
            Application.UseWaitCursor = false;
            view.enableSimpleContainerButtons();
        }
        private async Task UpdateSelectedAsset(AssetSelectedChangedEventArgs args)
        {
            try
            {
                Debug.Info("Updating Selected Asset...");
                Asset asset = new Asset();
                asset.asset_org_site = args.Asset.AssetOrgSite;
                asset.asset_UUID = args.Asset.AssetUUID.ToString();
                asset.as_db_site = args.Asset.AssetDbSite;
                asset.as_db_id = args.Asset.AsDbId.ToString();
                // The "D" format writes the enum's decimal value, so an asset type with value 3
                // becomes "3".
                asset.belmemex_as_type_id = args.Asset.AssetType.ToString("D");
                // CurrentSelection is set before the panels are refreshed, because the nameplate
                // and setup summary are built from it.
                CurrentSelection = new SelectionIdentifier(asset.asset_org_site, asset.belmemex_as_type_id, asset.asset_UUID);
                
                Debug.Info("Updating the views for the newly selected asset...");
                view.DisplayAssetName(args.Asset.UserTagIdent);
                view.InitializeConditionCodeControl(ref References, asset);
                view.InitializeNameplateControl(assetInfoBL, References, CurrentSelection);
                view.InitializeTestSetupSummary(assetInfoBL, testSetupBL, CurrentSelection);
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex);
            }
        }

        /// <summary>
        /// Removes the static subscriptions, which otherwise keep this controller reachable; the
        /// view and its forms are not closed here.
        /// </summary>
        public void Dispose()
        {
            AssetSelectionEvents.Changed -= AssetSelectionChangedHandler;
            NameplateEvents.Updated -= NameplateEvents_Updated;
        }
    }
}
