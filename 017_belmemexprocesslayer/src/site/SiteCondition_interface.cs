/*
 * Builds a site-condition summary: motor and generator asset counts plus a breakdown of assets by
 * health level, each level with a count, a color code and a percentage. getSiteCondition picks a
 * path from _pdl.connectToken.isWebServices. One path sends a GET to a web API and deserializes
 * the JSON reply into a SiteCondition. The other calls getSiteCondition_local, which queries
 * datasets through _pdl and assembles the result itself. setPDoRef must be called before either
 * path runs, because both read _pdl; ui, report and assemblyLocation are only stored by their
 * setters and are not read in this class.
 */
using System;
using System.Collections.Generic;

using System.Data;
namespace belmemex.processlayer.site
{
    public class SiteCondition_interface
    {
        /// <summary>
        /// Declared dynamic, so members such as connectToken or getAssetCountByClass are bound at
        /// runtime, and a missing member fails only when the call runs.
        /// </summary>
        private dynamic _pdl;
        private object ui;
        private object report;
        private string assemblyLocation;
        public object setReportRef
        {
            set { report = value; }
        }
        public string setLocation
        {
            set { assemblyLocation = value; }
        }
        public void setUIRef(ref object ui)
        {
            this.ui = ui;
        }
        /// <summary>
        /// Only the reference is kept; until this runs, _pdl is null and any getSiteCondition call
        /// throws on its first member access.
        /// </summary>
        public void setPDoRef(ref object pdl)
        {
            _pdl = pdl;
        }






        /// <summary>
        /// The bool travels as "1" or "0" in the URL path, e.g. site_code "A1" with true gives
        /// "api/site/sitecondition/A1/1"; on the local path it is passed through as a bool.
        /// </summary>
        public ProcessLayerDef.Site.SiteCondition getSiteCondition(string site_code, bool eam_linked_assets)
        {
            ProcessLayerDef.Site.SiteCondition ret = null;
            string b_eamLinkedAssets = "0";
            if (eam_linked_assets == true) b_eamLinkedAssets = "1";

            try
            {
                ret = new ProcessLayerDef.Site.SiteCondition();
                if (_pdl.connectToken.isWebServices)
                {
                    int calltype = 1; //GET
                    string servicesCall = "api/site/sitecondition/" + site_code + "/" + b_eamLinkedAssets; //vs. /0

                    //call the webAPIInterfaces class.
                    belmemex.util.webAPIInterfaces api = new util.webAPIInterfaces();
                    // The raw reply string from the API call is parsed as JSON into a
                    // SiteCondition, so the service must return that shape.
                    string retdata = api.runAPICall(ref _pdl, calltype, servicesCall);

                    //convert the response to a ProcessLayerDef.Site.SiteCondition object
                    ret = Newtonsoft.Json.JsonConvert.DeserializeObject<ProcessLayerDef.Site.SiteCondition>(retdata);
                }
                else //process the core call w/o the service layer.
                {
                    ret = getSiteCondition_local(site_code, eam_linked_assets);
                }

            }
            catch (Exception)
            {
                // Rethrowing with a bare throw keeps the original stack trace, so callers see
                // failures from either path unchanged.
                throw;
            }
            return ret;
        }





