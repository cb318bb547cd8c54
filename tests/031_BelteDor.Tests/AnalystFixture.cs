using System;
using System.Data.SqlClient;
using System.IO;
using belmemex.util;
using SqlServerStandIn;
using Xunit;

namespace BelteDor.Tests
{
    /// <summary>
    /// Starts the SQL Server stand-in (out/SqlServer/SqlServer.dll) on a free port, loads the schema
    /// (010_pjtConvert/db/MCEGold.sql) into a new database and initializes the data layer as 016
    /// MainForm.StartAnalystGUI does: LantaNor.ReferenceHolder.InitializePdo with the application mode,
    /// the program folder (where Req\ lies) and the connection token the login hands over.
    /// </summary>
    public sealed class AnalystFixture : IDisposable
    {
        public const string DatabaseName = "analyst_tests";
        public readonly string Root;
        readonly StandInFixture _server = new StandInFixture();

        public AnalystFixture()
        {
            Root = _server.Root;
            _server.CreateDatabaseWithSchema(DatabaseName);

            var token = new ConnectionToken(ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", DatabaseName,
                false, _server.Port.ToString(), "", ConnectionToken.security_mode.None, null, null, 0, 15);
            LantaNor.ReferenceHolder.InitializePdo(AppMode.NetworkDesktop, null, null, Path.Combine(Root, "install", "UI"), token);

        }

        /// <summary>An installed motor (the schema's induction motor, asset type code 1 of BELMEMEX) in good health (5) on a new segment of the site; returns its UUID.</summary>
        public string AddAsset(string site, string name)
        {
            string asset = Guid.NewGuid().ToString().ToUpper(), segment = Guid.NewGuid().ToString().ToUpper();
            Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code, gmt_last_updated) VALUES (@p0, 1, 'BELMEMEX', 1, @p1, @p2, 5, 1, '2024-02-01 09:10:11')", asset, site, name);
            Exec("INSERT INTO segment (segment_UUID, user_tag_ident, rstat_type_code) VALUES (@p0, 'Line 1', 1)", segment);
            Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES (@p0, @p1, 1)", site, segment);
            Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, segment_id, rstat_type_code) VALUES (@p0, @p1, '2024-01-01', @p2, @p2, 5, 1)", asset, segment, site);
            return asset;
        }

        /// <summary>An agent with its log-on; returns its UUID.</summary>
        public string AddAgent(string logon, string first, string last)
        {
            string agent = Guid.NewGuid().ToString().ToUpper();
            Exec("INSERT INTO agent (agent_uuid, name, rstat_type_code) VALUES (@p0, @p1, 1)", agent, logon);
            Exec("INSERT INTO belmemex_agent (agent_uuid, logon, first_name, last_name, rstat_type_code) VALUES (@p0, @p1, @p2, @p3, 1)", agent, logon, first, last);
            return agent;
        }

        public SqlConnection Connect(string database = DatabaseName)
        {
            var c = new SqlConnection(_server.ConnectionString(database));
            c.Open();
            return c;
        }

        /// <summary>Runs one statement whose values come as @p0, @p1, ...</summary>
        public void Exec(string sql, params object[] values)
        {
            using (var c = Connect())
            using (var cmd = new SqlCommand(sql, c))
            {
                for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                cmd.ExecuteNonQuery();
            }
        }

        public object Scalar(string sql)
        {
            using (var c = Connect())
            using (var cmd = new SqlCommand(sql, c)) return cmd.ExecuteScalar();
        }

        public void Dispose() => _server.Dispose();
    }

    [CollectionDefinition("analyst")]
    public class AnalystCollection : ICollectionFixture<AnalystFixture> { }
}
