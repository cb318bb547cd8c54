/*
 * Adapts a PDL.belmemex.pdl.PDL instance to the IPdL interface used by the DAL classes. Most
 * methods forward their arguments, filling the PDL call's extra positions with empty strings,
 * false flags, and local ref variables for row counts or result DataSets that are then dropped. A
 * few reorder or fix arguments, such as the active-only site list and the count-only test event
 * query. editAssetTestSetupDataset is the one method with its own logic: it can convert pending
 * Motor Temp values in the dataset before saving it.
 */
using ZenroLin;
using System;
using System.Data;
using belmemex.util;
using belmemex.util.selection;
using LantaNor.PdL;

namespace LantaNor.PdL
{
    class PdLWrapper : IPdL
    {
        #region constructor
        /// <summary>
        /// The PDL instance every method delegates to; ReferenceHolder passes it in after
        /// initialising it.
        /// </summary>
        public PDL.belmemex.pdl.PDL PdlReference { get; set; }
        public PdLWrapper(PDL.belmemex.pdl.PDL pdlRef)
        {
            this.PdlReference = pdlRef;
        }


        #endregion


        public void inititializePDO(AppMode currentAppMode = AppMode.NONE, Licensing currentLicense = null, belmemex.util.selection.Agent currentAgent = null, string location = "", ConnectionToken connToken = null)
        {
            PdlReference.inititializePDO(currentAppMode, currentLicense, currentAgent, location, connToken);
        }

        public DataSet getWatchListList(string watch_list_id = "", string belmemex_agent_uuid = "", bool count_only = false)
        {
            return PdlReference.getWatchListList(watch_list_id, belmemex_agent_uuid, count_only);
        }

        /// <summary>
        /// The row count written back by ref is discarded; only the DataSet is returned.
        /// </summary>
        public DataSet getSitesList(string site_code = "", bool active_only = false, bool count_only = false)
        {
            string rowcount = "";
            return PdlReference.getSitesList(site_code, active_only, count_only, ref rowcount);
        }

        /// <summary>
        /// Same call as the overload above but with active_only fixed to true.
        /// </summary>
        public DataSet getSitesList(string site_code = "", bool count_only = false)
        {
            string rowcount = "";
            bool active_only = true;
            return PdlReference.getSitesList(site_code, active_only, count_only, ref rowcount);
        }

        public DataSet getAssetMsgList(string asset_org_site = "", string site_code = "", string asset_UUID = "", string msg_type_id = "", string org_agent_site = "", string agent_uuid = "", string min_gmt_created = "", string max_gmt_created = "", string rstat_type_code = "1")
        {
            return PdlReference.getAssetMsgList(asset_org_site, site_code, asset_UUID, msg_type_id, org_agent_site, agent_uuid, min_gmt_created, max_gmt_created, rstat_type_code);
        }

        public DataSet getWatchList(string watch_list_id)
        {
            return PdlReference.getWatchList(watch_list_id);
        }

        public DataSet getAssetsList(string asset_org_site, string asset_UUID)
        {
            string rowcount = "";
            return PdlReference.getAssetsList(asset_org_site, asset_UUID, false, ref rowcount);
        }

        public DataSet getMsg(string msg_UUID)  
        {
            // Passed by ref as null; only the method's return value is used.
            DataSet dataSet = null;
            return PdlReference.getMsg(msg_UUID, ref dataSet);
        }


        public DataSet getAssetsListWithLocation(string asset_org_site, string asset_UUID)
        {
            // Starts as null instead of an empty string, unlike most other row-count locals here.
            string rowcount = null;
            return PdlReference.getAssetsListWithLocation(asset_org_site, asset_UUID, false, ref rowcount);
        }

        public DataSet getSiteAssetandSegmentByLikeName(string assetNameQuery, string siteCode, int resultLimit)
        {
            string rowcount = null;
            return PdlReference.getSiteAssetandSegmentByLikeName(assetNameQuery, siteCode, resultLimit, false, ref rowcount);
        }


        public DataSet getTestSetupByTestType(string asset_org_site, string asset_UUID, DataSet test_type_list)
        {
            return PdlReference.getTestSetupByTestType(asset_org_site, asset_UUID, test_type_list);
        }

        /// <summary>
        /// The section and tech id parameters are passed through as given.
        /// </summary>
        public DataSet getBelmeMexTechSummaryByAssetList(string asset_UUID, bool is_all_tests = false, string belmemex_as_sect_id="", string belmemex_tech_id="")
        {
            string rowcount = "";
            return PdlReference.getBelmeMexTechSummaryByAssetList(asset_UUID, is_all_tests,belmemex_as_sect_id,belmemex_tech_id,false,ref rowcount);
        }


