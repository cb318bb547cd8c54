using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using BelteDor.AssetManager;
using BelteDor.AssetManager.Repositories;
using MCEGoldGUI.Emax.Simplified.TestSetup;
using MCEGoldGUI.Mce.Simplified.TestSetup;
using MCEGoldGUI.Simplified;
using MCEGoldGUI.Simplified.TestSetup;
using ZenroLin;
using ZenroLin.AssetManager;
using ZenroLin.Simplified;
using Xunit;

namespace MCEGoldGUI.Tests
{
    /// <summary>The watch lists of one site, as the data layer gives them.</summary>
    internal class WatchlistData : BelteDor.IWatchlistRepository
    {
        public IList<Site> GetSitesWatchLists()
        {
            return new List<Site> { new Site { Name = "Plant", SiteCode = "1", WatchLists = new List<WatchList> { new WatchList { Id = 1, Name = "Pumps" } } } };
        }

        public WatchList GetWatchlist(int watchlistID)
        {
            return new WatchList { Id = watchlistID, Name = "Pumps", Assets = new List<WatchlistAsset>() };
        }
    }

    /// <summary>Keeps the test setup of one asset in a DataSet, as the database does.</summary>
    internal class TestSetupData : ITestSetupRepository
    {
        public DataSet Stored = new DataSet("TestSetup");
        public int TestPerformedCount(SelectionIdentifier assetIdent, BelmemexTechClass techType, BelmemexSectionType sectionType) { return 1; }
        public DataSet GetTestableAssetSections(SelectionIdentifier assetIdent) { return new DataSet(); }
        public DataSet GetTestSetupForAsset(string assetOrgSite, string assetUUID) { return Stored.Copy(); }
        public void UpdateTestSetup(SelectionIdentifier selectionIdent, DataSet testSetup) { Stored = testSetup.Copy(); }
        public DataSet GetBelmeMexTestTypesByAsset(string asset_org_site, string asset_UUID) { return new DataSet(); }
    }

    internal class StackableForm : Form, IFormStackable
    {
        public bool Closed;
        public void CloseFormStackable() { Closed = true; Close(); }
    }

    public class SimplifiedGuiTests
    {
        /// <summary>The test setup of one asset as the data layer returns it (its num-data table).</summary>
        private static DataSet NewTestSetupDataset()
        {
            DataSet ds = new DataSet();
            DataTable table = ds.Tables.Add("q_belmemex_ts_num_data_by_asset");
            table.Columns.Add("asset_org_site", typeof(string));
            table.Columns.Add("asset_UUID", typeof(string));
            table.Columns.Add("test_type_id", typeof(int));
            table.Columns.Add("belmemex_as_sect_type_id", typeof(int));
            table.Columns.Add("ts_list_id", typeof(int));
            table.Columns.Add("ts_list_value", typeof(string));
            table.Columns.Add("data_value", typeof(string));
            table.Columns.Add("decimal_point", typeof(int));
            table.Rows.Add("1", Guid.NewGuid().ToString(), (int)BelmemexTestTypes.PI, 0, (int)BelmemexTestSetupListItem.Voltage, "1", "1", 0);
            return ds;
        }

        private static SimpleContainerController NewController(TestSetupBL testSetupBL)
        {
            ReferenceObjects refs = new ReferenceObjects();
            return new SimpleContainerController(ref refs, new WatchListBL(new WatchlistData()), null, null, testSetupBL, null, null, null);
        }

        private static Control Find(Form form, string name)
        {
            return form.Controls.Find(name, true).Single();
        }

