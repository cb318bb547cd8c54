/*
 * Decides whether the user may start a test, showing a message and returning false at the first
 * check that fails. AllowedToTest is the entry point: it asks the UI component whether tests may
 * run, checks the EMax probe list file for EMax tests, then checks for a connected MTAP. With an
 * MTAP connected it rejects MCE and hands every other class to AbleToOpenTestSelection; without
 * one it only requires a selected asset. All selection and asset state is read through the shared
 * ReferenceObjects.
 */
using System;
using belmemex.util;
using BelteDor;
using System.IO;
using ZenroLin.belmemex.ui;
using belmemex.util.selection;
using BelteDor.Hardware.MTAP;

using ZenroLin;


namespace BelteDor
{
    public class AbilityToTest
    {
        private ReferenceObjects _refs;

        private bool isMseries;
        private bool allowedToRunTests;

        public AbilityToTest(ReferenceObjects references)
        {
            _refs = references;
        }

        /// <summary>
        /// A new MtapWorkflow is built on every call, so the result reflects the connection at that
        /// moment.
        /// </summary>
        public bool isMtapConnected()
        {
            MtapWorkflow lutWorkflow = new MtapWorkflow(ref _refs);
            return lutWorkflow.IsAnMtapConnected();
        }

        /// <summary>
        /// Runs the checks in a fixed order: tester allowed, rights, MTAP link, asset selected,
        /// single selection, node type, licence lockout. techTypeToLoad is changed only when an
        /// M-series MTAP link is verified.
        /// </summary>
        public bool AbleToOpenTestSelection(ref int techTypeToLoad, bool skipMtap, bool isMseries, bool allowedToRunTests, bool skipAssetCheck = false)
        {
            // DataPlot mode opens the selection even with no tester, and it also skips the licence
            // lockout check further down.
            if (allowedToRunTests == false && ActiveSelection.appMode != AppMode.DataPlot)
            {
                InformUser.Info((MultiLang.Translate("There is no tester connected. Therefore you cannot run tests.")),
                 MultiLang.Translate("No Tester Connected"));
                return false;
            }

            bool promptForRightsLater = false;
            // With an asset selected (or the asset check skipped), rights are checked before the
            // MTAP link. Otherwise the rights check waits until after the link and asset checks.
            if (ActiveSelectionHasAssetSelected() || skipAssetCheck)
            {
                if(!HasPermissionsToTest())
                {
                    return false;
                }
            }
            else
            {
                promptForRightsLater = true;
            }

            // Test the connection if this is an Mseries tester
            if (isMseries && !skipMtap)
            {
                MtapWorkflow mtapWorkflow = new MtapWorkflow(ref _refs);
                if(mtapWorkflow.IsAnMtapConnected())
                {
                    if (!mtapWorkflow.VerifyPreTestLinking())
                    {
                        return false;
                    }
                    // Set only after VerifyPreTestLinking succeeds. If no MTAP is found, the
                    // caller's value is left as it was.
                    techTypeToLoad = 2;
                }
            }

            if (!ActiveSelectionHasAssetSelected() && !skipAssetCheck)
            {
                InformUser.NoAssetSelected( "No Asset Selected", "You must first select an asset!");
                return false;
            }

            if (promptForRightsLater)
            {
                if(!HasPermissionsToTest())
                {
                    return false;
                }
            }

            // skipAssetCheck also bypasses the single-selection and node-type checks, not just the
            // asset check.
            if (!skipAssetCheck)
            {
                // Verify only single asset is selected
                if (!AssertSingleAssetIsSelected()) return false;

                if (ActiveSelection.NodeType != "asset")
                {
                    InformUser.NoAssetSelected(MultiLang.Translate("Test Selection"), "You must first select an asset!");

                    return false;
                }
            }
            
            // If not allowed to test this asset type (i.e. MCE and FL4)
            if (ActiveSelection.appMode != AppMode.DataPlot)
            {
                // Gets the asset type id by reference; a true result means this asset type is
                // locked out for testing.
                if (_refs.Licensing.checkLockoutAssetType(ref ActiveAsset.belmemex_as_type_id))
                {
                    InformUser.Warning(MultiLang.TranslateFormat("Tests are not allowed for {0}", ActiveAsset.belmemex_as_type_name),
                         MultiLang.Translate("Test Selection"));
                    return false;
                }
            }

            return true;
        }