        public DataSet getBelmeMexSectionsByAssetList(string asset_org_site, string asset_UUID)
        {
            string rowCount = "";
            return PdlReference.getBelmeMexSectionsByAssetList(asset_org_site, asset_UUID, false, ref rowCount);
        }

        public DataSet getTestSetupDatasetByAsset(string asset_org_site, string asset_UUID, string tech_class_id = "", string test_type_id = "", string belmemex_as_sect_id = "")
        {
            string rowCount = "";
            return PdlReference.getTestSetupDatasetByAsset(asset_org_site, asset_UUID, tech_class_id, test_type_id, belmemex_as_sect_id, false, ref rowCount);
        }

        /// <summary>
        /// Converts Motor Temp only when saveMotorTempAsCelsius is true; with false, nothing is
        /// converted but the dataset is still saved.
        /// </summary>
        public void editAssetTestSetupDataset(DataSet testSetupDS, string asset_org_site, bool saveMotorTempAsCelsius = false)
        {
            // With the flag off, the dataset goes to the PDL save unchanged.
            if (saveMotorTempAsCelsius)
            {
                try
                {
                    foreach (DataTable table in testSetupDS.Tables)
                    {
                        // GetChanges returns null when the table has no added, modified or deleted
                        // rows, and such tables are skipped.
                        DataTable changes = table.GetChanges();
                        if (changes != null)
                        {
                            // Only the numeric data table gets conversions; the test location and
                            // probe tables fall through with no action.
                            switch (table.TableName)
                            {
                                case "q_belmemex_ts_num_data_by_asset":
                                    if (saveMotorTempAsCelsius)
                                    {
                                        int i = 0;
                                        foreach (var row in changes.Rows)
                                        {
                                            // The check reads the changed-rows copy, but the
                                            // conversion below walks every row of the full table.
                                            if (changes.Rows[i]["ts_point_name"].ToString() == "Motor Temp" && changes.Rows[i]["lc_isPending"].ToString() == "1")
                                            {
                                                foreach (DataRow rowChanged in testSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Rows)
                                                {
                                                    // Every Motor Temp row still pending in the full
                                                    // table is converted here, not only the row that
                                                    // triggered the scan.
                                                    if (rowChanged["ts_point_name"].ToString() == "Motor Temp" && rowChanged["lc_isPending"].ToString() == "1")
                                                    {
                                                        string newVal = General.ConvertFahrenheitToCelsius(Convert.ToDouble(rowChanged["data_value"].ToString())).ToString();
                                                        rowChanged["data_value"] = newVal;
                                                        // Clearing the pending flag makes later passes of
                                                        // the outer loop skip rows already converted,
                                                        // because the changes copy still shows "1" and would
                                                        // otherwise convert them again.
                                                        rowChanged["lc_isPending"] = "0";
                                                    }
                                                }
                                            }
                                            i++;
                                        }

                                    }

                                    break;
                                case "q_belmemex_ts_test_locations_by_asset_id":
                                    break;
                                case "q_belmemex_ts_probe":
                                    break;

                            }

                        }
                    }
                    // Saves the possibly converted dataset by ref; the last argument is false in
                    // both branches.
                    PdlReference.editAssetTestSetupDataset(ref testSetupDS, asset_org_site, false);
                }
                catch (Exception e)
                {
                    // The caught exception is thrown again, so any conversion or save failure
                    // reaches the caller.
                    throw e;
                }
            }
            else
            {
                PdlReference.editAssetTestSetupDataset(ref testSetupDS, asset_org_site, false);
            }
        }


        public DataSet getBelmeMexTestTemplate(string test_type_id, string belmemex_as_sect_id, string asset_UUID, string asset_org_site)
        {
            string rowCount = "";
            return PdlReference.getBelmeMexTestTemplate(test_type_id, belmemex_as_sect_id, asset_UUID, asset_org_site, false, ref rowCount);
        }

        /// <summary>
        /// Enums are sent as their integer values in string form and the asset UUID as a string,
        /// then forwarded like the string overload.
        /// </summary>
        public DataSet getBelmeMexTestTemplate(BelmemexTestTypes testType, BelmemexSectionType sectionType, SelectionIdentifier identity)
        {
            string rowCount = "";
            return PdlReference.getBelmeMexTestTemplate(((int)testType).ToString(),((int)sectionType).ToString(), identity.AssetUUID.ToString(), identity.AssetOrgSite, false, ref rowCount);
        }

        public DataSet getBelmeMexTestTypesBySectionList(string belmemex_as_sect_id)
        {
            try
            {
                string rowCount = "";
                return PdlReference.getBelmeMexTestTypesBySectionList(belmemex_as_sect_id,false,ref rowCount);
            }
            catch (Exception)
            {
                throw;
            }
        }

