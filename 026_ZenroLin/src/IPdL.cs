/*
 * Contract for reading and writing asset, site, message, schedule and test-setup data, all
 * exchanged as DataSet objects. Most lookups take an asset_org_site and asset_UUID pair as
 * strings. Optional filters default to empty strings, and some lists take a count_only flag.
 * Results can be chained, for example by passing a DataSet of assets into the last-date lookups.
 */
using belmemex.util;
using ZenroLin.belmemex.emax;
using System.Data;
using belmemex.util.selection;
using ZenroLin.AssetManager;

namespace ZenroLin {
  /// <summary>
  /// interface to access data and test setups
  /// </summary>
  public interface IPdL {

    /// <summary>
    /// Every parameter is optional: the mode defaults to AppMode.live and the object references
    /// default to null.
    /// </summary>
    void inititializePDO(AppMode currentAppMode = AppMode.live,
                            Licensing currentLicense = null,
                            Agent currentAgent = null,
                            string location = "",
                            ConnectionToken connToken = null);

    DataSet getWatchListList(string watch_list_id = "", string belmemex_agent_uuid = "", bool count_only = false);

    DataSet getSitesList(string site_code = "", bool count_only = false);

    /// <summary>
    /// rstat_type_code is the only filter here with a non-empty default, "1". The gmt bounds are
    /// passed as strings.
    /// </summary>
    DataSet getAssetMsgList(string asset_org_site = "", string site_code = "",
                           string asset_UUID = "", string msg_type_id = "",
                           string org_agent_site = "", string agent_uuid = "",
                           string min_gmt_created = "", string max_gmt_created = "",
                           string rstat_type_code = "1");

    DataSet getWatchList(string watch_list_id);

    DataSet getMsg(string msg_UUID);

    DataSet getSiteAssetandSegmentByLikeName(string assetNameQuery, string siteCode, int resultLimit);

    /// <summary>
    /// The test types arrive as a DataSet rather than as an id, so the result of another query can
    /// be passed in directly.
    /// </summary>
    DataSet getTestSetupByTestType(string asset_org_site, string asset_UUID, DataSet test_type_list);
    DataSet getTestSetupDatasetByAsset(string asset_org_site, string asset_UUID,
                string tech_class_id = "", string test_type_id = "", string belmemex_as_sect_id = "");

     DataSet getBelmeMexTechSummaryByAssetList(string asset_UUID, bool is_all_tests = false,
                 string belmemex_as_sect_id = "", string belmemex_tech_id = "");
        
     DataSet getBelmeMexSectionsByAssetList(string asset_org_site, string asset_UUID);


    DataSet getBelmeMexTestTemplate(BelmemexTestTypes testType, 
                        BelmemexSectionType sectionType, 
                        SelectionIdentifier identity);

    void editAssetTestSetupDataset(DataSet testSetupDS, string asset_org_site, bool saveMotorTemp = false);
    
    DataSet getBelmeMexTestTypesBySectionList(string belmemex_as_sect_id);
    DataSet getMsgTemplate(string msg_class_id, string msg_type_id, DataSet template_definition);

    /// <summary>
    /// Reports its outcome as a bool instead of a DataSet, as EditMessage does.
    /// </summary>
    bool CreateAssetMsg(DataSet templateDS, string siteCode);
    
    DataSet getAssetsList(string asset_org_site, string asset_UUID);



    DataSet getBelmemexAssetSummaryList(string asset_org_site, string asset_UUID);

    /// <summary>
    /// getStructureOnly has no default, so every caller must pass it.
    /// </summary>
    DataSet getAsScheduleSummaryList(string asset_org_site, string asset_UUID, bool getStructureOnly);

    DataSet getAssetscheduleAuditList(string schedule_id, string asset_org_site, string asset_UUID);

    /// <summary>
    /// Both take a DataSet of assets, so several assets are looked up in one call.
    /// </summary>
    DataSet GetLastTestDateForAssets(DataSet listOfAssets);
    DataSet GetLastHealthLevelChangeForAssets(DataSet listOfAssets);
    
    DataSet getAsSheduleNameList(string asset_org_site, string asset_UUID);

    DataSet getBelmemexAgent(string agent_uuid);

    DataSet getBelmeMexTestTypesByAssetList(string asset_org_site, string asset_UUID);


   

    DataSet getAssetScheduleList(string scheduleId);
            
    /// <summary>
    /// row_count is passed by ref, so it can carry a value back alongside the returned DataSet.
    /// count_only and lc_IsPending default to false.
    /// </summary>
    DataSet getTestEventsByAssetList(string asset_org_site, string asset_UUID, ref string row_count,
                                        string belmemex_tech_class_id = "", string baseline = "",
                                        string belmemex_as_sect_id = "", string test_type_id = "",
                                        string min_gmt_event = "", string max_gmt_event = "",
                                        bool count_only = false, bool lc_IsPending = false);

    DataSet getMsgBlobData(string messageBlobId);

    bool EditMessage(DataSet ds, string selectedSite = "");
    DataSet getAssetsListWithLocation(string asset_org_site, string asset_UUID);

  }
}
