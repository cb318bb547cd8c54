using System;
using System.Data.SqlClient;
using System.IO;
using belmemex.util;
using SqlServerStandIn;
using Xunit;

namespace BelteDor.Tests
{
    /// <summary>
    /// Starts the SQL Server stand-in (bin/SqlServer/SqlServer.dll) on a free port, loads the schema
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
            LantaNor.ReferenceHolder.InitializePdo(AppMode.NetworkDesktop, null, null, Path.Combine(Root, "bin"), token);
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

        public void Dispose() => _server.Dispose();
    }

    [CollectionDefinition("analyst")]
    public class AnalystCollection : ICollectionFixture<AnalystFixture> { }
}
