/*
 * Builds a WatchlistFill, which is a watchlist header plus its ordered assets, either by calling a
 * web API and deserializing its JSON or by assembling it locally from data sets returned by the
 * object held in _pdl. The connectToken.isWebServices flag on that object picks the path, so
 * setPDoRef must be called before any fill is requested. The local path first reads the watchlist
 * row and looks up the creator and site names. It then parses the row's data_value XML into a data
 * set whose "item" table lists the assets. That parsed set is handed to three further queries, and
 * their rows are merged into each asset by matching asset_UUID.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;
using Newtonsoft.Json;
using ProcessLayerDef;
using ProcessLayerDef.AssetSpace;
using ProcessLayerDef.AssetSpace.Segment;
using ProcessLayerDef.AssetSpace.Watchlist;
using belmemex.util;

namespace belmemex.processlayer.watchlist
{
    /// <summary>
    /// Holds untyped references supplied by the host; _pdl is always called through dynamic, so its
    /// members are bound at run time and a missing member or a null _pdl throws a
    /// RuntimeBinderException rather than failing at compile time.
    /// </summary>
    public class Watchlist_interface
    {
        /// <summary>
        /// Serves as both the connection-token holder and the query provider for the local path,
        /// and is also passed by reference to runAPICall on the web path.
        /// </summary>
        private object _pdl;
        private object ui;
        private object report;
        private string assemblyLocation;

        public object setReportRef { set { report = value; } }

        public string setLocation { set { assemblyLocation = value; } }

        /// <summary>
        /// Only the reference value is stored, so if the caller later reassigns its own variable,
        /// this copy does not change.
        /// </summary>
        public void setUIRef(ref object ui)
        {
            this.ui = ui;
        }

        /// <summary>
        /// Must be called before getWatchlistFill, because both paths dereference _pdl straight
        /// away.
        /// </summary>
        public void setPDoRef(ref object pdl)
        {
            this._pdl = pdl;
        }

        /// <summary>
        /// Dispatches on the connection type; for watchlist_id "42" the web path requests
        /// "api/Watchlist/fill/42", while the local path builds the result from queries.
        /// </summary>
        public WatchlistFill getWatchlistFill(string watchlist_id)
        {
            WatchlistFill rtnValue;
            try
            {
                rtnValue =new WatchlistFill();
                if (((dynamic)_pdl).connectToken.isWebServices)
                {
                    int retValue = 1;
                    string @params = String.Concat("api/Watchlist/fill/",watchlist_id);
                    webAPIInterfaces lwapii = new webAPIInterfaces();
                    string sData = lwapii.runAPICall(ref _pdl, retValue, @params);
                    // The WatchlistFill created above is discarded here and replaced by whatever
                    // the API's JSON deserializes to.
                    rtnValue = JsonConvert.DeserializeObject<WatchlistFill>(sData);
                }
                else
                {
                    rtnValue =getWatchlistFill_local(watchlist_id);
                }
            }
            catch (Exception)
            {
                // Rethrowing with a bare throw keeps the original stack trace, so callers see the
                // failure from the API call or the local query unchanged.
                throw;
            }
            return rtnValue;
        }

        /// <summary>
        /// With no watchlist row, this returns a default header and an empty asset list; a missing
        /// q_belmemex_watch_list table makes Tables[name] null and throws instead.
        /// </summary>
        public WatchlistFill getWatchlistFill_local(string watchlist_id)
        {
            WatchlistFill rtnValue;
            try
            {
                rtnValue = new WatchlistFill();
                rtnValue.oAssets = new List<Asset>();
                DataSet ds = new DataSet();
                // The empty DataSet created on the line above is replaced by the query result;
                // AcceptChanges marks every returned row as unchanged.
                ds = ((dynamic)_pdl).getWatchList(watchlist_id);
                ds.AcceptChanges();
                DataSet dsAgents = new DataSet();
                DataSet dsSites = new DataSet();
                DataSet dsHealth = new DataSet();
                DataSet dsLastChg = new DataSet();
                DataSet dsAssets = new DataSet();
                DataSet dsLatests = new DataSet();
                XmlDocument xDoc = new XmlDocument();
                // With no resolver, the document's external references such as DTDs are not
                // fetched while the XML is loaded.
                xDoc.XmlResolver = null;
                // Passed by reference to the agent and site queries, but its contents are not read
                // afterwards in this method.
                string sErrMsg = "";
                rtnValue.oWatchlistBase = new WatchlistBase();
                // Only the first watchlist row is used; any further rows are ignored.
                if ((ds.Tables["q_belmemex_watch_list"].Rows.Count > 0))
                {
                    // Table 0 is assumed to be q_belmemex_watch_list, the table whose row count was
                    // checked above.
                    rtnValue.oWatchlistBase.ID = ds.Tables[0].Rows[0]["watch_list_id"].ToString();
                    rtnValue.oWatchlistBase.Desc = ds.Tables[0].Rows[0]["description"].ToString();
                    rtnValue.oWatchlistBase.IsShared = ds.Tables[0].Rows[0]["Is_Shared"].ToString();
                    rtnValue.oWatchlistBase.Name = ds.Tables[0].Rows[0]["watch_list_name"].ToString();
                    rtnValue.oWatchlistBase.SiteCode = ds.Tables[0].Rows[0]["site_code"].ToString();
                    rtnValue.oWatchlistBase.CreatorAgentID = ds.Tables[0].Rows[0]["belmemex_agent_uuid"].ToString();
                    rtnValue.oWatchlistBase.gmt_date = ds.Tables[0].Rows[0]["gmt_created"].ToString();
                    rtnValue.oWatchlistBase.rstat_type_code = ds.Tables[0].Rows[0]["rstat_type_code"].ToString();
                    rtnValue.oWatchlistBase.lc_isPending = ds.Tables[0].Rows[0]["lc_ispending"].ToString();
                    rtnValue.oWatchlistBase.gmt_last_updated = ds.Tables[0].Rows[0]["gmt_last_updated"].ToString();
                    rtnValue.oWatchlistBase.last_upd_db_site = ds.Tables[0].Rows[0]["last_upd_db_site"].ToString();
                    rtnValue.oWatchlistBase.last_upd_db_id = ds.Tables[0].Rows[0]["last_upd_db_id"].ToString();
                    rtnValue.oWatchlistBase.logon = ds.Tables[0].Rows[0]["logon"].ToString();
                    rtnValue.oWatchlistBase.data_value = ds.Tables[0].Rows[0]["data_value"].ToString();

                    // Looks up the creator by agent UUID and takes the name from the first match,
                    // falling back to an empty string when nothing matches.
                    dsAgents = ((dynamic)_pdl).getAgentList("", "", rtnValue.oWatchlistBase.CreatorAgentID, "", false, false,
                                                ref sErrMsg);
                    if ((dsAgents.Tables["q_belmemex_agent_list"].Rows.Count > 0))
                    {
                        rtnValue.oWatchlistBase.CreatorName = dsAgents.Tables["q_belmemex_agent_list"].Rows[0]["name"].ToString();
                    }
                    else
                    {
                        rtnValue.oWatchlistBase.CreatorName = "";
                    }

                    // Resolves the site code to its user_tag_ident in the same first-row-or-empty
                    // way.
                    dsSites = ((dynamic)_pdl).getSitesList(rtnValue.oWatchlistBase.SiteCode, false, false, ref sErrMsg);
                    if ((dsSites.Tables["site"].Rows.Count > 0))
                    {
                        rtnValue.oWatchlistBase.SiteName = dsSites.Tables["site"].Rows[0]["user_tag_ident"].ToString();
                    }
                    else
                    {
                        rtnValue.oWatchlistBase.SiteName = "";
                    }

                    // Only this exact text counts as an empty list and returns early with the
                    // header filled and no assets; any other spelling of an empty root goes on to
                    // be parsed.
                    if ((ds.Tables[0].Rows[0]["data_value"].ToString() == "<WatchList />"))
                    {
                        return rtnValue;
                    }

                    xDoc.LoadXml(ds.Tables[0].Rows[0]["data_value"].ToString());
                    // Feeds the loaded XML back through a reader so that DataSet.ReadXml infers
                    // its tables from element names, which is how the "item" table used below is
                    // produced.
                    XmlTextReader xReader = new XmlTextReader(xDoc.InnerXml, XmlNodeType.Document, null);
                    xReader.XmlResolver = null;
                    dsLatests.ReadXml(xReader);
                    // From here on, ds holds the parsed asset list instead of the watchlist row,
                    // and this copy is what the three following queries receive.
                    ds = dsLatests.Copy();

                    dsHealth = ((dynamic)_pdl).getAssetLastTestDateByHealthLevel(true, "-1", ref ds, "");

                    dsLastChg = ((dynamic)_pdl).getAssetLastHealthLevelChange(true, "", ref ds, "");

                    string sSearch = "";
                    dsAssets = ((dynamic)_pdl).getAssetsListByWatchList(ds, false, ref sSearch);
                    // Assets are added in ascending ordering_seq. ordering_seq comes from XML as
                    // text, so it is ordered by its numeric value.
                    DataRow[] aRows = ds.Tables["item"].Select("", "ordering_seq ASC");
                    // Sorting numerically corrects the text order from the previous line: "10",
                    // "2", "x" becomes 2, 10, x, because non-numeric values map to long.MaxValue
                    // and go last; OrderBy is stable, so ties keep their earlier order.
                    aRows = aRows.OrderBy(r => { long n; return long.TryParse(r["ordering_seq"].ToString(), out n) ? n : long.MaxValue; }).ToArray();
                    foreach (DataRow row in aRows)
                    {
                        Asset oA = new Asset();
                        oA.Order = row["ordering_seq"].ToString();
                        oA.AssetOrgSite = row["asset_org_site"].ToString();
                        // A value that is not a GUID throws FormatException here and aborts the
                        // whole fill, not just this asset.
                        oA.asset_UUID = new Guid(row["asset_UUID"].ToString());
                        oA.oAssetType = new AssetType();
                        oA.oAssetType.AssetDBSite = row["as_db_site"].ToString();
                        oA.oAssetType.AssetDBID = row["as_db_id"].ToString();
                        oA.ModelCreated = "0";
                        // These fields are filled from the watchlist query row for this asset;
                        // without a matching row the asset keeps ModelCreated "0" and no circuit
                        // or user tag.
                        DataRow[] asRows = dsAssets.Tables["query_as_by_watch_list"].Select("asset_UUID = '" + oA.asset_UUID.ToString() + "'");
                        if ((asRows.Length >= 1))
                        {
                            oA.Circuit = asRows[0]["circuit"].ToString();
                            oA.UserTag = asRows[0]["lc_user_as_tag"].ToString();
                            oA.ModelCreated = asRows[0]["lc_model_created"].ToString();
                        }

                    // Type, health, segment and test dates are set only when a last-health-change
                    // row exists for this asset; without one the asset is still added, with
                    // oBELMEMEXAssetType, oMeasurement, oHealthAssessment and oSegment left unset.
                    DataRow[] exRows = dsLastChg.Tables["q_belmemex_last_health_level_change"].Select("asset_UUID = '" + oA.asset_UUID.ToString() + "'");
                    if (exRows.Length >= 1)
                    {
                        oA.oBELMEMEXAssetType = new BELMEMEXAssetType();
                        oA.oBELMEMEXAssetType.Tag = exRows[0]["belmemex_as_type_name"].ToString();
                        oA.Tag = exRows[0]["user_tag_ident"].ToString();

                        oA.oMeasurement = new List<Measurement>();
                        // Each asset with a health-change row gets exactly two measurements, class
                        // "2" (EMAX) first and then class "1" (MCE); when a class has no test row,
                        // its measurement is added with Recorded left unset.
                        DataRow[] dRows = dsHealth.Tables["q_belmemex_last_test_date_by_asset_health"].Select("asset_UUID = '" + oA.asset_UUID.ToString() + "' AND belmemex_tech_class_id = '2'");
                        if (dRows.Length == 0)
                        {
                            Measurement oM = new Measurement();
                            oM.oTechClassType = new TechClassType()
                            {
                                TechClassID = "2",
                                Tag = "EMAX"
                            };
                            oA.oMeasurement.Add(oM);
                        }
                        else
                        {
                            Measurement oM = new Measurement()
                            {
                                Recorded = dRows[0]["Latest_Test_Date"].ToString().Substring(0, 19)
                            };
                            oM.oTechClassType = new TechClassType()
                            {
                                TechClassID = "2",
                                Tag = "EMAX"
                            };
                            oA.oMeasurement.Add(oM);
                        }

                        // Same lookup as above, this time for tech class "1".
                        dRows = dsHealth.Tables["q_belmemex_last_test_date_by_asset_health"].Select("asset_UUID = '" + oA.asset_UUID.ToString() + "' AND belmemex_tech_class_id = '1'");
                        if (dRows.Length == 0)
                        {
                            Measurement oM = new Measurement();
                            oM.oTechClassType = new TechClassType()
                            {
                                TechClassID = "1",
                                Tag = "MCE"
                            };
                            oA.oMeasurement.Add(oM);
                        }
                        else
                        {
                            Measurement oM = new Measurement()
                            {
                                Recorded = dRows[0]["Latest_Test_Date"].ToString().Substring(0, 19)
                            };
                            oM.oTechClassType = new TechClassType()
                            {
                                TechClassID = "1",
                                Tag = "MCE"
                            };
                            oA.oMeasurement.Add(oM);
                        }

                        oA.oHealthAssessment = new HealthAssessment();
                        oA.oHealthAssessment.oHealthLevelType = new HealthLevelType();
                        // Criticality and every health, segment and type field below are taken
                        // from the first matching last-change row.
                        oA.Criticality = exRows[0]["criticality"].ToString();
                        oA.oHealthAssessment.gmtLastSevRankChange = exRows[0]["lc_gmt_last_health_level_chg"].ToString();
                        oA.oHealthAssessment.oHealthLevelType.BELMEMEXTag = exRows[0]["belmemex_health_name"].ToString();
                        oA.oHealthAssessment.oHealthLevelType.HealthScale = exRows[0]["lc_health_level_id"].ToString();
                        oA.oSegment = new Segment();
                        oA.oSegment.SegmentSite = exRows[0]["segment_site"].ToString();
                        oA.oSegment.SegmentUUID = exRows[0]["segment_uuid"].ToString();
                        // oAssetType was created for every asset before the lookups, so only its
                        // code is added here.
                        oA.oAssetType.AssetTypeCode = exRows[0]["as_type_code"].ToString();
                        oA.oBELMEMEXAssetType.BELMEMEXAssetTypeID = exRows[0]["belmemex_as_type_id"].ToString();
                        oA.oHealthAssessment.oHealthLevelType.ColorCode = exRows[0]["lc_color_code"].ToString();
                        oA.AATmpID = exRows[0]["lc_aa_tmp_id"].ToString();
                        oA.AALocalAS = exRows[0]["lc_aa_local_as"].ToString();
                    }
                        // Every "item" row yields one asset, whether or not any of the lookups
                        // above found a match for it.
                        rtnValue.oAssets.Add(oA);
                    } //each do
                } //watchlist found

            }
            catch (Exception)
            {
                throw;
            }
            return rtnValue;
        }
    }
}