        public DataSet getMsgTemplate(string msg_class_id, string msg_type_id, DataSet template_definition)
        {
            try
            {
                return PdlReference.getMsgTemplate(msg_class_id, msg_type_id, ref template_definition);
            }
            catch (Exception)
            {
                throw;
            }
        }
        /// <summary>
        /// A new empty DataSet fills the PDL call's second by-ref argument, and whatever it
        /// receives is dropped.
        /// </summary>
        public bool CreateAssetMsg(DataSet templateDS, string siteCode)
        {
            try
            {
                DataSet empty = new DataSet();
                return PdlReference.createAssetMsg(ref templateDS, ref empty, siteCode);
            }
            catch(Exception)
            {
                throw;
            }
        }
        public DataSet getBelmemexAssetSummaryList(string asset_org_site, string asset_UUID)
        {
            return PdlReference.getBelmeMexAssetSummaryList(asset_org_site, asset_UUID);
        }
        /// <summary>
        /// The empty rowcount string fills three filter positions and also receives the row count
        /// by ref; that count and returnDS are dropped.
        /// </summary>
        public DataSet getAsScheduleSummaryList(string asset_org_site, string asset_UUID, bool getStructureOnly)
        {
            string rowcount = "";
            bool splitUTCdatetime = false;
            DataSet returnDS = null;
            return PdlReference.getAsScheduleSummaryList(rowcount,asset_org_site,asset_UUID,rowcount,rowcount,splitUTCdatetime,ref rowcount,ref returnDS,getStructureOnly);
        }

        public DataSet getAssetscheduleAuditList(string schedule_id, string asset_org_site, string asset_UUID)
        {
            // One empty string fills every unused filter and also takes the by-ref output, which
            // is discarded.
            string empty = "";
            bool splitUTCdatetime = false;
            try {
                return PdlReference.getAssetScheduleAuditList(
                    schedule_id, asset_org_site,  asset_UUID, empty, empty, empty, empty, empty, empty, empty, splitUTCdatetime, ref empty);
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// The asset list is passed by ref, so the PDL call may modify the caller's DataSet.
        /// </summary>
        public DataSet GetLastHealthLevelChangeForAssets(DataSet listOfAssets)
        {
            return PdlReference.getAssetLastHealthLevelChange(true, "", ref listOfAssets, "", false);
        }

        public DataSet GetLastTestDateForAssets(DataSet listOfAssets)
        {
            // Uses a health level argument of "-1" and passes the caller's asset list by ref.
            return PdlReference.getAssetLastTestDateByHealthLevel(true, "-1", ref listOfAssets, "", "", false);
        }

        public DataSet getAsSheduleNameList(string asset_org_site,string asset_UUID)
        {
            string rowcount = "";
            DataSet returnDS = null;
            return PdlReference.getAsScheduleNameList("", asset_org_site, asset_UUID, "", "", false, ref rowcount, ref returnDS, false);
        }

        public DataSet getBelmemexAgent(string agent_uuid)
        {
            String rowCount = "";
            return PdlReference.getBelmeMexAgent(agent_uuid, false, ref rowCount);
        }

        public DataSet getBelmeMexTestTypesByAssetList(string asset_org_site, string asset_UUID)
        {
            string rowCount = "";
            return PdlReference.getBelmeMexTestTypesByAssetList(asset_org_site, asset_UUID,false,ref rowCount);
        }
        public DataSet getAssetScheduleList(string scheduleId)
        {
            string empty = "";
            DataSet returnDS = null;
            // Only scheduleId filters the query; every other filter is an empty string and both
            // flags are false.
            return PdlReference.getAssetScheduleList(
             scheduleId,  "",  "",  "",  "",  "",  "",  "",  "",  "",  "",  "",  false, false, ref empty, ref returnDS);
        }

        public DataSet getTestEventsByAssetList(
            string asset_org_site,
            string asset_UUID,
            ref string row_count,
            string belmemex_tech_class_id = "",
            string baseline = "",
            string belmemex_as_sect_id = "",
            string test_type_id = "",
            string min_gmt_event = "",
            string max_gmt_event = "",
            bool count_only = false,
            bool lc_IsPending = false)
        {
            // Reorders arguments for the PDL signature: count_only goes before the ref row count,
            // an empty string is inserted after it, and lc_IsPending comes last.
            return PdlReference.getTestEventsByAssetList(asset_org_site, asset_UUID, belmemex_tech_class_id, baseline, belmemex_as_sect_id, test_type_id, min_gmt_event, max_gmt_event, count_only, ref row_count, "", lc_IsPending);
        }

        public DataSet getMsgBlobData(string messageBlobId)
        {
            string rowCount = "";
            return PdlReference.getMsgBlobData(messageBlobId, ref rowCount);
        }

        public bool EditMessage(DataSet ds, string selectedSite = "")
        {
            // The trailing true is passed as given; the PDL edit's boolean result is returned.
            return PdlReference.editMsg(ref ds, selectedSite, true);
        }
    }
}
