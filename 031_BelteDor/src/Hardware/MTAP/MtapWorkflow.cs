using System;
using System.Data;
using System.Data.Common;
using System.Linq;
using belmemex.util;
using ZenroLin;
using ZenroLin.belmemex.mtap;

namespace BelteDor.Hardware.MTAP
{
    /// <summary>
    /// Checks before a test whether a connected MTAP is linked to an asset, and raises asset
    /// selection for a linked one.
    /// </summary>
    public class MtapWorkflow
    {
        ReferenceObjects _refs;
        IMtapAssetSegmentLinkDataStore _dataStore;
        MtapConfigurationController _config;

        /// <summary>
        /// Initializes a new instance of the <see cref="MtapWorkflow"/> class.
        /// </summary>
        /// <param name="references">The references.</param>
        /// <exception cref="System.ArgumentNullException">ReferenceObjects is null</exception>
        public MtapWorkflow(ref ReferenceObjects references)
        {
            Debug.WriteLine("In MtapWorkflow.New()");
            if (references != null)
            {
                // References are stored before the data store and controller are built because
                // both constructors take them.
                _refs = references;
            }
            else { throw new ArgumentNullException("ReferenceObjects is null"); }

            _dataStore = new MtapLinkDbInterface(ref _refs);
            // The same store object acts as both link data store interfaces; the cast gives null
            // if it does not implement IMtapLinkDataStore.
            _config = new MtapConfigurationController(ref _refs, _dataStore, _dataStore as IMtapLinkDataStore);                
        }

        /// <summary>
        /// Issue a call to the Read Hardware ID method within the configuration controller. Depending
        /// on the outcome of this, the user will be prompted.
        /// </summary>
        public void CheckForNewMtapId()
        {
            _config.ReadHardwareMtapId();
        }

        /// <summary>
        /// Determines whether [is an mtap connected].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [is an mtap connected] [the specified ref ]; otherwise, <c>false</c>.
        /// </returns>
        public bool IsAnMtapConnected()
        {
            return _config.isMtapConnected();
        }

        /// <summary>
        /// Actives the selection has asset selected.
        /// </summary>
        /// <returns></returns>
        public bool ActiveSelectionHasAssetSelected()
        {
            // IsNullOrEmpty already covers null; the non-short-circuit | evaluates both sides.
            if ((_refs.ActiveAsset.asset_UUID == null) |(string.IsNullOrEmpty(_refs.ActiveAsset.asset_UUID)))
            {
                return false;
            }
            else { return true; }            
        }