        // Check user rights to perform tests nodes (for Root and Asset selections)
        public bool HasPermissionsToTest()
        {
            if (!ActiveSelection.agentrights.checkRights(1, ""))
            {
                InformUser.Info((MultiLang.Translate("You do not have sufficient rights to perform tests.")),
                    MultiLang.Translate("Insufficient Rights"));
                return false;
            }
            return true;
        }

        public bool ActiveSelectionHasAssetSelected()
        {
            // Both null and empty UUIDs count as "no asset".
            if (ActiveAsset.asset_UUID == null || string.IsNullOrEmpty(ActiveAsset.asset_UUID))
            {
                return false;
            }
            return true;
        }
        
        public bool AssertSingleAssetIsSelected()
        {
            if (ActiveSelection.isMultiSelectMode)
            {
                InformUser.Warning((MultiLang.Translate("Please Select only ONE Asset.")),
                  MultiLang.Translate("Asset Selection"));
                return false;
            }
            return true;
        }

        private belmemex.util.selection.ActiveSelection ActiveSelection
        {
            get
            {
                return _refs.ActiveSelection;
            }
        }

        private belmemex.util.selection.Asset ActiveAsset
        {
            get
            {
                return _refs.ActiveAsset;
            }
        }

        public bool EmaxProbeListExists()
        {
            object emaxLogic = _refs.GetComponentRef("2");
            // Only whether a file exists at the resolved location is checked; its contents are not
            // read here.
            string locationOfSelectedEmaxPrb = ZenroLin.belmemex.ui.CalFileLoader.GetLocationOfCalFile(_refs.UI);
            return File.Exists(locationOfSelectedEmaxPrb);
        }

        public bool AllowedToTest(BelmemexTechClass testTechClass, bool skipInitialMtapLinkVerification = false)
        {
            try
            {
                // Starts from the enum's integer value. AbleToOpenTestSelection may change it to
                // 2, but only this local copy sees the change.
                int TechTypeToLoad = (int)testTechClass;
                // The dynamic call's result is cast to bool. A null or non-bool result throws, and
                // the catch below turns that into false.
                bool testsAllowed = (bool)DynamicLoad.RunMethod("UI", "AllowedToRunTests",_refs);

                if (testTechClass == BelmemexTechClass.EMax)
                {
                    if (EmaxProbeListExists() == false)
                    {
                        InformUser.Warning((MultiLang.Translate("Invalid EmaxPrb.XML file. Please verify and try again.")),
                         MultiLang.Translate("EMax Test Selection"));
                        return false;
                    }
                }

                bool isMTAPConnected = isMtapConnected();

                if (isMTAPConnected)
                {
                    if (testTechClass == BelmemexTechClass.MCE)
                    {
                        InformUser.ProgramError((MultiLang.Translate("MCE Tests are not available when connected to an MTAP.")),
                                              MultiLang.Translate("MCE Not Available"));
                        return false;
                    }
                    else
                        {
                            // isMTAPConnected is always true here, so it is passed as
                            // skipAssetCheck, and the asset-selection checks are skipped on the
                            // MTAP path.
                            bool isAbleToOpenTestSelection = AbleToOpenTestSelection(ref TechTypeToLoad, skipInitialMtapLinkVerification, _refs.isMSeries, testsAllowed, isMTAPConnected);
                            return isAbleToOpenTestSelection;
                        }
                }

                // Without an MTAP, only a selected asset is required; rights, tester state and
                // licence lockout are not checked on this path.
                if (!ActiveSelectionHasAssetSelected())
                {
                    InformUser.NoAssetSelected(  "No Asset Selected", "You must first select an asset!");
                    return false;
                }

                return true;

            }
            catch(Exception e)
            {
                // Any failure in the checks or the dynamic call is shown to the user and treated
                // as "not allowed".
                Debug.DisplayError(e);
                return false;
            }

        }
    }
}
