/*
 * Fills a tree with sites and their watch lists, then fills the asset list either from a chosen
 * watch list or from a name search on a site. Choosing a row stores it as the selected asset and
 * enables the two auto test buttons. Each button reads a fresh test setup data set for that
 * selection, wraps it in an EMAX or MCE auto test setup and hands it to the subscribers of the
 * matching event. Errors from the business logic calls are caught and shown through
 * Debug.DisplayError rather than thrown out of the handlers.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using BelteDor.AssetManager;
using ZenroLin;
using ZenroLin.AssetManager;
using ZenroLin.Emax.Test;
using ZenroLin.Events;
using ZenroLin.Mce.Test;
using ZenroLin.Simplified;

namespace MCEGoldGUI.Simplified
{
    /// <summary>
    /// The home screen: the sites' watch lists with their assets, a search for assets by name on a
    /// site, and the EMAX and MCE auto tests of the selected asset. Choosing an asset raises
    /// AssetSelectionEvents, which the container follows.
    /// </summary>
    public partial class Home : Form, IFormStackable
    {
        private SimpleContainerController controller;
        private WatchListBL watchListBL;
        private SearchBL searchBL;
        private TestSetupBL testSetupBL;
        private ReferenceObjects references;
        /// <summary>
        /// Set together when a row is chosen; clearing the list for a new search or watch list does
        /// not reset them, so the auto tests keep using the last chosen asset.
        /// </summary>
        private SelectionIdentifier selectedAsset;
        private bool assetSelected = false;

        public event EventHandler<ITestSetup> RunEmaxAutoTestRequested;
        public event EventHandler<ITestSetup> RunMCEAutoTestRequested;

        public Home(SimpleContainerController containerController, WatchListBL watchListLogic, SearchBL searchLogic, TestSetupBL testSetupLogic, ReferenceObjects refObjects)
        {
            InitializeComponent();
            controller = containerController;
            watchListBL = watchListLogic;
            searchBL = searchLogic;
            testSetupBL = testSetupLogic;
            references = refObjects;
            // The buttons stay off until a row is chosen, and the click handlers also check
            // assetSelected before doing anything.
            SetAutoTestButtonsEnabled(false);
            LoadWatchLists();
        }

        public void CloseFormStackable()
        {
            Close();
        }

        /// <summary>
        /// One node per site, with its watch lists beneath it; a watch list's assets are read when
        /// it is chosen.
        /// </summary>
        private void LoadWatchLists()
        {
            try
            {
                // Cleared first so a reload does not add a second copy of every site.
                watchListTree.Nodes.Clear();
                IList<Site> sites = watchListBL.GetSitesWatchLists();
                if (sites == null)
                {
                    return;
                }
                foreach (Site site in sites)
                {
                    // The Site kept in Tag is what GetSearchSiteCode finds by walking up from the
                    // selected node.
                    TreeNode siteNode = new TreeNode(site.Name) { Tag = site };
                    if (site.WatchLists != null)
                    {
                        foreach (WatchList watchList in site.WatchLists)
                        {
                            siteNode.Nodes.Add(new TreeNode(watchList.Name) { Tag = watchList });
                        }
                    }
                    watchListTree.Nodes.Add(siteNode);
                }
                watchListTree.ExpandAll();
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
            }
        }

        private void watchListTree_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // Site nodes carry a Site, not a WatchList, so choosing a site returns here and leaves
            // the asset list as it was.
            WatchList watchList = e.Node.Tag as WatchList;
            if (watchList == null)
            {
                return;
            }
            try
            {
                assetListView.Items.Clear();
                // The list is emptied before the fetch, so a null result or a failing call leaves
                // it empty rather than showing the previous watch list's assets.
                WatchList fullList = watchListBL.GetWatchlist(watchList.Id);
                if (fullList == null || fullList.Assets == null)
                {
                    return;
                }
                foreach (WatchlistAsset asset in fullList.Assets)
                {
                    ListViewItem item = new ListViewItem(asset.UserTagIdent);
                    item.SubItems.Add(asset.AssetTypeName);
                    item.SubItems.Add(asset.Location);
                    // A missing last test date gives an empty cell, keeping the four columns in
                    // line.
                    item.SubItems.Add(asset.LastTestTakenDate.HasValue ? asset.LastTestTakenDate.Value.ToString() : "");
                    item.Tag = asset;
                    assetListView.Items.Add(item);
                }
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
            }
        }

        /// <summary>
        /// The site searched is the one chosen in the tree (or the site of the chosen watch list),
        /// else the first site.
        /// </summary>
        private string GetSearchSiteCode()
        {
            TreeNode node = watchListTree.SelectedNode;
            // Climbs to the nearest Site node: a selected watch list node yields its parent site;
            // with nothing selected the first root node is used, and an empty tree gives "".
            while (node != null && !(node.Tag is Site))
            {
                node = node.Parent;
            }
            if (node == null && watchListTree.Nodes.Count > 0)
            {
                node = watchListTree.Nodes[0];
            }
            return node == null ? "" : ((Site)node.Tag).SiteCode;
        }

        private void btnSearch_Click(object sender, EventArgs e)
        {
            // Blank or whitespace-only text is ignored and the list keeps its rows.
            if (string.IsNullOrEmpty(txtSearch.Text.Trim()))
            {
                return;
            }
            try
            {
                assetListView.Items.Clear();
                // Search rows carry only the name and site code, so the type and last test columns
                // are left blank.
                IList<AssetSearchResult> results = searchBL.SearchSiteForAssetsByName(txtSearch.Text.Trim(), GetSearchSiteCode());
                foreach (AssetSearchResult result in results)
                {
                    ListViewItem item = new ListViewItem(result.Name);
                    item.SubItems.Add("");
                    item.SubItems.Add(result.SiteCode);
                    item.SubItems.Add("");
                    item.Tag = result;
                    assetListView.Items.Add(item);
                }
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
            }
        }

        private void txtSearch_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                // Enter runs the same search as the button.
                btnSearch_Click(sender, e);
            }
        }

        private void assetListView_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (assetListView.SelectedItems.Count == 0)
            {
                return;
            }
            // A row's tag is tried as an Asset first; a search result becomes a minimal Asset
            // holding only its site, UUID and name, and any other tag leaves the selection
            // unchanged.
            Asset asset = assetListView.SelectedItems[0].Tag as Asset;
            AssetSearchResult result = assetListView.SelectedItems[0].Tag as AssetSearchResult;
            if (asset == null && result != null)
            {
                asset = new Asset { AssetOrgSite = result.AssetOrgSite, AssetUUID = result.AssetUUID, UserTagIdent = result.Name };
            }
            if (asset == null)
            {
                return;
            }
            // The asset type is passed as its decimal form through the "D" format.
            selectedAsset = new SelectionIdentifier(asset.AssetOrgSite, asset.AssetType.ToString("D"), asset.AssetUUID);
            assetSelected = true;
            SetAutoTestButtonsEnabled(true);
            AssetSelectionEvents.RaiseAssetSelectedEvent(this, asset);
        }

        private void SetAutoTestButtonsEnabled(bool enabled)
        {
            btnEmaxAutoTest.Enabled = enabled;
            btnMceAutoTest.Enabled = enabled;
        }

        private void btnEmaxAutoTest_Click(object sender, EventArgs e)
        {
            // Without a subscriber no setup is read or built.
            if (!assetSelected || RunEmaxAutoTestRequested == null)
            {
                return;
            }
            try
            {
                // A new data set is read on each click, so the setup reflects the stored data at
                // that moment; the section is always Stator here.
                DataSet testSetupDS = testSetupBL.GetTestSetupDatasetForSelection(selectedAsset);
                EmaxAutoTestSetup testSetup = new EmaxAutoTestSetup(ref testSetupDS, BelmemexSectionType.Stator);
                testSetup.SelectionIdentification = selectedAsset;
                testSetup.IsStandAloneAutoTest = true;
                RunEmaxAutoTestRequested(this, testSetup);
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
            }
        }

        private void btnMceAutoTest_Click(object sender, EventArgs e)
        {
            if (!assetSelected || RunMCEAutoTestRequested == null)
            {
                return;
            }
            try
            {
                DataSet testSetupDS = testSetupBL.GetTestSetupDatasetForSelection(selectedAsset);
                // Built the same way as the EMAX setup except that it is marked as started from
                // the auto button instead of as a stand-alone auto test.
                MceAutoTestSetup testSetup = new MceAutoTestSetup(ref testSetupDS, BelmemexSectionType.Stator);
                testSetup.SelectionIdentification = selectedAsset;
                testSetup.AutoButtonTriggered = true;
                RunMCEAutoTestRequested(this, testSetup);
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
            }
        }
    }
}
