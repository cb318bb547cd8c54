/*
 * Builds watch lists and the sites that own them from DataSets returned by PdO, which the
 * constructor takes from ReferenceHolder. Loading one watch list reads its header row, then fills
 * each listed asset with its asset row, location, order, latest test date and latest condition
 * change, matched by UUID and org site. Listing sites runs one watch-list query and splits its
 * rows by site code, looking up each site's own row. The single-list load logs and rethrows
 * errors; the site listing logs them and returns null.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

using BelteDor;
using ZenroLin;
using ZenroLin.AssetManager;

using General = belmemex.util.General;
using Debug = belmemex.util.Debug;

namespace LantaNor.AssetManager {
    public class WatchListDAL : IWatchlistRepository {
        public IPdL PdO { get; set; }

        public WatchListDAL() {
            PdO = ReferenceHolder.Pdl;
        }

        #region IWatchlistRepository Members
        WatchList IWatchlistRepository.GetWatchlist(int watchlistID) {
            try {
                DataSet watchlistSent = PdO.getWatchList(watchlistID.ToString());
                // Indexing [0] assumes the id matched a row; an empty result throws
                // IndexOutOfRangeException, which the catch below logs and rethrows.
                DataRow watchListRow = watchlistSent.Tables["q_belmemex_watch_list"].Select()[0];

                var watchlist = new WatchList(watchListRow);

                // get last test date and last condition code updates
                DataSet assetTestDateSource = PdO.GetLastTestDateForAssets(watchlist.DataValue);
                // The condition-change query takes the test-date DataSet as its input, so the test
                // dates must be fetched first.
                DataSet assetHealthLevelSource = PdO.GetLastHealthLevelChangeForAssets(assetTestDateSource);

                watchlist.Assets = GetAssetsFromTable(watchlist.DataValue.Tables["item"]);

                foreach (WatchlistAsset a in watchlist.Assets) {
                    // Escaping keeps a quote inside a UUID or site code from ending the filter
                    // literal; a null becomes an empty literal through string.Format.
                    string filter = string.Format("asset_UUID = '{0}' AND asset_org_site='{1}'", EscapeFilterValue(a.AssetUUID), EscapeFilterValue(a.AssetOrgSite));

                    // The condition changes are null where no listed asset has a test, and their table may
                    // be absent, so both are checked before indexing it by name.
                    if (assetHealthLevelSource != null && assetHealthLevelSource.Tables.Count > 0) {
                        DataRow[] lastHealthLevelChange = assetHealthLevelSource.Tables["q_belmemex_last_health_level_change"].Select(filter);
                        if (lastHealthLevelChange.Length > 0) {
                            // Only the first 19 characters of the timestamp text are parsed;
                            // shorter text makes Substring throw, ending the whole load through
                            // the catch.
                            a.LastConditionCodeChange = DateTime.Parse(lastHealthLevelChange[0]["gmt_last_updated"].ToString().Substring(0, 19));
                        }
                    }

                    if (assetTestDateSource.Tables["q_belmemex_last_test_date_by_asset_health"].Rows.Count > 0) {
                        // Sorting descending puts the most recent test first, so index 0 holds the
                        // latest date when an asset has several rows.
                        DataRow[] lastTestRow = assetTestDateSource.Tables["q_belmemex_last_test_date_by_asset_health"].Select(filter, "Latest_Test_Date DESC");
                        if (lastTestRow.Length > 0) {
                            a.LastTestTakenDate = DateTime.Parse(lastTestRow[0]["Latest_Test_Date"].ToString().Substring(0, 19));
                        }
                    }
                }

                return watchlist;
            }
            catch (Exception ex) {
                Debug.DisplayError(ex, "");
                throw;
            }
        }

        IList<Site> IWatchlistRepository.GetSitesWatchLists() {
            try {
                DataSet watchListData = PdO.getWatchListList("", "", false);
                var sites = watchListData.Tables["q_belmemex_watch_list_list"].AsEnumerable().Select(row => row["site_code"]).Distinct().ToList();

                var sitesList = new List<Site>();

                // The loop casts each object to string, so a non-string site code such as DBNull
                // throws, and the method then returns null.
                foreach (string site in sites) {
                    DataSet siteData = PdO.getSitesList(site, false);
                    // Site codes with no matching site row are dropped, so their watch lists are
                    // not returned.
                    if (siteData.Tables["site"].Rows.Count > 0) {
                        var siteRow = new Site();
                        siteRow.SiteRow = siteData.Tables["site"].Rows[0];
                        siteRow.Name = ((string)siteRow.SiteRow["user_tag_ident"]).Trim();
                        siteRow.SiteCode = site;
                        siteRow.WatchLists = GetWatchListsForSite(watchListData, site);

                        sitesList.Add(siteRow);
                    }
                }

                return sitesList;
            }
            catch (Exception ex) {
                Debug.DisplayError(ex, "");
                return null;
            }
        }
        #endregion

        #region Helper Methods
        private static string EscapeFilterValue(string value) {
            // Doubles single quotes for DataTable filter syntax, so ab'c becomes ab''c; null
            // passes through unchanged.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Exceptions are only logged, so callers get the assets found before any failure, possibly
        /// an empty list but never null; watched rows with no asset row are skipped.
        /// </summary>
        private IList<WatchlistAsset> GetAssetsFromTable(DataTable assetListTable) {
            var assetList = new List<WatchlistAsset>();
            try {
                if (assetListTable != null) {
                    DataRow[] rows = assetListTable.Select();
                    foreach (DataRow row in rows) {
                        var assetSite = (string)row["asset_org_site"];
                        string assetUUID = row["asset_UUID"].ToString();
                        DataSet assetsDataSet = PdO.getAssetsList(assetSite, assetUUID);
                        DataRow[] assetRows = assetsDataSet.Tables["asset"].Select();
                        if (assetRows.Length > 0) {
                            DataRow assetRow = assetRows[0];
                            var asset = new WatchlistAsset(assetRow);
                            // The position comes from the watch-list row's ordering_seq, not from
                            // the asset row.
                            asset.Order = int.Parse(row["ordering_seq"].ToString());
                            asset.Location = GetAssetLocation(PdO, assetSite, assetUUID);
                            assetList.Add(asset);
                        }
                    }
                }
            }
            catch (Exception ex) {
                Debug.DisplayError(ex, "");
            }
            return assetList;
        }

        private string GetAssetLocation(IPdL pdo, string assetOrgSite, string assetUUID) {
            DataSet ds = PdO.getAssetsListWithLocation(assetOrgSite, assetUUID);
            var rows = ds.Tables["asset"].Select();
            if (rows.Length > 0) {
                return rows[0]["lc_location"].ToString();
            }
            else {
                return "";
            }
        }

        private IList<WatchList> GetWatchListsForSite(DataSet watchListDataset, string siteCode) {

            // Compares codes as strings, so each row whose site_code text equals siteCode becomes
            // a WatchList, in table order.
            var watchLists = watchListDataset.Tables["q_belmemex_watch_list_list"].AsEnumerable()
                                .Where(x => x["site_code"].ToString() == siteCode)
                                .Select(row => new WatchList(row)).ToList();

            return watchLists;
        }
        #endregion
    }
}
