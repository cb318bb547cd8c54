using System;
using System.Data.SqlClient;
using System.IO;
using belmemex.util;
using belmemex.util.selection;
using MCEGoldGUI.Simplified;
using SqlServerStandIn;
using Xunit;

namespace MCEGoldGUI.Tests
{
    /// <summary>
    /// What the simplified GUI reads from the main window (016 MainForm) through ReferenceObjects: the active
    /// selection and the agent's preferences. No plug-in component is loaded here.
    /// </summary>
    public class MainWindow
    {
        public ActiveSelection activeSelection = new ActiveSelection();
        public AgentPreferences AgentPreferences = new AgentPreferences();
        public Licensing Licensing = null;
        public object getComponentRef(string componentName) { return null; }
    }

    /// <summary>
    /// Starts the SQL Server stand-in with the program's schema and joins the container as 016
    /// MainForm.StartAnalystGUI does: ReferenceHolder.InitializePdo, ReferenceObjects over the main window,
    /// the seven business layers over their data-access classes, then SimpleContainerController.
    /// </summary>
    public sealed class AnalystGuiFixture : IDisposable
    {
        public const string DatabaseName = "analyst_gui_tests";
        public const string AssetSite = "S1";
        readonly StandInFixture _server = new StandInFixture();
        public readonly MainWindow Window = new MainWindow();
        /// <summary>The connection the data layer was handed (the login's token, which it keeps).</summary>
        public readonly ConnectionToken Token;

        public AnalystGuiFixture()
        {
            _server.CreateDatabaseWithSchema(DatabaseName);
            Token = new ConnectionToken(ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", DatabaseName,
                false, _server.Port.ToString(), "", ConnectionToken.security_mode.None, null, null, 0, 15);
            LantaNor.ReferenceHolder.InitializePdo(AppMode.NetworkDesktop, null, null, Path.Combine(_server.Root, "install", "UI"), Token);
        }

        public SimpleContainerController NewController()
        {
            ReferenceObjects refs = ReferenceObjects.CreateReferenceObject(Window);
            CurrentAppInfo.Initialize(AppMode.NetworkDesktop, refs);
            var site = new ZenroLin.SiteInfo.CurrentSiteInfo(AssetSite);
            var agent = new ZenroLin.AgentInfo.CurrentAgentInfo(AssetSite, Guid.NewGuid().ToString());
            var controller = new SimpleContainerController(ref refs,
                new BelteDor.AssetManager.WatchListBL(new LantaNor.AssetManager.WatchListDAL()),
                new BelteDor.Messaging.MessagesBL(new LantaNor.Messaging.MessagesDAL(), agent, site),
                new BelteDor.AssetManager.SearchBL(new LantaNor.AssetManager.SearchDAL()),
                new BelteDor.AssetManager.TestSetupBL(new LantaNor.Emax.EmaxTestSetupDAL(), LantaNor.ReferenceHolder.Pdl),
                new BelteDor.AssetManager.AssetInfoBL(new LantaNor.AssetManager.AssetInfoDal()),
                new BelteDor.Scheduler.SchedulerBL(new LantaNor.Scheduler.SchedulerDAL()),
                new BelteDor.Agent.AgentInfoBL(new LantaNor.Agent.AgentInfoDAL()));
            GLOBALS.References = refs;
            return controller;
        }

        /// <summary>
        /// An induction motor (asset type of the reference rows) with the test setup value the asset manager
        /// writes for it, made the active selection of the main window.
        /// </summary>
        public string NewActiveInductionMotor()
        {
            string uuid = Guid.NewGuid().ToString();
            Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, rstat_type_code) VALUES (@p0, 1, 'BELMEMEX', 1, @p1, 'Pump 1', 1)", uuid, AssetSite);
            // The polarization index test voltage (ts_id 1), set to 500 V.
            Exec("INSERT INTO ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) VALUES (@p0, 1, @p1, 500, @p2, 1)", Guid.NewGuid().ToString(), uuid, AssetSite);
            Asset asset = Window.activeSelection.asset;
            asset.asset_UUID = uuid;
            asset.asset_org_site = AssetSite;
            asset.belmemex_as_type_id = ((int)BelmemexAssetType.ASSET_TYPE_INDUCTION_MOTOR).ToString();
            return uuid;
        }

        public object Scalar(string sql, params object[] values)
        {
            using (var c = new SqlConnection(_server.ConnectionString(DatabaseName)))
            using (var cmd = new SqlCommand(sql, c))
            {
                c.Open();
                for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                return cmd.ExecuteScalar();
            }
        }

        public void Exec(string sql, params object[] values)
        {
            using (var c = new SqlConnection(_server.ConnectionString(DatabaseName)))
            using (var cmd = new SqlCommand(sql, c))
            {
                c.Open();
                for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                cmd.ExecuteNonQuery();
            }
        }

        public void Dispose() => _server.Dispose();
    }

    [CollectionDefinition("analyst gui")]
    public class AnalystGuiCollection : ICollectionFixture<AnalystGuiFixture> { }
}