        [Fact]
        public void ContainerStacksAndClosesFormsByCategoryAndShowsNavigation()
        {
            SimpleContainerController controller = NewController(null);
            Form view = controller.GetContainerForm();
            view.Show();
            try
            {
                // Home alone: Exit in place of Back, Home disabled.
                Assert.IsType<Home>(Find(view, "mainPanel").Controls[0]);
                Assert.True(Find(view, "btnExit").Visible);
                Assert.False(Find(view, "btnBack").Visible);
                Assert.False(Find(view, "btnHome").Enabled);

                var emax1 = new StackableForm();
                var emax2 = new StackableForm();
                var messages = new StackableForm();
                controller.AddForm(emax1, DisplayCategory.Emax);
                controller.AddForm(emax2, DisplayCategory.Emax);
                controller.AddForm(messages, DisplayCategory.Messages);
                Assert.True(Find(view, "btnBack").Visible);
                Assert.False(Find(view, "btnExit").Visible);
                Assert.True(Find(view, "btnHome").Enabled);

                // Back closes the top form of the top category only.
                controller.CloseTopMostForm();
                Assert.True(messages.Closed);
                Assert.False(emax2.Closed);
                controller.CloseTopMostForm();
                Assert.True(emax2.Closed);
                Assert.False(emax1.Closed);

                // Home closes every other category and leaves Exit.
                controller.DisplayHome();
                Assert.True(emax1.Closed);
                Assert.True(Find(view, "btnExit").Visible);
                Assert.False(Find(view, "btnHome").Enabled);
            }
            finally
            {
                view.Dispose();
                controller.Dispose();
            }
        }

        [Theory]
        [InlineData(BelmemexTestTypes.BarToBar, typeof(BarToBarTestSetupForm))]
        [InlineData(BelmemexTestTypes.PolarizationIndex, typeof(PolarizationIndexTestSetupForm))]
        [InlineData(BelmemexTestTypes.RIC, typeof(RICTestSetupForm))]
        [InlineData(BelmemexTestTypes.StepVoltage, typeof(StepVoltageTestSetupForm))]
        [InlineData(BelmemexTestTypes.PowerAnalysis, typeof(FormPowerTestSetup))]
        [InlineData(BelmemexTestTypes.Demodulation, typeof(FormBasicTestSetup))]
        [InlineData(BelmemexTestTypes.EmaxAuto, typeof(EmaxAutoTestSetupForm))]
        public void TestSelectionShowsTheSetupFormOfTheTestType(BelmemexTestTypes testType, Type formType)
        {
            DataSet ds = NewTestSetupDataset();
            ITestSetupView view = TestSetupFormRepository.GetTestSetupForm(testType, BelmemexSectionType.Stator, ref ds, new belmemex.util.AgentPreferences());
            Form form = (Form)view;
            try
            {
                form.Show();
                Assert.IsType(formType, view);
                Assert.Equal(testType, view.TestSetup.TestType);
                // Embedded in the selection screen, the full settings hide behind the setup button.
                Assert.False(form.Controls["tsPanel"].Visible);
                Assert.True(form.Controls["simpleTestSetup"].Visible);
                Assert.False(form.Controls["btnSave"].Visible);
            }
            finally
            {
                form.Dispose();
            }
        }

        [Fact]
        public void SavedSetupEditLandsInTheTestSetupDataset()
        {
            var data = new TestSetupData();
            var testSetupBL = new TestSetupBL(data, null);
            SimpleContainerController controller = NewController(testSetupBL);
            try
            {
                DataSet ds = NewTestSetupDataset();
                ITestSetupView view = TestSetupFormRepository.GetTestSetupForm(BelmemexTestTypes.PolarizationIndex, BelmemexSectionType.Stator, ref ds, new belmemex.util.AgentPreferences());
                view.TestSetup.SelectionIdentification = new SelectionIdentifier("1", "1", Guid.NewGuid().ToString());
                ds.Tables[0].Rows[0]["data_value"] = "5";
                // A test has been performed, so no forwarding question; the save goes straight through.
                // The "saved" message box is answered as the user would.
                var closer = new Timer { Interval = 300 };
                closer.Tick += (o, e) => { foreach (Form f in Application.OpenForms.Cast<Form>().ToList()) { if (f.GetType().Name.Contains("MessageBox")) f.Close(); } };
                closer.Start();
                controller.SaveTestSetup(view, new SaveTestSetupRequestedArgs(view.TestSetup));
                closer.Stop();
                Assert.Equal("5", data.Stored.Tables["q_belmemex_ts_num_data_by_asset"].Rows[0]["data_value"]);
                ((Form)view).Dispose();
            }
            finally
            {
                controller.Dispose();
            }
        }
    }
}