        /// <summary>
        /// Builds the summary from three datasets: per-class counts, per-health-level counts and a
        /// separate not-tested count, plus a health-level type table that supplies colors.
        /// </summary>
        public ProcessLayerDef.Site.SiteCondition getSiteCondition_local(string site_code, bool get_eam_linked_assets = false )
        {
            ProcessLayerDef.Site.SiteCondition ret = null;
            try
            {
                ret = new ProcessLayerDef.Site.SiteCondition();
                ret.AssetConditions = new List<ProcessLayerDef.AssetSpace.Conditions.AssetCondition>();
                ret.AssetClasses = new List<ProcessLayerDef.AssetSpace.AssetClass>();
                ret.site = site_code;

                DataSet dataset_assetcount = new DataSet();
                dataset_assetcount = _pdl.getAssetCountByClass(site_code, "", get_eam_linked_assets);

                // A class can appear in several rows, so COUNT is summed over all matches; rows of
                // 4 and 6 give motorCount 10, stored as the string "10". A DBNull COUNT becomes an
                // empty string and makes Convert.ToInt32 throw.
                DataRow[] asset_table_row_array = dataset_assetcount.Tables["q_BelmeMex_Asset_Count_By_Class"].Select("belmemex_as_class_id = 1");
                int motorCount = 0;
                for (int x = 0; x < asset_table_row_array.Length; x++)
                {
                    motorCount += Convert.ToInt32(asset_table_row_array[x]["COUNT"].ToString());
                }

                ret.AssetClasses.Add(new ProcessLayerDef.AssetSpace.AssetClass { Count = motorCount.ToString(), ClassID = "1", Tag = "Motor" });


                // Only class ids 1 and 3 are counted; rows for any other class are left out of
                // AssetClasses and of totalAssetCount.
                asset_table_row_array = dataset_assetcount.Tables["q_BelmeMex_Asset_Count_By_Class"].Select("belmemex_as_class_id = 3");
                int genCount = 0;
                for (int x = 0; x < asset_table_row_array.Length; x++)
                {
                    genCount += Convert.ToInt32(asset_table_row_array[x]["COUNT"].ToString());
                }
                ret.AssetClasses.Add(new ProcessLayerDef.AssetSpace.AssetClass { Count = genCount.ToString(), ClassID = "3", Tag = "Generator" });


                // totalAssetCount covers motors and generators only and is used just for the
                // provisional percents set in the condition initializers below.
                int totalAssetCount = genCount + motorCount;
                int totalHealthCount = 0;
                //return by asset health level
                DataSet dataset_healthcount = new DataSet();
                dataset_healthcount = _pdl.getAssetCountByHealthLevel(site_code, "", get_eam_linked_assets);

                // Filter strings for the asset-count table select levels 0, 2, 3, 4 and 5; level 1
                // is never queried.
                string rowID = string.Format("lc_health_level_id ={0}", 0);
                string rowBad = string.Format("lc_health_level_id ={0}", 2);
                string rowWase = string.Format("lc_health_level_id ={0}", 3);
                string rowLive = string.Format("lc_health_level_id ={0}", 4);
                string rowGood = string.Format("lc_health_level_id ={0}", 5);
                // health level    
                string row1ID = string.Format("health_lev_type_code ={0}", 0);    //'Not Tested
                // These filters select the matching rows of the health-level type table, which
                // supply lc_color_code for each level.
                string row1 = string.Format("health_lev_type_code ={0}", 2);    //'Bad
                string row2 = string.Format("health_lev_type_code ={0}", 3);    //'Wase
                string row3 = string.Format("health_lev_type_code ={0}", 4);    //'Live
                string row4 = string.Format("health_lev_type_code ={0}", 5);    //'Good

                DataSet dset_health;
                dset_health = new DataSet();
                dset_health = _pdl.getHealthLevel(false);
                asset_table_row_array = dataset_healthcount.Tables["q_belmemex_asset_count_by_asset_health"].Select(rowBad);
                // health_row_array[0] is read without a length check, so a level code missing from
                // the type table throws IndexOutOfRangeException.
                DataRow[] health_row_array = dset_health.Tables["q_belmemex_health_level_type"].Select(row1);
                int badCount = 0;
                for (int x = 0; x < asset_table_row_array.Length; x++)
                {
                    badCount += Convert.ToInt32(asset_table_row_array[x]["COUNT"].ToString());
                }
                totalHealthCount += badCount;
                // The percent set here, against totalAssetCount, is provisional; it is overwritten
                // further down by the share of totalHealthCount.
                ProcessLayerDef.AssetSpace.Conditions.AssetCondition badCondition = new ProcessLayerDef.AssetSpace.Conditions.AssetCondition
                {
                    Count = badCount.ToString(),
                    HealthScale = 2.ToString(),
                    colorCode = health_row_array[0]["lc_color_code"].ToString(),
                    percent = (int)Math.Round((double)(100 * badCount) / totalAssetCount)
                };

                // Waste, live and good follow the same pattern as bad: sum COUNT for the level,
                // add it to totalHealthCount, take the color from the type table.
                asset_table_row_array = dataset_healthcount.Tables["q_belmemex_asset_count_by_asset_health"].Select(rowWase);
                health_row_array = dset_health.Tables["q_belmemex_health_level_type"].Select(row2);
                int wasteCount = 0;
                for (int x = 0; x < asset_table_row_array.Length; x++)
                {
                    wasteCount += Convert.ToInt32(asset_table_row_array[x]["COUNT"].ToString());
                }
                totalHealthCount += wasteCount;
                ProcessLayerDef.AssetSpace.Conditions.AssetCondition wasteCondition = new ProcessLayerDef.AssetSpace.Conditions.AssetCondition
                {
                    Count = wasteCount.ToString(),
                    HealthScale = 3.ToString(),
                    colorCode = health_row_array[0]["lc_color_code"].ToString(),
                    percent = (int)Math.Round((double)(100 * wasteCount) / totalAssetCount)
                };

                asset_table_row_array = dataset_healthcount.Tables["q_belmemex_asset_count_by_asset_health"].Select(rowLive);
                health_row_array = dset_health.Tables["q_belmemex_health_level_type"].Select(row3);
                int liveCount = 0;
                for (int x = 0; x < asset_table_row_array.Length; x++)
                {
                    liveCount += Convert.ToInt32(asset_table_row_array[x]["COUNT"].ToString());
                }
                totalHealthCount += liveCount;
                ProcessLayerDef.AssetSpace.Conditions.AssetCondition liveCondition = new ProcessLayerDef.AssetSpace.Conditions.AssetCondition
                {
                    Count = liveCount.ToString(),
                    HealthScale = 4.ToString(),
                    colorCode = health_row_array[0]["lc_color_code"].ToString(),
                    percent = (int)Math.Round((double)(100 * liveCount) / totalAssetCount)
                };

                asset_table_row_array = dataset_healthcount.Tables["q_belmemex_asset_count_by_asset_health"].Select(rowGood);
                health_row_array = dset_health.Tables["q_belmemex_health_level_type"].Select(row4);
                int goodCount = 0;
                for (int x = 0; x < asset_table_row_array.Length; x++)
                {
                    goodCount += Convert.ToInt32(asset_table_row_array[x]["COUNT"].ToString());
                }
                totalHealthCount += goodCount;
                ProcessLayerDef.AssetSpace.Conditions.AssetCondition goodCondition = new ProcessLayerDef.AssetSpace.Conditions.AssetCondition
                {
                    Count = goodCount.ToString(),
                    HealthScale = 5.ToString(),
                    colorCode = health_row_array[0]["lc_color_code"].ToString(),
                    percent = (int)Math.Round((double)(100 * goodCount) / totalAssetCount)
                };




                // Not-tested assets come from their own query rather than the health-level table,
                // so they get a fixed color string and HealthScale -2.
                DataSet dset_assetnottested = new DataSet();
                dset_assetnottested = _pdl.getAssetNotTestedCount(site_code, get_eam_linked_assets);
                // An empty filter expression makes Select return every row, so all COUNT values in
                // the table are summed.
                DataRow[] data_row_array = dset_assetnottested.Tables["q_belmemex_asset_not_tested_count"].Select("");
                int notTestedCount = 0;
                for (int x = 0; x < data_row_array.Length; x++)
                {
                    notTestedCount += Convert.ToInt32(data_row_array[x]["COUNT"].ToString());
                }
                totalHealthCount += notTestedCount;
                ProcessLayerDef.AssetSpace.Conditions.AssetCondition notTestedCondition = new ProcessLayerDef.AssetSpace.Conditions.AssetCondition
                {
                    Count = notTestedCount.ToString(),
                    HealthScale = (-2).ToString(),
                    colorCode = "39,39,39",
                    percent = (int)Math.Round((double)(100 * notTestedCount) / totalAssetCount)
                };

                // Level 0 rows are counted as not set and take their color from type code 0.
                asset_table_row_array = dataset_healthcount.Tables["q_belmemex_asset_count_by_asset_health"].Select(rowID);
                health_row_array = dset_health.Tables["q_belmemex_health_level_type"].Select(row1ID);

                int notSetCount = 0;
                for (int x = 0; x < asset_table_row_array.Length; x++)
                {
                    notSetCount += Convert.ToInt32(asset_table_row_array[x]["COUNT"].ToString());
                }
                totalHealthCount += notSetCount;

                ProcessLayerDef.AssetSpace.Conditions.AssetCondition notSetCondition = new ProcessLayerDef.AssetSpace.Conditions.AssetCondition
                {
                    Count = notSetCount.ToString(),
                    HealthScale = 0.ToString(),
                    colorCode = health_row_array[0]["lc_color_code"].ToString(),
                    percent = (int)Math.Round((double)(100 * notSetCount) / totalAssetCount)
                };



                // The clamp runs after notSetCondition.Count was already set, so it affects only
                // the percent computed below.
                notSetCount = Math.Max(0, notSetCount); //make sure it's not negative.


                // Final percents are each level's share of totalHealthCount, the sum of all six
                // counts, rounded to one decimal; with a total of zero every percent is 0 instead
                // of a division by zero. Example: bad 3, waste 1, live 2, good 4, others 0 give a
                // total of 10 and percents 30, 10, 20, 40, 0, 0; a count of 1 out of 3 gives 33.3.
                badCondition.percent = totalHealthCount == 0 ? 0 : Math.Round((double)(100 * badCount) / totalHealthCount, 1);
                wasteCondition.percent = totalHealthCount == 0 ? 0 : Math.Round((double)(100 * wasteCount) / totalHealthCount, 1);
                liveCondition.percent = totalHealthCount == 0 ? 0 : Math.Round((double)(100 * liveCount) / totalHealthCount, 1);
                goodCondition.percent = totalHealthCount == 0 ? 0 : Math.Round((double)(100 * goodCount) / totalHealthCount, 1);
                notTestedCondition.percent = totalHealthCount == 0 ? 0 : Math.Round((double)(100 * notTestedCount) / totalHealthCount, 1);
                notSetCondition.percent = totalHealthCount == 0 ? 0 : Math.Round((double)(100 * notSetCount) / totalHealthCount, 1);






                // AssetConditions is filled in a fixed order: bad, waste, live, good, not tested,
                // not set; a consumer reading by position depends on this order.
                ret.AssetConditions.Add(badCondition);
                ret.AssetConditions.Add(wasteCondition);
                ret.AssetConditions.Add(liveCondition);
                ret.AssetConditions.Add(goodCondition);
                ret.AssetConditions.Add(notTestedCondition);
                ret.AssetConditions.Add(notSetCondition);

                // The success message is attached only when every step completed; any failure
                // leaves the method through the rethrow below, not through Message.
                ProcessLayerDef.APIMessage mess = new ProcessLayerDef.APIMessage
                {
                    Success = 1,
                    MessageCode = 1,
                    MessageText = "Complete"
                };
                ret.Message = mess;

            }
            catch (Exception)
            {
                throw;
            }
            return ret;
        }
    }
}