        /// <summary>
        /// Verify whether the connected hardware is linked
        /// </summary>
        public bool VerifyPreTestLinking()
        {
            // Non-short-circuit &: Mtap.isLinked() is called even when no MTAP is connected, so
            // Mtap must not be null here.
            if (_config.isMtapConnected()&(!_config.Mtap.isLinked()))
            {
                //no asset has been selected
                if (!ActiveSelectionHasAssetSelected())
                {
                    InformUser.NoAssetSelected("No Asset Selected", "You must first select an asset!");
                    return false;
                }
                else if (DoesUserHaveRightsToLink())
                {
                    var result = AskUser.Question(MultiLang.Translate("An un-linked MTAP has been found. Would you like to configure this MTAP to the active asset?"),
                                                             MultiLang.Translate("MTAP Not Linked"));

                    // No returns false at once; the configuration screen only runs on Yes, and
                    // any other answer returns false.
                    if (result == AskUser.QuestionResponse.No)
                    {
                        return false;
                    }
                    else if (result == AskUser.QuestionResponse.Yes && CanDisplayMtapConfiguration(true))
                    {
                        // Runs with rights bypassed because rights were already checked above; a
                        // null result counts as not linked.
                        var res = DynamicLoad.RunMethodInterface("AssetManager", "mtap.Configuration", null, ref _refs);
                        if (res == null) { return false; }
                        return (bool)res;
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    InformUser.Info(MultiLang.Translate("The current MTAP is not linked to an asset. However, you do not have sufficient rights necessary to link it."),
                                    MultiLang.Translate("Insufficient Rights"));
                    // Without rights the user is only informed and the test may go on unlinked.
                    return true;
                }
            }
            else
            {
                //issue the selected to the active asset

                IssueAssetSelectionForLinkedAsset();
                return true;
            }
        }

        /// <summary>
        /// Used by the workflow that verifies whether a newly active asset is singaled to the application
        /// after the MTAP has been linked.
        /// </summary>
        public void IssueAssetSelectionForLinkedAsset()
        {
            try
            {
                //Transitional step, until the asset bl is de-coupled from the application
                Debug.Info("Dynamically getting asset DS for the time being... freaking horrible....");
                if (!string.IsNullOrEmpty(_config.Mtap.LinkedId))
                {
                    string urlArg = "";
                    // An empty LinkedId skips this; a null DataSet or a missing "asset" table
                    // throws and ends up in the catch.
                    var dataSet = (DataSet) DynamicLoad.RunMethod("pdl", "getAssetsList", new object[] {_config.Mtap.LinkedOrgSiteId, _config.Mtap.LinkedId, false, urlArg}, _refs);
                    if (dataSet.Tables["asset"].Rows.Count > 0)
                    {
                        // Only the first asset row is used when several match.
                        var row = dataSet.Tables["asset"].Select()[0];
                        var asset = new ZenroLin.AssetManager.Asset(row);
                        // Sender is null; listeners get only the asset.
                        ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(null, asset);
                    }
                }

            }
            catch (Exception ex)
            {

                Debug.DisplayError(ex, "");
            }
        }

        private bool DoesUserHaveRightsToLink()
        {
            // Linking needs read-write rights on the active selection.
            return ((_refs.ActiveSelection.agentrights.checkRights(((int)AccessRights.readWrite), "")));
        }
       

        /// <summary>
        /// Determines whether this instance [can display mtap configuration].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if this instance [can display mtap configuration] the specified bypassRights; otherwise, <c>false</c>.
        /// </returns>
        public bool CanDisplayMtapConfiguration(bool bypassRights=false, bool displayInStandAloneMode=false)
        {
            //tester must be an M-Series type
            if (!_refs.isMSeries & !(_refs.ActiveSelection.appMode == AppMode.Emax))
            {
                InformUser.Info(MultiLang.Translate("The MTAP ID Configuration feature is only available with M-Series Emax and M-Series MCEMax Testers."), MultiLang.Translate("Incapable Test Equipment"));
                return false;
            }
            Debug.WriteLine("in MtapWorkflow.DisplayMtapConfiguration()");

            if (!bypassRights)
            {
                if (!DoesUserHaveRightsToLink())
                {
                    InformUser.Info(MultiLang.Translate("You do not have the sufficient rights to run the MTAP Configuration."), MultiLang.Translate("Insufficient Rights"));
                    return false;
                }
            }

            // The type id is checked before isACMotor, which parses it as an int and would throw
            // on an empty value.
            if (string.IsNullOrEmpty(_refs.ActiveAsset.belmemex_as_type_id))
            {
                // no asset selected
                InformUser.NoAssetSelected("No Asset Selected", "You must first select an asset!");
                return false;
            }
            else if (!isACMotor())
            {
                // The caption reads "Insufficient Rights" even though the reason is the motor
                // type.
                InformUser.Info(MultiLang.Translate("MTAP Configuration is limited to AC motors."),
                          MultiLang.Translate("Insufficient Rights"));
                return false;
            }

            return true; //allow the mtap configuration
        }

        /// <summary>
        /// Determines whether this instance is an motor category. 
        /// This relates to MCEMAX and Emax, that uses this value to distinguish
        /// what test are for AC Machines.
        /// </summary>
        /// <returns></returns>
        private bool isACMotor()
        {
            // Five asset types count as AC: induction, wound rotor, permanent magnet, motor and
            // generator. A non-numeric id throws FormatException.
            if (int.Parse(_refs.ActiveAsset.belmemex_as_type_id) == (int)BelmemexAssetType.InductionMotor)
            {
                return true;
            }
            else if (int.Parse(_refs.ActiveAsset.belmemex_as_type_id) == (int)BelmemexAssetType.WoundRotor)
            {
                return true;
            }
            else if (int.Parse(_refs.ActiveAsset.belmemex_as_type_id) == (int)BelmemexAssetType.PermanentMagnetMotor)
            {
                return true;
            }
            else if (int.Parse(_refs.ActiveAsset.belmemex_as_type_id) == (int)BelmemexAssetType.Motor)
            {
                return true;
            }
            else if (int.Parse(_refs.ActiveAsset.belmemex_as_type_id) == (int)BelmemexAssetType.Generator)
            {
                return true;

            }

            return false;
        }

    }
}
